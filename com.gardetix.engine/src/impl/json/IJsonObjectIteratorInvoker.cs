/*
 * Reads the current entry of a native JSON object iterator. GetKey and GetValue each null-check
 * the target and resolve their native function from IFACE and their slot constant. Each calls that
 * function and sends failures to Library.GetError. GetKey returns the key as a UTF-8-decoded
 * string; GetValue wraps the entry's value in a Json on the target's engine.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.json;

namespace com.gardetix.impl.json
{
  public class IJsonObjectIteratorInvoker
  {
    private const int IFACE = 3003;
    private const int GET_KEY = 2;
    private const int GET_VALUE = 3;

    /// <summary>
    /// Uses the same two-call read as IJsonInvoker.GetStringValue. The first call gets the byte
    /// count, the second fills a buffer of that size, and the bytes are decoded as UTF-8; an empty
    /// key returns "".
    /// </summary>
    public unsafe string GetKey (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetKeyD function = Library.GetDelegateForInterfaceFunction<GetKeyD>(engineRef, targetRef, IFACE, GET_KEY);
      voString str = default(voString);
      str.byteCount = UIntPtr.Zero;
      bool ok = function(engineRef, targetRef, null, &str);
      if (!ok) {
        Library.GetError(engineRef);
      }
      if (str.byteCount == UIntPtr.Zero) {
        return "";
      }
      // The buffer size comes from the first call; for a key "naïve" it is 6 bytes, decoded back
      // to five characters.
      byte[] bytes = new byte[(int)(uint)str.byteCount];
      fixed (byte* data = bytes) {
        str.bytes = data;
        ok = function(engineRef, targetRef, null, &str);
        if (!ok) {
          Library.GetError(engineRef);
        }
        return Encoding.UTF8.GetString(bytes, 0, bytes.Length);
      }
    }

    /// <summary>
    /// Resolves the function from the engine pointer alone and wraps the result in a Json on the
    /// target's engine; a null pointer marks failure.
    /// </summary>
    public unsafe Json GetValue (EngineObject target)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      GetValueD function = Library.GetDelegateForInterfaceFunction<GetValueD>(engineRef, IFACE, GET_VALUE);
      void* result = function(engineRef, targetRef);
      if (result == null) {
        Library.GetError(engineRef);
      }
      return new Json(target.Engine, result);
    }

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool GetKeyD (void* engine, void* target, void* charset, voString* value);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* GetValueD (void* engine, void* target);
  }
}
