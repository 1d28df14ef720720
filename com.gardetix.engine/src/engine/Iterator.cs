/*
 * Abstract base for native iterators. A caller loops while AtEnd is false, reads the current item
 * through subclass getters, then calls Next. Both calls go to a shared invoker.
 */
using com.gardetix.impl.engine;

namespace com.gardetix.engine {

public abstract class Iterator : EngineObject {

  //{ IIterator invoker
  private static readonly IIteratorInvoker iIteratorInvoker = new IIteratorInvoker();
  //}

  public bool AtEnd {
    get {
      return iIteratorInvoker.IsAtEnd( this );
    }
  }

  public void Next() {
    iIteratorInvoker.Next( this );
  }

  public new Iterator Acquire() {
    return (Iterator)base.Acquire();
  }

  protected internal unsafe Iterator( Engine engine, void *reference ) : base( engine, reference ) {
  }
  
}

}
