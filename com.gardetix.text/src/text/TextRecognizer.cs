/*
 * Recognizes text in content fields. Process rejects null and any field whose native type fails a
 * compatibility check, then hands the field to an invoker. The recognizer's settings are native
 * properties on the same object, each read and written by a numeric key with a fixed byte size.
 * Each Reset method sends a null value pointer under its property's key and size. Engine objects
 * can also be attached, through the same invoker pattern as the other attach targets.
 */
using System;

using com.gardetix.impl.engine;
using com.gardetix.impl.text;
using com.gardetix.impl.document;

using EngineObject = com.gardetix.engine.EngineObject;
using Engine = com.gardetix.engine.Engine;
using Progress = com.gardetix.engine.Progress;
using InvalidObjectException = com.gardetix.engine.InvalidObjectException;

namespace com.gardetix.text
{
	public unsafe class TextRecognizer : EngineObject, com.gardetix.engine.IAttachTarget, com.gardetix.document.IContentFieldProcessor
	{
		public const int DEFAULT_CHARACTER_LIST_SIZE = 2;
		public const int DEFAULT_WORD_LIST_SIZE = 2;
		public const int DEFAULT_TEXT_LIST_SIZE = 2;
		/// <summary>
		/// Rejects a null engine before engine.NativeReference is read, then wraps a native object
		/// made by Library.CreateObject.
		/// </summary>
		public static TextRecognizer Create(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invalid parent engine: null is not allowed");
			}
			return new TextRecognizer(engine, com.gardetix.impl.engine.Library.CreateObject(engine.NativeReference, 304));
		}
		public SpeedQualityCompromise SpeedQualityCompromise
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19660800, &nativeResult, 1);
				return (SpeedQualityCompromise)nativeResult;
			}
			set
			{
				// Same key and one-byte size as HandwritingContext's SpeedQualityCompromise; the
				// enum is narrowed to a byte, so only its low 8 bits are stored.
				byte nativeValue = (byte)value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19660800, &nativeValue, 1);
			}
		}
		public void ResetSpeedQualityCompromise()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19660800, null, 1);
		}
		public uint CharacterCandidateListSize
		{
			get
			{
				uint nativeResult;
				// Read as a 4-byte uint; keys 19726337, 19726338 and 19726339 serve the character,
				// word and text list sizes in that order.
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726337, &nativeResult, 4);
				return nativeResult;
			}
			set
			{
				// Values 0 to 20 pass; 21 or more throws ArgumentException before any native call,
				// so a rejected value never changes the stored size. The word and text list sizes
				// follow the same rule.
				if(20 < value)
				{
					throw new ArgumentException("invalid value: must be <= 20");
				}
				uint nativeValue = value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726337, &nativeValue, 4);
			}
		}
		public void ResetCharacterCandidateListSize()
		{
			// Null value pointer with the key and 4-byte size that the getter and setter use.
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726337, null, 4);
		}
		public uint WordCandidateListSize
		{
			get
			{
				uint nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726338, &nativeResult, 4);
				return nativeResult;
			}
			set
			{
				if(20 < value)
				{
					throw new ArgumentException("invalid value: must be <= 20");
				}
				uint nativeValue = value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726338, &nativeValue, 4);
			}
		}
		public void ResetWordCandidateListSize()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726338, null, 4);
		}
		public uint TextCandidateListSize
		{
			get
			{
				uint nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726339, &nativeResult, 4);
				return nativeResult;
			}
			set
			{
				if(20 < value)
				{
					throw new ArgumentException("invalid value: must be <= 20");
				}
				uint nativeValue = value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726339, &nativeValue, 4);
			}
		}
		public void ResetTextCandidateListSize()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726339, null, 4);
		}
		public bool DiscardCaseVariations
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726340, &nativeResult, 1);
				// Any nonzero byte reads as true; the setter writes exactly 1 or 0, and the other
				// boolean settings do the same.
				return 0 != nativeResult;
			}
			set
			{
				byte nativeValue = value ? (byte)1 : (byte)0;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726340, &nativeValue, 1);
			}
		}
		public void ResetDiscardCaseVariations()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726340, null, 1);
		}
		public CasingScheme OverrideCasingScheme
		{
			get
			{
				uint nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726342, &nativeResult, 4);
				// The enum is cast straight from the 4-byte uint, so a value the enum does not
				// name comes back as an unnamed CasingScheme rather than as an error.
				return (CasingScheme)nativeResult;
			}
			set
			{
				uint nativeValue = (uint)value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726342, &nativeValue, 4);
			}
		}
		public void ResetOverrideCasingScheme()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726342, null, 4);
		}
		public AccentuationScheme OverrideAccentuationScheme
		{
			get
			{
				uint nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726343, &nativeResult, 4);
				return (AccentuationScheme)nativeResult;
			}
			set
			{
				uint nativeValue = (uint)value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726343, &nativeValue, 4);
			}
		}
		public void ResetOverrideAccentuationScheme()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726343, null, 4);
		}
		public byte GlyphDistortion
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726345, &nativeResult, 1);
				return nativeResult;
			}
			set
			{
				// The parameter's own address is passed, which C# allows without fixed because
				// value is a local; all 256 byte values are sent with no range check.
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726345, &value, 1);
			}
		}
		public void ResetGlyphDistortion()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726345, null, 1);
		}
		public byte SpellingDistortion
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726346, &nativeResult, 1);
				return nativeResult;
			}
			set
			{
				// Same pattern as GlyphDistortion under its own key: the full 0 to 255 range goes
				// through unchecked.
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726346, &value, 1);
			}
		}
		public void ResetSpellingDistortion()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726346, null, 1);
		}
		public bool EnableOutOfLexicon
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726347, &nativeResult, 1);
				return 0 != nativeResult;
			}
			set
			{
				byte nativeValue = value ? (byte)1 : (byte)0;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726347, &nativeValue, 1);
			}
		}
		public void ResetEnableOutOfLexicon()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726347, null, 1);
		}
		public bool DiscardAccentuationVariations
		{
			get
			{
				byte nativeResult;
				// This key sits between the accentuation-scheme and glyph-distortion keys, not
				// after EnableOutOfLexicon. Matching getters, setters and resets must go by key
				// rather than by declaration order.
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726344, &nativeResult, 1);
				return 0 != nativeResult;
			}
			set
			{
				byte nativeValue = value ? (byte)1 : (byte)0;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726344, &nativeValue, 1);
			}
		}
		public void ResetDiscardAccentuationVariations()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726344, null, 1);
		}
		public bool EnableRotatedText
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19726348, &nativeResult, 1);
				return 0 != nativeResult;
			}
			set
			{
				byte nativeValue = value ? (byte)1 : (byte)0;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726348, &nativeValue, 1);
			}
		}
		public void ResetEnableRotatedText()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19726348, null, 1);
		}
		public uint AttachedCount
		{
			get
			{
				// Attach members forward this recognizer to the shared attach invoker; the index
				// in GetAttachedAt is not checked here.
				return iAttachTargetInvoker.GetAttachedCount(this);
			}
		}
		public void Attach(EngineObject obj)
		{
			iAttachTargetInvoker.Attach(this, obj);
		}
		public void Detach(EngineObject obj)
		{
			iAttachTargetInvoker.Detach(this, obj);
		}
		public EngineObject GetAttachedAt(uint index)
		{
			return iAttachTargetInvoker.GetAttachedAt(this, index);
		}
		public void Process(EngineObject field)
		{
			// Delegates to the checked overload with a null Progress, so both paths run the same
			// validation.
			Process(field, (Progress)null);
		}
		public void Process(EngineObject field, Progress progress)
		{
			// The null check comes first because field.NativeReference is read below; a null field
			// fails with this message.
			if(null == field)
			{
				throw new NullReferenceException("invalid field: null is not allowed");
			}
			void * engineNativeReference = Engine.NativeReference;
			void * fieldNativeReference = field.NativeReference;
			// The field's native type is looked up through the engine and tested with IsCompatible
			// against a fixed numeric code; a failing field throws before reaching the invoker.
			if(!com.gardetix.impl.engine.Library.IsCompatible(engineNativeReference, com.gardetix.impl.engine.Library.GetType(engineNativeReference, fieldNativeReference), 3204))
			{
				throw new InvalidObjectException("invalid field: must have class com.gardetix.document.ContentField");
			}
			// Only fields that passed both checks reach the invoker, together with the optional
			// progress.
			iContentFieldProcessorInvoker.Process(this, field, progress);
		}
		/// <summary>
		/// Returns the TextRecognizer type, like the other engine objects' typed Acquire.
		/// </summary>
		public new TextRecognizer Acquire()
		{
			return (TextRecognizer)base.Acquire();
		}
		/// <summary>
		/// Internal, so only code in this assembly can wrap a native reference directly.
		/// </summary>
		internal TextRecognizer(Engine engine, void * reference) : base(engine, reference)
		{
		}
		/// <summary>
		/// Static invokers are shared by all recognizers, and each call passes the recognizer as
		/// its first argument.
		/// </summary>
		static readonly IAttachTargetInvoker iAttachTargetInvoker = new IAttachTargetInvoker();
		static readonly IContentFieldProcessorInvoker iContentFieldProcessorInvoker = new IContentFieldProcessorInvoker();
	}
}
