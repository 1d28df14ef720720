namespace com.gardetix.engine {

	/// <summary>
	/// Base interface for all runnable input processors (at most one of
	/// the 'run' methods can be called and only once on a runnable
	/// object; subsequent attempts to use the input processor or to
	/// call another 'run' method return an error/exception; to run the
	/// input once again, a call to the 'clear' method must first be
	/// performed).
	/// </summary>
	public interface IRunnable : IEngineObject {
		
		/// <summary>
		/// Runs this input processor.
		/// </summary>
		/// <exception cref="EngineException"> If an error occurs. </exception>
		void Run();
		
		/// <summary>
		/// Runs this input processor.
		/// </summary>
		/// <param name="progress"> A callback function to be called on each progress step (specify here the 'progress' argument). </param>
		/// <exception cref="EngineException"> If an error occurs. </exception>
		void Run(Progress progress);
	}

}
