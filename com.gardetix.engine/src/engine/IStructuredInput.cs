using System;
using com.gardetix.impl.engine;

namespace com.gardetix.engine {
	/// <summary>
	/// Base interface for all structured input processors.
	/// </summary>
	public interface IStructuredInput : IInput
	{
		
		/// <summary>
		/// Starts a new input unit.
		/// </summary>
		/// <param name="unit"> The type of the input unit to be started. </param>
		/// <exception cref="EngineException"> If a file system error occurs. </exception>
		void StartInputUnit(InputUnit unit);
		
		/// <summary>
		/// Ends an input unit.
		/// </summary>
		/// <param name="unit"> The type of the input unit to be finished. </param>
		/// <exception cref="EngineException"> If a file system error occurs. </exception>
		void EndInputUnit(InputUnit unit);
		
		/// <summary>
		/// Appends a unicode text to this input, if relevant.
		/// </summary>
		/// <param name="text"> The text to be appended. </param>
		/// <exception cref="EngineException"> If a file system error occurs. </exception>
		void AddString(String text);
		
		/// <summary>
		/// Appends a text to this input, if relevant.
		/// </summary>
		/// <param name="charset"> The charset of the text to be appended 
		///  (<tt> null</tt> to for the application default).</param>
		/// <param name="text"> The text to be appended. </param>
		/// <exception cref="EngineException"> If a file system error occurs. </exception>
		void AddString(Charset charset, byte[] text);
	}

	/// <summary>
	/// Each member is cast from the native VO_INPUT_UNIT_TYPE value, so the two enums always agree.
	/// A member added here needs a matching native value, or StartInputUnit and EndInputUnit pass a
	/// code the engine does not know.
	/// </summary>
	public enum InputUnit
	{
		/// <summary>
		///  A character input unit. 
		/// </summary>
		CHAR = (int)VO_INPUT_UNIT_TYPE.VO_CHAR, 
		/// <summary>
		/// A word input unit.
		/// </summary>
		WORD = (int)VO_INPUT_UNIT_TYPE.VO_WORD,
		/// <summary>
		/// A single line text unit.
		/// </summary>
		SINGLE_LINE_TEXT = (int)VO_INPUT_UNIT_TYPE.VO_SINGLE_LINE_TEXT,
		/// <summary>
		/// A multiline text unit.
		/// </summary>
		MULTI_LINE_TEXT = (int)VO_INPUT_UNIT_TYPE.VO_MULTI_LINE_TEXT

	}
}
