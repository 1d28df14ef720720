/*
 * Reads the properties of the current candidate from a native candidate iterator. These are its
 * label and source knowledge name as text, several float scores, flags, a transliteration index,
 * and child objects for segments, source knowledge and transliteration candidates. Every method
 * looks up its native function by the IFACE interface number and a slot constant, calls it with
 * the engine and object references, and hands failures to Library.GetError. Text is read in two
 * passes, a size query and then a fill of a pinned buffer, while object results are wrapped by
 * EngineObjectFactory.Create and cast to the expected managed type. The class holds no state
 * beyond its constants.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.text;

namespace com.gardetix.impl.text
{

  public sealed class ICandidateIteratorInvoker : IIteratorInvoker
  {

    /// <summary>
    /// Interface number shared by every lookup in this class; the constants below are function
    /// slots within it, passed as the last argument of Library.GetDelegateForInterfaceFunction.
    /// </summary>
    private const int IFACE = 355;

    private const int GET_LABEL                                = 2;
    private const int GET_NORMALIZED_RECOGNITION_SCORE         = 3;
    private const int GET_SEGMENTS                             = 4;
    private const int GET_RESEMBLANCE_SCORE                    = 5;
    private const int GET_FLAGS                                = 6;
    private const int GET_SPELLING_DISTORTION_RATIO            = 7;
    private const int GET_SOURCE_LINGUISTIC_KNOWLEDGE          = 8;
    private const int GET_SOURCE_LINGUISTIC_KNOWLEDGE_NAME     = 9;
    private const int GET_SELECTED_TRANSLITERATION_CANDIDATE_INDEX = 10;
    private const int GET_TRANSLITERATION_CANDIDATES           = 11;

    public ICandidateIteratorInvoker()
    {
    }

    public unsafe string GetLabel( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetLabelD invoke = Library.GetDelegateForInterfaceFunction<GetLabelD>( engine, @object, IFACE, GET_LABEL );
      voString __out_label;
            __out_label = default(voString);
      __out_label.byteCount  =  ( nuint )0;
      // Size query: no buffer is attached, so the native call only reports the label's byte length
      // in byteCount; the charset argument is null.
      bool __ret = invoke( engine, @object, null, &__out_label );
      if ( !__ret )
      {
        Library.GetError( engine );
      }
      // An empty label is returned as "" without a second native call, so a zero-length array,
      // which fixed would turn into a null pointer, is never pinned.
      if ( __out_label.byteCount == ( nuint )0 )
      {
        return "";
      }
      byte[] __buf_label = new byte[( uint )__out_label.byteCount];
      // The buffer is pinned so the native function can write into it; for a reported byteCount of
      // 4 the array holds 4 bytes, and decoding them as UTF-8 gives the returned string.
      fixed ( byte* __pbuf_label = __buf_label )
      {
        __out_label.bytes = __pbuf_label;
        __ret = invoke( engine, @object, null, &__out_label );
        if ( !__ret )
        {
          Library.GetError( engine );
        }
        return System.Text.Encoding.UTF8.GetString( __buf_label, 0, __buf_label.Length );
      }
    }

    public unsafe byte[] GetLabel( EngineObject target, Charset charset )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      if ( charset == null )
      {
        throw new System.NullReferenceException( "invalid charset: null is not allowed" );
      }
      // Library.CheckEngine checks the target and charset together before their native references
      // are taken.
      Library.CheckEngine( target, charset );
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      void* native_charset = charset.NativeReference;
      GetLabelD invoke = Library.GetDelegateForInterfaceFunction<GetLabelD>( engine, @object, IFACE, GET_LABEL );
      voString __out_label;
            __out_label = default(voString);
      __out_label.byteCount  =  ( nuint )0;
      bool __ret = invoke( engine, @object, native_charset, &__out_label );
      if ( !__ret )
      {
        Library.GetError( engine );
      }
      // Empty labels come back as a zero-length array rather than null.
      if ( __out_label.byteCount == ( nuint )0 )
      {
        return new byte[0];
      }
      byte[] __buf_label = new byte[( uint )__out_label.byteCount];
      fixed ( byte* __pbuf_label = __buf_label )
      {
        __out_label.bytes = __pbuf_label;
        // The second pass uses the same charset as the first, so the bytes written match the size
        // it reported.
        __ret = invoke( engine, @object, native_charset, &__out_label );
        if ( !__ret )
        {
          Library.GetError( engine );
        }
        return __buf_label;
      }
    }

    public unsafe float GetNormalizedRecognitionScore( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetNormalizedRecognitionScoreD invoke = Library.GetDelegateForInterfaceFunction<GetNormalizedRecognitionScoreD>( engine, @object, IFACE, GET_NORMALIZED_RECOGNITION_SCORE );
      float __ret = invoke( engine, @object );
      // A negative result is treated as failure and passed to Library.GetError; otherwise the
      // score is returned as is.
      if ( __ret < 0 )
      {
        Library.GetError( engine );
      }
      return __ret;
    }

    public unsafe SegmentIterator GetSegments( EngineObject target )
    {
      Engine engine = target.Engine;
      void* engine_n    = engine.NativeReference;
      void* target_n    = target.NativeReference;
      GetSegmentsD invoke = Library.GetDelegateForInterfaceFunction<GetSegmentsD>( engine_n, target_n, IFACE, GET_SEGMENTS );
      // The native function returns a pointer to the segment iterator, and a null pointer means
      // failure.
      void* __ret = invoke( engine_n, target_n );
      if ( ( nint )__ret == 0 )
      {
        Library.GetError( engine_n );
      }
      // EngineObjectFactory.Create wraps the native pointer together with the managed engine; the
      // cast expects the created object to be a SegmentIterator.
      return ( SegmentIterator )EngineObjectFactory.Create( engine, __ret );
    }

    public unsafe float GetResemblanceScore( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetResemblanceScoreD invoke = Library.GetDelegateForInterfaceFunction<GetResemblanceScoreD>( engine, @object, IFACE, GET_RESEMBLANCE_SCORE );
      float __ret = invoke( engine, @object );
      // Same negative-means-failure rule as the recognition score.
      if ( __ret < 0 )
      {
        Library.GetError( engine );
      }
      return __ret;
    }

    public unsafe CandidateFlags GetFlags( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetFlagsD invoke = Library.GetDelegateForInterfaceFunction<GetFlagsD>( engine, @object, IFACE, GET_FLAGS );
      int __ret = invoke( engine, @object );
      // Negative values are failures; other values are cast straight to CandidateFlags, so the
      // native integer maps onto the enum without translation.
      if ( __ret < 0 )
      {
        Library.GetError( engine );
      }
      return ( CandidateFlags )__ret;
    }
    
    public unsafe float GetSpellingDistortionRatio( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetSpellingDistortionRatioD invoke = Library.GetDelegateForInterfaceFunction<GetSpellingDistortionRatioD>( engine, @object, IFACE, GET_SPELLING_DISTORTION_RATIO );
      float __ret = invoke( engine, @object );
      // Same negative-means-failure rule as the other float readers.
      if ( __ret < 0 )
      {
        Library.GetError( engine );
      }
      return __ret;
    }
    
    public unsafe LinguisticKnowledge GetSourceLinguisticKnowledge( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      Engine engine = target.Engine;
      void* engine_n    = engine.NativeReference;
      void* target_n    = target.NativeReference;
      GetSourceLinguisticKnowledgeD invoke = Library.GetDelegateForInterfaceFunction<GetSourceLinguisticKnowledgeD>( engine_n, target_n, IFACE, GET_SOURCE_LINGUISTIC_KNOWLEDGE );
      // A null pointer means failure; a non-null result is wrapped as a LinguisticKnowledge by
      // EngineObjectFactory.Create.
      void* __ret = invoke( engine_n, target_n );
      if ( ( nint )__ret == 0 )
      {
        Library.GetError( engine_n );
      }
      return ( LinguisticKnowledge )EngineObjectFactory.Create( engine, __ret );
    }

    public unsafe string GetSourceLinguisticKnowledgeName( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetSourceLinguisticKnowledgeNameD invoke = Library.GetDelegateForInterfaceFunction<GetSourceLinguisticKnowledgeNameD>( engine, @object, IFACE, GET_SOURCE_LINGUISTIC_KNOWLEDGE_NAME );
      voString __out_label;
      __out_label = default(voString);
      __out_label.byteCount  =  ( nuint )0;
      // Same two-pass text read as GetLabel through its own function slot: the size query comes
      // first, and an empty result is returned as "" before any buffer is made.
      bool __ret = invoke( engine, @object, null, &__out_label );
      if ( !__ret )
      {
        Library.GetError( engine );
      }
      if ( __out_label.byteCount == ( nuint )0 )
      {
        return "";
      }
      byte[] __buf_label = new byte[( uint )__out_label.byteCount];
      fixed ( byte* __pbuf_label = __buf_label )
      {
        __out_label.bytes = __pbuf_label;
        __ret = invoke( engine, @object, null, &__out_label );
        if ( !__ret )
        {
          Library.GetError( engine );
        }
        return System.Text.Encoding.UTF8.GetString( __buf_label, 0, __buf_label.Length );
      }
    }

    public unsafe uint GetSelectedTransliterationCandidateIndex( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetSelectedTransliterationCandidateIndexD invoke = Library.GetDelegateForInterfaceFunction<GetSelectedTransliterationCandidateIndexD>( engine, @object, IFACE, GET_SELECTED_TRANSLITERATION_CANDIDATE_INDEX );
      int __ret = invoke( engine, @object );
      // Only -1 marks failure here; the index is returned as uint after the check.
      if ( __ret == -1 )
      {
        Library.GetError( engine );
      }
      return ( uint )__ret;
    }

    public unsafe CandidateIterator GetTransliterationCandidates( EngineObject target )
    {
      Engine engine = target.Engine;
      void* engine_n    = engine.NativeReference;
      void* target_n    = target.NativeReference;
      GetTransliterationCandidatesD invoke = Library.GetDelegateForInterfaceFunction<GetTransliterationCandidatesD>( engine_n, target_n, IFACE, GET_TRANSLITERATION_CANDIDATES );
      // The native call returns an iterator pointer for the transliteration candidates, which is
      // wrapped and cast to CandidateIterator; a null pointer means failure.
      void* __ret = invoke( engine_n, target_n );
      if ( ( nint )__ret == 0 )
      {
        Library.GetError( engine_n );
      }
      return ( CandidateIterator )EngineObjectFactory.Create( engine, __ret );
    }

    /// <summary>
    /// The text getters share this shape: a charset pointer, which may be null, and a voString that
    /// the native side writes the byte count into and fills through its bytes pointer; MarshalAs U1
    /// reads the return value as a one-byte boolean.
    /// </summary>
    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    [return: MarshalAs( UnmanagedType.U1 )]
    private unsafe delegate bool GetSourceLinguisticKnowledgeNameD(
      void*               engine,
      void*               target,
      void*               charset,
      voString*           label
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate void* GetSourceLinguisticKnowledgeD(
      void*               engine,
      void*               target
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate int GetSelectedTransliterationCandidateIndexD(
      void*               engine,
      void*               target
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate void* GetTransliterationCandidatesD(
      void*               engine,
      void*               target
    );

    /// <summary>
    /// Returns an int; GetFlags treats negative values as failure.
    /// </summary>
    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate int GetFlagsD(
      void*               engine,
      void*               target
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    [return: MarshalAs( UnmanagedType.U1 )]
    private unsafe delegate bool GetLabelD(
      void*               engine,
      void*               target,
      void*               charset,
      voString*           label
    );

    /// <summary>
    /// Float scores are returned directly, and the callers above treat negatives as failure.
    /// </summary>
    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate float GetNormalizedRecognitionScoreD(
      void*               engine,
      void*               target
    );

    /// <summary>
    /// Object-returning slots give a raw pointer that the caller wraps; null signals failure.
    /// </summary>
    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate void* GetSegmentsD(
      void*               engine,
      void*               target
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate float GetResemblanceScoreD(
      void*               engine,
      void*               target
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate float GetSpellingDistortionRatioD(
      void*               engine,
      void*               target
    );

  }
}
