// Stand-in for the groups of Infragistics' explorer bar (UltraExplorerBarGroup, its settings and
// collection, UltraExplorerBarContainerControl), which can't be had here. A group names the container
// it shows; ComponentResourceManager.ApplyResources sets its Text through the public property.
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public class UltraExplorerBarGroup
    {
        private string text;
        private bool visible = true;
        internal UltraExplorerBar Bar;

        public UltraExplorerBarGroup()
        {
            Settings = new UltraExplorerBarGroupSettings();
        }

        public UltraExplorerBarContainerControl Container { get; set; }
        /// <summary>
        /// Expanded is only stored. This stub never collapses or expands a group's container,
        /// whereas the library control does in explorer bar style.
        /// </summary>
        public bool Expanded { get; set; }
        public string Key { get; set; }
        public UltraExplorerBarGroupSettings Settings { get; private set; }

        public string Text
        {
            get { return text; }
            set { text = value; if (Bar != null) Bar.PerformLayout(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; if (Bar != null) Bar.PerformLayout(); }
        }
    }

    public class UltraExplorerBarGroupSettings
    {
        public UltraExplorerBarGroupSettings()
        {
            AppearancesSmall = new GroupAppearancesHolder();
        }

        public DefaultableBoolean NavigationAllowHide { get; set; }
        public GroupStyle Style { get; set; }
        public GroupAppearancesHolder AppearancesSmall { get; private set; }
    }

    public class GroupAppearancesHolder
    {
        public Appearance HeaderAppearance { get; set; }
    }

    public class UltraExplorerBarGroupsCollection : IEnumerable<UltraExplorerBarGroup>
    {
        private readonly List<UltraExplorerBarGroup> groups = new List<UltraExplorerBarGroup>();
        private readonly UltraExplorerBar bar;

        internal UltraExplorerBarGroupsCollection(UltraExplorerBar bar)
        {
            this.bar = bar;
        }

        public UltraExplorerBarGroup this[int index]
        {
            get { return groups[index]; }
        }

        public UltraExplorerBarGroup this[string key]
        {
            get { return groups.Find(g => g.Key == key); }
        }

        public int Count
        {
            get { return groups.Count; }
        }

        public int IndexOf(UltraExplorerBarGroup group)
        {
            return groups.IndexOf(group);
        }

        public void AddRange(UltraExplorerBarGroup[] range)
        {
            foreach (UltraExplorerBarGroup group in range)
                group.Bar = bar;
            groups.AddRange(range);
            bar.GroupsAdded();
        }

        public IEnumerator<UltraExplorerBarGroup> GetEnumerator()
        {
            return groups.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return groups.GetEnumerator();
        }
    }

    public class UltraExplorerBarContainerControl : Panel
    {
    }
}
