using System.IO;
using System.Linq;
using lorlaVik.AutoCad;
using lorlaVik.IO;

namespace PrireTia
{
    /// <summary>
    /// One object kept in a file as XML: the path is picked in a file dialog that remembers the
    /// last file under kpath\kname. Names and Exts are "|"-separated, matched by position, e.g.
    /// "Excel file|BR data file" with "xlsx|brt".
    /// </summary>
    public class FileSave
    {
        public string kpath, kname, DefDir, Filter, Name;
        public bool Full;
        public object Data;
        public string Path = "";

        public FileSave(string kpath, string kname, string defDir, object data, string names, string exts, bool full = true, string name = "")
        {
            this.kpath = kpath;
            this.kname = kname;
            DefDir = defDir;
            Data = data;
            Full = full;
            Name = name;
            var ns = names.Split('|');
            Filter = string.Join("|", exts.Split('|').Select((x, i) => (i < ns.Length ? ns[i] : x) + " (*." + x + ")|*." + x));
        }

        /// <summary>
        /// Returns "" when the dialog is cancelled.
        /// </summary>
        public string GetSavePath() => Path = Files.GetSavePath(kpath, kname, "Save as", DefDir, Filter);

        public string GetOpenPath() => Path = Files.OpenFile(kpath, kname, "Open", DefDir, Filter);

        public bool Save()
        {
            if (GetSavePath() == "") return false;
            File.WriteAllText(Path, Data.ToXE(Name, Full).ToString());
            return true;
        }

        public T Read<T>() where T : new()
        {
            if (!File.Exists(Path)) return default;
            return (T)new T().ReadXML(File.ReadAllText(Path));
        }
    }
}
