/*
 * Abstract base for native-backed vocabularies, holding the settings that LexicalUnit and Lexicon
 * share: a frequency scale, two path fractions, and casing and accentuation schemes. Each property
 * reads or writes the native object through Library with a property id and a 4-byte buffer, and no
 * managed copy of the value is kept. Setters validate in managed code before any native call. Each
 * Reset method sends a null buffer of the same size in place of a value.
 */
namespace com.gardetix.text
{
   
   public abstract class Vocabulary : LinguisticKnowledge
   {
      public unsafe float FrequencyScale
      {
         get
         {
            float frequencyScale;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_FREQUENCYSCALE), (void*)&frequencyScale, (uint)(4));
            return frequencyScale;
         }
         set
         {
            // NaN must be caught here because every comparison with NaN is false, so value <= 0f
            // alone would let NaN through.
            if (float.IsNaN(value))
            {
               throw new System.ArgumentException("invalid frequency: NaN is not allowed");
            }
            // Positive infinity would pass the check below, so it is rejected separately.
            if (float.IsInfinity(value))
            {
               throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
            }
            // Zero and negative values fail: 0f throws, while 0.001f and 5f are accepted.
            if (value <= 0f)
            {
               throw new System.ArgumentException("invalid value: must be a strictly positive float value");
            }
            // Passes the address of the setter's own value parameter, 4 bytes to match the float
            // size.
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_FREQUENCYSCALE), (void*)&value, (uint)(4));
         }
      }
      
      /// <summary>
      /// Same property id and size as the setter, but sends a null buffer instead of a value.
      /// </summary>
      public unsafe void ResetFrequencyScale()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_FREQUENCYSCALE), null, (uint)(4));
      }
      
      
      /// <summary>
      /// A fraction in the closed range 0 to 1, with the NaN and infinity checks done first, as in
      /// FrequencyScale.
      /// </summary>
      public unsafe float ReservedRecognitionPaths
      {
         get
         {
            float reservedRecognitionPaths;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_RESERVED_RECOGNITION_PATHS), (void*)&reservedRecognitionPaths, (uint)(4));
            return reservedRecognitionPaths;
         }
         set
         {
            if (float.IsNaN(value))
            {
               throw new System.ArgumentException("invalid frequency: NaN is not allowed");
            }
            if (float.IsInfinity(value))
            {
               throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
            }
            // Both ends are allowed: 0f and 1f pass, while -0.1f and 1.5f throw. Infinities would
            // fail here too, but the earlier check catches them first with its own message.
            if (value < 0f || value > 1f)
            {
               throw new System.ArgumentException("invalid value: must lie in the 0.0f ... 1.0f range");
            }
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_RESERVED_RECOGNITION_PATHS), (void*)&value, (uint)(4));
         }
      }
      
      public unsafe void ResetReservedRecognitionPaths()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_RESERVED_RECOGNITION_PATHS), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Same 0-to-1 validation as ReservedRecognitionPaths, using its own property id.
      /// </summary>
      public unsafe float RecognitionPathLimit
      {
         get
         {
            float recognitionPathLimit;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_RECOGNITION_PATH_LIMIT), (void*)&recognitionPathLimit, (uint)(4));
            return recognitionPathLimit;
         }
         set
         {
            if (float.IsNaN(value))
            {
               throw new System.ArgumentException("invalid frequency: NaN is not allowed");
            }
            if (float.IsInfinity(value))
            {
               throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
            }
            if (value < 0f || value > 1f)
            {
               throw new System.ArgumentException("invalid value: must lie in the 0.0f ... 1.0f range");
            }
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_RECOGNITION_PATH_LIMIT), (void*)&value, (uint)(4));
         }
      }
      
      public unsafe void ResetRecognitionPathLimit()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_RECOGNITION_PATH_LIMIT), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Enum values travel as 4-byte unsigned numbers; the getter casts whatever number comes back
      /// without checking it against the enum's defined members.
      /// </summary>
      public unsafe CasingScheme CasingScheme
      {
         get
         {
            uint casingScheme;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_CASING_SCHEME), (void*)&casingScheme, (uint)(4));
            return (CasingScheme)casingScheme;
         }
         set
         {
            // The setter does not validate the value, so any number cast to CasingScheme reaches
            // the native side.
            uint casingScheme = (uint)value;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_CASING_SCHEME), (void*)&casingScheme, (uint)(4));
         }
      }
      
      public unsafe void ResetCasingScheme()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_CASING_SCHEME), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Handled exactly like CasingScheme, using the accentuation property id.
      /// </summary>
      public unsafe AccentuationScheme AccentuationScheme
      {
         get
         {
            uint accentuationScheme;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ACCENTUATION_SCHEME), (void*)&accentuationScheme, (uint)(4));
            return (AccentuationScheme)accentuationScheme;
         }
         set
         {
            uint accentuationScheme = (uint)value;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ACCENTUATION_SCHEME), (void*)&accentuationScheme, (uint)(4));
         }
      }
      
      public unsafe void ResetAccentuationScheme()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ACCENTUATION_SCHEME), null, (uint)(4));
      }
      
      /// <summary>
      /// Narrows the base Acquire result to Vocabulary; LexicalUnit and Lexicon hide it again with
      /// their own types.
      /// </summary>
      public new Vocabulary Acquire()
      {
         return (Vocabulary)base.Acquire();
      }
      
      /// <summary>
      /// Internal, so only this assembly creates vocabulary wrappers, as LexicalUnit and Lexicon do
      /// from their Create methods.
      /// </summary>
      internal unsafe Vocabulary(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
      {
      }
   }
}
