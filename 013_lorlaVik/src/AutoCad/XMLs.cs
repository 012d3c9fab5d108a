/*
 * Reads an XML attribute as text, returning the given fallback (empty by default) when it is
 * absent, while Attribute1 always falls back to an empty string.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Xml.Linq;

using Autodesk.AutoCAD.Geometry;


namespace lorlaVik.AutoCad
{
    public class XMLs
    {
        public static string Attribute(XElement xml, string att, string def = "")
        {
            string val = def;
            if (xml.Attribute(att) != null)
                val = xml.Attribute(att).Value.ToString();
            return val;
        }
        public static string Attribute1(XElement xml, string att)
        {
            string val = "";
            if (xml.Attribute(att) != null)
                val = xml.Attribute(att).Value.ToString();
            return val;
        }
    }
}
