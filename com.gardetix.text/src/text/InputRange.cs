/*
 * Immutable, ordered list of InputRangeElement values, each a pair of first and last input item
 * locators. The constructor and the Elements getter both copy the array, so neither the caller's
 * array nor a returned array can change the stored list. The elements themselves are shared by
 * reference. Equals, GetHashCode and ToString all walk the elements in order, so two ranges
 * holding the same elements in a different order are unequal.
 */
namespace com.gardetix.text
{
   
   public sealed class InputRange
   {
      
      
      private readonly InputRangeElement[] elements;
      
      /// <summary>
      /// Returns a fresh copy on every call; writing into the returned array leaves this range
      /// unchanged.
      /// </summary>
      public InputRangeElement[] Elements
      {
         get
         {
            int length = elements.Length;
            InputRangeElement[] outElements = new InputRangeElement[length];
            System.Array.Copy(elements, 0, outElements, 0, length);
            return outElements;
         }
      }
      
      public uint Count
      {
         get
         {
            return (uint)(elements.Length);
         }
      }
      
      
      public sealed override bool Equals(object obj)
      {
         if (obj == this)
         {
            return true;
         }
         InputRange that = obj as InputRange;
         if (that != null)
         {
            if (elements.Length != that.elements.Length)
            {
               return false;
            }
            for (int i = 0; i < elements.Length; ++i)
            {
               if (!elements[i].Equals(that.elements[i]))
               {
                  return false;
               }
            }
            return true;
         }
         return false;
      }
      
      /// <summary>
      /// Order-sensitive hash that agrees with Equals. For two elements with hashes 1 and 2:
      /// 17*37+1 = 630, then 630*37+2 = 23312. An empty range hashes to 17.
      /// </summary>
      public sealed override int GetHashCode()
      {
         int result = 17;
         for (int i = 0; i < elements.Length; ++i)
         {
            result = 37 * result + elements[i].GetHashCode();
         }
         return result;
      }
      
      /// <summary>
      /// Writes each element as unit:component:item-unit:component:item, with commas between
      /// elements. One element from 0,1,2 to 0,1,5 prints 0:1:2-0:1:5, and an empty range prints an
      /// empty string.
      /// </summary>
      public override string ToString()
      {
         System.Text.StringBuilder builder = new System.Text.StringBuilder();
         for (int i = 0; i < elements.Length; ++i)
         {
            if (i > 0)
            {
               builder.Append(',');
            }
            builder.Append(elements[i].First.UnitIndex);
            builder.Append(':');
            builder.Append(elements[i].First.ComponentIndex);
            builder.Append(':');
            builder.Append(elements[i].First.ItemIndex);
            builder.Append('-');
            builder.Append(elements[i].Last.UnitIndex);
            builder.Append(':');
            builder.Append(elements[i].Last.ComponentIndex);
            builder.Append(':');
            builder.Append(elements[i].Last.ItemIndex);
         }
         return builder.ToString();
      }
      
      public InputRange(InputRangeElement[] elements)
      {
         if (elements == null)
         {
            throw new System.NullReferenceException("elements");
         }
         
         int length = elements.Length;
         this.elements = new InputRangeElement[length];
         System.Array.Copy(elements, 0, this.elements, 0, length);
      }
   }
}
