using System;

using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.impl.text;

namespace com.gardetix.text
{
  /// <summary>
  /// Represents an ordered sequence of words.
  /// </summary>
  public sealed class WordIterator : Iterator
  {

    /// <summary>
    /// Shared across iterators; the current position belongs to the native object, not to this
    /// invoker.
    /// </summary>
    private static readonly IWordIteratorInvoker iWordIteratorInvoker = new IWordIteratorInvoker();

    /// <summary>
    /// Current word.
    /// <para>
    /// This function gets current word expressed in default charset.
    /// </para>
    /// </summary>
    /// <returns></returns>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the word cannot be retrieved</exception>
    public string Get()
    {
      // This form decodes the word into a string; use the charset overload to get raw bytes in
      // another encoding.
      return iWordIteratorInvoker.Get( this );
    }

    /// <summary>
    /// Current word. <para>
    /// This function gets current word expressed in the specified character set.</para>
    /// </summary>
    /// <param name="charset">the charset</param>
    /// <returns></returns>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the word cannot be retrieved</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="charset"/> parameter is <code>null</code></exception>
    public byte[] Get( Charset charset )
    {
      // Returns the bytes as they are, without decoding, in the requested charset.
      return iWordIteratorInvoker.Get( this, charset );
    }

    /// <seealso cref="Resource.Acquire()"/>
    public new WordIterator Acquire()
    {
      // The cast holds because the base class returns this same object with its reference count
      // raised.
      return ( WordIterator )base.Acquire();
    }

    internal unsafe WordIterator( Engine engine, void* reference )
      : base( engine, reference )
    {
    }

  }

}
