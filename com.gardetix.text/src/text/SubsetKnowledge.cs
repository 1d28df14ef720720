using System;

using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.impl.text;

namespace com.gardetix.text
{
  /// <summary>
  /// Represents the subset knowledge used to define the set of valid characters for subset recognition.
  /// <seealso cref="SubsetKnowledge.Create" />
  /// </summary>
  public sealed class SubsetKnowledge : Resource
  {

    /// <summary>
    /// One invoker is shared by every instance; it keeps no per-object state, so all calls pass the
    /// target explicitly.
    /// </summary>
    private static readonly ISubsetKnowledgeInvoker iSubsetKnowledgeInvoker = new ISubsetKnowledgeInvoker();

    /// <summary>
    /// Creates a subset knowledge.
    /// <para>
    /// By default, when the subset knowledge is created all characters are disabled.
    /// </para>
    /// </summary>
    /// <param name="engine">the engine instance</param>
    /// <returns></returns>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the subset knowledge cannot be created</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="engine"/> parameter is <code>null</code></exception>
    public unsafe static SubsetKnowledge Create( Engine engine )
    {
      // The engine is checked here because its native reference is read before any native object
      // exists.
      if ( engine == null )
      {
        throw new System.NullReferenceException( "invalid parent engine: null is not allowed" );
      }
      // The native object is created under the engine's reference, and the wrapper keeps both so
      // later calls reach the same engine.
      return new SubsetKnowledge( engine, Library.CreateObject( engine.NativeReference, 318 ) );
    }

    /// <summary>
    /// Resets knowledge so that no character is accepted.
    /// </summary>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be disabled</exception>
    public void DisableAllCharacters()
    {
      // After this, nothing is accepted until characters are enabled again, the same state as a
      // freshly created knowledge.
      iSubsetKnowledgeInvoker.DisableAllCharacters( this );
    }

    /// <summary>
    /// Resets the character set so that any character is accepted.
    /// </summary>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be enabled</exception>
    public void EnableAllCharacters()
    {
      // This is the reverse of the state after creation, so callers can start from everything and
      // then disable a few.
      iSubsetKnowledgeInvoker.EnableAllCharacters( this );
    }

    /// <summary>
    /// Removes character set.
    /// </summary>
    /// <param name="characters">the characters to be disabled</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be disabled</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="characters"/> parameter is <code>null</code></exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="characters"/> parameter is empty</exception>
    public void DisableCharacters( string characters )
    {
      // The string form carries text in the managed encoding; the charset overload below takes raw
      // bytes instead.
      iSubsetKnowledgeInvoker.DisableCharacters( this, characters );
    }

    /// <summary>
    /// Removes character set.
    /// </summary>
    /// <param name="charset">the charset to be disabled</param>
    /// <param name="characters">the characters in the specified charset to be disabled</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be disabled</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="charset"/> or <paramref name="characters"/> parameter is <code>null</code></exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="characters"/> parameter is empty</exception>
    public void DisableCharacters( Charset charset, byte[] characters )
    {
      // The bytes are read in the given charset, so passing bytes in a different encoding selects
      // other characters.
      iSubsetKnowledgeInvoker.DisableCharacters( this, charset, characters );
    }

    /// <summary>
    /// Adds character set.
    /// </summary>
    /// <param name="characters">the characters to be enabled</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be enabled</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="characters"/> parameter is <code>null</code></exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="characters"/> parameter is empty</exception>
    public void EnableCharacters( string characters )
    {
      // Enabling and disabling act on the current set, so the order of calls decides the final
      // result.
      iSubsetKnowledgeInvoker.EnableCharacters( this, characters );
    }

    /// <summary>
    /// Adds character set.
    /// </summary>
    /// <param name="charset">the charset to be enabled</param>
    /// <param name="characters">the characters in the specified charset to be enabled</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be enabled</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="charset"/> or <paramref name="characters"/> parameter is <code>null</code></exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="characters"/> parameter is empty</exception>
    public void EnableCharacters( Charset charset, byte[] characters )
    {
      // The charset has to belong to the same engine as this knowledge for the bytes to be read
      // correctly.
      iSubsetKnowledgeInvoker.EnableCharacters( this, charset, characters );
    }

    /// <summary>
    /// Removes character set.
    /// </summary>
    /// <param name="character">A symbol</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be disabled</exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="character"/> parameter is empty</exception>
    public void DisableCharacter( string character )
    {
      // Takes one symbol, which may span several code units, so it stays a string rather than a
      // char.
      iSubsetKnowledgeInvoker.DisableCharacter( this, character );
    }

    /// <summary>
    /// Removes character set.
    /// </summary>
    /// <param name="charset">the charset</param>
    /// <param name="character">the character in the specified charset to be disabled</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be disabled</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="charset"/> or <paramref name="character"/> parameter is <code>null</code></exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="character"/> parameter is empty</exception>
    public void DisableCharacter( Charset charset, byte[] character )
    {
      iSubsetKnowledgeInvoker.DisableCharacter( this, charset, character );
    }

    /// <summary>
    /// Adds character set.
    /// </summary>
    /// <param name="character">A symbol</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be enabled</exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="character"/> parameter is empty</exception>
    public void EnableCharacter( string character )
    {
      // This is the single-symbol counterpart of EnableCharacters; the set of accepted characters
      // only grows.
      iSubsetKnowledgeInvoker.EnableCharacter( this, character );
    }

    /// <summary>
    /// Adds character set.
    /// </summary>
    /// <param name="charset">the charset</param>
    /// <param name="character">the character in the specified charset to be enabled</param>
    /// <exception cref="com.gardetix.engine.EngineObjectException">If the character set cannot be enabled</exception>
    /// <exception cref="System.NullReferenceException">If the <paramref name="charset"/> or <paramref name="character"/> parameter is <code>null</code></exception>
    /// <exception cref="System.ArgumentException">If the <paramref name="character"/> parameter is empty</exception>
    public void EnableCharacter( Charset charset, byte[] character )
    {
      iSubsetKnowledgeInvoker.EnableCharacter( this, charset, character );
    }

    /// <seealso cref="Resource.Acquire()"/>
    public new SubsetKnowledge Acquire()
    {
      // The cast holds because the base class returns this same instance with its reference count
      // raised.
      return ( SubsetKnowledge )base.Acquire();
    }

    /// <summary>
    /// Internal so that instances come only from Create or the object factory, each bound to an
    /// existing native reference.
    /// </summary>
    internal unsafe SubsetKnowledge( Engine engine, void* reference )
      : base( engine, reference )
    {
    }

  }

}
