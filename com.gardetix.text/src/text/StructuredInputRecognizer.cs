/*
 * Concrete Recognizer with no settings of its own. Create rejects a null engine, asks the native
 * library for a structured recognizer object and wraps it. All options and Run come from
 * Recognizer.
 */
namespace com.gardetix.text
{
   using com.gardetix.engine;
   using com.gardetix.impl.engine;
   using com.gardetix.impl.text;
   
   
   public sealed class StructuredInputRecognizer : com.gardetix.text.Recognizer
   {
      
      public static unsafe StructuredInputRecognizer Create(com.gardetix.engine.Engine engine)
      {
         if (engine == null)
         {
            throw new System.NullReferenceException("invalid parent engine: null is not allowed");
         }
         
         void* reference = Library.CreateObject(engine.NativeReference, unchecked((int)com.gardetix.impl.text.ResourceClass_L.RCID_STRUCTURED_RECOGNIZER));
         return new StructuredInputRecognizer(engine, reference);
      }
      
      /// <summary>
      /// Narrows the base Acquire result so callers keep the concrete type.
      /// </summary>
      public new StructuredInputRecognizer Acquire()
      {
         return (StructuredInputRecognizer)base.Acquire();
      }
      
      internal unsafe StructuredInputRecognizer(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
      {
      }
   }
}
