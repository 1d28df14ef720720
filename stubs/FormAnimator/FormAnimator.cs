// Stand-in for the FormAnimator window-animation helper, written from ToastForm's calls only: it slides
// the form open when it is shown and shut when it closes, in the current Direction, over the given time.
// Like a native window animation it runs to its end before the show or close goes on; it reveals the
// form through its Region instead of calling user32, so it also works under Mono.
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

public class FormAnimator
{
    public enum AnimationMethod { Slide }
    public enum AnimationDirection { Up, Down }

    private const int StepMs = 15;
    private readonly Form form;
    private readonly int duration;

    public AnimationDirection Direction { get; set; }

    public FormAnimator(Form form, AnimationMethod method, AnimationDirection direction, int duration)
    {
        this.form = form;
        this.duration = duration;
        Direction = direction;
        form.Shown += (s, e) => Slide(true);
        form.FormClosing += (s, e) => { if (!e.Cancel) Slide(false); };
    }

    // Opening, Down uncovers the form from its top edge downward and Up from its bottom edge upward;
    // closing, Up covers it from its bottom edge upward and Down from its top edge downward.
    private void Slide(bool opening)
    {
        int steps = System.Math.Max(1, duration / StepMs);
        for (int i = 1; i <= steps; i++)
        {
            int part = form.Height * (opening ? i : steps - i) / steps;
            bool fromTop = (Direction == AnimationDirection.Down) == opening;
            form.Region = new Region(fromTop ? new Rectangle(0, 0, form.Width, part)
                                             : new Rectangle(0, form.Height - part, form.Width, part));
            form.Update();
            Thread.Sleep(StepMs);
        }
        if (opening) form.Region = null;
    }
}
