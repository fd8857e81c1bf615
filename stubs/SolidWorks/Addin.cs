// Stand-in for the CAD host's add-in API: the add-in interface (SolidWorks.Interop.swpublished),
// the partner interface (SolidWorks.Interop.swpartner) and the icon helper of its tools library
// (SolidWorksTools.File.BitmapHandler).
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace SolidWorks.Interop.swpublished
{
    public interface ISwAddin
    {
        bool ConnectToSW(object ThisSW, int Cookie);
        bool DisconnectFromSW();
    }
}

namespace SolidWorks.Interop.swpartner
{
    public interface PtnrSldWorks { }
}

namespace SolidWorksTools.File
{
    // Writes an embedded resource to a temporary file and returns its path ("" when the assembly
    // has no such resource); Dispose deletes the files.
    public class BitmapHandler : IDisposable
    {
        private readonly List<string> files = new List<string>();

        public string CreateFileFromResourceBitmap(string resourceName, Assembly assembly)
        {
            using (Stream stream = assembly.GetManifestResourceStream(resourceName))
            {
                if (stream == null) return "";
                string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + Path.GetExtension(resourceName));
                using (FileStream file = System.IO.File.Create(path)) stream.CopyTo(file);
                files.Add(path);
                return path;
            }
        }

        public void Dispose()
        {
            foreach (string path in files) System.IO.File.Delete(path);
            files.Clear();
        }
    }
}
