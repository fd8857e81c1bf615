// Stands in for the CAD host's program: it loads the add-in as the host does (creates the
// application and the add-in's SWIntegration, calls ConnectToSW, and DisconnectFromSW on close),
// opens the model files named on its command line, the last one active, and shows the host's part
// of the screen: the Tools menu with the entries the add-in added, the open documents, the active
// document's features and dimensions (a click selects one, as a click in the host's graphics or
// tree does), its configurations and, beside the model view, the add-in's task pane. What a
// window's handler lets through shows in a message box, as on .NET, instead of ending the program.
//   Host.exe [model file]...
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;

namespace Host
{
    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.ThreadException += (s, e) => MessageBox.Show(e.Exception.GetType().Name + ": " + e.Exception.Message, "CAD host");
            Application.Run(new HostForm(args));
        }
    }

    internal class HostForm : Form
    {
        private const int Cookie = 1;
        private static readonly string[] Extensions = { ".sldprt", ".sldasm", ".slddrw" };

        private readonly SldWorksClass app = new SldWorksClass();
        private readonly MelbeVik.SWIntegration addin = new MelbeVik.SWIntegration();
        private readonly string[] files;
        private readonly ToolStripMenuItem toolsMenu = new ToolStripMenuItem("Tools");
        private readonly ToolStripMenuItem configurationMenu = new ToolStripMenuItem("Configuration");
        private readonly ListBox documents = new ListBox { Dock = DockStyle.Top, Height = 120, IntegralHeight = false };
        private readonly TreeView tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        private readonly Label modelView = new Label { Dock = DockStyle.Fill, BackColor = Color.White, TextAlign = ContentAlignment.MiddleCenter };
        private readonly Panel pane = new Panel { Dock = DockStyle.Right, Width = 420, Visible = false };
        private ModelDoc2[] shown = new ModelDoc2[0], listed = new ModelDoc2[0];

        public HostForm(string[] files)
        {
            this.files = files;
            Text = "CAD host";
            Size = new Size(1300, 850);
            MenuStrip menu = new MenuStrip();
            ToolStripMenuItem fileMenu = new ToolStripMenuItem("File");
            fileMenu.DropDownItems.Add("New part", null, (s, e) => app.NewDocument((int)swDocumentTypes_e.swDocPART));
            fileMenu.DropDownItems.Add("New assembly", null, (s, e) => app.NewDocument((int)swDocumentTypes_e.swDocASSEMBLY));
            fileMenu.DropDownItems.Add("Open...", null, (s, e) => OpenWithDialog());
            fileMenu.DropDownItems.Add("Save", null, (s, e) => Save());
            fileMenu.DropDownItems.Add("Close", null, (s, e) => { if (app.IActiveDoc2 != null) app.CloseDoc(app.IActiveDoc2.GetPathName()); });
            fileMenu.DropDownItems.Add("Exit", null, (s, e) => Close());
            toolsMenu.DropDownOpening += (s, e) => FillToolsMenu();
            toolsMenu.DropDownItems.Add(""); // a menu opens only with an item; FillToolsMenu replaces it
            configurationMenu.DropDownOpening += (s, e) => FillConfigurationMenu();
            configurationMenu.DropDownItems.Add("");
            menu.Items.AddRange(new ToolStripItem[] { fileMenu, configurationMenu, toolsMenu });
            documents.SelectedIndexChanged += (s, e) => ActivateDocument(documents.SelectedIndex < 0 ? null : listed[documents.SelectedIndex]);
            tree.NodeMouseClick += (s, e) => ((ModelDocClass)app.IActiveDoc2).UserSelect((string)e.Node.Tag);
            Panel left = new Panel { Dock = DockStyle.Left, Width = 300 };
            left.Controls.AddRange(new Control[] { tree, documents });
            pane.ControlAdded += (s, e) => pane.Visible = true;
            pane.ControlRemoved += (s, e) => pane.Visible = pane.Controls.Count > 0;
            Controls.AddRange(new Control[] { modelView, pane, left, menu });
            MainMenuStrip = menu;
            app.TaskpaneHost = pane;
            Application.Idle += ShowDocuments;
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            if (!addin.ConnectToSW(app, Cookie)) Console.Error.WriteLine("The add-in failed to connect.");
            foreach (string file in files) Open(file);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            Application.Idle -= ShowDocuments;
            addin.DisconnectFromSW();
            base.OnFormClosed(e);
        }

        private void Open(string file)
        {
            int errors = 0, warnings = 0;
            int docType = Array.IndexOf(Extensions, Path.GetExtension(file).ToLowerInvariant()) + 1;
            if (app.OpenDoc6(file, docType, (int)swOpenDocOptions_e.swOpenDocOptions_Silent, "", ref errors, ref warnings) == null)
                MessageBox.Show(this, "Cannot open " + file + " (error " + errors + ").", Text);
        }

        private void OpenWithDialog()
        {
            using (OpenFileDialog dialog = new OpenFileDialog { Filter = "Models (*.sldprt;*.sldasm;*.slddrw)|*.sldprt;*.sldasm;*.slddrw" })
                if (dialog.ShowDialog(this) == DialogResult.OK) Open(dialog.FileName);
        }

        private void Save()
        {
            int errors = 0, warnings = 0;
            if (app.IActiveDoc2 != null && !app.IActiveDoc2.Save3((int)swSaveAsOptions_e.swSaveAsOptions_Silent, ref errors, ref warnings))
                MessageBox.Show(this, "Cannot save " + app.IActiveDoc2.GetTitle() + " (error " + errors + ").", Text);
        }

        private void ActivateDocument(ModelDoc2 doc)
        {
            int errors = 0;
            if (doc != null && doc != app.IActiveDoc2) app.ActivateDoc2(doc.GetPathName(), true, ref errors);
        }

        // The entries the add-in added for the active document's type ("Name@Tools"); a click calls
        // the add-in's callback.
        private void FillToolsMenu()
        {
            toolsMenu.DropDownItems.Clear();
            foreach (string item in app.GetMenuItems())
                toolsMenu.DropDownItems.Add(item.Split('@')[0], null, (s, e) => app.ClickMenuItem(item));
        }

        // The active document's configurations; a click shows one.
        private void FillConfigurationMenu()
        {
            configurationMenu.DropDownItems.Clear();
            foreach (string name in app.IActiveDoc2 == null ? new string[0] : (string[])app.IActiveDoc2.GetConfigurationNames())
                configurationMenu.DropDownItems.Add(name, null, (s, e) => app.IActiveDoc2.ShowConfiguration2(name));
        }

        // Follows the open documents and the active one, whoever opened, activated or closed them.
        private void ShowDocuments(object sender, EventArgs e)
        {
            ModelDoc2[] docs = app.GetDocuments();
            if (docs.SequenceEqual(shown)) return;
            shown = docs;
            documents.BeginUpdate();
            listed = docs.OrderBy(d => d.GetTitle()).ToArray();
            documents.Items.Clear();
            documents.Items.AddRange(listed.Select(d => d.GetTitle()).ToArray<object>());
            documents.SelectedIndex = Array.IndexOf(listed, app.IActiveDoc2);
            documents.EndUpdate();
            ModelDocClass active = (ModelDocClass)app.IActiveDoc2;
            modelView.Text = active == null ? "" : active.GetPathName();
            tree.BeginUpdate();
            tree.Nodes.Clear();
            if (active != null) AddFeatures(tree.Nodes, active.IFirstFeature(), false);
            foreach (string name in active == null ? new string[0] : active.GetDimensionNames())
            {
                TreeNode[] feature = tree.Nodes.Find(name.Split('@').Last(), true);
                (feature.Length > 0 ? feature[0].Nodes : tree.Nodes).Add(name, name).Tag = name;
            }
            tree.ExpandAll();
            tree.EndUpdate();
        }

        private static void AddFeatures(TreeNodeCollection nodes, Feature feature, bool subs)
        {
            for (; feature != null; feature = subs ? feature.IGetNextSubFeature() : feature.IGetNextFeature())
            {
                TreeNode node = nodes.Add(feature.Name, feature.Name);
                node.Tag = feature.Name;
                AddFeatures(node.Nodes, feature.IGetFirstSubFeature(), true);
            }
        }
    }
}
