// Stand-in for Infragistics.Win's appearance types (Appearance, LinkedAppearance, DefaultableBoolean)
// from the commercial Infragistics WinForms library, which can't be had here. Only what
// CapturePage.Designer.vb sets: the values are kept, and the explorer bar stand-in draws with them plainly.
using System.Drawing;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }

    public class Appearance
    {
        public Appearance() { }

        public Appearance(string key, int id)
        {
            Key = key;
            Id = id;
        }

        public string Key { get; set; }
        public int Id { get; set; }
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public Color BorderColor { get; set; }
        public Color ForeColor { get; set; }
        // An image key of the owner's image list, or an Image.
        public object Image { get; set; }
    }

    // Stands for the Appearance of the same Id in the owning control's Appearances.
    public class LinkedAppearance : Appearance
    {
        public LinkedAppearance(int id)
        {
            Id = id;
        }
    }
}
