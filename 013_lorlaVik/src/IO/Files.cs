using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace lorlaVik.IO
{
    /// <summary>
    /// File helpers: open/save dialogs that remember the last path in the registry, locks, temp
    /// names and opening a file or link with its default program.
    /// </summary>
    public static class Files
    {
        /// <summary>
        /// Shows an open dialog that starts at the path last stored under kpath\kname (else def).
        /// Returns the chosen paths (one unless multi) and stores the first; empty when cancelled.
        /// </summary>
        public static List<string> GetPath(string kpath, string kname, bool multi, string title, string def, string filter)
        {
            string last = Regs.Get(kpath, kname, def ?? "");
            using var dlg = new System.Windows.Forms.OpenFileDialog { Title = title, Filter = filter, Multiselect = multi };
            SetStart(dlg, last);
            if (dlg.ShowDialog() != System.Windows.Forms.DialogResult.OK) return [];
            Regs.Set(kpath, kname, dlg.FileNames[0]);
            return dlg.FileNames.ToList();
        }
        /// <summary>
        /// One file to open, or "" when cancelled.
        /// </summary>
        public static string OpenFile(string kpath, string kname, string title, string def, string filter) =>
            GetPath(kpath, kname, false, title, def, filter).FirstOrDefault() ?? "";
        /// <summary>
        /// Shows a save dialog that starts at the path last stored under kpath\kname (else def);
        /// returns the chosen path and stores it, or "" when cancelled.
        /// </summary>
        public static string GetSavePath(this string kpath, string kname, string title, string def, string filter)
        {
            string last = Regs.Get(kpath, kname, def ?? "");
            using var dlg = new System.Windows.Forms.SaveFileDialog { Title = title, Filter = filter };
            SetStart(dlg, last);
            if (dlg.ShowDialog() != System.Windows.Forms.DialogResult.OK) return "";
            Regs.Set(kpath, kname, dlg.FileName);
            return dlg.FileName;
        }
        static void SetStart(System.Windows.Forms.FileDialog dlg, string last)
        {
            if (string.IsNullOrEmpty(last)) return;
            if (Directory.Exists(last)) { dlg.InitialDirectory = last; return; }
            string dir = Path.GetDirectoryName(last);
            if (Directory.Exists(dir)) dlg.InitialDirectory = dir;
            dlg.FileName = Path.GetFileName(last);
        }
        /// <summary>
        /// True when the file exists and cannot be opened for exclusive writing.
        /// </summary>
        public static bool IsFileLocked(this string path)
        {
            if (!File.Exists(path)) return false;
            try
            {
                using FileStream fs = File.Open(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
                return false;
            }
            catch (IOException) { return true; }
            catch (UnauthorizedAccessException) { return true; }
        }
        public static bool Exists(string path) => !string.IsNullOrEmpty(path) && File.Exists(path);
        public static string GetTempFileName() => Path.GetTempFileName();
        public static string GetFileNameWithoutExtension(string path) => Path.GetFileNameWithoutExtension(path);
        /// <summary>
        /// Opens a file, folder or link with the program the system gives it.
        /// </summary>
        public static void Start(string link)
        {
            try { Process.Start(new ProcessStartInfo(link) { UseShellExecute = true }); }
            catch (Exception ex) { Debug.Print("Files.Start " + link + ": " + ex.Message); }
        }
        public static void OpenWithDefaultApp(this string path) => Start(path);
    }
}
