// Stand-in for the CButtonLib button control (CButton, cBlendItems, DesignerRectTracker), written from the
// program's designer code only: a plain Windows Forms button that keeps the designer's settings and paints
// with the solid fill colour.
using System.Drawing;
using System.Windows.Forms;

namespace CButtonLib
{
    public class CButton : Button
    {
        public Color BorderColor { get; set; }
        public DesignerRectTracker CenterPtTracker { get; set; }
        public DesignerRectTracker FocusPtTracker { get; set; }
        public cBlendItems ColorFillBlend { get; set; }
        public Color ColorFillSolid
        {
            get { return BackColor; }
            set { BackColor = value; }
        }
        public Padding TextMargin { get; set; }
        public bool TextShadowShow { get; set; }
    }

    public class cBlendItems
    {
        public Color[] iColor { get; set; }
        public float[] iPoint { get; set; }
    }

    public class DesignerRectTracker
    {
        public bool IsActive { get; set; }
        public RectangleF TrackerRectangle { get; set; }
    }
}
