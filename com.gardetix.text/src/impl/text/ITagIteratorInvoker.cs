/*
 * Reads the type and the input range of the tag at a native tag iterator's position. Each method
 * checks the target, looks up the native function by interface id and index, and calls it with the
 * engine and target pointers.
 */
namespace com.gardetix.impl.text
{
	using System;
	using System.Runtime.InteropServices;

	using com.gardetix.engine;
	using com.gardetix.text;
	using com.gardetix.impl.engine;

	public sealed class ITagIteratorInvoker : IIteratorInvoker
	{
		/// <summary>
		/// Equals VO_TEXT_I.VO_ITagIterator.
		/// </summary>
		private const int IFACE = 405;
		private const int GET_TYPE = 2;
		private const int GET_INPUT_RANGE = 3;
		private const int GET_SCORE = 4;

		public ITagIteratorInvoker()
		{
		}

		public unsafe TagType GetType(EngineObject /*in*/ target)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			GetTypeD engine_ITagIterator_getType = Library.GetDelegateForInterfaceFunction<GetTypeD>(engine, pTarget, IFACE, GET_TYPE);
			int retVal = engine_ITagIterator_getType(engine, pTarget);
			// -1 is the failure value; any other int is cast to TagType without a range check.
			if ((retVal == -1)) {
				Library.GetError(engine);
			}
			return (TagType) retVal;
		}

		public unsafe voInputRangeElement[] GetInputRange(EngineObject /*in*/ target)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			GetInputRangeD engine_ITagIterator_getInputRange = Library.GetDelegateForInterfaceFunction<GetInputRangeD>(engine, pTarget, IFACE, GET_INPUT_RANGE);
			// Two-call pattern: the first call, made with count 0 and no element buffer, lets
			// native code report how many elements it has.
			voInputRange __range = new voInputRange();
			__range.count = 0;
			bool retVal = engine_ITagIterator_getInputRange(engine, pTarget, &__range);
			if (!retVal) {
				Library.GetError(engine);
			}
			// With a count of 3 this allocates three elements, pins them, and the second call
			// fills them in place; a count of 0 gives an empty array.
			voInputRangeElement[] _range__NATIVE_ = new voInputRangeElement[__range.count];
			fixed (voInputRangeElement* pRange = _range__NATIVE_) {
				__range.elements = pRange;
				retVal = engine_ITagIterator_getInputRange(engine, pTarget, &__range);
				if (!retVal) {
					Library.GetError(engine);
				}
				return _range__NATIVE_;
			}
		}

		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool GetInputRangeD(void* /*in*/ engine, void* /*in*/ target, voInputRange* /*in*/ range);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate int GetTypeD(void* /*in*/ engine, void* /*in*/ target);

	}
}
