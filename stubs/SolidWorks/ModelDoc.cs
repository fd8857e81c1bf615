// Stand-in for the CAD host's document API (SolidWorks.Interop.sldworks): one document object that
// is a part, an assembly or a drawing (ModelDoc2, PartDoc, AssemblyDoc, DrawingDoc) and also serves
// as its own extension, feature manager, custom property manager and selection manager. Documents
// are text files with the host's extensions (.sldprt, .sldasm, .slddrw), one record a line:
//   configuration: Default | active
//   property: Material | Steel
//   dimension: D1@Sketch1 | 50 | tolerance 2 -0.1 0.2     (or "| driven"; values in mm / degrees)
//   feature: Boss-Extrude1 | Extrusion | suppressed
//   sub: Sketch1 | ProfileFeature                          (a sub-feature of the feature above it)
//   component: Plate.sldprt | Default | suppressed | hidden
//   reference: Frame.sldasm                                (a model a drawing shows)
// Blank lines and lines starting with '#' are skipped. Paths are relative to the file's folder or
// absolute. Without a configuration line a document has one configuration, "Default".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    internal class DimensionRecord
    {
        public string Name;
        public double Value, Lower, Upper;
        public int ToleranceType;
        public bool HasTolerance, Driven;
    }

    internal class FeatureRecord
    {
        public string Name, Type;
        public bool Suppressed;
        public FeatureRecord Parent;
        public List<FeatureRecord> Subs = new List<FeatureRecord>();
    }

    internal class ComponentRecord
    {
        public string Path, Configuration;
        public bool Suppressed, Hidden;
    }

    internal class Selection
    {
        public object Item;
        public int Type, Mark;
        public Component2 Component;
    }

    public class ModelDocClass : ModelDoc2, PartDoc, AssemblyDoc, DrawingDoc, ModelDocExtension, FeatureManager, CustomPropertyManager, SelectionMgr
    {
        internal string Path;
        internal readonly int DocType;
        internal readonly List<string> Configurations = new List<string>();
        internal string ActiveConfiguration;
        internal readonly List<KeyValuePair<string, string>> Properties = new List<KeyValuePair<string, string>>();
        internal readonly List<DimensionRecord> Dimensions = new List<DimensionRecord>();
        internal readonly List<FeatureRecord> Features = new List<FeatureRecord>();
        internal readonly List<ComponentRecord> Components = new List<ComponentRecord>();
        internal readonly List<string> References = new List<string>();
        private readonly List<Selection> selections = new List<Selection>();

        internal ModelDocClass(string path, int docType)
        {
            Path = path;
            DocType = docType;
        }

        public event NotifyHandler DestroyNotify;
        public event DestroyNotify2Handler DestroyNotify2;
#pragma warning disable CS0067 // the add-in handles them; the stand-in has nothing that raises them
        public event DynamicHighlightNotifyHandler DynamicHighlightNotify;
        public event NotifyHandler ModifyNotify;
#pragma warning restore CS0067
        public event FileSavePostNotifyHandler FileSavePostNotify;
        public event NotifyHandler NewSelectionNotify;
        public event NotifyHandler ActiveConfigChangePostNotify;

        internal void RaiseDestroy()
        {
            Events.Raise(DestroyNotify);
            Events.Raise(DestroyNotify2, 0);
        }

        #region Reading and writing

        private static readonly string[] Extensions = { ".sldprt", ".sldasm", ".slddrw" };

        // Nothing when the file is missing or is not a document.
        internal static ModelDocClass Load(string fileName)
        {
            string path = System.IO.Path.GetFullPath(fileName);
            int docType = Array.IndexOf(Extensions, System.IO.Path.GetExtension(path).ToLowerInvariant()) + 1;
            if (docType == 0 || !File.Exists(path)) return null;
            ModelDocClass doc = new ModelDocClass(path, docType);
            string folder = System.IO.Path.GetDirectoryName(path);
            try
            {
                foreach (string line in File.ReadAllLines(path))
                {
                    string text = line.Trim();
                    if (text == "" || text.StartsWith("#")) continue;
                    int colon = text.IndexOf(':');
                    string[] f = text.Substring(colon + 1).Split('|').Select(s => s.Trim()).ToArray();
                    switch (text.Substring(0, colon).Trim())
                    {
                        case "configuration":
                            doc.Configurations.Add(f[0]);
                            if (f.Contains("active")) doc.ActiveConfiguration = f[0];
                            break;
                        case "property":
                            doc.Properties.Add(new KeyValuePair<string, string>(f[0], f[1]));
                            break;
                        case "dimension":
                            DimensionRecord dim = new DimensionRecord { Name = f[0], Value = Number(f[1]), Driven = f.Contains("driven") };
                            string[] tol = f.Where(s => s.StartsWith("tolerance ")).Select(s => s.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)).FirstOrDefault();
                            if (tol != null)
                            {
                                dim.HasTolerance = true;
                                dim.ToleranceType = int.Parse(tol[1], CultureInfo.InvariantCulture);
                                dim.Lower = Number(tol[2]);
                                dim.Upper = Number(tol[3]);
                            }
                            doc.Dimensions.Add(dim);
                            break;
                        case "feature":
                            doc.Features.Add(new FeatureRecord { Name = f[0], Type = f[1], Suppressed = f.Contains("suppressed") });
                            break;
                        case "sub":
                            FeatureRecord parent = doc.Features[doc.Features.Count - 1];
                            parent.Subs.Add(new FeatureRecord { Name = f[0], Type = f[1], Suppressed = f.Contains("suppressed"), Parent = parent });
                            break;
                        case "component":
                            doc.Components.Add(new ComponentRecord { Path = System.IO.Path.GetFullPath(System.IO.Path.Combine(folder, f[0])), Configuration = f.Length > 1 ? f[1] : "Default", Suppressed = f.Contains("suppressed"), Hidden = f.Contains("hidden") });
                            break;
                        case "reference":
                            doc.References.Add(System.IO.Path.GetFullPath(System.IO.Path.Combine(folder, f[0])));
                            break;
                        default:
                            return null;
                    }
                }
            }
            catch (Exception)
            {
                return null;
            }
            if (doc.Configurations.Count == 0) doc.Configurations.Add("Default");
            if (doc.ActiveConfiguration == null) doc.ActiveConfiguration = doc.Configurations[0];
            return doc;
        }

        internal void Write()
        {
            List<string> lines = new List<string>();
            foreach (string c in Configurations) lines.Add("configuration: " + c + (c == ActiveConfiguration ? " | active" : ""));
            foreach (var p in Properties) lines.Add("property: " + p.Key + " | " + p.Value);
            foreach (DimensionRecord d in Dimensions)
                lines.Add("dimension: " + d.Name + " | " + Text(d.Value)
                    + (d.HasTolerance ? " | tolerance " + d.ToleranceType + " " + Text(d.Lower) + " " + Text(d.Upper) : "")
                    + (d.Driven ? " | driven" : ""));
            foreach (FeatureRecord f in Features)
            {
                lines.Add("feature: " + f.Name + " | " + f.Type + (f.Suppressed ? " | suppressed" : ""));
                foreach (FeatureRecord s in f.Subs) lines.Add("sub: " + s.Name + " | " + s.Type + (s.Suppressed ? " | suppressed" : ""));
            }
            foreach (ComponentRecord c in Components)
                lines.Add("component: " + Relative(c.Path) + " | " + c.Configuration + (c.Suppressed ? " | suppressed" : "") + (c.Hidden ? " | hidden" : ""));
            foreach (string r in References) lines.Add("reference: " + Relative(r));
            File.WriteAllLines(Path, lines);
        }

        private static double Number(string text)
        {
            return double.Parse(text, CultureInfo.InvariantCulture);
        }

        private static string Text(double value)
        {
            return value.ToString("R", CultureInfo.InvariantCulture);
        }

        // Paths inside the document's folder are written relative to it, so a copy of the file in
        // the same folder refers to the same files.
        private string Relative(string path)
        {
            string folder = System.IO.Path.GetDirectoryName(Path) + System.IO.Path.DirectorySeparatorChar;
            return path.StartsWith(folder, StringComparison.OrdinalIgnoreCase) ? path.Substring(folder.Length) : path;
        }

        internal bool ReplaceReference(string oldPath, string newPath)
        {
            string oldFull = System.IO.Path.GetFullPath(oldPath), newFull = System.IO.Path.GetFullPath(newPath);
            bool replaced = false;
            foreach (ComponentRecord c in Components.Where(c => string.Equals(c.Path, oldFull, StringComparison.OrdinalIgnoreCase)))
            {
                c.Path = newFull;
                replaced = true;
            }
            for (int i = 0; i < References.Count; i++)
            {
                if (!string.Equals(References[i], oldFull, StringComparison.OrdinalIgnoreCase)) continue;
                References[i] = newFull;
                replaced = true;
            }
            return replaced;
        }

        #endregion

        #region ModelDoc2

        public new int GetType()
        {
            return DocType;
        }

        public string GetPathName()
        {
            return Path;
        }

        public string GetTitle()
        {
            return Path == "" ? new[] { "", "Part1", "Assem1", "Draw1" }[DocType] : System.IO.Path.GetFileName(Path);
        }

        public object GetActiveConfiguration()
        {
            return IGetActiveConfiguration();
        }

        public Configuration IGetActiveConfiguration()
        {
            return new ConfigurationClass(this);
        }

        public int GetConfigurationCount()
        {
            return Configurations.Count;
        }

        public object GetConfigurationNames()
        {
            return Configurations.ToArray();
        }

        public bool ShowConfiguration2(string ConfigurationName)
        {
            if (!Configurations.Contains(ConfigurationName)) return false;
            if (ActiveConfiguration == ConfigurationName) return true;
            ActiveConfiguration = ConfigurationName;
            Events.Raise(ActiveConfigChangePostNotify);
            return true;
        }

        public object Parameter(string Name)
        {
            return IParameter(Name);
        }

        public Dimension IParameter(string Name)
        {
            DimensionRecord dim = Dimensions.FirstOrDefault(d => string.Equals(d.Name, Name, StringComparison.OrdinalIgnoreCase));
            return dim == null ? null : new DimensionClass(this, dim);
        }

        // Custom properties belong to the document; the configuration name is not looked at.
        [IndexerName("CustomInfo2")]
        public string this[string Configuration, string FieldName]
        {
            get { return Properties.Where(p => string.Equals(p.Key, FieldName, StringComparison.OrdinalIgnoreCase)).Select(p => p.Value).FirstOrDefault() ?? ""; }
            set
            {
                int i = Properties.FindIndex(p => string.Equals(p.Key, FieldName, StringComparison.OrdinalIgnoreCase));
                if (i < 0) Properties.Add(new KeyValuePair<string, string>(FieldName, value));
                else Properties[i] = new KeyValuePair<string, string>(Properties[i].Key, value);
            }
        }

        public bool AddCustomInfo3(string Configuration, string FieldName, int FieldType, string FieldValue)
        {
            // FieldType is not stored, so every property is kept as text, while SolidWorks keeps
            // each custom property's type (text, date, number, yes or no).
            if (Properties.Any(p => string.Equals(p.Key, FieldName, StringComparison.OrdinalIgnoreCase))) return false;
            Properties.Add(new KeyValuePair<string, string>(FieldName, FieldValue));
            return true;
        }

        public FeatureManager FeatureManager { get { return this; } }

        public ModelDocExtension Extension { get { return this; } }

        public SelectionMgr ISelectionManager { get { return this; } }

        /// <summary>
        /// UnitType is ignored and the object has no members, while SolidWorks returns the
        /// document's settings for the length or angle unit asked for.
        /// </summary>
        public UserUnit IGetUserUnit(int UnitType)
        {
            return new UserUnitClass();
        }

        public int GetFeatureCount()
        {
            return Features.Sum(f => 1 + f.Subs.Count);
        }

        public Feature IFirstFeature()
        {
            return Features.Count == 0 ? null : new FeatureClass(this, Features[0]);
        }

        public void ClearSelection2(bool All)
        {
            selections.Clear();
        }

        public bool EditSuppress2()
        {
            return SetSuppressed(true);
        }

        public bool EditUnsuppress2()
        {
            return SetSuppressed(false);
        }

        private bool SetSuppressed(bool suppressed)
        {
            bool done = false;
            foreach (Selection s in selections)
            {
                FeatureClass feature = s.Item as FeatureClass;
                ComponentClass component = s.Item as ComponentClass;
                if (feature != null) feature.Record.Suppressed = suppressed;
                if (component != null && component.Record != null) component.Record.Suppressed = suppressed;
                done |= feature != null || (component != null && component.Record != null);
            }
            return done;
        }

        // Deletes the selected features, with their sub-features and dimensions, and the selected
        // components.
        public bool DeleteSelection(bool Confirm)
        {
            // Confirm is ignored and nothing asks the user, while in SolidWorks true has the user
            // confirm the deletion first.
            bool done = false;
            foreach (Selection s in selections)
            {
                FeatureClass feature = s.Item as FeatureClass;
                ComponentClass component = s.Item as ComponentClass;
                if (feature != null)
                {
                    FeatureRecord f = feature.Record;
                    done |= (f.Parent == null ? feature.Doc.Features : f.Parent.Subs).Remove(f);
                    foreach (FeatureRecord gone in f.Subs.Concat(new[] { f }))
                        feature.Doc.Dimensions.RemoveAll(d => d.Name.EndsWith("@" + gone.Name, StringComparison.OrdinalIgnoreCase));
                }
                if (component != null && component.Record != null) done |= component.Owner.Components.Remove(component.Record);
            }
            selections.Clear();
            return done;
        }

        public void HideComponent2()
        {
            foreach (ComponentClass c in selections.Select(s => s.Item).OfType<ComponentClass>().Where(c => c.Record != null)) c.Record.Hidden = true;
        }

        public void ShowComponent2()
        {
            foreach (ComponentClass c in selections.Select(s => s.Item).OfType<ComponentClass>().Where(c => c.Record != null)) c.Record.Hidden = false;
        }

        /// <summary>
        /// Nothing is rebuilt and the result is always true, while SolidWorks rebuilds the model
        /// (only the top-level assembly when TopOnly is true) and reports failure.
        /// </summary>
        public bool ForceRebuild3(bool TopOnly)
        {
            return true;
        }

        /// <summary>
        /// Does nothing in this stub, while SolidWorks zooms the active view so that the whole
        /// model fits in it.
        /// </summary>
        public void ViewZoomtofit2()
        {
        }

        public bool Save3(int Options, ref int Errors, ref int Warnings)
        {
            Warnings = 0;
            Errors = Save2(true);
            return Errors == 0;
        }

        // 1 (a generic save error) for a document that has never been saved.
        public int Save2(bool Silent)
        {
            if (Path == "") return 1;
            Write();
            Events.Raise(FileSavePostNotify, 0, Path);
            return 0;
        }

        /// <summary>
        /// Version and Options are ignored and the stub's text format is written whatever the
        /// extension of Name, while SolidWorks picks the export format, such as STEP or PDF, from
        /// that extension.
        /// </summary>
        public bool SaveAs4(string Name, int Version, int Options, ref int Errors, ref int Warnings)
        {
            Path = System.IO.Path.GetFullPath(Name);
            return Save3(Options, ref Errors, ref Warnings);
        }

        /// <summary>
        /// Does nothing in this stub, while SolidWorks marks the document as changed so that it is
        /// offered for saving on close.
        /// </summary>
        public void SetSaveFlag()
        {
        }

        #endregion

        #region PartDoc, AssemblyDoc, DrawingDoc

        public object FeatureByName(string Name)
        {
            return IFeatureByName(Name);
        }

        // Top-level features and sub-features alike.
        public Feature IFeatureByName(string Name)
        {
            FeatureRecord f = Features.Concat(Features.SelectMany(t => t.Subs)).FirstOrDefault(r => string.Equals(r.Name, Name, StringComparison.OrdinalIgnoreCase));
            return f == null ? null : new FeatureClass(this, f);
        }

        #endregion

        #region FeatureManager, ModelDocExtension, CustomPropertyManager

        /// <summary>
        /// Both flags are only stored and change nothing, while in SolidWorks EnableFeatureTree
        /// false stops the FeatureManager design tree from updating, and MoveSizeFeatures turns the
        /// move/size handles on features on or off.
        /// </summary>
        public bool EnableFeatureTree { get; set; } = true;

        public bool MoveSizeFeatures { get; set; } = true;

        /// <summary>
        /// ConfigName is ignored and the document's one property list is returned, while SolidWorks
        /// returns a separate manager for each configuration, and the file-level properties for an
        /// empty name.
        /// </summary>
        public CustomPropertyManager CustomPropertyManager(string ConfigName)
        {
            return this;
        }

        // Type "DIMENSION" selects a dimension, "COMPONENT" a component of the assembly, any other a
        // feature.
        public bool SelectByID2(string Name, string Type, double X, double Y, double Z, bool Append, int Mark, object Callout, int SelectOption)
        {
            // X, Y, Z, Callout and SelectOption are ignored, while in SolidWorks an empty Name
            // selects whatever lies at the point X, Y, Z.
            object item = Type == "DIMENSION" ? IParameter(Name) : Type == "COMPONENT" ? (object)FindComponent(Name) : IFeatureByName(Name);
            if (item == null) return false;
            Select(item, Mark, item as Component2, Append);
            return true;
        }

        public object GetNames()
        {
            return Properties.Count == 0 ? null : Properties.Select(p => p.Key).ToArray();
        }

        public int Add2(string FieldName, int FieldType, string FieldValue)
        {
            return AddCustomInfo3("", FieldName, FieldType, FieldValue) ? 1 : 0;
        }

        #endregion

        #region Selection

        // Selects as a click in the host does, and raises NewSelectionNotify.
        internal void Select(object item, int mark, Component2 component, bool append)
        {
            if (!append) selections.Clear();
            // A dimension is selected as its display dimension, as in the host.
            if (item is Dimension) item = new DisplayDimensionClass((Dimension)item);
            // Every feature is given the type of a body feature, whatever its own type, while
            // SolidWorks reports sketches, planes and other features with their own selection
            // types.
            int type = (int)(item is DisplayDimension ? swSelectType_e.swSelDIMENSIONS : item is Feature ? swSelectType_e.swSelBODYFEATURES
                : item is Face ? swSelectType_e.swSelFACES : swSelectType_e.swSelCOMPONENTS);
            selections.Add(new Selection { Item = item, Type = type, Mark = mark, Component = component });
            Events.Raise(NewSelectionNotify);
        }

        // For a host program: a click on a dimension ("D1@Sketch1"), a feature or a component
        // ("Plate-1") of this document, or, with componentName, on a face of the named feature of
        // that component.
        public bool UserSelect(string name, string componentName = null)
        {
            if (componentName != null)
            {
                ComponentClass component = FindComponent(componentName);
                Feature feature = component == null ? null : component.Document()?.IFeatureByName(name);
                if (feature == null) return false;
                Select(new FaceClass(feature), 0, component, false);
                return true;
            }
            object item = (object)IParameter(name) ?? (object)IFeatureByName(name) ?? FindComponent(name);
            if (item == null) return false;
            Select(item, 0, item as Component2, false);
            return true;
        }

        // For a host program: the names of this document's dimensions ("D1@Sketch1").
        public string[] GetDimensionNames()
        {
            return Dimensions.Select(d => d.Name).ToArray();
        }

        private ComponentClass FindComponent(string name)
        {
            return ComponentClass.ChildrenOf(this).FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        private List<Selection> Selected(int mark)
        {
            return selections.Where(s => mark == -1 || s.Mark == mark).ToList();
        }

        public int GetSelectedObjectCount()
        {
            return selections.Count;
        }

        public Component2 GetSelectedObjectsComponent3(int Index, int Mark)
        {
            List<Selection> s = Selected(Mark);
            return Index < 1 || Index > s.Count ? null : s[Index - 1].Component;
        }

        public int GetSelectedObjectType3(int Index, int Mark)
        {
            List<Selection> s = Selected(Mark);
            return Index < 1 || Index > s.Count ? 0 : s[Index - 1].Type;
        }

        public object GetSelectedObject6(int Index, int Mark)
        {
            List<Selection> s = Selected(Mark);
            return Index < 1 || Index > s.Count ? null : s[Index - 1].Item;
        }

        #endregion
    }
}
