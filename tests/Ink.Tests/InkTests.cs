/*
 * Drives a Microsoft.Ink InkCollector on a picture box by calling the box's mouse handlers
 * directly, then checks the collected stroke. Its points are kept in ink space at 2540 units per
 * inch, the renderer maps them back to pixels, and a Base64 save and load returns the same points
 * and the same bytes.
 */
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Ink;
using Xunit;

public class InkTests
{
    class Pad : PictureBox
    {
        /// <summary>
        /// A kind of 0 is mouse down, 1 is move, and any other value is up; all use the left button
        /// and one click, through the protected On* methods so no real input is needed.
        /// </summary>
        public void Mouse(int kind, int x, int y)
        {
            var e = new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);
            if (kind == 0) OnMouseDown(e); else if (kind == 1) OnMouseMove(e); else OnMouseUp(e);
        }
    }

    // As frmGround does: an ink collector on a picture box's handle, a stroke drawn with the
    // mouse, then the ink kept the way CDrawings keeps it (Save(Base64, Maximum)) and read back.
    [Fact]
    public void MouseDragBecomesInkSpaceStrokeThatSavesAndLoads()
    {
        using (var pad = new Pad { Size = new Size(200, 200) })
        using (var collector = new InkCollector(pad.Handle) { Enabled = true })
        {
            collector.DefaultDrawingAttributes.Color = Color.Red;
            collector.DefaultDrawingAttributes.Width = 100;
            int strokesAtMouseUp = -1;
            // The count is taken in MouseUp, so the stroke must already be in Ink when that event
            // is raised.
            collector.MouseUp += (s, e) => strokesAtMouseUp = collector.Ink.Strokes.Count;
            pad.Mouse(0, 10, 20);
            Assert.True(collector.CollectingInk);
            pad.Mouse(1, 50, 60);
            pad.Mouse(2, 90, 20);
            Assert.False(collector.CollectingInk);
            Assert.Equal(1, strokesAtMouseUp);

            Stroke stroke = collector.Ink.Strokes[0];
            Point[] points = stroke.GetPoints();
            Assert.Equal(3, points.Length);
            using (Graphics g = pad.CreateGraphics())
            {
                // At 96 dpi, x = 50 px gives 50 × 2540 / 96 = 1322.9, which rounds to 1323
                // ink-space units.
                Assert.Equal((int)System.Math.Round(50 * 2540 / g.DpiX), points[1].X);
                Point back = points[1];
                // InkSpaceToPixel converts the point in place through ref, back to the pixel it
                // was drawn at.
                collector.Renderer.InkSpaceToPixel(g, ref back);
                Assert.Equal(new Point(50, 60), back);
            }

            byte[] saved = collector.Ink.Save(PersistenceFormat.Base64, CompressionMode.Maximum);
            var loaded = new Ink();
            loaded.Load(saved);
            Assert.Equal(points, loaded.Strokes[0].GetPoints());
            // Saving the loaded ink gives byte for byte what was saved.
            Assert.Equal(saved, loaded.Save(PersistenceFormat.Base64, CompressionMode.Maximum));

            // Deleting the whole Strokes collection leaves the collector's ink empty.
            collector.Ink.DeleteStrokes(collector.Ink.Strokes);
            Assert.Equal(0, collector.Ink.Strokes.Count);
        }
    }
}
