/*
 * Iterator over the entries of a JSON object, as returned by Json.GetObjectEntries. GetKey and
 * GetValue read the current entry through a shared invoker. AtEnd and Next, inherited from
 * Iterator, move along the entries.
 */
using com.gardetix.impl.json;

namespace com.gardetix.json {

public sealed class JsonObjectIterator : com.gardetix.engine.Iterator {

  //{ IJsonObjectIterator invoker
  private static readonly IJsonObjectIteratorInvoker iJsonObjectIteratorInvoker = new IJsonObjectIteratorInvoker();
  //}

  public string GetKey() {
    return iJsonObjectIteratorInvoker.GetKey( this );
  }
  
  public Json GetValue() {
    return iJsonObjectIteratorInvoker.GetValue( this );
  }

  public new JsonObjectIterator Acquire() {
    return (JsonObjectIterator)base.Acquire();
  }

  internal unsafe JsonObjectIterator( com.gardetix.engine.Engine engine, void *reference ) : base( engine, reference ) {
  }
  
}

}
