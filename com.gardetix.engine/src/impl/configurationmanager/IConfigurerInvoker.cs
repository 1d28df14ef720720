/*
 * Forwards configuration calls on any engine object to native interface functions, each found by
 * the interface number and a per-function index. Every method rejects a null target, resolves the
 * function from the target's engine and native reference, calls it and hands failures to
 * Library.GetError. Strings travel as UTF-8 byte arrays that stay pinned for the length of the
 * call. Returned objects are wrapped through EngineObjectFactory with the target's engine as
 * owner. GetMessages reads its text back in two passes.
 */
using System;

namespace com.gardetix.impl.configurationmanager
{
  using com.gardetix.configurationmanager;
  using com.gardetix.engine;
  using com.gardetix.impl.engine;
  using System.Runtime.InteropServices;


  public sealed class IConfigurerInvoker
  {
    /// <summary>
    /// Interface number passed with each function index below when GetDelegateForInterfaceFunction
    /// resolves the native entry point.
    /// </summary>
    private const int IFACE = 261;

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* GetObjectD(void* engine, void* target);
    private const int GET_CONFIGURATION_MANAGER = 0;
    /// <summary>
    /// Returns null when the native call yields no object. Otherwise the reference is wrapped by
    /// the factory and cast to ConfigurationManager.
    /// </summary>
    public unsafe ConfigurationManager GetConfigurationManager(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var target_owner = target.Engine;
      var engine = target.Engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetObjectD>((void*)engine, (void*)_target, IFACE, GET_CONFIGURATION_MANAGER);
      var ret = func(engine, _target);
      // GetError is consulted after every call here, not only after a null result, and it is
      // passed false as its second argument.
      Library.GetError((void*)engine, false);
      return ret != null ? (ConfigurationManager)EngineObjectFactory.Create(target_owner, ret) : null;
    }

    private const int GET_CONFIGURABLE = 1;
    /// <summary>
    /// Follows the same path as GetConfigurationManager, but the wrapper comes back as a plain
    /// EngineObject with no cast, so whatever type the factory builds is returned.
    /// </summary>
    public unsafe EngineObject GetConfigurable(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var target_owner = target.Engine;
      var engine = target.Engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetObjectD>((void*)engine, (void*)_target, IFACE, GET_CONFIGURABLE);
      var ret = func(engine, _target);
      Library.GetError((void*)engine, false);
      return ret != null ? EngineObjectFactory.Create(target_owner, ret) : null;
    }

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool ApplyD(void* engine, void* target, void* charset, voString* bundleName, voString* configurationName);
    private const int APPLY = 2;
    /// <summary>
    /// Both names must be non-null and non-empty. Each is encoded as UTF-8 and pinned in nested
    /// fixed blocks, so both pointers stay valid together during the call, then passed as a
    /// voString of bytes and byte count.
    /// </summary>
    public unsafe void Apply(EngineObject target, String bundleName, String configurationName)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (bundleName == null)
      {
        throw new NullReferenceException("invalid bundle name: null is not allowed");
      }
      if (bundleName.Length == 0)
      {
        throw new ArgumentException("invalid bundleName: empty string is not allowed");
      }
      if (configurationName == null)
      {
        throw new NullReferenceException("invalid configuration name: null is not allowed");
      }
      if (configurationName.Length == 0)
      {
        throw new ArgumentException("invalid configurationName: empty string is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<ApplyD>((void*)_engine, (void*)_target, IFACE, APPLY);
      voString bundleNameVoString = new voString();
      voString configurationNameVoString = new voString();
      // byteCount is the encoded length, not the character count: a name like "é" is one character
      // but two UTF-8 bytes.
      Byte[] bundleNameArray = System.Text.Encoding.UTF8.GetBytes(bundleName);
      Byte[] configurationNameArray = System.Text.Encoding.UTF8.GetBytes(configurationName);
      fixed
      (Byte* bundleNamePtr = bundleNameArray)
      {
        bundleNameVoString.bytes = bundleNamePtr;
        bundleNameVoString.byteCount = (UIntPtr)bundleNameArray.Length;
        fixed
        (Byte* configurationNamePtr = configurationNameArray)
        {
          configurationNameVoString.bytes = configurationNamePtr;
          configurationNameVoString.byteCount = (UIntPtr)configurationNameArray.Length;
          // The charset argument is passed as null. A false return sends the engine's error
          // through GetError.
          var ret = func(_engine, _target, null, &bundleNameVoString, &configurationNameVoString);
          if (!ret)
          {
            Library.GetError((void*)_engine);
          }
        }
      }
    }

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool ExecD(void* engine, void* target, void* charset, voString* configurationScript);
    private const int EXEC = 3;
    /// <summary>
    /// Runs a configuration script with the same validation and UTF-8 pinning as Apply, but for a
    /// single string.
    /// </summary>
    public unsafe void Exec(EngineObject target, String configurationScript)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (configurationScript == null)
      {
        throw new NullReferenceException("invalid configuration script: null is not allowed");
      }
      if (configurationScript.Length == 0)
      {
        throw new ArgumentException("invalid configurationScript: empty string is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<ExecD>((void*)_engine, (void*)_target, IFACE, EXEC);
      voString configurationScriptVoString = new voString();
      Byte[] configurationScriptArray = System.Text.Encoding.UTF8.GetBytes(configurationScript);
      fixed
      (Byte* configurationScriptPtr = configurationScriptArray)
      {
        configurationScriptVoString.bytes = configurationScriptPtr;
        configurationScriptVoString.byteCount = (UIntPtr)configurationScriptArray.Length;
        var ret = func(_engine, _target, null, &configurationScriptVoString);
        if (!ret)
        {
          Library.GetError((void*)_engine);
        }
      }
    }

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool GetMessagesD(void* engine, void* target, void* charset, voString* messages);
    private const int GET_MESSAGES = 4;
    /// <summary>
    /// Reads the messages in two calls. The first, with byteCount zero and no buffer, lets the
    /// engine report the size it needs. The second fills a buffer of exactly that size. For
    /// example, a reported count of 40 allocates 40 bytes, which are then decoded as UTF-8.
    /// </summary>
    public unsafe String GetMessages(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var _engine = target.Engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetMessagesD>((void*)_engine, (void*)_target, IFACE, GET_MESSAGES);
      voString messages = new voString();
      messages.byteCount = UIntPtr.Zero;
      var ret = func(_engine, _target, null, &messages);
      if (!ret)
      {
        Library.GetError((void*)_engine);
      }
      // A zero size after the first call means there is no text, so an empty string is returned
      // without a second call.
      if (messages.byteCount == UIntPtr.Zero)
      {
        return "";
      }
      Byte[] messagesArray = new Byte[(int)messages.byteCount];
      fixed
      (Byte* ptr = messagesArray)
      {
        messages.bytes = ptr;
        ret = func(_engine, _target, null, &messages);
        if (!ret)
        {
          Library.GetError((void*)_engine);
        }
        // The full buffer length is decoded, so the result spans every byte the first call asked
        // for.
        return System.Text.Encoding.UTF8.GetString(messagesArray, 0, messagesArray.Length);
      }
    }

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool ClearMessagesD(void* engine, void* target);
    private const int CLEAR_MESSAGES = 5;
    /// <summary>
    /// Calls the native clear-messages function on the target. Only a false return leads to
    /// GetError.
    /// </summary>
    public unsafe void ClearMessages(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var _engine = target.Engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<ClearMessagesD>((void*)_engine, (void*)_target, IFACE, CLEAR_MESSAGES);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError((void*)_engine);
      }
    }
  }
}
