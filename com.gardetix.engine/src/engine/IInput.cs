namespace com.gardetix.engine {
	/// <summary>
	/// Base interface for all input processors
	/// </summary>
	public interface IInput : IEngineObject {

		/// <summary>
		/// Erases all pending input and passage to initial state.
		/// </summary>
		/// <param name="keepMemory"> True to keep current internal memory. </param>
		/// <exception cref="EngineException"> If a file system error occurs. </exception>
		void Clear(bool keepMemory);

	}
}
