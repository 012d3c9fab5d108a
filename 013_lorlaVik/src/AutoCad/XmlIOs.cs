/*
 * Converts objects to and from XElement trees by reflection, so they can be stored as XML strings
 * and rebuilt. The ToXE overloads walk an object's public properties. Simple values, enums,
 * strings, ObjectId handles and brushes become attributes, while lists and nested
 * lorlaVik-namespace objects become child elements. ToXENotFull writes the same shape but reduces
 * lists to a Count. ReadXML goes the other way: the string overload handles simple values and
 * "(x,y,z)" points, and otherwise parses the string and fills an existing object in place through
 * the XElement overload. That overload recurses into lists and nested objects, creating instances
 * with parameterless constructors. The static debug flag switches trace output in ReadXML, and the
 * shared Skips list keeps types out of nested output.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Xml.Linq;
using System.Windows.Media;
using System.Reflection;
using System.Diagnostics;

#pragma warning disable CS1591

namespace lorlaVik.AutoCad;

public static class XmlIOs {

    /// <summary>
    /// Passed to the Log that the first ToXE or ToXENotFull call creates; later calls reuse that
    /// Log.
    /// </summary>
    private const bool log = true;
    private static Log l;
    /// <summary>
    /// Static and shared by all calls: when true, ReadXML prints a trace of each property and list
    /// item it handles to the debug output.
    /// </summary>
    static bool debug = false;




    /// <summary>
    /// Callers must use the return value, because this does not always update obj. Simple types and
    /// points come back as new values, while other objects are filled in place and returned. A null
    /// or empty str, or a null obj, returns obj unchanged.
    /// </summary>
    public static object ReadXML<T>(this T obj, string str) {

        if (str is not null && str != "" && obj is not null) {

            var isDeveloper = EDs.isDeveloper;

            // simple types
            if (obj.GetType().IsSimple()) {
                // Simple covers primitives, enums, string and decimal, as decided by IsSimple; the
                // conversion targets T, not the runtime type of obj.
                obj = (T)Converts.Convert(str, typeof(T));
                return obj;
            }

            if (obj.GetType() == typeof(Point3d) &&
                str.Left(1) == "(" &&
                str.Right(1) == ")")
            {
                // Strips the outer parentheses and splits on commas, reading each part with
                // CDouble: "(1,2,3)" gives the parts "1", "2", "3", and "(1,2)" gives Z = 0. A
                // single part such as "(5)" is not taken as a point and falls through to XML
                // parsing.
                var pts = str.Substring(1, str.Length - 2).Split(",");
                if (pts?.Length > 1) {
                    object result = new Point3d(pts[0].CDouble(0), pts[1].CDouble(0),
                              pts.Length > 2 ? pts[2].CDouble(0) : 0);
                    return result;
                }
            }

            // Both branches parse str and fill obj through the XElement overload. A parse or fill
            // failure is swallowed, so obj is returned as far as it was filled; only the
            // non-developer branch prints the error.
            if (!isDeveloper) { 
                try {
                    XElement xe = XElement.Parse(str);
                    obj.ReadXML(xe); 
                } catch (Exception ex2) {
                    System.Diagnostics.Debug.Print("ReadXML error: str=" + str + "\n" + ex2.Message);
                }
            } else {
                try {
                    XElement xe = XElement.Parse(str);
                    obj.ReadXML(xe);
                } catch (Exception) { }
            }
           
        }
        return obj;
    }

    /// <summary>
    /// Reads attribute xname converted to T, returning def when the attribute is absent; the
    /// conversion itself also receives def.
    /// </summary>
    public static T GetAttribute<T>(this XElement x, XName xname, T def) {
        var xa = x.Attribute(xname);
        if (xa != null) return Converts.Convert<T>(xa.Value, def);
        else return def;
    }

    /// <summary>
    /// from xml document get properties values
    /// </summary>
    /// <param name="obj"></param>
    /// <param name="x"></param>
    public static void ReadXML(this object obj, XElement x) {

        // A null element leaves obj untouched. The switch takes one of three paths: a Point3d, a
        // list to append to, or any other object whose writable properties are set.
        if (x == null) return;

        if (debug) System.Diagnostics.Debug.Print("\nReadXML: GetType=" + obj.GetType() + " Namespace=" + obj.GetType().Namespace
            + " isPoint3d=" + (obj is Point3d).ToString());
        switch (obj) {
            case Point3d a:
                debug = true;
                System.Diagnostics.Debug.Print("X=" + x.GetAttribute("X", 0.0));
                var pt = new Point3d(x.GetAttribute("X", 0.0), x.GetAttribute("Y", 0.0), x.GetAttribute("Z", 0.0));
                // obj is a boxed Point3d here, so the X, Y and Z read above are copied field by
                // field into that box through reflection.
                foreach (FieldInfo f in typeof(Point3d).GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
                    f.SetValue(obj, f.GetValue(pt));
                System.Diagnostics.Debug.Print("return obj=" + obj);
                break;

            // List<T>
            case var _x when obj.IsList():
                // Each child element yields a new instance of the list's first generic argument,
                // which is filled recursively and appended with the list's Add method. The
                // argument type therefore needs a parameterless constructor, and items already in
                // the list are kept.
                Type argType = obj.GetType().GetGenericArguments().First();
                foreach (XElement d in x.Elements()) {
                    object o1 = Activator.CreateInstance(argType);
                    o1.ReadXML(d);
                    if (debug) System.Diagnostics.Debug.Print("  prepare add o1= " + o1 + "\n from d=" + d);
                    obj.GetType().GetMethod("Add").Invoke(obj, [o1]);
                }
                break;

            default:
                // Only writable public properties are considered. For each one, an attribute with
                // the property's name wins; otherwise a child element of that name is tried, and
                // last an element named after the property type's full name.
                var props = obj.GetType().GetProperties().Where(x1 => x1.CanWrite);
                foreach (PropertyInfo p in props) {
                    if (debug) System.Diagnostics.Debug.Print("ReadXML: p.Name=" + p.Name + " p.PropertyType.Name=" + p.PropertyType.Name);
                    object o = null;
                    if (x.Attribute(p.Name) != null) {
                        var val = x.Attribute(p.Name).Value;
                        if (debug) System.Diagnostics.Debug.Print("ReadXML: Has attribute Value=" + val);
                        // Attribute text is converted to the property's type by ConvertToValue.
                        o = XmlExtensions.ConvertToValue(p, val);
                    } else {
                        var ele = x.Element(p.Name);
                        if (ele != null) {
                            if (debug) System.Diagnostics.Debug.Print("ReadXML: elements!=null at " + p.Name + " " + ele.ToString().Substring(0, Math.Min(100, ele.ToString().Length)) + "...");
                            switch (p.PropertyType.Name) {
                                // A list property gets a fresh list built from the child element,
                                // replacing whatever list the property held, and the continue
                                // below skips the final SetValue.
                                case var value when value.Contains("List`1"):
                                    if (debug) System.Diagnostics.Debug.Print("ReadXML: p.PropertyType.Name.Contains List`1 ");

                                    Type type = p.PropertyType.GetGenericArguments().First();
                                    o = Activator.CreateInstance(p.PropertyType);
                                    switch (o) { // List<Point3d>
                                        // Points are read from the X, Y and Z attributes of each
                                        // child element, matching what ToXE writes for a
                                        // List<Point3d>.
                                        case List<Point3d> a:
                                            foreach (XElement d in ele.Elements()) a.Add(d.ToPoint3d());
                                            break;

                                        // List<String>
                                        case List<String> a:
                                            // Strings, like the other simple item types below,
                                            // come from the element's attributes in document
                                            // order. This matches the "Type.index" attributes that
                                            // ToXE writes for simple list items; the attribute
                                            // names themselves are ignored.
                                            foreach (XAttribute d in ele.Attributes()) {
                                                if (d.Value is null) continue;
                                                var o1 = d.Value.Convert(type);
                                                if (o1 is not null) o.GetType().GetMethod("Add").Invoke(o, [o1]);
                                            }
                                            break;

                                        default:
                                            if (type.IsSimple()) {
                                                foreach (XAttribute d in ele.Attributes()) {
                                                    if (d.Value is null) continue;
                                                    var o1 = d.Value.Convert(type);
                                                    if (o1 is not null) o.GetType().GetMethod("Add").Invoke(o, [o1]);
                                                }
                                            } else {
                                                if (debug) System.Diagnostics.Debug.Print("create new o=" + o.GetType());


                                                #region

                                                if (debug) System.Diagnostics.Debug.Print(" ReadXML p=" + p.Name + " " + p.PropertyType + " BaseType=" +
                                                    p.PropertyType.GetGenericArguments().First() +
                                                    " IsGenericType=" + p.PropertyType.BaseType.IsGenericType);
                                                if (debug) System.Diagnostics.Debug.Print(" list.GetType()=" + o.GetType() + " elements.Elements()=" +
                                                    ele.Elements().Count());
                                                #endregion

                                                int i = 0;
                                                foreach (XElement d in ele.Elements()) {
                                                    #region

                                                    if (debug) System.Diagnostics.Debug.Print("d=" + i++);
                                                    if (debug) System.Diagnostics.Debug.Print("new type = " + type);
                                                    #endregion

                                                    #region
                                                    if (debug) System.Diagnostics.Debug.Print("preparing CreateInstance");
                                                    #endregion

                                                    // Complex item types are created with a
                                                    // parameterless constructor, filled from each child
                                                    // element and added in document order.
                                                    var o1 = Activator.CreateInstance(type);

                                                    #region
                                                    if (debug) System.Diagnostics.Debug.Print("OK o1=" + o1);
                                                    if (debug) System.Diagnostics.Debug.Print("o1 prepare readxml o1.type=" + o1.GetType());
                                                    #endregion

                                                    o1.ReadXML(d);

                                                    #region
                                                    if (debug) System.Diagnostics.Debug.Print("  prepare add o1= " + o1 + "\n from d=" + d);
                                                    #endregion
                                                    o.GetType().GetMethod("Add").Invoke(o, [o1]);
                                                }
                                            }
                                            break;
                                    }

                                    p.SetValue(obj, o);
                                    continue;
                                default:
                                    break;
                            }
                        } else if (p.PropertyType.Namespace.Any("lorlaVik", obj.GetType().Namespace)) {
                            if (debug) System.Diagnostics.Debug.Print("ReadXML: elements=null Has attribute " + p.PropertyType.FullName);
                            // Reached when no attribute or child element matches the property name
                            // and the property type's namespace passes the Any check. ToXE names a
                            // nested element after the value's runtime type, so the element is
                            // found here only when that name equals the declared type's full name.
                            ele = x.Element(p.PropertyType.FullName);
                            if (debug) System.Diagnostics.Debug.Print(" => ele=" + (ele != null ? ele.ToString() : "x=" + x));
                            if (ele != null) {
                                o = Activator.CreateInstance(p.PropertyType);
                                o.ReadXML(ele);
                            }
                        }
                    }
                    // A property with no matching attribute or element keeps its current value, as
                    // does one whose conversion yields null.
                    if (o != null) p.SetValue(obj, o);
                }
                if (debug) System.Diagnostics.Debug.Print("\nReadXML=" + obj.GetType() + " " + obj.GetType().Namespace + "\n\n");
                break;

        }
    }

    #region ToXE - To XE

    /// <summary>
    /// Point  to XElement
    /// </summary>
    /// <param name="Pt"></param>
    /// <returns></returns>
    public static XElement ToXE(this Point3d Pt) {
        // The element is named after the type's full name; its X, Y and Z attributes are what
        // ToPoint3d and ReadXML read back.
        XElement x = new(Pt.GetType().ToString());
        x.Add(new XAttribute("X", Pt.X));
        x.Add(new XAttribute("Y", Pt.Y));
        x.Add(new XAttribute("Z", Pt.Z));
        return x;
    }
    public static XElement ToXE(this ObjectId Pt) {
        XElement x = new(Pt.GetType().ToString());
        // Only the handle is written, in an attribute named Value.
        x.Add(new XAttribute("Value", Pt.Handle));
        return x;
    }
    /// <summary>
    /// A missing coordinate defaults to 0.0, so an element with only X="5" gives the point (5,0,0).
    /// </summary>
    public static Point3d ToPoint3d(this XElement x) => new(x.GetAttribute("X", 0.0), x.GetAttribute("Y", 0.0), x.GetAttribute("Z", 0.0));

    /// <summary>
    /// Nullable&lt;T&gt; is simple when T is, so int? and a nullable enum are simple, while
    /// DateTime, Guid and structs such as Point3d are not.
    /// </summary>
    public static bool IsSimple(this Type type) {
        if (type.IsGenericType && type.GetGenericTypeDefinition() == typeof(Nullable<>)) {
            // is nullable && is geeric
            // nullable type, check if the nested type is simple.
            return IsSimple(type.GetGenericArguments()[0]);
        }
        return type.IsPrimitive
          || type.IsEnum
          || type.Equals(typeof(string))
          || type.Equals(typeof(decimal));
    }// IsSimple

    /// <summary>
    /// Types listed here are never written as nested elements when ToXE or ToXENotFull reaches them
    /// through a lorlaVik-namespace property; the list is shared by all callers.
    /// </summary>
    public static List<Type> Skips = [];

    /// <summary>
    /// Converts to Xelement
    /// </summary>
    /// <param name="obj"></param>
    /// <param name="Name"></param>
    /// <returns></returns>
    public static XElement ToXE(this object obj, string Name = "", bool full = true) {
        // Null returns null. A simple value becomes a one-attribute element, a list becomes a list
        // element, and anything else becomes an element built from its properties.
        if (obj == null) return null;
        if (l == null) l = new Log("ToXE log", log, "ToXE");
        if(l!= null)l.LogWrite("ToXE Pt=" + obj.GetType().Name + "/" + obj.GetType().Namespace);
        if (obj.GetType().IsSimple()) {
            // The element is named Double for every simple type, and the value goes in the
            // attribute Value.
            var x = new XElement(typeof(Double).Name);
            x.Add(new XAttribute("Value", obj));
            return x;
        }
       
        switch (obj.GetType()) {
            default:
                if (obj.IsList()) {
                    // The element is named Name if one is given, else "ListOf." plus the item type
                    // name, for example "ListOf.System.Double" for a List<double>. Each item is
                    // written by a recursive ToXE, and an empty list returns null rather than an
                    // empty element.
                    Type argType = obj.GetType().GetGenericArguments().First();
                    string TN = argType.ToString().RemoveInvalidXmlChars();
                    // eats all collections
                    XElement xe = new(Name == "" ? "ListOf." + TN : Name);
                    var l = (ICollection)obj;
                    if (l.Count > 0) {
                        foreach (object o in l) xe.Add(o.ToXE());
                        return xe;
                    }
                    return null;
                }
                break;
        }

        {
            XElement xe = new(obj.GetType().ToString().RemoveInvalidXmlChars());

            // Each attribute is named after its property, which ReadXML reads back; Name names
            // only a list's element.
            foreach (PropertyInfo p in obj.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public)) {
                object pValue = null;
                // A getter that throws is reported through EDs.Princ, and the property is skipped
                // because pValue stays null.
                try {
                    pValue = p.GetValue(obj, null);
                } catch (Exception ex1) {
                    EDs.Princ(" ToXE: error while getValue pros=" + p.Name + " PropertyType="
                        + p.PropertyType + " of " + obj.GetType(),
                        "");
                }
                if (pValue == null) continue;
                switch (pValue) {
                    // Cases are tried in order, so an enum property is caught before any type test
                    // and a List<Point3d> before the general list case.
                    case var _x when p.PropertyType.IsEnum:
                        xe.Add(new XAttribute(p.Name, pValue));
                        break;
                    case ObjectId o:
                        xe.Add(new XAttribute(p.Name, o.Handle.ToString()));
                        break;
                    // ObjectId collections and lists become a single attribute of comma-separated
                    // handle strings.
                    case ObjectIdCollection b:
                        xe.Add(new XAttribute(p.Name,
                         b.ToList().ToString(",", x => x.Handle.ToString())));
                        break;
                    case List<ObjectId> b:
                        xe.Add(new XAttribute(p.Name,
                         b.ToList().ToString(",", x => x.Handle.ToString())));
                        break;
                    case String a:
                        xe.Add(new XAttribute(p.Name, a));
                        break;

                    case SolidColorBrush a:
                        xe.Add(new XAttribute(p.Name, a.ToString()));
                        break;

                    case List<Point3d> a: // Point3dCollection
                        var xe3 = new XElement(p.Name);
                        foreach (Point3d x1 in a) xe3.Add(x1.ToXE());
                        xe.Add(xe3);
                        break;

                    // Other lists become a child element named after the property. Simple items
                    // are written as attributes named type plus a running index, such as
                    // "System.Int32.0" and "System.Int32.1", and complex items as nested elements.
                    // Null items are skipped without using up an index, and an empty list writes
                    // nothing.
                    case var _x when pValue.IsList():
                        var lst = (ICollection)pValue;
                        if (lst.Count > 0) {
                            var xe1 = new XElement(p.Name);
                            int i = 0;
                            foreach (var obj1 in lst) {
                                if (obj1 is null) continue;
                                if (obj1.GetType().IsSimple())
                                    xe1.Add(new XAttribute(obj1.GetType() + "." + i++, obj1));
                                else xe1.Add(obj1.ToXE());
                            }
                            xe.Add(xe1);
                        }
                        break;

                    // A property whose type namespace passes the Any check against "lorlaVik" and
                    // the owner's namespace is written as a nested element. Types in Skips are
                    // left out.
                    case var _x when p.PropertyType.Namespace.Any("lorlaVik", obj.GetType().Namespace):
                        if(l!=null) l.LogWrite(" p.PropertyType=" + p.PropertyType + " Namespace=" + p.PropertyType.Namespace);

                        // Simple values and types in Skips are left out here. When the recursive
                        // ToXE returns null, as it does for an empty list, nothing is added.
                        if (!pValue.GetType().IsSimple() && !Skips.Contains(pValue.GetType())) {

                            var xe5 = pValue.ToXE("", true);
                            if (l != null) l.LogWrite(" nseted xe=" + xe5);
                            if (xe5 != null) xe.Add(xe5);
                        }
                        break;

                    // Everything else, such as numbers and other value types, is written through
                    // ToString.
                    default:
                        if (pValue != null)
                            xe.Add(new XAttribute(p.Name, pValue.ToString()));
                        break;
                }
            }
            return xe;
        }
    }
    /// <summary>
    /// Same layout as ToXE but as a summary: lists become just a Count attribute, both at the top
    /// level and for list properties. Nested lorlaVik-namespace values are still written in full by
    /// ToXE.
    /// </summary>
    public static XElement ToXENotFull(this object obj) {
        if (obj == null) return null;
        if (l == null) l = new Log("ToXE log", log, "ToXE");
        if (l != null) l.LogWrite("ToXE Pt=" + obj.GetType().Name + "/" + obj.GetType().Namespace);
        if (obj.GetType().IsSimple()) {
            var x = new XElement(typeof(Double).Name);
            x.Add(new XAttribute("Value", obj));
            return x;
        }
        // Name stays empty, so every attribute is named after its property and a top-level list
        // always gets the "ListOf." name.
        string Name = "";
        switch (obj.GetType()) {
            default:
                if (obj.IsList()) {
                    Type argType = obj.GetType().GetGenericArguments().First();
                    string TN = argType.ToString().RemoveInvalidXmlChars();
                    // eats all collections
                    XElement xe = new(Name == "" ? "ListOf." + TN : Name);
                    var l = (ICollection)obj;
                    // Unlike ToXE, an empty list still returns an element here, with Count 0.
                    xe.Add(new XAttribute("Count", l.Count));
                    return xe;
                }
                break;
        }

        {
            XElement xe = new(obj.GetType().ToString().RemoveInvalidXmlChars());

            // Unlike ToXE, this reads all public properties, static ones included, without
            // catching exceptions, so a throwing getter ends the whole call.
            foreach (PropertyInfo p in obj.GetType().GetProperties()) {
                object pValue = p.GetValue(obj, null);
                if (pValue == null) continue;
                switch (pValue) {
                    case var _x when p.PropertyType.IsEnum:
                        xe.Add(new XAttribute(Name == "" ? p.Name : Name, pValue));
                        break;
                    case ObjectId o:
                        xe.Add(new XAttribute(Name == "" ? p.Name : Name, o.Handle.ToString()));
                        break;
                    case ObjectIdCollection b:
                        xe.Add(new XAttribute(Name == "" ? p.Name : Name,
                         b.ToList().ToString(",", x => x.Handle.ToString())));
                        break;
                    case List<ObjectId> b:
                        xe.Add(new XAttribute(Name == "" ? p.Name : Name,
                         b.ToList().ToString(",", x => x.Handle.ToString())));
                        break;
                    case String a:
                        xe.Add(new XAttribute(Name == "" ? p.Name : Name, a));
                        break;
                    case List<Point3d> a: // Point3dCollection
                        var xe3 = new XElement(p.Name);
                        foreach (Point3d x1 in a) xe3.Add(x1.ToXE());
                        xe.Add(xe3);
                        break;

                    // Null and simple items make no difference here; only the list's Count is
                    // recorded, under an element named after the property.
                    case var _x when pValue.IsList():
                        var lst = (ICollection)pValue;
                        var xe6 = new XElement(p.Name);
                        xe6.Add(new XAttribute("Count", lst.Count));
                        xe.Add(xe6);
                        break;
                    case var _x when p.PropertyType.Namespace.Any("lorlaVik", obj.GetType().Namespace):
                        if (l != null) l.LogWrite(" p.PropertyType=" + p.PropertyType + " Namespace=" + p.PropertyType.Namespace);

                        if (!pValue.GetType().IsSimple() && !Skips.Contains(pValue.GetType())) {
                            var xe5 = pValue.ToXE("", true);
                            if (l != null) l.LogWrite(" nseted xe=" + xe5);
                            if (xe5 != null) xe.Add(xe5);
                        }
                        break;

                    default:
                        if (pValue != null)
                            xe.Add(new XAttribute(Name == "" ? p.Name : Name, pValue.ToString()));
                        break;
                }
            }
            return xe;
        }
    }
    #endregion ToXE - To XE


}
