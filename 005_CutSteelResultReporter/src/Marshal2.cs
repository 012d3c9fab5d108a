// Stand-in for the system's Marshal.GetActiveObject (COM's running objects), which Mono lacks: the running instance
// of a class of this process that carries the ProgId (the Excel stand-in's Running).
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace BlockTable_to_Excel
{
    /// <summary>
    /// Marshal.GetActiveObject in its plainest form: the running instance of the class of this process that
    /// carries the ProgId (its static Running), else the error the system gives when none runs.
    /// </summary>
    public static class Marshal2
    {
        public static object GetActiveObject(string progID)
        {
            foreach (var assembly in AppDomain.CurrentDomain.GetAssemblies().Where(a => !a.IsDynamic))
            {
                Type[] types;
                try { types = assembly.GetTypes(); }
                catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(t => t != null).ToArray(); }
                var type = types.FirstOrDefault(t => t.GetCustomAttribute<ProgIdAttribute>()?.Value == progID);
                var running = type?.GetProperty("Running", BindingFlags.Public | BindingFlags.Static)?.GetValue(null);
                if (running != null) return running;
            }
            throw new COMException("Operation unavailable", unchecked((int)0x800401E3));
        }
    }
}
