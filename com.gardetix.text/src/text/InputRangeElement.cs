/*
 * Immutable pair of non-null item locators marking where an input span starts and where it ends;
 * equality compares both locators by value.
 */
namespace com.gardetix.text
{
   
   public sealed class InputRangeElement
   {
      
      
      private readonly InputItemLocator first;
      private readonly InputItemLocator last;
      
      public InputItemLocator First
      {
         get
         {
            return first;
         }
      }
      
      public InputItemLocator Last
      {
         get
         {
            return last;
         }
      }
      
      
      public sealed override bool Equals(object obj)
      {
         if (obj == this)
         {
            return true;
         }
         InputRangeElement that = obj as InputRangeElement;
         return that != null
            && first.Equals(that.first)
            && last.Equals(that.last);
      }
      
      /// <summary>
      /// XOR is symmetric, so an element and its swapped counterpart hash alike while Equals still
      /// tells them apart. Equal elements always hash alike.
      /// </summary>
      public sealed override int GetHashCode()
      {
         return first.GetHashCode() ^ last.GetHashCode();
      }
      
      public InputRangeElement(InputItemLocator first, InputItemLocator last)
      {
         // Both locators are checked up front, so First and Last never return null.
         if (first == null)
         {
            throw new System.NullReferenceException("first");
         }
         if (last == null)
         {
            throw new System.NullReferenceException("last");
         }
         this.first = first;
         this.last = last;
      }
   }
}
