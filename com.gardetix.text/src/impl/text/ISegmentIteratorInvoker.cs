/*
 * Reads per-segment data from a segment iterator through native slots 2 to 5 of interface 356: the
 * input range elements, the selected candidate's index, the resemblance score and the candidates.
 * It derives from IIteratorInvoker, and the slot numbers used here begin at 2. Each method
 * resolves its delegate from the engine and target handles, calls it, and routes that slot's
 * failure signal to Library.GetError. The failure signals are false, -1, a negative score or a
 * null pointer.
 */
namespace com.gardetix.impl.text
{
	using com.gardetix.impl.engine;

	using System;
	using System.Runtime.InteropServices;

	public sealed class ISegmentIteratorInvoker : com.gardetix.impl.engine.IIteratorInvoker
	{
		private const int IFACE = 356;

		private const int GET_INPUT_RANGE = 2;

		private const int GET_SELECTED_CANDIDATE_INDEX = 3;

		private const int GET_RESEMBLANCE_SCORE = 4;

		private const int GET_CANDIDATES = 5;

		/// <summary>
		/// Two-call protocol. The first call, with count 0 and a null elements pointer, reports how
		/// many elements exist; an array of that size is then pinned and passed back for native
		/// code to fill. For example, a reported count of 3 allocates three elements, and the
		/// second call writes into them.
		/// </summary>
		public unsafe voInputRangeElement[] GetInputRange(com.gardetix.engine.EngineObject target)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			ISegmentIteratorInvoker.GetInputRangeD getInputRange = Library.GetDelegateForInterfaceFunction<ISegmentIteratorInvoker.GetInputRangeD>(engine, nativeReference, ISegmentIteratorInvoker.IFACE, 2);
			voInputRange voinputRange;
			voinputRange = default(voInputRange);
			voinputRange.count = 0u;
			bool flag = getInputRange(engine, nativeReference, &voinputRange);
			if (!flag)
			{
				Library.GetError(engine);
			}
			// The count reported by the first call sizes the array and stays in the struct for the
			// second call. A count of 0 gives an empty array, and fixed over an empty array yields
			// a null pointer, so the second call again sees null elements.
			voInputRangeElement[] array = new voInputRangeElement[(long)voinputRange.count];
			fixed (voInputRangeElement* ptr = array)
			{
				voinputRange.elements = ptr;
				flag = getInputRange(engine, nativeReference, &voinputRange);
				if (!flag)
				{
					Library.GetError(engine);
				}
				// Returning from inside fixed ends the pinning; the array itself remains an
				// ordinary managed object for the caller.
				return array;
			}
		}

		/// <summary>
		/// -1 is the failure value; any other int is cast to uint, so indices 0, 1, 2 and so on
		/// come back unchanged.
		/// </summary>
		public unsafe uint GetSelectedCandidateIndex(com.gardetix.engine.EngineObject target)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			ISegmentIteratorInvoker.GetSelectedCandidateIndexD getSelectedCandidateIndex = Library.GetDelegateForInterfaceFunction<ISegmentIteratorInvoker.GetSelectedCandidateIndexD>(engine, nativeReference, ISegmentIteratorInvoker.IFACE, 3);
			int num = getSelectedCandidateIndex(engine, nativeReference);
			if (num == -1)
			{
				Library.GetError(engine);
			}
			return (uint)num;
		}

		/// <summary>
		/// As in IRecognitionResultInvoker, only a negative score counts as failure, so 0f is
		/// returned as a valid result.
		/// </summary>
		public unsafe float GetResemblanceScore(com.gardetix.engine.EngineObject target)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			ISegmentIteratorInvoker.GetResemblanceScoreD getResemblanceScore = Library.GetDelegateForInterfaceFunction<ISegmentIteratorInvoker.GetResemblanceScoreD>(engine, nativeReference, ISegmentIteratorInvoker.IFACE, 4);
			float num = getResemblanceScore(engine, nativeReference);
			if (num < 0f)
			{
				Library.GetError(engine);
			}
			return num;
		}

		/// <summary>
		/// A null target surfaces as a NullReferenceException when target.Engine is read; a pointer
		/// from slot 5 is wrapped as a CandidateIterator.
		/// </summary>
		public unsafe com.gardetix.text.CandidateIterator GetCandidates(com.gardetix.engine.EngineObject target)
		{
			com.gardetix.engine.Engine engine = target.Engine;
			void* nativeReference = engine.NativeReference;
			void* nativeReference2 = target.NativeReference;
			ISegmentIteratorInvoker.GetCandidatesD getCandidates = Library.GetDelegateForInterfaceFunction<ISegmentIteratorInvoker.GetCandidatesD>(nativeReference, nativeReference2, ISegmentIteratorInvoker.IFACE, 5);
			void* ptr = getCandidates(nativeReference, nativeReference2);
			if (ptr == null)
			{
				Library.GetError(nativeReference);
			}
			return (com.gardetix.text.CandidateIterator)EngineObjectFactory.Create(engine, ptr);
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate void* GetCandidatesD(void* engine, void* target);

		/// <summary>
		/// The range struct is passed by pointer so native code can write the count on the first
		/// call and fill the elements on the second; the bool return is read as one byte.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private unsafe delegate bool GetInputRangeD(void* engine, void* target, voInputRange* range);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate float GetResemblanceScoreD(void* engine, void* target);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate int GetSelectedCandidateIndexD(void* engine, void* target);
	}
}
