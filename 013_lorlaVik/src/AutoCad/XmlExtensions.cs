/*
 * Extension methods that move data between XML, strings and objects: attribute updates, Point3d
 * lists to and from XML, file-name and XML-character cleanup, and reflection helpers that dump,
 * fill, read and write public properties. The reflection helpers walk GetProperties on the runtime
 * type, often match names case-insensitively, and turn string forms into property types through
 * ConvertToValue or per-type checks. Several methods catch exceptions and return what they have so
 * far, so callers can get an empty or partly filled result instead of an error.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace lorlaVik.AutoCad
{

    public static class XmlExtensions
    {
        /// <summary>
        /// Sets the attribute if present, otherwise adds it, and returns the whole element
        /// serialized; a null value throws at value.ToString().
        /// </summary>
        public static string XUpdate(this XElement xs, string attribute, object value)
        {
            if (xs.Attribute(attribute) != null)
                xs.Attribute(attribute).Value = value.ToString();
            else
                xs.Add(new XAttribute(attribute, value.ToString()));
            return xs.ToString();
        }
        /// <summary>
        /// Works on a parsed copy, so the input string is unchanged and the updated XML is only in
        /// the return value; text that is not XML makes Parse throw.
        /// </summary>
        public static string XUpdate(this string str, string attribute, object value)
        {
            XElement xs = XElement.Parse(str);
            if (xs.Attribute(attribute) != null)
                xs.Attribute(attribute).Value = value.ToString();
            else
                xs.Add(new XAttribute(attribute, value.ToString()));
            return xs.ToString();
        }
        /// <summary>
        /// Any parse failure yields an empty collection, so malformed text and text without points
        /// look the same to the caller.
        /// </summary>
        public static Point3dCollection ToPoint3dCollection(this string xstr)
        {
            try
            {
                XElement xs = XElement.Parse(xstr);
                return xs.ToPoint3dCollection();
            }
            catch { }
            return new Point3dCollection() ;
        }
        /// <summary>
        /// Reads every descendant named "Point3d" at any depth, which matches the output of
        /// ToXElement; a missing X, Y or Z becomes 0, and if an error stops the loop the points
        /// read so far are returned.
        /// </summary>
        public static Point3dCollection ToPoint3dCollection(this XElement xs)
        {
            Point3dCollection Pts = new();
            try
            {
                foreach (XElement x in xs.Descendants("Point3d"))
                {
                    double X = x.Attribute("X") == null ? 0 : x.Attribute("X").Value.ToString().CDouble(0);
                    double Y = x.Attribute("Y") == null ? 0 : x.Attribute("Y").Value.ToString().CDouble(0);
                    double Z = x.Attribute("Z") == null ? 0 : x.Attribute("Z").Value.ToString().CDouble(0);
                    Pts.Add(new Point3d(X, Y, Z));
                }

                return Pts;
            }
            catch { return Pts; }
        }
        /// <summary>
        /// Element names come from the runtime type names, giving a "Point3dCollection" root with
        /// one "Point3d" child per point; XAttribute formats the doubles with XmlConvert, so the
        /// text does not depend on the current culture.
        /// </summary>
        public static XElement ToXElement(this Point3dCollection pts)
        {
            XElement x = new(pts.GetType().Name);
            foreach (Point3d p in pts)
            {
                XElement x1 = new(p.GetType().Name);
                x1.Add(new XAttribute("X", p.X));
                x1.Add(new XAttribute("Y", p.Y));
                x1.Add(new XAttribute("Z", p.Z));
                x.Add(x1);
            }
            return x;
        }
        /// <summary>
        /// A missing attribute becomes 0, so an element with none of X, Y or Z yields the origin
        /// and true; Pt is assigned last, so it keeps its old value when false is returned.
        /// </summary>
        public static bool ToPoint(this XElement x, ref Point3d Pt)
        {
            try
            {
                double X = x.Attribute("X") == null ? 0 : x.Attribute("X").Value.ToString().CDouble(0);
                double Y = x.Attribute("Y") == null ? 0 : x.Attribute("Y").Value.ToString().CDouble(0);
                double Z = x.Attribute("Z") == null ? 0 : x.Attribute("Z").Value.ToString().CDouble(0);
                Pt = new Point3d(X, Y, Z);
                return true;
            }
            catch { return false; }
        }
        public static string RemoveInvalidChars(this string filename)
        {
            // Splitting on each invalid file-name character and rejoining deletes them, and "%" is
            // removed as well; on Windows "a:b%c.txt" becomes "abc.txt".
            return string.Concat(filename.Split(Path.GetInvalidFileNameChars())).Replace("%", "");
        }
        static public string RemoveInvalidXmlChars(this string text)
        {
            // IsXmlChar tests single chars, and surrogate halves do not pass it, so characters
            // outside the Basic Multilingual Plane are dropped too.
            char[] validXmlChars = text.Remove("+").Where(ch => XmlConvert.IsXmlChar(ch)).ToArray();
            return new string(validXmlChars);
        }
        /// <summary>
        /// For a PropertyInfo the declared type counts as a list when it is any IEnumerable except
        /// string, so arrays and dictionaries count; for other objects only an instance whose
        /// generic definition is List&lt;&gt; does.
        /// </summary>
        public static bool IsList(this object o)
        {
            if (o == null)
                return false;

            PropertyInfo p = o as PropertyInfo;
            if (p != null)
                return typeof(IEnumerable).IsAssignableFrom(p.PropertyType) && (p.PropertyType != typeof(string));
            return o is IList && o.GetType().IsGenericType && o.GetType().GetGenericTypeDefinition().IsAssignableFrom(typeof(List<>));
        }
        /// <summary>
        /// True only when the runtime type's generic definition is Dictionary&lt;,&gt;; a null
        /// object gives false.
        /// </summary>
        public static bool IsDictionary(this object o)
        {
            if (o == null)
                return false;
            return o is IDictionary && o.GetType().IsGenericType && o.GetType().GetGenericTypeDefinition().IsAssignableFrom(typeof(Dictionary<,>));
        }
        /// <summary>
        /// Builds one "Name: value" line per public property, static ones included, joined by
        /// splitter: a List&lt;string&gt; shows its items, another IList its count, ObjectId adds
        /// its handle, and other values go through ToXYZ, ToString or ToXE by type. A getter that
        /// throws gives null from TryGetValue, so it falls to the branch that retries it inside the
        /// try and reports the error through Princ. Each branch calls the getter again, so getters
        /// run several times per property.
        /// </summary>
        public static string PrincNewLines(this object Pt, string splitter = "\n")
        {
            if (Pt == null) return "";
            List<string> ChangedPro = new();
            foreach (PropertyInfo item in Pt.GetType().GetProperties())
            {
                if (TryGetValue(item, Pt) is List<string> ss && ss != null)
                    ChangedPro.Add(item.Name + ": " + string.Join(", ", ss.ToArray()));
                else
                     if (TryGetValue(item, Pt) is IList cs)
                    ChangedPro.Add(item.Name + ": " + cs.Count.ToString());
                else
                {
                    try
                    {
                        object pn;
                        if (item.GetValue(Pt, null) != null)
                        {
                            pn = item.GetValue(Pt, null);
                            if (pn is ObjectId ObjIDt)
                            {
                                ChangedPro.Add(item.Name + ": " + ObjIDt.ToString() + " (" + ObjIDt.Handle.ToString() + ")");
                                continue;
                            }

                            pn = item.GetValue(Pt, null);
                            if (pn is Point3d pt3)
                            {
                                ChangedPro.Add(item.Name + ": " + pt3.ToXE()?.ToString());
                                continue;
                            }

                            if (item.GetValue(Pt, null) is Entity ent)
                                ChangedPro.Add(item.Name + ": " + ent.ToXYZ());
                            else if (item.GetValue(Pt, null) is System.Windows.Media.SolidColorBrush SB)
                                ChangedPro.Add(item.Name + ": " + SB.ToString());
                            else
                                ChangedPro.Add(item.Name + ": " + (item.PropertyType.IsSimple() ?
                                                              item.GetValue(Pt, null).ToString() :
                                                              (item.GetValue(Pt, null).ToXE("", true)).ToString()));
                        }
                    }
                    catch (System.Exception ex) { ("PrincNewLines: " + ex.Message + "\n" + item.Name).Princ(); }
                }
            }
            return string.Join(splitter, ChangedPro.ToArray());
        }
        /// <summary>
        /// Uses the same list and count handling as PrincNewLines but reads only public instance
        /// properties and writes each other non-null value as a one-element XML string with a Value
        /// attribute; an ObjectId is stored as its handle, and types that are not simple use plain
        /// ToString instead of ToXE.
        /// </summary>
        public static List<string> PrincProperties(this object Pt)
        {
            List<string> ChangedPro = new();
            if (Pt == null) return ChangedPro;
            foreach (PropertyInfo item in Pt.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public))
            {
                if (TryGetValue(item, Pt) is List<string> ss)
                    ChangedPro.Add(item.Name + ": " + string.Join(", ", ss.ToArray()));
                else
                     if (TryGetValue(item, Pt) is IList cs)
                    ChangedPro.Add(item.Name + ": " + cs.Count.ToString());
                else
                {
                    try
                    {
                        if (item.GetValue(Pt, null) != null)
                        {
                            XElement x1 = new (item.Name);
                            if (item.PropertyType == typeof(ObjectId))
                                x1.Add(new XAttribute("Value", ((ObjectId)item.GetValue(Pt)).Handle.ToString()));
                            else if(item.PropertyType == typeof(Handle))
                                x1.Add(new XAttribute("Value", (item.PropertyType.IsSimple() ? 
                                                           item.GetValue(Pt).ToString() :
                                                           (item.GetValue(Pt).ToXE("", true)).ToString())));
                            else if (item.PropertyType.IsSimple())
                                x1.Add(new XAttribute("Value", item.GetValue(Pt).ToString()));
                            else
                                x1.Add(new XAttribute("Value", (item.GetValue(Pt).ToString()) ));
                            ChangedPro.Add(x1.ToString());
                        }
                    }
                    catch (System.Exception ex)
                    { try { ("PrincNewLines: " + ex.Message + "\n" + item.Name).Princ(); } catch { } }
                }
            }
            return ChangedPro;
        }
        /// <summary>
        /// Any getter exception, including indexers called without arguments, gives null, so
        /// callers cannot tell a failed read from a null value.
        /// </summary>
        private static object TryGetValue(PropertyInfo item, object obj)
        {
            try { return item.GetValue(obj); }
            catch { return null; }
        }
        /// <summary>
        /// Lists every non-null public property with plain ToString; a property that throws is
        /// reported and skipped.
        /// </summary>
        public static string PropertyList(this object Pt, string splitter = "\n")
        {
            List<string> ChangedPro = new();
            foreach (PropertyInfo item in Pt.GetType().GetProperties())
            {
                try { if (item.GetValue(Pt, null) != null) ChangedPro.Add(item.Name + ": " + item.GetValue(Pt, null).ToString()); }
                catch (System.Exception ex)
                { ("ToXE: " + ex.Message + "\n" + item.Name).Princ(); }
            }
            return string.Join(splitter, ChangedPro.ToArray());
        }
        /// <summary>
        /// Resets writable properties (string to "", double and int to 0, Guid to a new random
        /// value, list-like types to a fresh instance) and then applies any name/value pairs, so
        /// the pairs override these defaults. A list-like property needs a concrete declared type
        /// with a parameterless constructor, otherwise CreateInstance throws.
        /// </summary>
        public static void InitialProperties(this object obj, params object[] objs)
        {
            var propertyInfos = obj.GetType().GetProperties().Where(x => x.CanWrite);
            foreach (var info in propertyInfos)
            {
                if (info.PropertyType == typeof(string))
                    info.SetValue(obj, "", null);
                else if (info.PropertyType == typeof(double))
                    info.SetValue(obj, 0d, null);
                else if (info.PropertyType == typeof(int))
                    info.SetValue(obj, 0, null);
                else if (info.PropertyType == typeof(Guid))
                    info.SetValue(obj, Guid.NewGuid(), null);
                else if (info.IsList())
                {
                    var newObj = Activator.CreateInstance(info.PropertyType);
                    info.SetValue(obj, newObj);
                }
            }
            ReadProperties(obj, objs);
        }
        /// <summary>
        /// Only list properties that are still null get a new instance; everything else keeps its
        /// value before the pairs are applied.
        /// </summary>
        public static void InitialList(this object obj, params object[] objs)
        {
            var propertyInfos = obj.GetType().GetProperties().Where(x => x.CanWrite);
            foreach (var info in propertyInfos)
            {
                if (info.IsList() && info.GetValue(obj) == null)
                {
                    var newObj = Activator.CreateInstance(info.PropertyType);
                    info.SetValue(obj, newObj);
                }
            }
            ReadProperties(obj, objs);
        }
        /// <summary>
        /// Reads objs as name/value pairs: ("Name", "A", "Count", 3) sets Name to "A" and Count to
        /// 3, matching names case-insensitively and setting the first matching property. The value
        /// is set without conversion, so a type mismatch makes SetValue throw; a pair whose key is
        /// not a string or whose value is null is skipped, and an odd last item is ignored.
        /// </summary>
        public static void ReadProperties(this object obj, params object[] objs)
        {
            if (objs.Length <= 1)
                return;
            for (int i = 0; i < objs.Length - 1; i++)
            {
                if (objs[i].GetType() == typeof(string))
                {
                    string key = objs[i].ToString().ToUpper();
                    object value = objs[i + 1];
                    if (value == null)
                    {
                        // Together with the loop's own increment this skips the null value so the
                        // next key is read.
                        i++;
                        continue;
                    }
                    foreach (PropertyInfo item in obj.GetType().GetProperties())
                    {
                        if (item.Name.ToUpper() == key)
                        {
                            item.SetValue(obj, value, null);
                            break;
                        }
                    }
                }
                // The loop header adds one more, so i moves two places per pair.
                i++;
            }
        }
        /// <summary>
        /// For each property of the object, looks up a key equal to its name ignoring case; null
        /// entries are skipped. Text is converted for Guid, double, int, Point3d and string
        /// properties, other types are set as given, and since CanWrite is not checked a read-only
        /// property makes SetValue throw.
        /// </summary>
        public static void ReadProperties(this object obj, Dictionary<string, object> ds)
        {
            var I = obj.GetType().GetProperties();

            for (int i = 0; i < I.Length; i++)
            {
                PropertyInfo item = I[i];
                if (ds.Any(x => x.Key.ToUpper() == item.Name.ToUpper()))
                {
                    var value = ds.FirstOrDefault(x => x.Key.ToUpper() == item.Name.ToUpper()).Value;
                    if (value == null)
                        continue;
                    if (item.PropertyType == typeof(Guid))
                        value = Guid.Parse(value.ToString());
                    if (item.PropertyType == typeof(double))
                        value = value.ToString().ToDouble();
                    if (item.PropertyType == typeof(int))
                        value = value.ToString().ToInt();
                    if (item.PropertyType == typeof(Point3d))
                        value = value.ToString().ToPoint3d();
                    if (item.PropertyType == typeof(string))
                        value = value.ToString();
                    item.SetValue(obj, value, null);
                }
            }
        }
        /// <summary>
        /// Keys keep each property's own casing; null values and getters that throw are left out,
        /// and when two properties share a name the second Add throws inside the try, so the first
        /// one stays.
        /// </summary>
        public static Dictionary<string, object> GetProperties(this object obj)
        {
            Dictionary<string, object> Dic = new Dictionary<string, object>();
            foreach (PropertyInfo item in obj.GetType().GetProperties())
            {
                if (!Dic.ContainsKey(item.Name.ToUpper()))
                    try
                    {
                        if (item.GetValue(obj) != null)
                        {
                            Dic.Add(item.Name, item.GetValue(obj));
                        }
                    }
                    catch { }
            }
            return Dic;
        }
        /// <summary>
        /// An exact type match is assigned directly, and then the value is converted from its
        /// string form and assigned again when ConvertToValue knows the type; for types it does not
        /// know, it returns null and the direct assignment stands.
        /// </summary>
        public static void TrySetValue(this PropertyInfo p, object src, object obj)
        {
            if (src == null || obj == null)
                return;
            if (p.PropertyType == obj.GetType())
                p.SetValue(src, obj);

            var val = ConvertToValue(p, obj);
            if (val != null)
                p.SetValue(src, val);
        }
        /// <summary>
        /// Converts from obj.ToString() according to the property type and returns null for types
        /// not listed. Enums parse by name or number ignoring case and throw ArgumentException on
        /// unknown text; byte, short and Guid throw on bad text, e.g. "300" for a byte gives
        /// OverflowException.
        /// </summary>
        public static object ConvertToValue(this PropertyInfo p, object obj)
        {
            if (obj == null)
                return null;
            object val = null;
            string objstr = obj.ToString();
            if (p.PropertyType.IsEnum)
            {
                val = Enum.Parse(p.PropertyType, objstr.ToString(), ignoreCase: true);
                return val;
            }

            if (p.PropertyType == typeof(string))
                val = objstr;
            else if (p.PropertyType == typeof(double))
                val = objstr.ToDouble(0);
            else if (p.PropertyType == typeof(int))
                val = objstr.ToInt();
            else if (p.PropertyType == typeof(byte))
                val = byte.Parse(objstr);
            else if (p.PropertyType == typeof(short))
                val = short.Parse(objstr);
            else if (p.PropertyType == typeof(bool))
                val = objstr.IsTrue();
            else if (p.PropertyType == typeof(Point3d))
                val = objstr.ToPoint3d();
            else if (p.PropertyType == typeof(Extents3d))
                val = objstr.ToExtents3d();
            else if (p.PropertyType == typeof(Guid))
                val = Guid.Parse(objstr);
            else if (p.PropertyType == typeof(ObjectId))
                val = objstr.GetObjectId();
            else if (p.PropertyType == typeof(List<ObjectId>))
                val = objstr.GetObjectIdCollection();
            else if (p.PropertyType == typeof(ObjectIdCollection))
                val = objstr.GetObjectIdCollection().ToCollection();
            return val;
        }
        /// <summary>
        /// Tries an exact-case public instance property first and then ignores case; a missing or
        /// read-only property is reported through Princ instead of throwing.
        /// </summary>
        public static void SetProperty(this object src, string propName, object value)
        {
            PropertyInfo prop = src.GetType().GetProperty(propName, BindingFlags.Instance | BindingFlags.Public) ??
                                src.GetType().GetProperty(propName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.IgnoreCase);

            if (prop != null && prop.CanWrite)
            {
                prop.TrySetValue(src, value);
            }
            else
                ("SetProperty: " + src.GetType()?.ToString() + " has not have property name: " + propName).Princ();
        }
        /// <summary>
        /// No conversion is made, so an int property read with a double default returns the
        /// default, because a boxed int is not a double; a missing or null property also gives def.
        /// </summary>
        public static T GetProperty<T>(this object src, string propName, T def)
        {
            if (src.GetProperty(propName) is T value)
                return value;
            return def;
        }
        /// <summary>
        /// Returns null when no public instance property matches, even ignoring case.
        /// </summary>
        public static object GetProperty(this object src, string propName)
        {
            PropertyInfo prop = src.GetType().GetProperty(propName, BindingFlags.Instance | BindingFlags.Public) ??
                                src.GetType().GetProperty(propName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.IgnoreCase);

            return prop?.GetValue(src, null);
        }
        /// <summary>
        /// Writes string/value pairs as attributes of one element: WriteProperties("P", "X", 1,
        /// "Y", 2) gives &lt;P X="1" Y="2" /&gt;. Pairs with a null value or a non-string key are
        /// skipped, fewer than two items give an empty string, and a repeated key or a key that is
        /// not a valid XML name throws.
        /// </summary>
        public static string WriteProperties(string Xname, params object[] objs)
        {
            if (objs.Length <= 1)
                return "";
            XElement x = new (Xname);

            for (int i = 0; i < objs.Length - 1; i++)
            {
                if (objs[i].GetType() == typeof(string) && objs[i + 1] != null)
                {
                    x.Add(new XAttribute(objs[i].ToString(), objs[i + 1]));
                }
                i++;
            }
            return x.ToString();

        }
    }

}
