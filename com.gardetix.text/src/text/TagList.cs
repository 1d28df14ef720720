/*
 * Managed wrapper for a native tag list that exposes an iterator over its tags through a shared
 * static invoker.
 */
using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.impl.text;

namespace com.gardetix.text
{
  /// <summary>
  /// Represent a list of tags.
  /// </summary>
  public sealed class TagList : EngineObject
  {

    private static readonly ITagListInvoker iTagListInvoker = new ITagListInvoker();

    /// <summary>
    /// Each read asks the native list for an iterator through ITagListInvoker.
    /// </summary>
    public TagIterator Iterator
    {
      get
      {
        return iTagListInvoker.GetIterator( this );
      }
    }

    /// <seealso cref="Resource.Acquire()"/>
    public new TagList Acquire()
    {
      return ( TagList )base.Acquire();
    }

    internal unsafe TagList( Engine engine, void* reference )
      : base( engine, reference )
    {
    }

  }
}
