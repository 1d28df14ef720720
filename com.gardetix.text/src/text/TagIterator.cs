using System;

using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.impl.text;

namespace com.gardetix.text
{
  /// <summary>
  /// Represents an ordered sequence of tags.
  /// </summary>
  public sealed class TagIterator : Iterator
  {

    /// <summary>
    /// Stateless and shared, so a property read on one iterator does not disturb any other.
    /// </summary>
    private static readonly ITagIteratorInvoker iTagIteratorInvoker = new ITagIteratorInvoker();

    /// <summary>
    /// The tag type.
    /// </summary>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the tag type cannot be retrieved</exception>
    public TagType Type
    {
      get
      {
        return iTagIteratorInvoker.GetType( this );
      }
    }

    /// <summary>
    /// A sequence of input ranges corresponding to the tag.
    /// </summary>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the input range cannot be retrieved</exception>
    public InputRange InputRange
    {
      get
      {
        // Each native element gives unit, component and item indexes for its first and last item;
        // these are copied into managed locators so the result outlives the native array.
        voInputRangeElement[] sequence = iTagIteratorInvoker.GetInputRange( this );
        InputRangeElement[] ranges = new InputRangeElement[sequence.Length];
        // The result has exactly one range per native element, in the same order, and is empty
        // when the tag covers no input.
        for ( int i = 0; i < ranges.Length; i++ )
        {
          InputItemLocator first = new InputItemLocator(
            sequence[i].first.unitIndex,
            sequence[i].first.componentIndex,
            sequence[i].first.itemIndex
          );
          InputItemLocator last = new InputItemLocator(
            sequence[i].last.unitIndex,
            sequence[i].last.componentIndex,
            sequence[i].last.itemIndex
          );
          ranges[i] = new InputRangeElement( first, last );
        }
        return new InputRange( ranges );
      }
    }

    /// <seealso cref="Resource.Acquire()"/>
    public new TagIterator Acquire()
    {
      // The cast holds because the base class returns this same object with its reference count
      // raised.
      return ( TagIterator )base.Acquire();
    }

    internal unsafe TagIterator( Engine engine, void* reference )
      : base( engine, reference )
    {
    }

  }
}
