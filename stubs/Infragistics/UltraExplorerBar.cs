// Stand-in for Infragistics' explorer bar control (Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar),
// a commercial control that can't be had here. Outlook-navigation-pane behaviour only, drawn plainly:
// a header button per visible group at the bottom; the selected group's container fills the rest.
// Clicking a header or setting SelectedGroup selects the group and raises SelectedGroupChanged.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public enum UltraExplorerBarStyle { ExplorerBar, OutlookNavigationPane }

    public enum UltraExplorerBarViewStyle { Default }

    public enum GroupStyle { Default }

    public class GroupEventArgs : EventArgs
    {
        public GroupEventArgs(UltraExplorerBarGroup group)
        {
            Group = group;
        }

        public UltraExplorerBarGroup Group { get; private set; }
    }

    public delegate void GroupEventHandler(object sender, GroupEventArgs e);

    public class UltraExplorerBar : Control, ISupportInitialize
    {
        private UltraExplorerBarGroup selectedGroup;
        private readonly Dictionary<UltraExplorerBarGroup, Button> headers = new Dictionary<UltraExplorerBarGroup, Button>();

        public UltraExplorerBar()
        {
            Appearances = new List<Appearance>();
            Groups = new UltraExplorerBarGroupsCollection(this);
            GroupSettings = new UltraExplorerBarGroupSettings();
        }

        public event GroupEventHandler SelectedGroupChanged;

        public Appearance Appearance { get; set; }
        public List<Appearance> Appearances { get; private set; }
        public UltraExplorerBarGroupsCollection Groups { get; private set; }
        public UltraExplorerBarGroupSettings GroupSettings { get; private set; }
        public ImageList ImageListSmall { get; set; }
        public bool NavigationAllowGroupReorder { get; set; }
        public Appearance NavigationOverflowButtonAreaAppearance { get; set; }
        public Appearance NavigationSplitterAppearance { get; set; }
        public bool ShowDefaultContextMenu { get; set; }
        /// <summary>
        /// Style is only stored. This stub always lays the groups out as an Outlook navigation
        /// pane, while the library control draws a classic explorer bar of expandable groups when
        /// Style is ExplorerBar.
        /// </summary>
        public UltraExplorerBarStyle Style { get; set; }
        public DefaultableBoolean UseLargeGroupHeaderImages { get; set; }
        public UltraExplorerBarViewStyle ViewStyle { get; set; }

        // In the navigation pane the active group is the selected one.
        public UltraExplorerBarGroup ActiveGroup
        {
            get { return selectedGroup; }
        }

        public UltraExplorerBarGroup SelectedGroup
        {
            get { return selectedGroup; }
            set
            {
                if (value == selectedGroup) return;
                selectedGroup = value;
                PerformLayout();
                if (SelectedGroupChanged != null) SelectedGroupChanged(this, new GroupEventArgs(value));
            }
        }

        public void BeginInit() { }

        public void EndInit()
        {
            PerformLayout();
        }

        // One header button per group; the first group is selected without an event.
        internal void GroupsAdded()
        {
            SuspendLayout();
            foreach (UltraExplorerBarGroup group in Groups)
            {
                if (headers.ContainsKey(group)) continue;
                Button header = new Button();
                header.FlatStyle = FlatStyle.Flat;
                header.TextAlign = ContentAlignment.MiddleLeft;
                header.ImageAlign = ContentAlignment.MiddleLeft;
                header.TextImageRelation = TextImageRelation.ImageBeforeText;
                header.Tag = group;
                header.Click += (sender, e) => SelectedGroup = (UltraExplorerBarGroup)((Button)sender).Tag;
                headers.Add(group, header);
                Controls.Add(header);
            }
            if (selectedGroup == null && Groups.Count > 0) selectedGroup = Groups[0];
            ResumeLayout();
        }

        private Appearance Resolve(Appearance appearance)
        {
            if (appearance is LinkedAppearance)
                return Appearances.Find(a => a.Id == appearance.Id) ?? appearance;
            return appearance;
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            Appearance look = Resolve(Appearance);
            int headerHeight = Font.Height + 12;
            int bottom = ClientSize.Height;
            for (int i = Groups.Count - 1; i >= 0; i--)
            {
                UltraExplorerBarGroup group = Groups[i];
                Button header = headers[group];
                header.Visible = group.Visible;
                if (!group.Visible) continue;
                bottom -= headerHeight;
                header.Bounds = new Rectangle(0, bottom, ClientSize.Width, headerHeight);
                header.Text = group.Text;
                header.ImageList = ImageListSmall;
                Appearance headerLook = group.Settings.AppearancesSmall.HeaderAppearance;
                header.ImageKey = headerLook == null ? null : headerLook.Image as string;
                if (look != null)
                {
                    header.BackColor = group == selectedGroup ? look.BackColor2 : look.BackColor;
                    header.ForeColor = look.ForeColor;
                    header.FlatAppearance.BorderColor = look.BorderColor;
                }
                if (header.Font.Bold != (group == selectedGroup))
                    header.Font = new Font(Font, group == selectedGroup ? FontStyle.Bold : FontStyle.Regular);
            }
            foreach (UltraExplorerBarGroup group in Groups)
            {
                if (group.Container == null) continue;
                group.Container.Visible = group == selectedGroup;
                group.Container.Bounds = new Rectangle(0, 0, ClientSize.Width, Math.Max(0, bottom));
            }
        }
    }
}
