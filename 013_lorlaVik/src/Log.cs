using System;
using System.IO;

namespace lorlaVik
{
    /// <summary>
    /// A debug log: when enabled, LogWrite appends time-stamped lines to "name.ext" in the temp
    /// folder (for example Triminside.log).
    /// </summary>
    public class Log
    {
        public string FileName { get; }
        public bool Enabled { get; set; }
        public Log(string name, bool enabled, string ext)
        {
            Enabled = enabled;
            FileName = Path.Combine(Path.GetTempPath(), string.Join("_", name.Split(Path.GetInvalidFileNameChars())) + "." + ext);
        }
        public void LogWrite(string message)
        {
            if (!Enabled) return;
            try { File.AppendAllText(FileName, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") + message + Environment.NewLine); }
            catch (IOException) { }
        }
    }
}
