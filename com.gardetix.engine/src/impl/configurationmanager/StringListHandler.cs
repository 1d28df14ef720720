/*
 * Adapts an IStringListHandler to the native string-list callback. The constructor binds a
 * voStringListCallback to OnCompletion, and the owner obtains it through Callback.
 */
using System;

namespace com.gardetix.impl.configurationmanager
{
  using com.gardetix.engine;
  using com.gardetix.configurationmanager;
  using com.gardetix.impl.engine;

  internal class StringListHandler
  {
    private Engine engine;
    private IStringListHandler handler;
    private voStringListCallback callback;

    public unsafe StringListHandler(Engine engine, IStringListHandler handler)
    {
      this.engine = engine;
      this.handler = handler;
      this.callback = new voStringListCallback(OnCompletion);
    }

    public voStringListCallback Callback { get { return callback; } }

    public void Destroy()
    {
    }

    /// <summary>
    /// Decodes each native item from its UTF-8 bytes and byte count, passes it to the handler, and
    /// always returns true.
    /// </summary>
    private unsafe bool OnCompletion(void* engine, void* charset, voString* item_, void* userParam)
    {
      String item = Library.NativeUTF8ToString(item_->bytes, (int)(uint)item_->byteCount);
      handler.OnCompletion(item);
      return true;
    }
  }
}
