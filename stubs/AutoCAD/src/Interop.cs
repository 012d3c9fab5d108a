// A plain stand-in for AutoCAD's COM interop objects, written for this project: only the members the
// project reaches late-bound (application path, support paths, the active document).
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadApplication
    {
        /// <summary>As in an install, the program folder holds a Fonts folder (empty here: no shape fonts).</summary>
        public AcadApplication() { try { System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Path, "Fonts")); } catch (Exception) { } }
        public string Path => AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/');
        public string Name => "AutoCAD";
        public string Version => "24.0s (stand-in)";
        public bool Visible { get; set; } = true;
        public AcadPreferences Preferences { get; } = new AcadPreferences();
        public AcadDocument ActiveDocument => new AcadDocument(ApplicationServices.Application.DocumentManager.MdiActiveDocument);
        public void Update() { }
    }

    public partial class AcadPreferences
    {
        public AcadPreferencesFiles Files { get; } = new AcadPreferencesFiles();
    }

    public partial class AcadPreferencesFiles
    {
        public string SupportPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/');
    }

    public partial class AcadDocument
    {
        private readonly ApplicationServices.Document doc;
        internal AcadDocument(ApplicationServices.Document d) { doc = d; }
        public string Name => System.IO.Path.GetFileName(doc.Name);
        public string FullName => doc.Name;
        public string Path => System.IO.Path.GetDirectoryName(doc.Name) ?? "";
        /// <summary>Like SendStringToExecute: the string is queued for the host.</summary>
        public void SendCommand(string command) => AcStandIn.Host.Queue(command);
        public void Regen(int which) { }
    }
}
