// Stand-in for the gCursorLib drag-cursor component (gCursor, TextShadower), written from the program's
// designer code only. It keeps the settings that the designer makes and draws no cursor; the program
// never shows it.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace gCursorLib
{
    public class gCursor : Component
    {
        public enum eEffect { Circle }
        public enum eScrolling { Free }
        public enum eTextAutoFit { None }
        public enum eTextFade { None }
        public enum eType { Image }

        public gCursor(IContainer container)
        {
            container?.Add(this);
        }

        public bool gBlackBitBack { get; set; }
        public bool gBoxShadow { get; set; }
        public Bitmap gCursorImage { get; set; }
        public eEffect gEffect { get; set; }
        public Font gFont { get; set; }
        public ContentAlignment gHotSpot { get; set; }
        public int gIBTransp { get; set; }
        public Image gImage { get; set; }
        public Color gImageBorderColor { get; set; }
        public Size gImageBox { get; set; }
        public Color gImageBoxColor { get; set; }
        public int gITransp { get; set; }
        public eScrolling gScrolling { get; set; }
        public bool gShowImageBox { get; set; }
        public bool gShowTextBox { get; set; }
        public int gTBTransp { get; set; }
        public string gText { get; set; }
        public ContentAlignment gTextAlignment { get; set; }
        public eTextAutoFit gTextAutoFit { get; set; }
        public Color gTextBorderColor { get; set; }
        public Size gTextBox { get; set; }
        public Color gTextBoxColor { get; set; }
        public Color gTextColor { get; set; }
        public eTextFade gTextFade { get; set; }
        public bool gTextMultiline { get; set; }
        public bool gTextShadow { get; set; }
        public Color gTextShadowColor { get; set; }
        public TextShadower gTextShadower { get; set; }
        public int gTTransp { get; set; }
        public eType gType { get; set; }
    }

    public class TextShadower
    {
        public ContentAlignment Alignment { get; set; }
        public float Blur { get; set; }
        public Font Font { get; set; }
        public PointF Offset { get; set; }
        public Padding Padding { get; set; }
        public Color ShadowColor { get; set; }
        public int ShadowTransp { get; set; }
        public string Text { get; set; }
        public Color TextColor { get; set; }
    }
}
