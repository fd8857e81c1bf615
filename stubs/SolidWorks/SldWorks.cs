// Stand-in for the CAD host's application API (SolidWorks.Interop.sldworks.SldWorksClass): it keeps
// the open documents (ModelDoc.cs), the active one and the add-in's menu items, raises the
// application events, shows a task pane (in a host program's control or a window of its own) and
// writes messages and help calls to the console. A host program drives it through the public
// members marked "For a host program".
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    public class SldWorksClass : SldWorks, swpartner.PtnrSldWorks
    {
        // In activation order: the last one is the active document.
        private readonly List<ModelDocClass> docs = new List<ModelDocClass>();
        private readonly Dictionary<int, object> callbacks = new Dictionary<int, object>();
        private readonly List<MenuItem> menuItems = new List<MenuItem>();

        private class MenuItem
        {
            public int DocType, Cookie;
            public string Name, Callback;
        }

        public event NotifyHandler ActiveModelDocChangeNotify;
        public event FileNotifyHandler FileOpenPreNotify;
        public event FileNotifyHandler FileOpenPostNotify;
        public event FileNewNotify2Handler FileNewNotify2;

        public object ActiveDoc { get { return IActiveDoc2; } }

        public ModelDoc2 IActiveDoc2 { get { return docs.Count == 0 ? null : docs[docs.Count - 1]; } }

        public ModelDoc2 OpenDoc6(string FileName, int Type, int Options, string Configuration, ref int Errors, ref int Warnings)
        {
            Errors = 0;
            Warnings = 0;
            ModelDocClass doc = Find(FileName);
            if (doc != null) return doc;
            if (!File.Exists(FileName))
            {
                Errors = (int)swFileLoadError_e.swFileNotFoundError;
                return null;
            }
            string path = System.IO.Path.GetFullPath(FileName);
            Events.Raise(FileOpenPreNotify, path);
            doc = ModelDocClass.Load(path);
            if (doc == null)
            {
                Errors = (int)swFileLoadError_e.swGenericError;
                return null;
            }
            Activate(doc);
            Events.Raise(FileOpenPostNotify, path);
            return doc;
        }

        public object ActivateDoc2(string Name, bool Silent, ref int Errors)
        {
            ModelDocClass doc = Find(Name);
            Errors = doc == null ? (int)swActivateDocError_e.swGenericActivateError : 0;
            if (doc != null) Activate(doc);
            return doc;
        }

        public void CloseDoc(string Name)
        {
            ModelDocClass doc = Find(Name);
            if (doc == null) return;
            bool wasActive = doc == IActiveDoc2;
            docs.Remove(doc);
            doc.RaiseDestroy();
            if (wasActive) Events.Raise(ActiveModelDocChangeNotify);
        }

        public void QuitDoc(string Name)
        {
            CloseDoc(Name);
        }

        public void ExitApp()
        {
            docs.Clear();
        }

        public bool SetUserPreferenceIntegerValue(int UserPreferenceValue, int Value)
        {
            return true;
        }

        // Rewrites the references of a closed document file (components, models a drawing shows).
        public bool ReplaceReferencedDocument(string ReferencingDocument, string ReferencedDocument, string NewReference)
        {
            ModelDocClass doc = ModelDocClass.Load(ReferencingDocument);
            if (doc == null || !doc.ReplaceReference(ReferencedDocument, NewReference)) return false;
            doc.Write();
            return true;
        }

        public int SendMsgToUser2(string Message, int Icon, int Buttons)
        {
            Console.WriteLine(Message);
            return 0;
        }

        public string GetExecutablePath()
        {
            return AppDomain.CurrentDomain.BaseDirectory;
        }

        public string GetCurrentLanguage()
        {
            return "english";
        }

        // 7001 opens a help file at a topic: the stand-in prints the command and its arguments.
        public bool Command(int Command, object Args)
        {
            Console.WriteLine("Command " + Command + ": " + string.Join(" ", (string[])Args));
            return true;
        }

        public string RevisionNumber()
        {
            return "30.1.0";
        }

        public bool SetAddinCallbackInfo(int ModuleHandle, object AddinCallbacks, int Cookie)
        {
            callbacks[Cookie] = AddinCallbacks;
            return true;
        }

        public CommandManager GetCommandManager(int Cookie)
        {
            return new CommandManagerClass();
        }

        public TaskpaneView CreateTaskpaneView3(object Bitmap, string ToolTip)
        {
            TaskpaneViewClass view = new TaskpaneViewClass(ToolTip, TaskpaneHost);
            TaskpaneViews.Add(view);
            return view;
        }

        public string GetLocalizedMenuName(int MenuId)
        {
            return "Tools";
        }

        public int AddMenuItem4(int DocumentType, int Cookie, string MenuItem, int Position, string MenuCallback, string MenuEnableMethod, string HintString, string BitmapFilePath)
        {
            menuItems.Add(new MenuItem { DocType = DocumentType, Cookie = Cookie, Name = MenuItem, Callback = MenuCallback });
            return menuItems.Count;
        }

        public bool RemoveMenu(int DocType, string MenuItemString, string CallbackFcnAndModule)
        {
            return menuItems.RemoveAll(m => m.DocType == DocType && m.Name == MenuItemString && m.Callback == CallbackFcnAndModule) > 0;
        }

        public int GetProcessID()
        {
            return Process.GetCurrentProcess().Id;
        }

        // For a host program: the menu items shown for the active document's type ("Name@Tools").
        public string[] GetMenuItems()
        {
            int docType = IActiveDoc2 == null ? 0 : IActiveDoc2.GetType();
            return menuItems.Where(m => m.DocType == docType).Select(m => m.Name).ToArray();
        }

        // For a host program: a click on a menu item calls the method its add-in named, by reflection
        // on the object the add-in gave SetAddinCallbackInfo. False when the item is not on the menu.
        public bool ClickMenuItem(string menuItem)
        {
            int docType = IActiveDoc2 == null ? 0 : IActiveDoc2.GetType();
            MenuItem item = menuItems.FirstOrDefault(m => m.DocType == docType && m.Name == menuItem);
            if (item == null) return false;
            object target = callbacks[item.Cookie];
            target.GetType().GetMethod(item.Callback).Invoke(target, null);
            return true;
        }

        // For a host program: the task panes the add-in created, each with its window and control.
        public readonly List<TaskpaneViewClass> TaskpaneViews = new List<TaskpaneViewClass>();

        // For a host program: the control task panes show in; without one each shows in a window of its own.
        public Control TaskpaneHost;

        // For a host program: the open documents, the active one last.
        public ModelDoc2[] GetDocuments()
        {
            return docs.ToArray();
        }

        // For a host program: a new, unsaved document ("File, New") of a swDocumentTypes_e type.
        public ModelDoc2 NewDocument(int docType)
        {
            ModelDocClass doc = new ModelDocClass("", docType);
            Events.Raise(FileNewNotify2, doc, docType, "");
            Activate(doc);
            return doc;
        }

        private void Activate(ModelDocClass doc)
        {
            if (doc == IActiveDoc2) return;
            docs.Remove(doc);
            docs.Add(doc);
            Events.Raise(ActiveModelDocChangeNotify);
        }

        // An open document by full path, file name or file name without extension, ignoring case.
        private ModelDocClass Find(string name)
        {
            return docs.LastOrDefault(d => d.Path != "" && (string.Equals(d.Path, System.IO.Path.GetFullPath(name), StringComparison.OrdinalIgnoreCase)
                || string.Equals(System.IO.Path.GetFileName(d.Path), name, StringComparison.OrdinalIgnoreCase)
                || string.Equals(System.IO.Path.GetFileNameWithoutExtension(d.Path), name, StringComparison.OrdinalIgnoreCase)));
        }
    }

    internal static class Events
    {
        // As the host does: each handler is called on its own, and what it throws is reported and
        // dropped.
        public static void Raise(Delegate handlers, params object[] args)
        {
            if (handlers == null) return;
            foreach (Delegate handler in handlers.GetInvocationList())
            {
                try
                {
                    handler.DynamicInvoke(args);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine("Event handler failed: " + (ex.InnerException ?? ex).GetType().Name + ": " + (ex.InnerException ?? ex).Message);
                }
            }
        }
    }

    // Shows the control behind the handle it is given in the host control, or else in a window of
    // its own; closing the window only hides it, as a host pane can't be closed.
    public class TaskpaneViewClass : TaskpaneView
    {
        public readonly Form Window = new Form();
        public Control Control { get; private set; }
        private readonly Control host;

        public TaskpaneViewClass(string toolTip, Control host = null)
        {
            this.host = host;
            Window.Text = toolTip;
            Window.FormClosing += (s, e) => { if (e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Window.Hide(); } };
        }

        public bool DisplayWindowFromHandlex64(long HWnd)
        {
            Control = Control.FromHandle(new IntPtr(HWnd));
            if (Control == null) return false;
            Control.Dock = DockStyle.Fill;
            (host ?? Window).Controls.Add(Control);
            if (host == null) Window.Show();
            return true;
        }

        public bool DisplayWindowFromHandle(int HWnd)
        {
            return DisplayWindowFromHandlex64(HWnd);
        }

        public bool DeleteView()
        {
            if (Control != null) (host ?? Window).Controls.Remove(Control);
            Window.Dispose();
            return true;
        }
    }

    public class CommandManagerClass : CommandManager { }
}
