// Stand-in for the PowerPoint interop types that COfficeMan declares: a presentation, its slides and their master.
// No PowerPoint runs here: a presentation made by this stand-in holds no slides, and exporting a slide writes nothing.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.PowerPoint
{
    public class ApplicationClass
    {
    }

    public class Master
    {
        public float Width { get; set; }
        public float Height { get; set; }
    }

    public class Slide
    {
        public Master Master { get; } = new Master();

        public void Export(string fileName, string filterName, int scaleWidth = 0, int scaleHeight = 0)
        {
        }
    }

    public class Slides
    {
        private readonly List<Slide> items = new List<Slide>();

        public int Count => items.Count;

        // Slides are numbered from 1, as in PowerPoint.
        public Slide this[int index] => items[index - 1];
    }

    public class Presentation
    {
        public Slides Slides { get; } = new Slides();

        public void Close()
        {
        }
    }
}
