/*
 * Gets a tag iterator from a native tag list and wraps the returned native pointer in a managed
 * object through EngineObjectFactory.Create.
 */
namespace com.gardetix.impl.text
{
	using System;
	using System.Runtime.InteropServices;

	using com.gardetix.engine;
	using com.gardetix.text;
	using com.gardetix.impl.engine;

	public sealed class ITagListInvoker
	{
		private const int IFACE = 404;
		private const int GET_ITERATOR = 0;

		public ITagListInvoker()
		{
		}

		public unsafe TagIterator GetIterator(EngineObject /*in*/ target)
		{
			// The Engine object is kept, not just its pointer, because the factory needs it to
			// build the wrapper.
			Engine engine_engine = target.Engine;
			void* engine = engine_engine.NativeReference;
			void* pTarget = target.NativeReference;
			GetIteratorD engine_ITagList_getIterator = Library.GetDelegateForInterfaceFunction<GetIteratorD>(engine, pTarget, IFACE, GET_ITERATOR);
			void* retVal = engine_ITagList_getIterator(engine, pTarget);
			// A null pointer marks failure, and the error is looked up on the engine.
			if (((IntPtr) retVal == IntPtr.Zero)) {
				Library.GetError(engine);
			}
			// ServiceInitializer registers TagIterator with this factory under VO_TagIterator.
			return (TagIterator) EngineObjectFactory.Create(engine_engine, retVal);
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate void* /*out*/ GetIteratorD(void* /*in*/ engine, void* /*in*/ target);

	}
}
