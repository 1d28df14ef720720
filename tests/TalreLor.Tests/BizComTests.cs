/*
 * Tests the static helpers of CBizCom and CUtil: lookups in the string table by number, by enum
 * and by named constant, with a fallback across locales; growth of line thickness; reading an INI
 * key from DEFAULT_PATH; decoding zero-padded byte fields; and rotation, bounds and angle geometry
 * on fractional points.
 */
using System.Drawing;
using System.IO;
using System.Text;
using BizCom;
using TalreLor;
using Xunit;

public class BizComTests
{
    [Fact]
    public void StringIdsAndNamedConstantsGiveTheTableText()
    {
        Assert.Equal("OK", CBizCom.PSMGetString(1029));
        Assert.Equal("Password", CBizCom.PSMGetString((int)CBizCom.FUNC.PASSWORD));
        Assert.Equal("Copy", CBizCom.PSMGetString(PSMConst.PSM_COPY_MENU));
        // An id that is not in the table gives an empty string.
        Assert.Equal(string.Empty, CBizCom.PSMGetString(9999));
    }

    [Fact]
    public void AnotherLocaleFallsBackToEnglish()
    {
        try
        {
            // The locale is global state, so finally restores English for the other tests.
            CBizCom.SetLocale("Korean");
            // Korean still gives the English text for 1030, while the locale id changes.
            Assert.Equal("Cancel", CBizCom.PSMGetString(1030));
            Assert.Equal(1042, CBizCom.GetLocaleId());
        }
        finally
        {
            CBizCom.SetLocale("English");
        }
    }

    [Fact]
    public void RealThickGrowsWithItsIndexAndTheCanvas()
    {
        var canvas = new SizeF(1600, 900);
        // Thickness rises strictly at every step from index 0 up to index 5.
        for (int i = 1; i <= 5; i++)
            Assert.True(CBizCom.GetRealThick(i, canvas) > CBizCom.GetRealThick(i - 1, canvas));
        Assert.True(CBizCom.GetRealThick(2, new SizeF(2000, 1000)) > CBizCom.GetRealThick(2, new SizeF(1000, 500)));
    }

    [Fact]
    public void FileIniLoadReadsTheKeyOfItsSection()
    {
        string dir = Path.Combine(Path.GetTempPath(), "bizcom_ini_test");
        Directory.CreateDirectory(dir);
        // The second section puts spaces around "=", yet the value comes back as "Second book".
        File.WriteAllText(Path.Combine(dir, "Miralix.ini"), "[a1]\nbookName=First\n[b2]\nbookName = Second book\n");
        // DEFAULT_PATH is static and stays changed after this test.
        CBizCom.DEFAULT_PATH = dir;
        Assert.Equal("Second book", CBizCom.FileIniLoad("b2", "bookName"));
        // A section that is not in the file gives an empty string.
        Assert.Equal(string.Empty, CBizCom.FileIniLoad("c3", "bookName"));
    }

    [Fact]
    public void PaddedFieldsDecodeWithoutTheirZeroBytes()
    {
        var field = new byte[40];
        // Three Hangul characters take 9 UTF-8 bytes, and the other 31 bytes stay zero, which
        // TrimByte drops.
        Encoding.UTF8.GetBytes("홍길동").CopyTo(field, 0);
        Assert.Equal("홍길동", CBizCom.TrimByte(field));
        // Decoding stops at the first zero byte, so "junk" is dropped.
        Assert.Equal("10.0.0.5", CBizCom.TrimCutString(Encoding.ASCII.GetBytes("10.0.0.5\0junk")));
    }

    [Fact]
    public void RotateRectGivesTheBoundsOfTheTurnedCorners()
    {
        var rect = CUtil.RotateRect(new RectangleF(0, 0, 40, 20), new PointF(20, 10), System.Math.PI / 2);
        // Turning 40 × 20 by 90° about its center (20, 10) gives 20 × 40 around the same center: x
        // from 10 to 30 and y from −10 to 30.
        Assert.Equal(new RectangleF(10, -10, 20, 40), rect);
    }

    // The figures' geometry keeps fractions: rotation, bounds, and the angle's sign from small vectors;
    // the whole-pixel angle uses unrounded side lengths.
    [Fact]
    public void GeometryKeepsTheFractionsOfItsPoints()
    {
        // A half turn about the origin negates both coordinates; the comparison allows four
        // decimals because cos π is not exact.
        var turned = CUtil.RotatePoint(new PointF(0.75f, 0.25f), PointF.Empty, System.Math.PI);
        Assert.Equal(-0.75f, turned.X, 4);
        Assert.Equal(-0.25f, turned.Y, 4);
        // The bounds span 1.75 − 0.25 = 1.5 in width and 1 − 0.25 = 0.75 in height.
        Assert.Equal(new SizeF(1.5f, 0.75f), CUtil.GetRectFromPts(new[] { new PointF(0.25f, 0.25f), new PointF(1.75f, 1f) }).Size);
        double angle = 0;
        // Vectors of length 0.3 still give a result: −π/2 from (0, −0.3) to (0.3, 0).
        Assert.True(CUtil.GetAngle(new PointF(0, -0.3f), new PointF(0.3f, 0), PointF.Empty, ref angle));
        Assert.Equal(-System.Math.PI / 2, angle, 4);
        // The Point overload with (0, 10) and (10, 0) gives +π/2.
        Assert.True(CUtil.GetAngle(new Point(0, 10), new Point(10, 0), Point.Empty, ref angle));
        Assert.Equal(System.Math.PI / 2, angle, 6);
    }
}
