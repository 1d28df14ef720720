namespace com.gardetix.impl.json
{
	/// <summary>
	/// VO_JsonObjectIterator is 3001 by implicit numbering. Interface ids start at 3002, so there
	/// is no overlap.
	/// </summary>
	public enum VO_JSON_T
	{

		/// <summary> The Json type. </summary> 
		VO_Json = 3000, 

		/// <summary> The JsonObjectIterator type. </summary> 
		VO_JsonObjectIterator 
	}

	public enum VO_JSON_I
	{

		/// <summary> The IJson interface. </summary> 
		VO_IJson = 3002, 

		/// <summary> The IJsonObjectIterator interface. </summary> 
		VO_IJsonObjectIterator 
	}
}
