/*
 * Wraps a native structured-input object whose coordinates are floats. Callers can set a
 * coordinate resolution, a guide box and single or repeated guide lines, then append strokes and
 * characters. Create checks the engine and asks the native library for a new object. Every other
 * method passes its arguments unchanged, with this object as the target, to an invoker. The
 * inherited StructuredInput members work on the same native object, so strokes, characters and
 * strings added through either class go into one input.
 */
using System;
using com.gardetix.impl.engine;

namespace com.gardetix.engine {

public sealed class FloatStructuredInput : StructuredInput, IFloatStructuredInput {
  
  //{ IFloatStructuredInput invoker
  private readonly IFloatStructuredInputInvoker iFloatStructuredInputInvoker = new IFloatStructuredInputInvoker();
  //}

  public static unsafe FloatStructuredInput Create( Engine engine ) {
    if ( engine == null ) {
      throw new System.NullReferenceException( "invalid parent engine: null is not allowed" );
    }
    // Unlike Charset.Create, no initializer buffer is passed, and the engine check is the only
    // validation before the native call.
    return new FloatStructuredInput( engine, Library.CreateObject( engine.NativeReference, 108 ) );
  }

  public void SetCoordinateResolution( float resolution ) {
    iFloatStructuredInputInvoker.SetCoordinateResolution( this, resolution );
  }

  public void SetGuideBox( float x, float y, float width, float height ) {
    iFloatStructuredInputInvoker.SetGuideBox( this, x, y, width, height );
  }
  
  /// <summary>
  /// The three SetGuideLines overloads send one, two or four values. The shorter forms pass fewer
  /// arguments to the invoker rather than filling in defaults here.
  /// </summary>
  public void SetGuideLines( float baseline ) {
    iFloatStructuredInputInvoker.SetGuideLines( this, baseline );
  }
  
  public void SetGuideLines( float baseline, float toMidline ) {
    iFloatStructuredInputInvoker.SetGuideLines( this, baseline, toMidline );
  }
  
  public void SetGuideLines( float baseline, float toMidline, float toAscender, float toDescender ) {
    iFloatStructuredInputInvoker.SetGuideLines( this, baseline, toMidline, toAscender, toDescender );
  }
  
  /// <summary>
  /// These overloads take a line count, the first baseline and a gap, plus the same optional
  /// midline, ascender and descender offsets as SetGuideLines.
  /// </summary>
  public void SetMultipleGuideLines( uint count, float firstBaseline, float gap ) {
    iFloatStructuredInputInvoker.SetMultipleGuideLines( this, count, firstBaseline, gap );
  }
  
  public void SetMultipleGuideLines( uint count, float firstBaseline, float gap, float toMidline ) {
    iFloatStructuredInputInvoker.SetMultipleGuideLines( this, count, firstBaseline, gap, toMidline );
  }
  
  public void SetMultipleGuideLines( uint count, float firstBaseline, float gap, float toMidline, float toAscender, float toDescender ) {
    iFloatStructuredInputInvoker.SetMultipleGuideLines( this, count, firstBaseline, gap, toMidline, toAscender, toDescender );
  }

  /// <summary>
  /// A stroke can come from an IFloatStroke, from three callbacks (point count, x and y), or from x
  /// and y arrays with optional offsets, strides and an explicit count. Each form reaches the
  /// matching invoker AddStroke.
  /// </summary>
  public void AddStroke( IFloatStroke stroke ) {
    iFloatStructuredInputInvoker.AddStroke( this, stroke );
  }
  
  public void AddStroke( GetPointCount getPointCount, GetFloatX getFloatX, GetFloatY getFloatY ) {
    iFloatStructuredInputInvoker.AddStroke( this, getPointCount, getFloatX, getFloatY );
  }
  
  public void AddStroke( float[] x, float[] y ) {
    iFloatStructuredInputInvoker.AddStroke( this, x, y );
  }
  
  public void AddStroke( float[] x, uint xOffset, float[] y, uint yOffset, uint count ) {
    iFloatStructuredInputInvoker.AddStroke( this, x, xOffset, y, yOffset, count );
  }
  
  public void AddStroke( float[] x, uint xOffset, uint xStride, float[] y, uint yOffset, uint yStride, uint count ) {
    iFloatStructuredInputInvoker.AddStroke( this, x, xOffset, xStride, y, yOffset, yStride, count );
  }
  
  /// <summary>
  /// These five overloads mirror the five above, each adding a strokeOrder int as the last
  /// argument.
  /// </summary>
  public void AddStroke( IFloatStroke stroke, int strokeOrder ) {
    iFloatStructuredInputInvoker.AddStroke( this, stroke, strokeOrder );
  }
  
  public void AddStroke( GetPointCount getPointCount, GetFloatX getFloatX, GetFloatY getFloatY, int strokeOrder ) {
    iFloatStructuredInputInvoker.AddStroke( this, getPointCount, getFloatX, getFloatY, strokeOrder );
  }
  
  public void AddStroke( float[] x, float[] y, int strokeOrder ) {
    iFloatStructuredInputInvoker.AddStroke( this, x, y, strokeOrder );
  }
  
  public void AddStroke( float[] x, uint xOffset, float[] y, uint yOffset, uint count, int strokeOrder ) {
    iFloatStructuredInputInvoker.AddStroke( this, x, xOffset, y, yOffset, count, strokeOrder );
  }
  
  public void AddStroke( float[] x, uint xOffset, uint xStride, float[] y, uint yOffset, uint yStride, uint count, int strokeOrder ) {
    iFloatStructuredInputInvoker.AddStroke( this, x, xOffset, xStride, y, yOffset, yStride, count, strokeOrder );
  }

  public void AddCharacter( InputCharacter character ) {
    // With no box given, the character is added with x, y, width and height all 0.
    AddCharacter( character, 0, 0, 0, 0 );
  }

  public void AddCharacter( InputCharacter character, float x, float y, float width, float height ) {
    iFloatStructuredInputInvoker.AddCharacter( this, character, x, y, width, height );
  }

  /// <summary>
  /// Hides EngineObject.Acquire with the same call and only narrows the return type by a cast.
  /// </summary>
  public new FloatStructuredInput Acquire() {
    return (FloatStructuredInput)base.Acquire();
  }

  internal unsafe FloatStructuredInput( Engine engine, void *reference ) : base( engine, reference ) {
  }

}

}
