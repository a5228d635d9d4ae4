// Stand-in for the report generator's TBD generator: exports the given 3D model to a TBD through the
// model's own export and opens it with the host's TBD document class.
using System;
using System.IO;

namespace CYDAFEN.ReportGenerator
{
    public class objTBDGen
    {
        private readonly object t3dDoc;

        public objTBDGen(object t3dDocument)
        {
            t3dDoc = t3dDocument;
            Type interceptor = Late.FindType("EDSL.Controls.WinMessageInterceptor");
            if (interceptor != null) watcher = Activator.CreateInstance(interceptor);
        }

        /// <summary>The host's progress message listener (from the controls library), when the program has it.</summary>
        public dynamic watcher;

        /// <summary>The generated TBD document, open.</summary>
        public dynamic tbddoc;

        public bool isGenerated;

        public string TBDPath { get; private set; }

        /// <summary>
        /// Writes the TBD beside the temporary files (the model's ExportNew over day 1), opens it and
        /// sets isGenerated. The mode and the wait flag only name what the report uses it for.
        /// </summary>
        public void GenerateTBD(openMode mode, bool wait)
        {
            isGenerated = false;
            TBDPath = Path.Combine(Path.GetTempPath(), "ReportGenerator_" + mode + "_" + Guid.NewGuid().ToString("N") + ".tbd");
            Late.Call(t3dDoc, "ExportNew", 1, 1, 1, 1, 0, 1, TBDPath, 0, 0, 0);
            Type docType = Late.FindType("TBD.TBDDocument", "TBD.TBDDocumentClass");
            if (docType != null && File.Exists(TBDPath))
            {
                tbddoc = Activator.CreateInstance(docType);
                Late.Call((object)tbddoc, "open", TBDPath);
            }
            isGenerated = true;
        }
    }
}
