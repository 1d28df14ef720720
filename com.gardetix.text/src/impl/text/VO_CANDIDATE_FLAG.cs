/*
 * Flags per candidate; powers of two combine, so OMITTED|SUBSTITUTED equals 5.
 */
namespace com.gardetix.impl.text
{
	using System;

	[Flags]
	public enum VO_CANDIDATE_FLAG
	{
		OMITTED = 1,
		SUPERFLUOUS = 2,
		SUBSTITUTED = 4,
		UNKNOWN = 8,
		ERASED = 16,
		EMPHASIZED = 32,
		OUT_OF_LEXICON = 64,
		PARTIAL = 128
	}
}
