/*
 * Abstract base for native handwriting recognizers. It exposes recognition settings, runs
 * recognition, and hands back results. Each setting is a native property, read and written through
 * Library with the engine's and this object's native references, a property id and a fixed buffer
 * size: 4 bytes for counts and enums, 1 byte for flags and distortions. No value is cached in
 * managed code. Each setting has a Reset method that sends a null buffer of the same size. Run and
 * GetResult forward to static invokers shared by every recognizer.
 */
namespace com.gardetix.text
{
   using com.gardetix.engine;
   using com.gardetix.impl.engine;
   using com.gardetix.impl.text;
   
   
   public abstract class Recognizer : HandwritingContext, com.gardetix.engine.IRunnable, com.gardetix.text.IRecognitionResultProvider
   {
      
      /// <summary>
      /// Shared by all recognizers; Run passes this and an optional progress object.
      /// </summary>
      private static readonly com.gardetix.impl.engine.IRunnableInvoker iRunnableInvoker = new com.gardetix.impl.engine.IRunnableInvoker();
      
      #region IRecognitionResultProvider
      
      private static readonly com.gardetix.impl.text.IRecognitionResultProviderInvoker iRecognitionResultProviderInvoker = new com.gardetix.impl.text.IRecognitionResultProviderInvoker();
      
      /// <summary>
      /// The parameterless form calls the invoker's GetResult. The bool form calls GetResultEx, so
      /// the two overloads reach separate invoker methods rather than one delegating to the other.
      /// </summary>
      public com.gardetix.text.RecognitionResult GetResult()
      {
         return iRecognitionResultProviderInvoker.GetResult(this);
      }
      
      public com.gardetix.text.RecognitionResult GetResult(bool enablePartialMatches)
      {
         return iRecognitionResultProviderInvoker.GetResultEx(this, enablePartialMatches);
      }
      
