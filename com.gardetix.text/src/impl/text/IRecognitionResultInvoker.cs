/*
 * Reads a recognition result's resemblance score and its candidates through two native slots of
 * interface 354. A negative score and a null candidate pointer are the failure signals that lead
 * to Library.GetError. A candidate pointer is wrapped by EngineObjectFactory.Create and cast to
 * CandidateIterator.
 */
namespace com.gardetix.impl.text
{
	using com.gardetix.impl.engine;

	using System;
	using System.Runtime.InteropServices;

	public sealed class IRecognitionResultInvoker
	{
		private const int IFACE = 354;

		private const int GET_RESEMBLANCE_SCORE = 0;

		private const int GET_CANDIDATES = 1;

		/// <summary>
		/// Negative values mark failure, so 0f counts as a valid score: 0.0f is returned as is,
		/// while -1f takes the error path first.
		/// </summary>
		public unsafe float GetResemblanceScore(com.gardetix.engine.EngineObject target)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid recognition target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			IRecognitionResultInvoker.GetResemblanceScoreD getResemblanceScore = Library.GetDelegateForInterfaceFunction<IRecognitionResultInvoker.GetResemblanceScoreD>(engine, nativeReference, IRecognitionResultInvoker.IFACE, 0);
			float num = getResemblanceScore(engine, nativeReference);
			if (num < 0f)
			{
				Library.GetError(engine);
			}
			return num;
		}

		/// <summary>
		/// A null target surfaces as a NullReferenceException when target.Engine is read. A pointer
		/// from slot 1 is wrapped with the managed engine, not the raw engine handle.
		/// </summary>
		public unsafe com.gardetix.text.CandidateIterator GetCandidates(com.gardetix.engine.EngineObject target)
		{
			com.gardetix.engine.Engine engine = target.Engine;
			void* nativeReference = engine.NativeReference;
			void* nativeReference2 = target.NativeReference;
			IRecognitionResultInvoker.GetCandidatesD getCandidates = Library.GetDelegateForInterfaceFunction<IRecognitionResultInvoker.GetCandidatesD>(nativeReference, nativeReference2, IRecognitionResultInvoker.IFACE, 1);
			void* ptr = getCandidates(nativeReference, nativeReference2);
			if (ptr == null)
			{
				Library.GetError(nativeReference);
			}
			return (com.gardetix.text.CandidateIterator)EngineObjectFactory.Create(engine, ptr);
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate void* GetCandidatesD(void* engine, void* target);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate float GetResemblanceScoreD(void* engine, void* target);
	}
}
