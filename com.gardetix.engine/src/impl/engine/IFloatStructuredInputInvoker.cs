/*
 * Checks floating-point layout data (a coordinate resolution, a guide box, single or repeated
 * guide lines, strokes of x/y points and placed character objects) and forwards it to native
 * engine functions. Every public method follows one path: it validates its arguments and throws
 * before touching native memory, reads the engine and target native pointers, asks
 * Library.GetDelegateForInterfaceFunction for a function pointer by the IFACE number and a
 * function index, calls it, and on a false result calls Library.GetError with the engine pointer.
 * Stroke overloads either copy points into an interleaved managed buffer or pin the caller's
 * arrays in place, and describe either layout to native code through per-axis byte strides. The
 * class keeps no fields, so calls need no particular order.
 */
using com.gardetix.engine;
using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.engine
{
    /// <summary>
    /// Has no fields, so one instance can serve any number of targets. Each call looks up its
    /// native function afresh and carries nothing into the next call.
    /// </summary>
    public sealed class IFloatStructuredInputInvoker
        : IStructuredInputInvoker
    {
        #region Unmanaged delegates

        /// <summary>
        /// Every native entry point takes the engine pointer first and the target pointer second
        /// and uses the C calling convention. U1 marshalling maps its one-byte return value to
        /// bool, and the wrappers below treat false as failure.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetCoordinatesResolutionD(
            void* engine,
            void* target,
            float resolution);

        /// <summary>
        /// Guide box shape: four floats passed by value, x and y first, then width and height.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetGuideBoxD(
            void* engine,
            void* target,
            float x, float y, float width, float height);

        /// <summary>
        /// One-line guide form, which passes only a baseline value.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetGuideLines1D(
            void* engine,
            void* target,
            float baseline);

        /// <summary>
        /// Same as the one-line form plus the toMidline distance.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetGuideLines2D(
            void* engine,
            void* target,
            float baseline, float toMidline);

        /// <summary>
        /// Full single-guide form with a baseline and three distances. The wrapper has already
        /// required each distance to be finite and positive.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetGuideLines3D(
            void* engine,
            void* target,
            float baseline, float toMidline, float toAscender, float toDescender);

        /// <summary>
        /// Repeated-guide forms pass a uint count, the first baseline and a gap. The wrappers
        /// require a count above one and a positive gap.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetMultipleGuideLines1D(
            void* engine,
            void* target,
            uint count, float firstBaseline, float gap);

        /// <summary>
        /// Repeated form with toMidline added after the gap.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetMultipleGuideLines2D(
            void* engine,
            void* target,
            uint count, float firstBaseline, float gap, float toMidline);

        /// <summary>
        /// Repeated form carrying all three distances after the gap. The wrapper checks them
        /// against each other and against gap before this is called.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool SetMultipleGuideLines3D(
            void* engine,
            void* target,
            uint count, float firstBaseline, float gap, float toMidline, float toAscender, float toDescender);

        /// <summary>
        /// Stroke entry point with separate x and y pointers, each with its own byte stride (the
        /// distance in bytes from one value to the next), followed by the point count. The same
        /// native function can therefore read an interleaved buffer (stride 8), plain arrays
        /// (stride 4) or strided arrays (element stride × 4).
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool AddStrokeD(
            void* engine,
            void* target,
            float* x, UIntPtr xByteStride,
            float* y, UIntPtr yByteStride,
            uint pointCount);

        /// <summary>
        /// Same shape as AddStrokeD with a trailing signed stroke order, which the wrappers pass
        /// only when it is zero or more.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool AddStroke2D(
            void* engine,
            void* target,
            float* x, UIntPtr xByteStride,
            float* y, UIntPtr yByteStride,
            uint pointCount,
            Int32 strokeOrder);

        /// <summary>
        /// Character placement takes a third native pointer for the character object, followed by
        /// its box as four floats.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.U1)]
        private unsafe delegate bool AddCharacterD(
            void* engine,
            void* target,
            void* character,
            float x, float y, float width, float height);

        #endregion Unmanaged delegates

        #region Private constants

        /// <summary>
        /// Interface number given to Library.GetDelegateForInterfaceFunction, together with one
        /// function index below, to pick the native entry point for a given engine and target.
        /// </summary>
        const int IFACE = 160;

        /// <summary>
        /// Function indexes within that interface, one per delegate type. Each index must stay
        /// paired with its delegate, because the returned pointer is called with that delegate's
        /// argument list.
        /// </summary>
        const int SET_COORDINATE_RESOLUTION = 4;
        const int SET_GUIDE_BOX = 5;
        const int SET_GUIDE_LINES_1 = 6;
        const int SET_GUIDE_LINES_2 = 7;
        const int SET_GUIDE_LINES_3 = 8;
        const int SET_MULTIPLE_GUIDE_LINES_1 = 9;
        const int SET_MULTIPLE_GUIDE_LINES_2 = 10;
        const int SET_MULTIPLE_GUIDE_LINES_3 = 11;
        /// <summary>
        /// ADD_STROKE serves every stroke overload without an order argument, and ADD_STROKE_2
        /// serves every overload with one.
        /// </summary>
        const int ADD_STROKE = 12;
        const int ADD_STROKE_2 = 13;
        const int ADD_CHARACTER = 14;

        #endregion Private constants

        /// <summary>
        /// Nothing to set up, since the class holds no state.
        /// </summary>
        public IFloatStructuredInputInvoker()
        {
        }

        #region Set coordinate resolution

        /// <summary>
        /// Accepts only a finite resolution strictly above zero. For example, 0, −1, NaN and
        /// infinity all throw ArgumentException before any native pointer is read, while 0.5 goes
        /// through.
        /// </summary>
        public unsafe void SetCoordinateResolution(EngineObject target, float resolution)
        {
            // A null target throws NullReferenceException here and in every other method of this
            // class, before its Engine property would be dereferenced.
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            // NaN is tested before the sign check because every comparison with NaN is false. NaN
            // would otherwise slip past resolution <= 0.
            if (float.IsNaN(resolution))
                throw new ArgumentException("invalid resolution: NaN is not allowed");
            if (float.IsInfinity(resolution))
                throw new ArgumentException("invalid resolution: infinitely large magnitude is not allowed");
            if (resolution <= 0)
                throw new ArgumentException("invalid resolution: must be > 0");
            // The engine pointer is reached through target.Engine, so the target alone decides
            // which engine receives the call.
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            // The function pointer is looked up on every call and never cached. It is keyed by the
            // engine, the target, IFACE and the function index.
            var invoker = Library.GetDelegateForInterfaceFunction<SetCoordinatesResolutionD>(native_engine,
                                                                                             native_target,
                                                                                             IFACE,
                                                                                             SET_COORDINATE_RESOLUTION);
            var result = invoker(native_engine,
                                 native_target,
                                 resolution);
            // A false return means the native call failed, and Library.GetError is then called
            // with the engine pointer. Its result is not used here, and the method returns
            // normally unless that call throws.
            if (!result)
                Library.GetError(native_engine);
        }

        #endregion Set coordinate resolution

        #region Set guide box

        /// <summary>
        /// x and y may be any finite value, including zero or negative. Width and height must be
        /// finite and strictly positive: (−5, 0, 100, 40) passes, while (0, 0, 0, 40) throws on
        /// width.
        /// </summary>
        public unsafe void SetGuideBox(EngineObject target,
                                       float x, float y, float width, float height)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (float.IsNaN(x))
                throw new ArgumentException("invalid x: NaN is not allowed");
            if (float.IsInfinity(x))
                throw new ArgumentException("invalid x: infinitely large magnitude is not allowed");
            if (float.IsNaN(y))
                throw new ArgumentException("invalid y: NaN is not allowed");
            if (float.IsInfinity(y))
                throw new ArgumentException("invalid y: infinitely large magnitude is not allowed");
            if (float.IsNaN(width))
                throw new ArgumentException("invalid width: NaN is not allowed");
            if (float.IsInfinity(width))
                throw new ArgumentException("invalid width: infinitely large magnitude is not allowed");
            // Placed after the NaN and infinity tests so that each bad value gets its specific
            // message. A NaN width would not fail width <= 0.
            if (width <= 0)
                throw new ArgumentException("invalid width: must be > 0");
            if (float.IsNaN(height))
                throw new ArgumentException("invalid height: NaN is not allowed");
            if (float.IsInfinity(height))
                throw new ArgumentException("invalid height: infinitely large magnitude is not allowed");
            if (height <= 0)
                throw new ArgumentException("invalid height: must be > 0");
            // Pointers are read only after every argument check has passed, so a rejected call
            // never reaches native code.
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetGuideBoxD>(native_engine,
                                                                                native_target,
                                                                                IFACE,
                                                                                SET_GUIDE_BOX);
            var result = invoker(native_engine,
                                 native_target,
                                 x, y, width, height);
            // Failure handling is the same as for every other native call in this class:
            // Library.GetError with the engine pointer.
            if (!result)
                Library.GetError(native_engine);
        }

        #endregion Set guide box

        #region Set guide lines

        /// <summary>
        /// A baseline alone has no sign rule, so any finite value, including zero and negatives, is
        /// forwarded.
        /// </summary>
        public unsafe void SetGuideLines(EngineObject target,
                                         float baseline)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (float.IsNaN(baseline))
                throw new ArgumentException("invalid baseline: NaN is not allowed");
            if (float.IsInfinity(baseline))
                throw new ArgumentException("invalid baseline: infinitely large magnitude is not allowed");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetGuideLines1D>(native_engine,
                                                                                   native_target,
                                                                                   IFACE,
                                                                                   SET_GUIDE_LINES_1);
            var result = invoker(native_engine,
                                 native_target,
                                 baseline);
            if (!result)
                Library.GetError(native_engine);
        }

        /// <summary>
        /// Adds toMidline, which must be finite and above zero. Baseline keeps the looser rule of
        /// the one-argument form.
        /// </summary>
        public unsafe void SetGuideLines(EngineObject target,
                                         float baseline, float toMidline)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (float.IsNaN(baseline))
                throw new ArgumentException("invalid baseline: NaN is not allowed");
            if (float.IsInfinity(baseline))
                throw new ArgumentException("invalid baseline: infinitely large magnitude is not allowed");
            if (float.IsNaN(toMidline))
                throw new ArgumentException("invalid toMidline: NaN is not allowed");
            if (float.IsInfinity(toMidline))
                throw new ArgumentException("invalid toMidline: infinitely large magnitude is not allowed");
            // Zero is rejected as well as negative values, so a midline never coincides with the
            // baseline distance of zero.
            if (toMidline <= 0)
                throw new ArgumentException("invalid toMidline: must be > 0");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetGuideLines2D>(native_engine,
                                                                                   native_target,
                                                                                   IFACE,
                                                                                   SET_GUIDE_LINES_2);
            var result = invoker(native_engine,
                                 native_target,
                                 baseline, toMidline);
            if (!result)
                Library.GetError(native_engine);
        }

        /// <summary>
        /// toMidline, toAscender and toDescender must each be finite and positive, and toAscender
        /// must also exceed toMidline. toDescender is checked only for sign, not against the other
        /// distances.
        /// </summary>
        public unsafe void SetGuideLines(EngineObject target,
                                         float baseline, float toMidline, float toAscender, float toDescender)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (float.IsNaN(baseline))
                throw new ArgumentException("invalid baseline: NaN is not allowed");
            if (float.IsInfinity(baseline))
                throw new ArgumentException("invalid baseline: infinitely large magnitude is not allowed");
            if (float.IsNaN(toMidline))
                throw new ArgumentException("invalid toMidline: NaN is not allowed");
            if (float.IsInfinity(toMidline))
                throw new ArgumentException("invalid toMidline: infinitely large magnitude is not allowed");
            if (toMidline <= 0)
                throw new ArgumentException("invalid toMidline: must be > 0");
            if (float.IsNaN(toAscender))
                throw new ArgumentException("invalid toAscender: NaN is not allowed");
            if (float.IsInfinity(toAscender))
                throw new ArgumentException("invalid toAscender: infinitely large magnitude is not allowed");
            if (toAscender <= 0)
                throw new ArgumentException("invalid toAscender: must be > 0");
            // Runs after the positivity test on toAscender, so both values are finite and positive
            // by now. With midline 10, an ascender of 10 throws and 10.5 passes.
            if (toAscender <= toMidline)
                throw new ArgumentException("invalid toAscender: must be > toMidline");
            if (float.IsNaN(toDescender))
                throw new ArgumentException("invalid toDescender: NaN is not allowed");
            if (float.IsInfinity(toDescender))
                throw new ArgumentException("invalid toDescender: infinitely large magnitude is not allowed");
            if (toDescender <= 0)
                throw new ArgumentException("invalid toDescender: must be > 0");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetGuideLines3D>(native_engine,
                                                                                   native_target,
                                                                                   IFACE,
                                                                                   SET_GUIDE_LINES_3);
            // The four floats go to native code in the order of the parameter list: baseline,
            // toMidline, toAscender, toDescender.
            var result = invoker(native_engine,
                                 native_target,
                                 baseline, toMidline, toAscender, toDescender);
            if (!result)
                Library.GetError(native_engine);
        }

        #endregion Set guide lines

        #region Set multiple guide lines

        /// <summary>
        /// Needs at least two lines and a finite, positive gap. firstBaseline only has to be
        /// finite.
        /// </summary>
        public unsafe void SetMultipleGuideLines(EngineObject target,
                                                 uint count,
                                                 float firstBaseline, float gap)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            // count is unsigned, so this test rejects exactly 0 and 1.
            if (count <= 1)
                throw new ArgumentException("invalid count: must be > 1");
            if (float.IsNaN(firstBaseline))
                throw new ArgumentException("invalid firstBaseline: NaN is not allowed");
            if (float.IsInfinity(firstBaseline))
                throw new ArgumentException("invalid firstBaseline: infinitely large magnitude is not allowed");
            if (float.IsNaN(gap))
                throw new ArgumentException("invalid gap: NaN is not allowed");
            if (float.IsInfinity(gap))
                throw new ArgumentException("invalid gap: infinitely large magnitude is not allowed");
            // A gap of zero is rejected as well as negative gaps.
            if (gap <= 0)
                throw new ArgumentException("invalid gap: must be > 0");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetMultipleGuideLines1D>(native_engine,
                                                                                           native_target,
                                                                                           IFACE,
                                                                                           SET_MULTIPLE_GUIDE_LINES_1);
            var result = invoker(native_engine,
                                 native_target,
                                 count, firstBaseline, gap);
            if (!result)
                Library.GetError(native_engine);
        }

        /// <summary>
        /// Same rules as the previous form, plus toMidline, which must be positive and strictly
        /// less than gap. With gap 20, toMidline 19.9 passes and 20 throws.
        /// </summary>
        public unsafe void SetMultipleGuideLines(EngineObject target,
                                                 uint count,
                                                 float firstBaseline, float gap, float toMidline)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (count <= 1)
                throw new ArgumentException("invalid count: must be > 1");
            if (float.IsNaN(firstBaseline))
                throw new ArgumentException("invalid firstBaseline: NaN is not allowed");
            if (float.IsInfinity(firstBaseline))
                throw new ArgumentException("invalid firstBaseline: infinitely large magnitude is not allowed");
            if (float.IsNaN(gap))
                throw new ArgumentException("invalid gap: NaN is not allowed");
            if (float.IsInfinity(gap))
                throw new ArgumentException("invalid gap: infinitely large magnitude is not allowed");
            if (gap <= 0)
                throw new ArgumentException("invalid gap: must be > 0");
            if (float.IsNaN(toMidline))
                throw new ArgumentException("invalid toMidline: NaN is not allowed");
            if (float.IsInfinity(toMidline))
                throw new ArgumentException("invalid toMidline: infinitely large magnitude is not allowed");
            if (toMidline <= 0)
                throw new ArgumentException("invalid toMidline: must be > 0");
            // gap has already been checked as finite and positive, so this compares two valid
            // numbers.
            if (toMidline >= gap)
                throw new ArgumentException("invalid toMidline: must be < gap");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetMultipleGuideLines2D>(native_engine,
                                                                                         native_target,
                                                                                         IFACE,
                                                                                         SET_MULTIPLE_GUIDE_LINES_2);
            var result = invoker(native_engine,
                                 native_target,
                                 count, firstBaseline, gap, toMidline);
            if (!result)
                Library.GetError(native_engine);
        }

        /// <summary>
        /// Full repeated form. Beyond the earlier rules, it needs toAscender &gt; toMidline and
        /// toDescender &lt; gap − toAscender.
        /// </summary>
        public unsafe void SetMultipleGuideLines(EngineObject target,
                                                 uint count,
                                                 float firstBaseline, float gap, float toMidline, float toAscender, float toDescender)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (count <= 1)
                throw new ArgumentException("invalid count: must be > 1");
            if (float.IsNaN(firstBaseline))
                throw new ArgumentException("invalid firstBaseline: NaN is not allowed");
            if (float.IsInfinity(firstBaseline))
                throw new ArgumentException("invalid firstBaseline: infinitely large magnitude is not allowed");
            if (float.IsNaN(gap))
                throw new ArgumentException("invalid gap: NaN is not allowed");
            if (float.IsInfinity(gap))
                throw new ArgumentException("invalid gap: infinitely large magnitude is not allowed");
            if (gap <= 0)
                throw new ArgumentException("invalid gap: must be > 0");
            if (float.IsNaN(toMidline))
                throw new ArgumentException("invalid toMidline: NaN is not allowed");
            if (float.IsInfinity(toMidline))
                throw new ArgumentException("invalid toMidline: infinitely large magnitude is not allowed");
            if (toMidline <= 0)
                throw new ArgumentException("invalid toMidline: must be > 0");
            if (toMidline >= gap)
                throw new ArgumentException("invalid toMidline: must be < gap");
            if (float.IsNaN(toAscender))
                throw new ArgumentException("invalid toAscender: NaN is not allowed");
            if (float.IsInfinity(toAscender))
                throw new ArgumentException("invalid toAscender: infinitely large magnitude is not allowed");
            if (toAscender <= 0)
                throw new ArgumentException("invalid toAscender: must be > 0");
            // Same ordering rule as the single-guide form: the ascender distance must lie beyond
            // the midline distance.
            if (toAscender <= toMidline)
                throw new ArgumentException("invalid toAscender: must be > toMidline");
            if (float.IsNaN(toDescender))
                throw new ArgumentException("invalid toDescender: NaN is not allowed");
            if (float.IsInfinity(toDescender))
                throw new ArgumentException("invalid toDescender: infinitely large magnitude is not allowed");
            if (toDescender <= 0)
                throw new ArgumentException("invalid toDescender: must be > 0");
            // Worked example: gap 30, toMidline 8, toAscender 18 leave 30 − 18 = 12, so
            // toDescender must be below 12. A value of 12 throws and 11.9 passes. If toAscender ≥
            // gap, the difference is zero or negative, and since toDescender is already positive
            // this check always throws.
            if (toDescender >= gap - toAscender)
                throw new ArgumentException("invalid gap/toAscender/toDescender combination: gap - toAscender must be > toDescender");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<SetMultipleGuideLines3D>(native_engine,
                                                                                           native_target,
                                                                                           IFACE,
                                                                                           SET_MULTIPLE_GUIDE_LINES_3);
            // Six values follow the two pointers in the order AddStrokeD's sibling
            // SetMultipleGuideLines3D declares: count, firstBaseline, gap, toMidline, toAscender,
            // toDescender.
            var result = invoker(native_engine,
                                 native_target,
                                 count, firstBaseline, gap, toMidline, toAscender, toDescender);
            if (!result)
                Library.GetError(native_engine);
        }

        #endregion Set multiple guide lines

        #region Add stroke

        /// <summary>
        /// Pulls points one at a time through caller-supplied callbacks, copies them into a managed
        /// buffer and hands that buffer to native code. The callbacks run only after the native
        /// function pointer has been looked up.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     GetPointCount getPointCount,
                                     GetFloatX getFloatX, GetFloatY getFloatY)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (getPointCount == null)
                throw new NullReferenceException("invalid getPointCount delegate: null is not allowed");
            if (getFloatX == null)
                throw new NullReferenceException("invalid getIntX delegate: null is not allowed");
            if (getFloatY == null)
                throw new NullReferenceException("invalid getIntY delegate: null is not allowed");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStrokeD>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE);
            // getPointCount is called once. getFloatX and getFloatY are then each called once per
            // index from 0 to count − 1, X before Y for each point.
            uint count = getPointCount();
            // Interleaved layout: for count 3 the buffer is [x0, y0, x1, y1, x2, y2], six floats.
            float[] buffer = new float[2 * count];
            int b_idx = 0;
            for (uint n = 0; n < count; n++)
            {
                buffer[b_idx++] = getFloatX(n);
                buffer[b_idx++] = getFloatY(n);
            }
            // fixed pins the buffer so the garbage collector cannot move it while native code
            // reads through x and y. The pointers are valid only inside this block, so the call
            // and the failure check both sit inside it.
            fixed (float* x = buffer)
            {
                // y starts one float after x. With a byte stride of 8 (two 4-byte floats), point n
                // is read from buffer[2n] and buffer[2n + 1].
                float* y = x + 1;
                var result = invoker(native_engine,
                                     native_target,
                                     x, (UIntPtr)8, y, (UIntPtr)8, count);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Same interleaving as the callback overload. The count comes from stroke.PointCount, and
        /// the values come from GetX and GetY called with int indexes.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     IFloatStroke stroke)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (stroke == null)
                throw new NullReferenceException("invalid stroke: null is not allowed");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStrokeD>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE);
            // The count is converted to uint once and then used both to size the buffer and as the
            // point count given to native code.
            uint count = (uint)stroke.PointCount;
            float[] buffer = new float[2 * count];
            int b_idx = 0;
            for (uint n = 0; n < count; n++)
            {
                buffer[b_idx++] = stroke.GetX((int)n);
                buffer[b_idx++] = stroke.GetY((int)n);
            }
            fixed (float* x = buffer)
            {
                float* y = x + 1;
                // Byte strides match the callback overload because the buffer layout is identical.
                var result = invoker(native_engine,
                                     native_target,
                                     x, (UIntPtr)8, y, (UIntPtr)8, count);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Passes the caller's arrays directly, without copying. Stride 4 is one float, so point n
        /// is x[n] and y[n], and the point count is x.Length, which equals y.Length after the check
        /// below.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     float[] x,
                                     float[] y)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (x == null)
                throw new NullReferenceException("invalid x coordinate array: null is not allowed");
            if (y == null)
                throw new NullReferenceException("invalid y coordinate array: null is not allowed");
            // Equal lengths matter because a single count covers both arrays. A shorter y would be
            // read past its end.
            if (x.Length != y.Length)
                throw new ArgumentException("invalid x and y coordinate arrays: must have the same length");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStrokeD>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE);
            uint count = (uint)x.Length;
            // Both arrays stay pinned for the duration of the call. For empty arrays, C# fixed
            // yields null pointers, which are passed with a count of 0.
            fixed (float* x_ = x, y_ = y)
            {
                var result = invoker(native_engine,
                                     native_target,
                                     x_, (UIntPtr)4, y_, (UIntPtr)4, count);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Reads count points starting at x[xOffset] and y[yOffset], stored contiguously with
        /// stride 4. The checks keep both ranges inside their arrays before &amp;x[xOffset] is
        /// taken.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     float[] x, uint xOffset,
                                     float[] y, uint yOffset,
                                     uint count)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (x == null)
                throw new NullReferenceException("invalid x coordinate array: null is not allowed");
            if (y == null)
                throw new NullReferenceException("invalid y coordinate array: null is not allowed");
            // count is unsigned, so only zero is rejected here.
            if (count <= 0)
                throw new ArgumentException("invalid count: must be >= 0");
            if (x.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (y.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            // Offsets are tested before any element address is taken, so &x[xOffset] below cannot
            // index out of range.
            if (xOffset >= x.Length)
                throw new ArgumentException("invalid xOffset: out of range");
            if (yOffset >= y.Length)
                throw new ArgumentException("invalid yOffset: out of range");
            // Range check on the last point read. With x.Length 10 and xOffset 7, count may be at
            // most 3 (indexes 7, 8, 9), and count 4 throws.
            if (xOffset + count > x.Length || yOffset + count > y.Length)
                throw new ArgumentException("invalid count: out of range");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStrokeD>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE);
            // Taking an element's address pins the whole array. Native code then reads count
            // consecutive floats from that element onward.
            fixed (float* x_ = &x[xOffset], y_ = &y[yOffset])
            {
                var result = invoker(native_engine,
                                     native_target,
                                     x_, (UIntPtr)4, y_, (UIntPtr)4, count);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Strided form: point n is x[xOffset + n·xStride] and y[yOffset + n·yStride]. The byte
        /// stride given to native code is the element stride times 4, the size of a float.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     float[] x, uint xOffset, uint xStride,
                                     float[] y, uint yOffset, uint yStride,
                                     uint count)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (x == null)
                throw new NullReferenceException("invalid x coordinate array: null is not allowed");
            if (y == null)
                throw new NullReferenceException("invalid y coordinate array: null is not allowed");
            if (count <= 0)
                throw new ArgumentException("invalid count: must be >= 0");
            if (x.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (y.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (xOffset >= x.Length)
                throw new ArgumentException("invalid xOffset: out of range");
            // A stride of zero is rejected, so successive points never reuse one element.
            if (xStride < 1)
                throw new ArgumentException("invalid xStride: out of range");
            // Checks the index of the last point read. xOffset 2, xStride 3, count 4 read indexes
            // 2, 5, 8 and 11, so x needs at least 12 elements. count is at least 1 here, so count
            // − 1 does not wrap.
            if (xOffset + (count - 1) * xStride >= x.Length)
                throw new ArgumentException("invalid xOffset, xStride and count combination: out of range");
            if (yOffset >= y.Length)
                throw new ArgumentException("invalid yOffset: out of range");
            if (yStride < 1)
                throw new ArgumentException("invalid yStride: out of range");
            // Same last-index rule applied to y with its own offset and stride, so the two axes
            // can have different layouts in different arrays.
            if (yOffset + (count - 1) * yStride >= y.Length)
                throw new ArgumentException("invalid yOffset, yStride and count combination: out of range");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStrokeD>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE);
            fixed (float* x_ = &x[xOffset], y_ = &y[yOffset])
            {
                // Element strides become byte strides here: xStride 3 becomes 12 bytes and yStride
                // 1 becomes 4.
                var result = invoker(native_engine,
                                     native_target,
                                     x_, (UIntPtr)(xStride * 4), y_, (UIntPtr)(yStride * 4), count);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Ordered variant of the callback overload. It copies and interleaves the same way, but
        /// calls the ADD_STROKE_2 function and also passes strokeOrder.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     GetPointCount getPointCount,
                                     GetFloatX getFloatX, GetFloatY getFloatY,
                                     int strokeOrder)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (getPointCount == null)
                throw new NullReferenceException("invalid getPointCount delegate: null is not allowed");
            if (getFloatX == null)
                throw new NullReferenceException("invalid getIntX delegate: null is not allowed");
            if (getFloatY == null)
                throw new NullReferenceException("invalid getIntY delegate: null is not allowed");
            // Zero is accepted, and only negative orders throw. The test runs before the lookup
            // and before any callback is invoked.
            if (strokeOrder < 0)
                throw new ArgumentException("invalid stroke order: must be positive");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStroke2D>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE_2);
            // As in the unordered form, the callbacks run only after the function pointer has been
            // resolved.
            uint count = getPointCount();
            float[] buffer = new float[2 * count];
            int b_idx = 0;
            for (uint n = 0; n < count; n++)
            {
                buffer[b_idx++] = getFloatX(n);
                buffer[b_idx++] = getFloatY(n);
            }
            fixed (float* x = buffer)
            {
                float* y = x + 1;
                // strokeOrder goes last, after the point count, matching AddStroke2D.
                var result = invoker(native_engine,
                                     native_target,
                                     x, (UIntPtr)8, y, (UIntPtr)8, count, strokeOrder);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Ordered variant of the IFloatStroke overload. strokeOrder must be zero or more and is
        /// passed after the point count.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     IFloatStroke stroke,
                                     int strokeOrder)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (stroke == null)
                throw new NullReferenceException("invalid stroke: null is not allowed");
            if (strokeOrder < 0)
                throw new ArgumentException("invalid stroke order: must be positive");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStroke2D>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE_2);
            // Buffer sizing and the X-then-Y interleaving are the same as in the unordered
            // IFloatStroke overload.
            uint count = (uint)stroke.PointCount;
            float[] buffer = new float[2 * count];
            int b_idx = 0;
            for (uint n = 0; n < count; n++)
            {
                buffer[b_idx++] = stroke.GetX((int)n);
                buffer[b_idx++] = stroke.GetY((int)n);
            }
            fixed (float* x = buffer)
            {
                float* y = x + 1;
                var result = invoker(native_engine,
                                     native_target,
                                     x, (UIntPtr)8, y, (UIntPtr)8, count, strokeOrder);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Ordered variant of the two-array overload, which reads x[n] and y[n] in place with
        /// stride 4.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     float[] x,
                                     float[] y,
                                     int strokeOrder)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (x == null)
                throw new NullReferenceException("invalid x coordinate array: null is not allowed");
            if (y == null)
                throw new NullReferenceException("invalid y coordinate array: null is not allowed");
            if (x.Length != y.Length)
                throw new ArgumentException("invalid x and y coordinate arrays: must have the same length");
            // The order check runs after the array checks, so mismatched lengths are reported
            // first.
            if (strokeOrder < 0)
                throw new ArgumentException("invalid stroke order: must be positive");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStroke2D>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE_2);
            uint count = (uint)x.Length;
            fixed (float* x_ = x, y_ = y)
            {
                var result = invoker(native_engine,
                                     native_target,
                                     x_, (UIntPtr)4, y_, (UIntPtr)4, count, strokeOrder);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Ordered variant of the offset overload. The same offset and count rules apply, and then
        /// strokeOrder must be zero or more.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     float[] x, uint xOffset,
                                     float[] y, uint yOffset,
                                     uint count,
                                     int strokeOrder)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (x == null)
                throw new NullReferenceException("invalid x coordinate array: null is not allowed");
            if (y == null)
                throw new NullReferenceException("invalid y coordinate array: null is not allowed");
            if (count <= 0)
                throw new ArgumentException("invalid count: must be >= 0");
            if (x.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (y.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (xOffset >= x.Length)
                throw new ArgumentException("invalid xOffset: out of range");
            if (yOffset >= y.Length)
                throw new ArgumentException("invalid yOffset: out of range");
            if (xOffset + count > x.Length || yOffset + count > y.Length)
                throw new ArgumentException("invalid count: out of range");
            if (strokeOrder < 0)
                throw new ArgumentException("invalid stroke order: must be positive");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStroke2D>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE_2);
            // Element addresses are taken only after every range test has passed.
            fixed (float* x_ = &x[xOffset], y_ = &y[yOffset])
            {
                var result = invoker(native_engine,
                                     native_target,
                                     x_, (UIntPtr)4, y_, (UIntPtr)4, count, strokeOrder);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        /// <summary>
        /// Ordered variant of the strided overload. The rules and the byte-stride derivation are
        /// unchanged, and strokeOrder is passed last.
        /// </summary>
        public unsafe void AddStroke(EngineObject target,
                                     float[] x, uint xOffset, uint xStride,
                                     float[] y, uint yOffset, uint yStride,
                                     uint count,
                                     int strokeOrder)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (x == null)
                throw new NullReferenceException("invalid x coordinate array: null is not allowed");
            if (y == null)
                throw new NullReferenceException("invalid y coordinate array: null is not allowed");
            if (count <= 0)
                throw new ArgumentException("invalid count: must be >= 0");
            if (x.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (y.Length < count)
                throw new ArgumentException("invalid x: not enough elements");
            if (xOffset >= x.Length)
                throw new ArgumentException("invalid xOffset: out of range");
            if (xStride < 1)
                throw new ArgumentException("invalid xStride: out of range");
            if (xOffset + (count - 1) * xStride >= x.Length)
                throw new ArgumentException("invalid xOffset, xStride and count combination: out of range");
            if (yOffset >= y.Length)
                throw new ArgumentException("invalid yOffset: out of range");
            if (yStride < 1)
                throw new ArgumentException("invalid yStride: out of range");
            if (yOffset + (count - 1) * yStride >= y.Length)
                throw new ArgumentException("invalid yOffset, yStride and count combination: out of range");
            if (strokeOrder < 0)
                throw new ArgumentException("invalid stroke order: must be positive");
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddStroke2D>(native_engine,
                                                                              native_target,
                                                                              IFACE,
                                                                              ADD_STROKE_2);
            // Both arrays stay pinned for the whole native call. Native code reads them through
            // the offset element pointers with the strides computed below.
            fixed (float* x_ = &x[xOffset], y_ = &y[yOffset])
            {
                var result = invoker(native_engine,
                                     native_target,
                                     x_, (UIntPtr)(xStride * 4), y_, (UIntPtr)(yStride * 4), count, strokeOrder);
                if (!result)
                    Library.GetError(native_engine);
            }
        }

        #endregion Add stroke

        #region Add character

        /// <summary>
        /// Places an existing character object on the target with a box. The box may be all zeros;
        /// otherwise width and height must be strictly positive. x and y may be any finite value.
        /// </summary>
        public unsafe void AddCharacter(EngineObject target,
                                        EngineObject character,
                                        float x, float y, float width, float height)
        {
            if (target == null)
                throw new NullReferenceException("invalid target: null is not allowed");
            if (character == null)
                throw new NullReferenceException("invalid character: null is not allowed");
            if (float.IsNaN(x))
                throw new ArgumentException("invalid x: NaN is not allowed");
            if (float.IsInfinity(x))
                throw new ArgumentException("invalid x: infinitely large magnitude is not allowed");
            if (float.IsNaN(y))
                throw new ArgumentException("invalid y: NaN is not allowed");
            if (float.IsInfinity(y))
                throw new ArgumentException("invalid y: infinitely large magnitude is not allowed");
            if (float.IsNaN(width))
                throw new ArgumentException("invalid width: NaN is not allowed");
            if (float.IsInfinity(width))
                throw new ArgumentException("invalid width: infinitely large magnitude is not allowed");
            // The positivity rule is skipped only when all four box values equal zero. (0, 0, 0,
            // 0) passes, while (5, 0, 0, 0) throws because width is not above zero.
            if (x != 0 || y != 0 || width != 0 || height != 0)
                if (!(width > 0))
                    throw new ArgumentException("invalid width: must be > 0");
            if (float.IsNaN(height))
                throw new ArgumentException("invalid height: NaN is not allowed");
            if (float.IsInfinity(height))
                throw new ArgumentException("invalid height: infinitely large magnitude is not allowed");
            // Same all-zero exemption for height. (0, 0, 10, 0) throws here, because width is
            // non-zero but height is not above zero.
            if (x != 0 || y != 0 || width != 0 || height != 0)
                if (!(height > 0))
                    throw new ArgumentException("invalid height: must be > 0");
            // Called with both objects after the value checks and before any native pointer is
            // read.
            Library.CheckEngine(target, character);
            void* native_engine = target.Engine.NativeReference;
            void* native_target = target.NativeReference;
            // The character contributes only its own pointer. The engine pointer comes from the
            // target.
            void* native_character = character.NativeReference;
            var invoker = Library.GetDelegateForInterfaceFunction<AddCharacterD>(native_engine,
                                                                                 native_target,
                                                                                 IFACE,
                                                                                 ADD_CHARACTER);
            // The character pointer goes between the target pointer and the box, in the order
            // AddCharacterD declares.
            var result = invoker(native_engine,
                                 native_target,
                                 native_character,
                                 x, y, width, height);
            if (!result)
                Library.GetError(native_engine);
        }

        #endregion Add character
    }
}
