/*
 * Declares a structured input fed with float coordinates. Callers set a coordinate resolution, a
 * guide box or guide lines, then add strokes or whole characters. Strokes can come from an
 * IFloatStroke, from callbacks, or from parallel x and y arrays.
 */
namespace com.gardetix.engine
{
  public interface IFloatStructuredInput
    : IStructuredInput
  {
    void SetCoordinateResolution (float resolution);

    void SetGuideBox (float x, float y, float width, float height);

    void SetGuideLines (float baseline);

    /// <summary>
    /// The SetGuideLines overloads add, in turn, a midline offset and then ascender and descender
    /// offsets to the baseline.
    /// </summary>
    void SetGuideLines (float baseline, float toMidline);

    void SetGuideLines (float baseline, float toMidline, float toAscender, float toDescender);

    /// <summary>
    /// These overloads take a line count, a first baseline and a gap, plus the same optional
    /// offsets as SetGuideLines.
    /// </summary>
    void SetMultipleGuideLines (uint count, float firstBaseline, float gap);

    void SetMultipleGuideLines (uint count, float firstBaseline, float gap, float toMidline);

    void SetMultipleGuideLines (uint count, float firstBaseline, float gap, float toMidline, float toAscender, float toDescender);

    void AddStroke (IFloatStroke stroke);

    /// <summary>
    /// This form reads the stroke through callbacks: getPointCount gives the number of points, and
    /// getFloatX and getFloatY give each coordinate by index.
    /// </summary>
    void AddStroke (GetPointCount getPointCount, GetFloatX getFloatX, GetFloatY getFloatY);

    void AddStroke (float[] x, float[] y);

    void AddStroke (float[] x, uint xOffset, float[] y, uint yOffset, uint count);

    void AddStroke (float[] x, uint xOffset, uint xStride, float[] y, uint yOffset, uint yStride, uint count);

    /// <summary>
    /// Each AddStroke form above has a twin here that takes an extra int strokeOrder.
    /// </summary>
    void AddStroke (IFloatStroke stroke, int strokeOrder);

    void AddStroke (GetPointCount getPointCount, GetFloatX getFloatX, GetFloatY getFloatY, int strokeOrder);

    void AddStroke (float[] x, float[] y, int strokeOrder);

    void AddStroke (float[] x, uint xOffset, float[] y, uint yOffset, uint count, int strokeOrder);

    void AddStroke (float[] x, uint xOffset, uint xStride, float[] y, uint yOffset, uint yStride, uint count, int strokeOrder);

    void AddCharacter (InputCharacter character);

    void AddCharacter (InputCharacter character, float x, float y, float width, float height);
  }
}
