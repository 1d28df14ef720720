// Stand-in for the ZBobb AlphaBlendTextBox control, written from the program's designer code only: a plain
// Windows Forms text box that keeps the background alpha it is given.
using System.Windows.Forms;

namespace ZBobb
{
    public class AlphaBlendTextBox : TextBox
    {
        public int BackAlpha { get; set; }
    }
}
