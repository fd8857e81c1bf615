// Stand-in for the CAD host's model objects (SolidWorks.Interop.sldworks): configurations,
// components (Component and Component2 in one object), features, faces, dimensions, display
// dimensions and units, each a view on a document of ModelDoc.cs.
using System;
using System.Collections.Generic;
using System.Linq;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    // The active configuration of a document.
    public class ConfigurationClass : Configuration
    {
        private readonly ModelDocClass doc;

        internal ConfigurationClass(ModelDocClass doc)
        {
            this.doc = doc;
        }

        public object GetRootComponent()
        {
            return IGetRootComponent2();
        }

        // Only an assembly has a root component.
        public Component2 IGetRootComponent2()
        {
            return doc.DocType == (int)swDocumentTypes_e.swDocASSEMBLY ? new ComponentClass(doc, null, null) : null;
        }
    }

    // A component of the assembly Owner; the root component (the assembly itself) has no Record.
    public class ComponentClass : Component, Component2
    {
        internal readonly ModelDocClass Owner;
        internal readonly ComponentRecord Record;
        private readonly string name;

        internal ComponentClass(ModelDocClass owner, ComponentRecord record, string name)
        {
            Owner = owner;
            Record = record;
            this.name = name;
        }

        // The components of an assembly, named "Plate-1", "Plate-2"... by file and instance.
        internal static IEnumerable<ComponentClass> ChildrenOf(ModelDocClass assembly)
        {
            if (assembly == null || assembly.DocType != (int)swDocumentTypes_e.swDocASSEMBLY) return new ComponentClass[0];
            Dictionary<string, int> instances = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
            return assembly.Components.Select(c =>
            {
                string file = System.IO.Path.GetFileNameWithoutExtension(c.Path);
                instances[file] = instances.TryGetValue(file, out int n) ? n + 1 : 1;
                return new ComponentClass(assembly, c, file + "-" + instances[file]);
            }).ToList();
        }

        // The component's own document, read from its file (Nothing when the file is missing).
        internal ModelDocClass Document()
        {
            return Record == null ? Owner : ModelDocClass.Load(Record.Path);
        }

        public object GetChildren()
        {
            return ChildrenOf(Document()).ToArray<object>();
        }

        public string GetPathName()
        {
            return Record == null ? Owner.Path : Record.Path;
        }

        public string Name
        {
            get { return Record == null ? System.IO.Path.GetFileNameWithoutExtension(Owner.GetTitle()) : name; }
        }

        // Setting a configuration the component's file doesn't have changes nothing.
        public string ReferencedConfiguration
        {
            get { return Record == null ? Owner.ActiveConfiguration : Record.Configuration; }
            set
            {
                ModelDocClass doc = Document();
                if (Record != null && doc != null && doc.Configurations.Contains(value)) Record.Configuration = value;
            }
        }

        public bool Select(bool Append)
        {
            Owner.Select(this, 0, this, Append);
            return true;
        }
    }

    public class FeatureClass : Feature
    {
        internal readonly ModelDocClass Doc;
        internal readonly FeatureRecord Record;

        internal FeatureClass(ModelDocClass doc, FeatureRecord record)
        {
            Doc = doc;
            Record = record;
        }

        public string Name { get { return Record.Name; } }

        public string GetTypeName()
        {
            return Record.Type;
        }

        public string GetTypeName2()
        {
            return Record.Type;
        }

        // The next feature at the same level: top-level features, or the sub-features of one parent.
        private Feature Next()
        {
            List<FeatureRecord> level = Record.Parent == null ? Doc.Features : Record.Parent.Subs;
            int i = level.IndexOf(Record);
            return i < 0 || i + 1 >= level.Count ? null : new FeatureClass(Doc, level[i + 1]);
        }

        public Feature IGetNextFeature()
        {
            return Next();
        }

        public Feature IGetFirstSubFeature()
        {
            return Record.Subs.Count == 0 ? null : new FeatureClass(Doc, Record.Subs[0]);
        }

        public Feature IGetNextSubFeature()
        {
            return Next();
        }

        public bool Select2(bool Append, int Mark)
        {
            Doc.Select(this, Mark, null, Append);
            return true;
        }

        // A sub-feature is suppressed with its parent.
        public bool IsSuppressed()
        {
            return Record.Suppressed || (Record.Parent != null && Record.Parent.Suppressed);
        }
    }

    public class FaceClass : Face
    {
        private readonly Feature feature;

        internal FaceClass(Feature feature)
        {
            this.feature = feature;
        }

        public Feature IGetFeature()
        {
            return feature;
        }
    }

    // Values are in the document's units (mm, degrees), as SetUserValueIn2 takes them.
    public class DimensionClass : Dimension
    {
        private readonly ModelDocClass doc;
        private readonly DimensionRecord record;

        internal DimensionClass(ModelDocClass doc, DimensionRecord record)
        {
            this.doc = doc;
            this.record = record;
        }

        public string Name { get { return record.Name.Split('@')[0]; } }

        public string FullName
        {
            get { return record.Name + "@" + System.IO.Path.GetFileNameWithoutExtension(doc.GetTitle()) + "." + new[] { "", "Part", "Assembly", "Drawing" }[doc.DocType]; }
        }

        // 0 set, 2 not a valid value, 3 driven by the geometry.
        public int SetUserValueIn2(object DocHandle, double UserValue, int WhichConfigurations)
        {
            if (record.Driven) return 3;
            if (double.IsNaN(UserValue) || double.IsInfinity(UserValue)) return 2;
            record.Value = UserValue;
            return 0;
        }

        public bool SetToleranceType(int NewType)
        {
            record.HasTolerance = true;
            record.ToleranceType = NewType;
            return true;
        }

        public bool SetToleranceValues(double TolMin, double TolMax)
        {
            record.HasTolerance = true;
            record.Lower = TolMin;
            record.Upper = TolMax;
            return true;
        }
    }

    public class DisplayDimensionClass : DisplayDimension
    {
        private readonly Dimension dimension;

        internal DisplayDimensionClass(Dimension dimension)
        {
            this.dimension = dimension;
        }

        public Dimension GetDimension2(int Index)
        {
            return dimension;
        }
    }

    public class UserUnitClass : UserUnit { }
}
