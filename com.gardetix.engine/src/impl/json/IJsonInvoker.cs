/*
 * Wraps a native JSON API for managed callers. Each public method rejects null arguments with
 * NullReferenceException, reads the needed native pointers, and resolves its native function
 * through Library.GetDelegateForInterfaceFunction using IFACE and its own slot constant. It then
 * calls that function and checks a failure sentinel: a null pointer, false, or -1. On failure it
 * calls Library.GetError. Returned pointers are wrapped in Json or JsonObjectIterator bound to the
 * same engine, and text crosses the boundary as UTF-8 bytes in a voString. The class holds only
 * constants, so one instance can serve every call.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.json;

namespace com.gardetix.impl.json
{
  public class IJsonInvoker
  {
    /// <summary>
    /// IFACE plus one slot constant selects each native function; the slots run from 0 to 20, one
    /// per public method, and each must match the native table's order.
    /// </summary>
    private const int IFACE = 3002;
    private const int GET_TYPE = 0;
    private const int CREATE_NULL = 1;
    private const int CREATE_STRING = 2;
    private const int CREATE_NUMBER = 3;
    private const int CREATE_BOOLEAN = 4;
    private const int CREATE_OBJECT = 5;
    private const int CREATE_ARRAY = 6;
    private const int PARSE = 7;
    private const int GET_STRING_VALUE = 8;
    private const int GET_NUMBER_VALUE = 9;
    private const int GET_BOOLEAN_VALUE = 10;
    private const int GET_OBJECT_ENTRIES = 11;
    private const int GET_OBJECT_ENTRY_VALUE = 12;
    private const int PUT_OBJECT_ENTRY = 13;
    private const int REMOVE_OBJECT_ENTRY = 14;
    private const int GET_ARRAY_LENGTH = 15;
    private const int GET_ARRAY_VALUE_AT = 16;
    private const int INSERT_ARRAY_VALUE_AT = 17;
    private const int REMOVE_ARRAY_VALUE_AT = 18;
    private const int CREATE_STRING_FROM_TIMESTAMP = 19;
    private const int GET_STRING_VALUE_AS_TIMESTAMP = 20;

    /// <summary>
    /// Returns target's JSON kind by casting the native int straight to JsonType.
    /// </summary>
    public unsafe JsonType GetType (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetTypeD function = Library.GetDelegateForInterfaceFunction<GetTypeD>(engineRef, targetRef, IFACE, GET_TYPE);
      int type = function(engineRef, targetRef);
      // -1 is the failure sentinel. Any other value is cast unchanged, so the native numbering
      // must line up with JsonType's values.
      if (type == -1) {
        Library.GetError(engineRef);
      }
      return (JsonType)type;
    }

    /// <summary>
    /// Creates a JSON null in engine. A null native pointer marks failure, and the result is
    /// wrapped in a Json that carries the same engine.
    /// </summary>
    public unsafe Json CreateNull (Engine engine)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      // Creation functions are resolved with only the engine pointer, since there is no target
      // object yet.
      CreateNullD function = Library.GetDelegateForInterfaceFunction<CreateNullD>(engineRef, IFACE, CREATE_NULL);
      void* result = function(engineRef);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(engine, result);
    }

    /// <summary>
    /// Encodes value as UTF-8 and passes it as a pointer plus byte length, so no terminator is
    /// sent. For example, "café" becomes 5 bytes with byteCount 5, because é takes two bytes.
    /// </summary>
    public unsafe Json CreateString (Engine engine, string value)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      if (value == null) {
        throw new NullReferenceException("invalid string: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      CreateStringD function = Library.GetDelegateForInterfaceFunction<CreateStringD>(engineRef, IFACE, CREATE_STRING);
      voString str = default(voString);
      byte[] bytes = Encoding.UTF8.GetBytes(value);
      // fixed pins the byte array so data stays valid while the native function runs. The pin ends
      // with the block, so the pointer is good only for this call.
      fixed (byte* data = bytes) {
        str.bytes = data;
        str.byteCount = (UIntPtr)(uint)bytes.Length;
        // The charset argument is passed as null while the bytes supplied are UTF-8, and a null
        // result goes to Library.GetError.
        void* result = function(engineRef, null, &str);
        if (result == null) {
          Library.GetError(engineRef);
        }
        return new Json(engine, result);
      }
    }

    /// <summary>
    /// Creates a JSON number from a double passed by value; failure shows as a null pointer.
    /// </summary>
    public unsafe Json CreateNumber (Engine engine, double value)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      CreateNumberD function = Library.GetDelegateForInterfaceFunction<CreateNumberD>(engineRef, IFACE, CREATE_NUMBER);
      void* result = function(engineRef, value);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(engine, result);
    }

    /// <summary>
    /// Creates a JSON boolean from value; failure shows as a null pointer.
    /// </summary>
    public unsafe Json CreateBoolean (Engine engine, bool value)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      CreateBooleanD function = Library.GetDelegateForInterfaceFunction<CreateBooleanD>(engineRef, IFACE, CREATE_BOOLEAN);
      void* result = function(engineRef, value);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(engine, result);
    }

    /// <summary>
    /// Creates a JSON object in engine; PutObjectEntry and RemoveObjectEntry act on such objects.
    /// </summary>
    public unsafe Json CreateObject (Engine engine)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      CreateObjectD function = Library.GetDelegateForInterfaceFunction<CreateObjectD>(engineRef, IFACE, CREATE_OBJECT);
      void* result = function(engineRef);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(engine, result);
    }

    /// <summary>
    /// Creates a JSON array in engine; InsertArrayValueAt and RemoveArrayValueAt act on such
    /// arrays.
    /// </summary>
    public unsafe Json CreateArray (Engine engine)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      CreateArrayD function = Library.GetDelegateForInterfaceFunction<CreateArrayD>(engineRef, IFACE, CREATE_ARRAY);
      void* result = function(engineRef);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(engine, result);
    }

    /// <summary>
    /// Parses input text sent as UTF-8 in the same voString layout as CreateString; a null result
    /// is reported through Library.GetError.
    /// </summary>
    public unsafe Json Parse (Engine engine, string input)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      if (input == null) {
        throw new NullReferenceException("invalid input: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      ParseD function = Library.GetDelegateForInterfaceFunction<ParseD>(engineRef, IFACE, PARSE);
      voString str = default(voString);
      byte[] bytes = Encoding.UTF8.GetBytes(input);
      fixed (byte* data = bytes) {
        str.bytes = data;
        str.byteCount = (UIntPtr)(uint)bytes.Length;
        void* result = function(engineRef, null, &str);
        if (result == null) {
          Library.GetError(engineRef);
        }
        return new Json(engine, result);
      }
    }

    /// <summary>
    /// Reads the string with two native calls. The first call, made with no buffer, yields the byte
    /// count. The second fills a managed buffer of exactly that size, which is then decoded as
    /// UTF-8.
    /// </summary>
    public unsafe string GetStringValue (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetStringValueD function = Library.GetDelegateForInterfaceFunction<GetStringValueD>(engineRef, targetRef, IFACE, GET_STRING_VALUE);
      // default(voString) leaves bytes null for the first call, and only byteCount is read back
      // from it.
      voString str = default(voString);
      str.byteCount = UIntPtr.Zero;
      bool ok = function(engineRef, targetRef, null, &str);
      if (!ok) {
        Library.GetError(engineRef);
      }
      // A zero count returns the empty string at once, skipping the second call and the
      // zero-length pin.
      if (str.byteCount == UIntPtr.Zero) {
        return "";
      }
      // The buffer is exactly byteCount long. For a stored "héllo" the first call gives 6, and six
      // bytes are allocated, filled and decoded back to five characters.
      byte[] bytes = new byte[(int)(uint)str.byteCount];
      fixed (byte* data = bytes) {
        str.bytes = data;
        // This second call reuses the same voString, now pointing at the pinned buffer, so
        // byteCount still holds the size from the first call.
        ok = function(engineRef, targetRef, null, &str);
        if (!ok) {
          Library.GetError(engineRef);
        }
        return Encoding.UTF8.GetString(bytes, 0, bytes.Length);
      }
    }

    /// <summary>
    /// Returns the number through a pointer to a local. Locals do not move, so &amp;value needs no
    /// fixed block. value starts at 0, and a false result marks failure.
    /// </summary>
    public unsafe double GetNumberValue (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetNumberValueD function = Library.GetDelegateForInterfaceFunction<GetNumberValueD>(engineRef, targetRef, IFACE, GET_NUMBER_VALUE);
      double value = 0d;
      bool ok = function(engineRef, targetRef, &value);
      if (!ok) {
        Library.GetError(engineRef);
      }
      return value;
    }

    /// <summary>
    /// Uses the same out-pointer pattern as GetNumberValue, with false as the starting value.
    /// </summary>
    public unsafe bool GetBooleanValue (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetBooleanValueD function = Library.GetDelegateForInterfaceFunction<GetBooleanValueD>(engineRef, targetRef, IFACE, GET_BOOLEAN_VALUE);
      bool value = false;
      bool ok = function(engineRef, targetRef, &value);
      if (!ok) {
        Library.GetError(engineRef);
      }
      return value;
    }

    /// <summary>
    /// Returns target's object entries as a JsonObjectIterator on the target's engine; a null
    /// native pointer marks failure.
    /// </summary>
    public unsafe JsonObjectIterator GetObjectEntries (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      // This function is resolved from the engine pointer alone, unlike accessors such as GetType
      // that also pass targetRef.
      GetObjectEntriesD function = Library.GetDelegateForInterfaceFunction<GetObjectEntriesD>(engineRef, IFACE, GET_OBJECT_ENTRIES);
      void* result = function(engineRef, targetRef);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new JsonObjectIterator(target.Engine, result);
    }

    /// <summary>
    /// Looks up key in target. Unlike the other methods, a null native result calls
    /// Library.GetError with false and then returns null instead of a Json, so callers must handle
    /// a null return.
    /// </summary>
    public unsafe Json GetObjectEntryValue (EngineObject target, string key)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (key == null) {
        throw new NullReferenceException("invalid key: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetObjectEntryValueD function = Library.GetDelegateForInterfaceFunction<GetObjectEntryValueD>(engineRef, IFACE, GET_OBJECT_ENTRY_VALUE);
      voString str = default(voString);
      byte[] bytes = Encoding.UTF8.GetBytes(key);
      fixed (byte* data = bytes) {
        str.bytes = data;
        str.byteCount = (UIntPtr)(uint)bytes.Length;
        void* result = function(engineRef, targetRef, null, &str);
        if (result == null)
        {
          Library.GetError(engineRef, false);
          return null;
        }
        return new Json(target.Engine, result);
      }
    }

    /// <summary>
    /// Stores value under key in target. The key goes as UTF-8 in a voString and the value by its
    /// native pointer; null target, key or value is rejected first.
    /// </summary>
    public unsafe void PutObjectEntry (EngineObject target, string key, EngineObject value)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (key == null) {
        throw new NullReferenceException("invalid key: null is not allowed");
      }
      if (value == null) {
        throw new NullReferenceException("invalid value: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      void* valueRef = value.NativeReference;
      PutObjectEntryD function = Library.GetDelegateForInterfaceFunction<PutObjectEntryD>(engineRef, IFACE, PUT_OBJECT_ENTRY);
      voString str = default(voString);
      byte[] bytes = Encoding.UTF8.GetBytes(key);
      fixed (byte* data = bytes) {
        str.bytes = data;
        str.byteCount = (UIntPtr)(uint)bytes.Length;
        // The key bytes are pinned only for this call, and a false result is reported through
        // Library.GetError.
        bool ok = function(engineRef, targetRef, null, &str, valueRef);
        if (!ok) {
          Library.GetError(engineRef);
        }
      }
    }

    /// <summary>
    /// Removes key from target, using the same key encoding as PutObjectEntry and false as the
    /// failure signal.
    /// </summary>
    public unsafe void RemoveObjectEntry (EngineObject target, string key)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (key == null) {
        throw new NullReferenceException("invalid key: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      RemoveObjectEntryD function = Library.GetDelegateForInterfaceFunction<RemoveObjectEntryD>(engineRef, IFACE, REMOVE_OBJECT_ENTRY);
      voString str = default(voString);
      byte[] bytes = Encoding.UTF8.GetBytes(key);
      fixed (byte* data = bytes) {
        str.bytes = data;
        str.byteCount = (UIntPtr)(uint)bytes.Length;
        bool ok = function(engineRef, targetRef, null, &str);
        if (!ok) {
          Library.GetError(engineRef);
        }
      }
    }

    /// <summary>
    /// Returns the native length unchanged; -1 marks failure, so valid lengths are 0 or more.
    /// </summary>
    public unsafe int GetArrayLength (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetArrayLengthD function = Library.GetDelegateForInterfaceFunction<GetArrayLengthD>(engineRef, targetRef, IFACE, GET_ARRAY_LENGTH);
      int length = function(engineRef, targetRef);
      if (length == -1) {
        Library.GetError(engineRef);
      }
      return length;
    }

    /// <summary>
    /// index is passed to native code with no managed range check, and a null native result is
    /// reported through Library.GetError.
    /// </summary>
    public unsafe Json GetArrayValueAt (EngineObject target, int index)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetArrayValueAtD function = Library.GetDelegateForInterfaceFunction<GetArrayValueAtD>(engineRef, targetRef, IFACE, GET_ARRAY_VALUE_AT);
      void* result = function(engineRef, targetRef, index);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(target.Engine, result);
    }

    /// <summary>
    /// Inserts value at index in target. value must be a Json, and its native pointer is passed; a
    /// false result marks failure.
    /// </summary>
    public unsafe void InsertArrayValueAt (EngineObject target, int index, Json value)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (value == null) {
        throw new NullReferenceException("invalid value: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      void* valueRef = value.NativeReference;
      InsertArrayValueAtD function = Library.GetDelegateForInterfaceFunction<InsertArrayValueAtD>(engineRef, targetRef, IFACE, INSERT_ARRAY_VALUE_AT);
      bool ok = function(engineRef, targetRef, index, valueRef);
      if (!ok) {
        Library.GetError(engineRef);
      }
    }

    /// <summary>
    /// Removes the element at index in target, again with no managed range check; false marks
    /// failure.
    /// </summary>
    public unsafe void RemoveArrayValueAt (EngineObject target, int index)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      RemoveArrayValueAtD function = Library.GetDelegateForInterfaceFunction<RemoveArrayValueAtD>(engineRef, targetRef, IFACE, REMOVE_ARRAY_VALUE_AT);
      bool ok = function(engineRef, targetRef, index);
      if (!ok) {
        Library.GetError(engineRef);
      }
    }

    /// <summary>
    /// Creates a JSON string from a long timestamp passed through unchanged; it pairs with
    /// GetStringValueAsTimestamp, which returns a long from a string value.
    /// </summary>
    public unsafe Json CreateStringFromTimestamp (Engine engine, long timestamp)
    {
      if (engine == null) {
        throw new NullReferenceException("invalid engine: null is not allowed");
      }
      void* engineRef = engine.NativeReference;
      CreateStringFromTimestampD function = Library.GetDelegateForInterfaceFunction<CreateStringFromTimestampD>(engineRef, IFACE, CREATE_STRING_FROM_TIMESTAMP);
      void* result = function(engineRef, timestamp);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(engine, result);
    }

    /// <summary>
    /// Returns the timestamp through a pointer to a local that starts at 0; a false result marks
    /// failure.
    /// </summary>
    public unsafe long GetStringValueAsTimestamp (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetStringValueAsTimestampD function = Library.GetDelegateForInterfaceFunction<GetStringValueAsTimestampD>(engineRef, targetRef, IFACE, GET_STRING_VALUE_AS_TIMESTAMP);
      long timestamp = 0L;
      bool ok = function(engineRef, targetRef, &timestamp);
      if (!ok) {
        Library.GetError(engineRef);
      }
      return timestamp;
    }

    /// <summary>
    /// The delegates below mirror the native signatures, and all use the Cdecl convention. Every
    /// bool-returning one marshals its result as a single byte (U1).
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateArrayD (void* engine);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateBooleanD (void* engine, bool value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateNullD (void* engine);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateNumberD (void* engine, double value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateObjectD (void* engine);

    /// <summary>
    /// charset and the voString pointer carry encoded text; every method in this class passes
    /// charset as null.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateStringD (void* engine, void* charset, voString* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* CreateStringFromTimestampD (void* engine, long timestamp);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate int GetArrayLengthD (void* engine, void* target);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* GetArrayValueAtD (void* engine, void* target, int index);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool GetBooleanValueD (void* engine, void* target, bool* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool GetNumberValueD (void* engine, void* target, double* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* GetObjectEntriesD (void* engine, void* target);

    /// <summary>
    /// Returns a pointer rather than a bool; GetObjectEntryValue maps a null pointer to a null
    /// return.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* GetObjectEntryValueD (void* engine, void* target, void* charset, voString* key);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool GetStringValueAsTimestampD (void* engine, void* target, long* timestamp);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool GetStringValueD (void* engine, void* target, void* charset, voString* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate int GetTypeD (void* engine, void* target);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool InsertArrayValueAtD (void* engine, void* array, int index, void* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* ParseD (void* engine, void* charset, voString* input);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool PutObjectEntryD (void* engine, void* obj, void* charset, voString* key, void* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool RemoveArrayValueAtD (void* engine, void* array, int index);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool RemoveObjectEntryD (void* engine, void* obj, void* charset, voString* key);
  }
}
