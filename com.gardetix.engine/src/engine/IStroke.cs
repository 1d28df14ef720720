namespace com.gardetix.engine {

	/// <summary>
	/// Base interface for all stroke objects.
	/// </summary>
	public interface IStroke {

		/// <summary>
		/// Gets the number of coordinate pairs available for this stroke object.
		/// </summary>
		int PointCount {
			// Valid point indices for GetX and GetY run from 0 to PointCount minus one.
			get;
		}
	}

}
