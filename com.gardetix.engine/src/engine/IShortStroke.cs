namespace com.gardetix.engine {

    /// <summary>
    ///Base interface for all stroke objects
    /// </summary>
	public interface IShortStroke : IStroke {
		
		/// <summary>
		/// Gets the x coordinate of the ith point of the stroke in send unit * 16.
		/// </summary>
		/// <param name="i">The index of the stroke point.</param>
		/// <exception cref="IndexOutOfBoundsException"> If i is inferior to 0 or superior to n. </exception>
		short GetX(int i);

		/// <summary>
		/// Gets the y coordinate of the ith point of the stroke in send unit * 16.
		/// </summary>
		/// <param name="i">The index of the stroke point.</param>
		/// <exception cref="IndexOutOfBoundsException"> If i is inferior to 0 or superior to n. </exception>
		short GetY(int i);
	}

}
