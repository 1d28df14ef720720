/*
 * Wraps a native JSON value whose kind Type reports. Static factories build null, string, number,
 * boolean, object and array values, or parse text. Instance methods read scalars, walk and edit
 * object entries by key, and read and edit array items by index. Every call goes to one shared
 * static invoker, which also produces the Json and iterator wrappers returned.
 */
using com.gardetix.impl.json;

namespace com.gardetix.json {

public sealed class Json : com.gardetix.engine.EngineObject {

  //{ IJson invoker
  private static readonly IJsonInvoker iJsonInvoker = new IJsonInvoker();
  //}

  public JsonType Type {
    get {
      return iJsonInvoker.GetType( this );
    }
  }

  public static Json CreateNull( com.gardetix.engine.Engine engine ) {
    return iJsonInvoker.CreateNull( engine );
  }

  public static Json CreateString( com.gardetix.engine.Engine engine, string value ) {
    return iJsonInvoker.CreateString( engine, value );
  }

  public static Json CreateNumber( com.gardetix.engine.Engine engine, double value ) {
    return iJsonInvoker.CreateNumber( engine, value );
  }

  public static Json CreateBoolean( com.gardetix.engine.Engine engine, bool value ) {
    return iJsonInvoker.CreateBoolean( engine, value );
  }

  public static Json CreateObject( com.gardetix.engine.Engine engine ) {
    return iJsonInvoker.CreateObject( engine );
  }

  public static Json CreateArray( com.gardetix.engine.Engine engine ) {
    return iJsonInvoker.CreateArray( engine );
  }

  /// <summary>
  /// The text is handed to the invoker as is, and parsing happens on the native side.
  /// </summary>
  public static Json Parse( com.gardetix.engine.Engine engine, string input ) {
    return iJsonInvoker.Parse( engine, input );
  }

  /// <summary>
  /// Builds a JSON string from a long timestamp; GetStringValueAsTimestamp reads such a string back
  /// as a long.
  /// </summary>
  public static Json CreateStringFromTimestamp( com.gardetix.engine.Engine engine, long timestamp ) {
    return iJsonInvoker.CreateStringFromTimestamp( engine, timestamp );
  }

  public string GetStringValue() {
    return iJsonInvoker.GetStringValue( this );
  }
  
  public double GetNumberValue() {
    return iJsonInvoker.GetNumberValue( this );
  }
  
  public bool GetBooleanValue() {
    return iJsonInvoker.GetBooleanValue( this );
  }

  /// <summary>
  /// Loop on the returned iterator while AtEnd is false, reading GetKey and GetValue for each entry
  /// and calling Next.
  /// </summary>
  public JsonObjectIterator GetObjectEntries() {
    return iJsonInvoker.GetObjectEntries( this );
  }

  public Json GetObjectEntryValue( string key ) {
    return iJsonInvoker.GetObjectEntryValue( this, key );
  }

  /// <summary>
  /// Puts a key and value into this object value; RemoveObjectEntry takes the same key to drop it.
  /// </summary>
  public void PutObjectEntry( string key, Json value ) {
    iJsonInvoker.PutObjectEntry( this, key, value );
  }
  
  public void RemoveObjectEntry( string key ) {
    iJsonInvoker.RemoveObjectEntry( this, key );
  }

  /// <summary>
  /// The array methods take an int index that is passed unchanged to the invoker, with no range
  /// check in this wrapper.
  /// </summary>
  public int GetArrayLength() {
    return iJsonInvoker.GetArrayLength( this );
  }

  public Json GetArrayValueAt( int index ) {
    return iJsonInvoker.GetArrayValueAt( this, index );
  }

  public void InsertArrayValueAt( int index, Json value ) {
    iJsonInvoker.InsertArrayValueAt( this, index, value );
  }

  public void RemoveArrayValueAt( int index ) {
    iJsonInvoker.RemoveArrayValueAt( this, index );
  }

  public long GetStringValueAsTimestamp() {
    return iJsonInvoker.GetStringValueAsTimestamp( this );
  }

  /// <summary>
  /// Hides EngineObject.Acquire, narrowing the result to Json by a cast.
  /// </summary>
  public new Json Acquire() {
    return (Json)base.Acquire();
  }

  internal unsafe Json( com.gardetix.engine.Engine engine, void *reference ) : base( engine, reference ) {
  }
  
}

}