      #endregion
      
      
      /// <summary>
      /// Read as a 4-byte unsigned value from the native object on every access.
      /// </summary>
      public unsafe uint CharacterCandidateListSize
      {
         get
         {
            uint characterCandidateListSize;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_CHARACTER_CANDIDATE_LIST_SIZE), (void*)&characterCandidateListSize, (uint)(4));
            return characterCandidateListSize;
         }
         set
         {
            // The limit is checked before any native call: 21 throws ArgumentException, while 0
            // and 20 pass through unchanged.
            if (value > 20u)
            {
               throw new System.ArgumentException("invalid value: must be <= 20");
            }
            // Passes the address of the setter's own value parameter, which lives for the whole
            // call.
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_CHARACTER_CANDIDATE_LIST_SIZE), (void*)&value, (uint)(4));
         }
      }
      
      /// <summary>
      /// Same property id and size as the setter, but sends a null buffer instead of a value.
      /// </summary>
      public unsafe void ResetCharacterCandidateListSize()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_CHARACTER_CANDIDATE_LIST_SIZE), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Same 4-byte read and 20-item upper limit as CharacterCandidateListSize, using the word
      /// list property id.
      /// </summary>
      public unsafe uint WordCandidateListSize
      {
         get
         {
            uint wordCandidateListSize;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_WORD_CANDIDATE_LIST_SIZE), (void*)&wordCandidateListSize, (uint)(4));
            return wordCandidateListSize;
         }
         set
         {
            if (value > 20u)
            {
               throw new System.ArgumentException("invalid value: must be <= 20");
            }
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_WORD_CANDIDATE_LIST_SIZE), (void*)&value, (uint)(4));
         }
      }
      
      public unsafe void ResetWordCandidateListSize()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_WORD_CANDIDATE_LIST_SIZE), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Same 4-byte read and 20-item upper limit, using the text list property id.
      /// </summary>
      public unsafe uint TextCandidateListSize
      {
         get
         {
            uint textCandidateListSize;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_TEXT_CANDIDATE_LIST_SIZE), (void*)&textCandidateListSize, (uint)(4));
            return textCandidateListSize;
         }
         set
         {
            if (value > 20u)
            {
               throw new System.ArgumentException("invalid value: must be <= 20");
            }
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_TEXT_CANDIDATE_LIST_SIZE), (void*)&value, (uint)(4));
         }
      }
      
      public unsafe void ResetTextCandidateListSize()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_TEXT_CANDIDATE_LIST_SIZE), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Flags are stored natively as a single byte; the getter treats any nonzero byte as true, so
      /// 2 also reads as true.
      /// </summary>
      public unsafe bool DiscardCaseVariations
      {
         get
         {
            byte discardCaseVariations;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_DISCARD_CASE_VARIATIONS), (void*)&discardCaseVariations, (uint)(1));
            return discardCaseVariations != 0;
         }
         set
         {
            // Maps true to 1 and false to 0 before the one-byte native write.
            byte discardCaseVariations = value ? (byte)1 : (byte)0;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_DISCARD_CASE_VARIATIONS), (void*)&discardCaseVariations, (uint)(1));
         }
      }
      
      /// <summary>
      /// Sends a null one-byte buffer, matching the size the flag setter uses.
      /// </summary>
      public unsafe void ResetDiscardCaseVariations()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_DISCARD_CASE_VARIATIONS), null, (uint)(1));
      }
      
      
      /// <summary>
      /// The enum travels as a 4-byte unsigned number. The getter casts whatever number comes back
      /// without checking it against the enum's defined members.
      /// </summary>
      public unsafe CasingScheme OverrideCasingScheme
      {
         get
         {
            uint overrideCasingScheme;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_OVERRIDE_CASING_SCHEME), (void*)&overrideCasingScheme, (uint)(4));
            return (CasingScheme)overrideCasingScheme;
         }
         set
         {
            // The setter does not validate the value, so any number cast to CasingScheme reaches
            // the native side.
            uint overrideCasingScheme = (uint)value;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_OVERRIDE_CASING_SCHEME), (void*)&overrideCasingScheme, (uint)(4));
         }
      }
      
      public unsafe void ResetOverrideCasingScheme()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_OVERRIDE_CASING_SCHEME), null, (uint)(4));
      }
      
      
      /// <summary>
      /// Handled exactly like OverrideCasingScheme, using the accentuation property id and a 4-byte
      /// buffer.
      /// </summary>
      public unsafe AccentuationScheme OverrideAccentuationScheme
      {
         get
         {
            uint overrideAccentuationScheme;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_OVERRIDE_ACCENTUATION_SCHEME), (void*)&overrideAccentuationScheme, (uint)(4));
            return (AccentuationScheme)overrideAccentuationScheme;
         }
         set
         {
            uint overrideAccentuationScheme = (uint)value;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_OVERRIDE_ACCENTUATION_SCHEME), (void*)&overrideAccentuationScheme, (uint)(4));
         }
      }
      
      public unsafe void ResetOverrideAccentuationScheme()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_OVERRIDE_ACCENTUATION_SCHEME), null, (uint)(4));
      }
      
      
      /// <summary>
      /// One byte is passed straight through, so every value from 0 to 255 is accepted with no
      /// managed range check.
      /// </summary>
      public unsafe byte GlyphDistortion
      {
         get
         {
            byte glyphDistortion;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_GLYPH_DISTORTION), (void*)&glyphDistortion, (uint)(1));
            return glyphDistortion;
         }
         set
         {
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_GLYPH_DISTORTION), (void*)&value, (uint)(1));
         }
      }
      
      public unsafe void ResetGlyphDistortion()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_GLYPH_DISTORTION), null, (uint)(1));
      }
      
      
      /// <summary>
      /// Same one-byte pass-through as GlyphDistortion, using the spelling property id.
      /// </summary>
      public unsafe byte SpellingDistortion
      {
         get
         {
            byte spellingDistortion;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_SPELLING_DISTORTION), (void*)&spellingDistortion, (uint)(1));
            return spellingDistortion;
         }
         set
         {
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_SPELLING_DISTORTION), (void*)&value, (uint)(1));
         }
      }
      
      public unsafe void ResetSpellingDistortion()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_SPELLING_DISTORTION), null, (uint)(1));
      }
      
      
      /// <summary>
      /// One-byte flag, converted the same way as DiscardCaseVariations.
      /// </summary>
      public unsafe bool EnableOutOfLexicon
      {
         get
         {
            byte enableOutOfLexicon;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_OUT_OF_LEXICON), (void*)&enableOutOfLexicon, (uint)(1));
            return enableOutOfLexicon != 0;
         }
         set
         {
            byte enableOutOfLexicon = value ? (byte)1 : (byte)0;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_OUT_OF_LEXICON), (void*)&enableOutOfLexicon, (uint)(1));
         }
      }
      
      public unsafe void ResetEnableOutOfLexicon()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_OUT_OF_LEXICON), null, (uint)(1));
      }
      
      
      /// <summary>
      /// One-byte flag, with the nonzero-means-true read and the 1-or-0 write.
      /// </summary>
      public unsafe bool DiscardAccentuationVariations
      {
         get
         {
            byte discardAccentuationVariations;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_DISCARD_ACCENTUATION_VARIATIONS), (void*)&discardAccentuationVariations, (uint)(1));
            return discardAccentuationVariations != 0;
         }
         set
         {
            byte discardAccentuationVariations = value ? (byte)1 : (byte)0;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_DISCARD_ACCENTUATION_VARIATIONS), (void*)&discardAccentuationVariations, (uint)(1));
         }
      }
      
      public unsafe void ResetDiscardAccentuationVariations()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_DISCARD_ACCENTUATION_VARIATIONS), null, (uint)(1));
      }
      
      
      /// <summary>
      /// One-byte flag using the rotated text property id and the same byte conversion.
      /// </summary>
      public unsafe bool EnableRotatedText
      {
         get
         {
            byte enableRotatedText;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_ROTATED_TEXT), (void*)&enableRotatedText, (uint)(1));
            return enableRotatedText != 0;
         }
         set
         {
            byte enableRotatedText = value ? (byte)1 : (byte)0;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_ROTATED_TEXT), (void*)&enableRotatedText, (uint)(1));
         }
      }
      
      public unsafe void ResetEnableRotatedText()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_ROTATED_TEXT), null, (uint)(1));
      }
      
      
      
      /// <summary>
      /// One-byte flag using the transliteration property id and the same byte conversion.
      /// </summary>
      public unsafe bool EnableTransliteration
      {
         get
         {
            byte enableTransliteration;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_TRANSLITERATION), (void*)&enableTransliteration, (uint)(1));
            return enableTransliteration != 0;
         }
         set
         {
            byte enableTransliteration = value ? (byte)1 : (byte)0;
            com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_TRANSLITERATION), (void*)&enableTransliteration, (uint)(1));
         }
      }
      
      public unsafe void ResetEnableTransliteration()
      {
         com.gardetix.impl.engine.Library.SetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENABLE_TRANSLITERATION), null, (uint)(1));
      }
      
      
      /// <summary>
      /// Runs without progress reporting by passing null to the invoker.
      /// </summary>
      public void Run()
      {
         iRunnableInvoker.Run(this, null);
      }
      
      /// <summary>
      /// Same as Run, but hands progress to the invoker.
      /// </summary>
      public void Run(Progress progress)
      {
         iRunnableInvoker.Run(this, progress);
      }
      
      /// <summary>
      /// Narrows the base Acquire result to Recognizer; StructuredInputRecognizer hides it again
      /// with its own type.
      /// </summary>
      public new Recognizer Acquire()
      {
         return (Recognizer)base.Acquire();
      }
      
      /// <summary>
      /// Internal, so only this assembly can create recognizer wrappers around a native reference.
      /// </summary>
      internal unsafe Recognizer(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
      {
      }
      
      /// <summary>
      /// Three public constants, each 2, one for each kind of candidate list.
      /// </summary>
      public const int DEFAULT_CHARACTER_LIST_SIZE = (int)(2);
      public const int DEFAULT_WORD_LIST_SIZE = (int)(2);
      public const int DEFAULT_TEXT_LIST_SIZE = (int)(2);
   }
}
