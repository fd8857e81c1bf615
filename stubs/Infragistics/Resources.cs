// Stand-in for Infragistics.Win.UltraWinExplorerBar.Resources (the Infragistics explorer bar's
// string customizer), which can't be had here. SetCustomizedString keeps the text for every bar in the process.
using System.Collections.Generic;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public static class Resources
    {
        public static readonly ResourceCustomizer Customizer = new ResourceCustomizer();
    }

    public class ResourceCustomizer
    {
        private readonly Dictionary<string, string> strings = new Dictionary<string, string>();

        public void SetCustomizedString(string id, string text)
        {
            strings[id] = text;
        }
    }
}
