namespace com.gardetix.text
{
   using com.gardetix.engine;
   using com.gardetix.impl.engine;
   using com.gardetix.impl.text;
   
   
   public sealed class LexicalUnit : Vocabulary, com.gardetix.engine.ICompilable
   {
      
      /// <summary>
      /// Rejects a null engine before any native call; on success the wrapper holds the new native
      /// reference and its parent engine.
      /// </summary>
      public static unsafe LexicalUnit Create(com.gardetix.engine.Engine engine)
      {
         if (engine == null)
         {
            throw new System.NullReferenceException("invalid parent engine: null is not allowed");
         }
         
         void* reference = Library.CreateObject(engine.NativeReference, unchecked((int)com.gardetix.impl.text.ResourceClass_L.RCID_LEXICAL_UNIT));
         return new com.gardetix.text.LexicalUnit(engine, reference);
      }
      
      
      #region IEngineObject
      
      /// <summary>
      /// One invoker shared by every LexicalUnit; each call passes this so the invoker acts on the
      /// right object.
      /// </summary>
      private static readonly com.gardetix.impl.engine.ICompilableInvoker iCompilableInvoker = new com.gardetix.impl.engine.ICompilableInvoker();
      
      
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
      
      /// <summary>
      /// Checks disposal first, so a disposed object reports that state instead. Otherwise it
      /// always throws, whatever the compile state.
      /// </summary>
      public void Decompile()
      {
         this.CheckDisposed();
         throw new System.InvalidOperationException("cannot decompile a LexicalUnit resource");
      }
      
      public void Decompile(Progress progress)
      {
         this.CheckDisposed();
         throw new System.InvalidOperationException("cannot decompile a LexicalUnit resource");
      }
      
      #endregion
      
      #region ILexicalUnit
      
      private static readonly com.gardetix.impl.text.ILexicalUnitInvoker iLexicalUnitInvoker = new com.gardetix.impl.text.ILexicalUnitInvoker();
      
      public void DefineRegex(string name, string regex, float frequency)
      {
         iLexicalUnitInvoker.DefineRegex(this, name, regex, frequency);
      }
      
      /// <summary>
      /// Same as the three-argument form with a frequency of 0f.
      /// </summary>
      public void DefineRegex(string name, string regex)
      {
         this.DefineRegex(name, regex, 0f);
      }
      
      /// <summary>
      /// Name and pattern arrive as byte arrays encoded in charset and go to the invoker together
      /// with it; no string conversion happens here.
      /// </summary>
      public void DefineRegex(com.gardetix.engine.Charset charset, byte[] name, byte[] regex, float frequency)
      {
         iLexicalUnitInvoker.DefineRegex(this, charset, name, regex, frequency);
      }
      
      public void DefineRegex(com.gardetix.engine.Charset charset, byte[] name, byte[] regex)
      {
         this.DefineRegex(charset, name, regex, 0f);
      }
      
      public void DefineMainRegex(string regex, float frequency)
      {
         iLexicalUnitInvoker.DefineMainRegex(this, regex, frequency);
      }
      
      public void DefineMainRegex(string regex)
      {
         this.DefineMainRegex(regex, 0f);
      }
      
      public void DefineMainRegex(com.gardetix.engine.Charset charset, byte[] regex, float frequency)
      {
         iLexicalUnitInvoker.DefineMainRegex(this, charset, regex, frequency);
      }
      
      public void DefineMainRegex(com.gardetix.engine.Charset charset, byte[] regex)
      {
         this.DefineMainRegex(charset, regex, 0f);
      }
      
      /// <summary>
      /// Adds another vocabulary under name; the overloads without a frequency forward here with
      /// 0f.
      /// </summary>
      public void ImportVocabulary(string name, com.gardetix.text.Vocabulary vocabulary, float frequency)
      {
         iLexicalUnitInvoker.ImportVocabulary(this, name, vocabulary, frequency);
      }
      
      public void ImportVocabulary(string name, com.gardetix.text.Vocabulary vocabulary)
      {
         this.ImportVocabulary(name, vocabulary, 0f);
      }
      
      public void ImportVocabulary(com.gardetix.engine.Charset charset, byte[] name, com.gardetix.text.Vocabulary vocabulary, float frequency)
      {
         iLexicalUnitInvoker.ImportVocabulary(this, charset, name, vocabulary, frequency);
      }
      
      public void ImportVocabulary(com.gardetix.engine.Charset charset, byte[] name, com.gardetix.text.Vocabulary vocabulary)
      {
         this.ImportVocabulary(charset, name, vocabulary, 0f);
      }
      
      #endregion
      
      #region EngineObject
      
      /// <summary>
      /// Hides the base Acquire only to narrow its return type to LexicalUnit.
      /// </summary>
      public new LexicalUnit Acquire()
      {
         return (LexicalUnit)base.Acquire();
      }
      
      internal unsafe LexicalUnit(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
      {
      }
      
      #endregion
   }
}
