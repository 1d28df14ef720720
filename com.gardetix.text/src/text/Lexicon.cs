namespace com.gardetix.text
{
   using com.gardetix.engine;
   using com.gardetix.impl.engine;
   using com.gardetix.impl.text;
   
   
   public sealed class Lexicon : Vocabulary, com.gardetix.engine.ICompilable
   {
      public static Lexicon Create(com.gardetix.engine.Engine engine)
      {
         // The plain Create turns word retrieval off.
         return Lexicon.Create(engine, false);
      }
      
      /// <summary>
      /// The initializer is a stack struct zeroed by default, and then its one field is set to byte
      /// 1 or 0. Its address and size go to CreateObject, and that address stays valid only until
      /// this method returns.
      /// </summary>
      public static unsafe Lexicon Create(com.gardetix.engine.Engine engine, bool enableWordRetrieval)
      {
         if (engine == null)
         {
            throw new System.NullReferenceException("invalid parent engine: null is not allowed");
         }
         
         voLexiconInitializer initializer = default(voLexiconInitializer);
         initializer.enableWordRetrieval = (enableWordRetrieval) ? ((byte)1) : ((byte)0);
         
         void* reference = Library.CreateObject(engine.NativeReference, unchecked((int)com.gardetix.impl.text.ResourceClass_L.RCID_LEXICON), (void*)&initializer, (uint)sizeof(voLexiconInitializer));
         return new com.gardetix.text.Lexicon(engine, reference);
      }
      
      
      #region IEngineObject
      
      private readonly com.gardetix.impl.engine.ICompilableInvoker iCompilableInvoker = new com.gardetix.impl.engine.ICompilableInvoker();
      
      
      public bool Compiled
      {
         get
         {
            return iCompilableInvoker.IsCompiled(this);
         }
      }
      
      public void Compile()
      {
         iCompilableInvoker.Compile(this, null);
      }
      
      public void Compile(Progress progress)
      {
         iCompilableInvoker.Compile(this, progress);
      }
      
      public void Decompile()
      {
         iCompilableInvoker.Decompile(this, null);
      }
      
      public void Decompile(Progress progress)
      {
         iCompilableInvoker.Decompile(this, progress);
      }
      
      #endregion
      
      #region ILexicon
      
      private readonly com.gardetix.impl.text.ILexiconInvoker iLexiconInvoker = new com.gardetix.impl.text.ILexiconInvoker();
      
      public void AddWord(string word)
      {
         iLexiconInvoker.AddWord(this, word);
      }
      
      /// <summary>
      /// The word is given as bytes encoded in charset rather than as a string.
      /// </summary>
      public void AddWord(com.gardetix.engine.Charset charset, byte[] word)
      {
         iLexiconInvoker.AddWord(this, charset, word);
      }
      
      public com.gardetix.text.WordIterator Words
      {
         get
         {
            return iLexiconInvoker.GetWords(this);
         }
      }
      
      
      /// <summary>
      /// Reads a 4-byte unsigned count straight from the native object. Nothing is cached, so each
      /// read queries the native object again.
      /// </summary>
      public unsafe uint WordCount
      {
         get
         {
            uint wordCount;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_ENTRY_COUNT), (void*)&wordCount, (uint)(4));
            return wordCount;
         }
      }
      
      
      /// <summary>
      /// Same 4-byte native read as WordCount, using the maximum entry length property.
      /// </summary>
      public unsafe uint MaxWordLength
      {
         get
         {
            uint maxWordLength;
            com.gardetix.impl.engine.Library.GetProperty(this.Engine.NativeReference, this.NativeReference, unchecked((int)com.gardetix.impl.text.NamedProperty_L.PID_MAX_ENTRY_LENGTH), (void*)&maxWordLength, (uint)(4));
            return maxWordLength;
         }
      }
      
      #endregion
      
      #region EngineObject
      
      /// <summary>
      /// Narrows the base Acquire result to Lexicon.
      /// </summary>
      public new Lexicon Acquire()
      {
         return (Lexicon)base.Acquire();
      }
      
      internal unsafe Lexicon(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
      {
      }
      
      #endregion
   }
}
