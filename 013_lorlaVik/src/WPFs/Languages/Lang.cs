/*
 * Holds language data as key/value items: a Language is itself a keyed item that carries a list of
 * further items, and Count reports that list's size.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using lorlaVik.AutoCad;

namespace lorlaVik.WPFs.Languages
{
    public class Language : LanguageItem
    {
        public List<LanguageItem> Dictionary = new List<LanguageItem>();
        public int Count { get { return Dictionary.Count; } }
    }
    public class LanguageItem
    {
        public string Key = "";
        public string Value = "";
    }
}
