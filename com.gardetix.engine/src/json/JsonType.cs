namespace com.gardetix.json
{
	/// <summary>
	/// The types of JSON values.
	/// </summary>
	public enum JsonType
	{
		/// <summary> A NULL value. </summary> 
		NULL, 

		/// <summary> A STRING value. </summary> 
		STRING, 

		/// <summary> A NUMBER value. </summary> 
		NUMBER, 

		/// <summary> A BOOLEAN value. </summary> 
		BOOLEAN, 

		/// <summary> An OBJECT value. </summary> 
		OBJECT, 

		/// <summary> An ARRAY value. </summary> 
		ARRAY 
	}
}
