namespace com.gardetix.engine {

	/// <summary>
	/// Interface implemented by an input processors that consume
	/// the results of another input processor.
	/// </summary>
	public interface IInputConsumer : IInput
	{
		/// <summary>
		/// Erases all pending input and passage to initial state.
		/// </summary>
		/// <param name="keepMemory"> True to keep current internal memory. </param>
		/// <exception cref="EngineException"> If a file system error occurs. </exception>
		new void Clear(bool keepMemory);

		/// <summary>
		/// The input processor that serves as source to this input
		/// consumer.  This property can be set to null to remove
		/// the existing source input.  Only one input consumer can
		/// consume the results of another input processor.
		/// </summary>
		/// <example>
		/// <code>
		/// void AttachInput(IInput input, IInputConsumer inputConsumer)
		/// {
		///   inputConsumer.Source = input;
		/// }
		/// </code>
		/// </example>
		IInput Source {
			// Setting a new source replaces the previous one, and a null value detaches it. One
			// input processor feeds at most one consumer, so reassigning it elsewhere leaves this
			// consumer without a source.
			get;
			// Implementations have to accept null here, because null is the documented way to
			// remove the source.
			set;
		}

	}

}
