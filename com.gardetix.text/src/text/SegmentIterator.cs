/*
 * One step of an iteration over recognized segments. The score, the candidates, the selected
 * candidate index and the covered input span are each read from the native side on demand through
 * a shared static invoker.
 */
namespace com.gardetix.text
{
   using com.gardetix.impl.text;
   
   // Class: SegmentIterator
   
   
   public sealed class SegmentIterator : com.gardetix.engine.Iterator
   {
   	private static readonly com.gardetix.impl.text.ISegmentIteratorInvoker iSegmentIteratorInvoker = new com.gardetix.impl.text.ISegmentIteratorInvoker();
   	
   	
   	/// <summary>
   	/// Converts the native element array into managed locators, one InputRangeElement per native
   	/// entry, and wraps them. Each read builds a new InputRange, and an empty native array yields
   	/// an empty range.
   	/// </summary>
   	public com.gardetix.text.InputRange InputRange
   	{
   		get
   		{
            com.gardetix.impl.text.voInputRangeElement[] unmanagedElements = iSegmentIteratorInvoker.GetInputRange(this);
            InputRangeElement[] elements = new InputRangeElement[unmanagedElements.Length];
            for (int i = 0; i < elements.Length; ++i)
            {
               InputItemLocator first = new InputItemLocator(unmanagedElements[i].first.unitIndex, unmanagedElements[i].first.componentIndex, unmanagedElements[i].first.itemIndex);
               InputItemLocator last = new InputItemLocator(unmanagedElements[i].last.unitIndex, unmanagedElements[i].last.componentIndex, unmanagedElements[i].last.itemIndex);
               elements[i] = new InputRangeElement(first, last);
            }
            // The InputRange constructor copies this array again, so this local array is not kept.
            return new InputRange(elements);
   		}
   	}
   	
   	public uint SelectedCandidateIndex
   	{
   		get
   		{
   			return iSegmentIteratorInvoker.GetSelectedCandidateIndex(this);
   		}
   	}
   	
   	public float ResemblanceScore
   	{
   		get
   		{
   			return iSegmentIteratorInvoker.GetResemblanceScore(this);
   		}
   	}
   	
   	public com.gardetix.text.CandidateIterator Candidates
   	{
   		get
   		{
   			return iSegmentIteratorInvoker.GetCandidates(this);
   		}
   	}
   	
   	/// <summary>
   	/// Narrows the base Acquire result to SegmentIterator.
   	/// </summary>
   	public new SegmentIterator Acquire()
   	{
   		return (SegmentIterator) base.Acquire();
   	}
   	
   	internal unsafe SegmentIterator(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
   	{
   	}
   }
}
