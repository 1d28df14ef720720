/*
 * Sealed AlphabetKnowledge subtype that adds no state; it forwards construction to the base class
 * and narrows the type returned by Acquire.
 */
namespace com.gardetix.text
{
   
   
   public sealed class IsolatedAlphabetKnowledge : AlphabetKnowledge
   {
      
      public new IsolatedAlphabetKnowledge Acquire()
      {
         return (IsolatedAlphabetKnowledge)base.Acquire();
      }
      
      internal unsafe IsolatedAlphabetKnowledge(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
      {
      }
   }
}
