// A plain stand-in for ETABS's API (ETABSv1), written for this project: ETABS can't be had here. ETABSObject is the
// program, found through its ProgId; its SapModel holds in memory the model a plug-in sends, so that it can be read back.
using System;
using System.Runtime.InteropServices;

namespace ETABSv1
{
    public enum eUnits { N_mm_C }

    /// <summary>The ETABS program object.</summary>
    public interface cOAPI
    {
        cSapModel SapModel { get; }
        int ApplicationStart();
        int ApplicationExit(bool fileSave);
    }

    /// <summary>Stand-in of the running program: ApplicationStart makes it the running one (what attaching finds).</summary>
    [ComVisible(true), ProgId("CSI.ETABS.API.ETABSObject")]
    public class ETABSObject : cOAPI
    {
        public static ETABSObject Running { get; private set; }
        public cSapModel SapModel { get; private set; }
        public ETABSObject() { SapModel = new cSapModel(); }
        public int ApplicationStart() { Running = this; return 0; }
        public int ApplicationExit(bool fileSave)
        {
            if (Running == this) Running = null;
            SapModel = null;
            return 0;
        }
    }

    public interface cHelper
    {
        cOAPI GetObject(string typeName);
        cOAPI CreateObjectProgID(string typeName);
        cOAPI CreateObject(string fullPath);
    }

    /// <summary>Attaches to the running program or makes a new one, as ETABS's helper does.</summary>
    public class Helper : cHelper
    {
        const string ProgId = "CSI.ETABS.API.ETABSObject";
        public cOAPI GetObject(string typeName)
        {
            if (typeName == ProgId && ETABSObject.Running != null) return ETABSObject.Running;
            throw new COMException("Operation unavailable", unchecked((int)0x800401E3));
        }
        public cOAPI CreateObjectProgID(string typeName)
        {
            if (typeName != ProgId) throw new COMException("Class not registered: " + typeName, unchecked((int)0x80040154));
            return new ETABSObject();
        }
        public cOAPI CreateObject(string fullPath)
        {
            if (!System.IO.File.Exists(fullPath)) throw new System.IO.FileNotFoundException(fullPath);
            return new ETABSObject();
        }
    }
}
