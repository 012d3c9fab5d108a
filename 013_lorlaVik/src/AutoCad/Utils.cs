/*
 * Static helpers for an AutoCAD plugin: opening links and files, printing and copying public
 * properties by reflection, comparing objects property by property, and adding entities to the
 * working database. Each AddToDatabase overload works the same way: it starts a transaction on
 * HostApplicationServices.WorkingDatabase, opens the current space record for write, appends every
 * Entity, registers it with the transaction and commits. The list overload calls the collection
 * overload once per collection, so each collection gets its own transaction. Most methods swallow
 * exceptions, so on failure callers get whatever result had been built so far instead of an error.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

using lorlaVik.IO;

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;

using Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline;


namespace lorlaVik.AutoCad
{
    public static class Utils
    {
        public static void Goto(string link)
        {
            Files.Start(link);
        }
        public static void Open(string filepath)
        {
            Process.Start(filepath);
        }
        /// <summary>
        /// The lambda body must be a MemberExpression, so () =&gt; item.Width returns "Width"; any
        /// other body, such as a method call, makes the cast throw InvalidCastException.
        /// </summary>
        public static string GetMemberName<T>(Expression<Func<T>> memberExpression)
        {
            MemberExpression expressionBody = (MemberExpression)memberExpression.Body;
            return expressionBody.Member.Name;
        }
        public static PropertyInfo[] GetProperties(object obj)
        {
            return obj.GetType().GetProperties();
        }

        /// <summary>
        /// Writes one "Name=value" line per public property of the runtime type through
        /// EDs.WriteLine; a null value prints as "Name=" because of the null-conditional ToString.
        /// </summary>
        public static void Printf(object some_object)
        {
            PropertyInfo[] props = GetProperties(some_object);

            foreach (var prop in props)
            {
                string propname = prop.Name;
                var propval = prop.GetValue(some_object, null);
                EDs.WriteLine(prop.Name + "=" + propval?.ToString());
            }
        }
        /// <summary>
        /// Only an Entity is appended; any other DBObject still commits an empty transaction and
        /// returns ObjectId.Null, which is also returned when anything throws.
        /// </summary>
        public static ObjectId AddToDatabase(DBObject db)
        {
            ObjectId ent = ObjectId.Null;
            try
            {
                using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    // openErased is false and forceOpenOnLockedLayer is true, so the current space
                    // is opened for write even if a layer is locked.
                    BlockTableRecord btr = tr.GetObject(
                                                                                Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.CurrentSpaceId,
                                                                   OpenMode.ForWrite, false, true) as Autodesk.AutoCAD.DatabaseServices.BlockTableRecord;
                    Entity entity = db as Entity;
                    if (entity != null)
                    {
                        ent = btr.AppendEntity(entity);
                        // Registering the appended entity with the transaction must follow
                        // AppendEntity; the commit below then makes it permanent in the drawing.
                        tr.AddNewlyCreatedDBObject(entity, true);
                    }
                    tr.Commit();
                }
            }
            catch { }
            return ent;
        }
        /// <summary>
        /// Items that are not Entity are skipped without a placeholder, so the returned collection
        /// can be shorter than the input and its positions need not match the input's.
        /// </summary>
        public static ObjectIdCollection AddToDatabase(DBObjectCollection dbs)
        {
            ObjectIdCollection res = new ObjectIdCollection();
            try
            {
                using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    BlockTableRecord btr = tr.GetObject(
                                                                                                      Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.CurrentSpaceId,
                                                                                     OpenMode.ForWrite, false, true) as Autodesk.AutoCAD.DatabaseServices.BlockTableRecord;
                    foreach (var item in dbs)
                    {
                        var entItem = item as Entity;
                        if (entItem == null) continue;

                        res.Add(btr.AppendEntity(entItem));
                        tr.AddNewlyCreatedDBObject(entItem, true);
                    }
                    tr.Commit();
                }
            }
            catch { }
            return res;
        }
        /// <summary>
        /// The result holds one ObjectIdCollection per input collection, in input order. Each
        /// collection is committed in its own transaction, so a failure in a later collection does
        /// not undo earlier ones.
        /// </summary>
        public static List<ObjectIdCollection> AddToDatabase(List<DBObjectCollection> dbs)
        {
            List<ObjectIdCollection> res = new List<ObjectIdCollection>();
            try
            {
                foreach (var dbObjCln in dbs)
                {
                    var one = AddToDatabase(dbObjCln);
                    res.Add(one);
                }
            }
            catch { }
            return res;
        }

        /// <summary>
        /// If either object is not an Entity, targetEnt is null and the first call throws; the
        /// catch then leaves the target unchanged. Otherwise common entity settings are copied
        /// first, then fields specific to polylines, hatches, block references or text, each only
        /// when both objects are that type.
        /// </summary>
        public static void CopyProperties(DBObject source, DBObject target)
        {
            try
            {
                var sourceEnt = source as Entity;
                var targetEnt = target as Entity;
                targetEnt.SetPropertiesFrom(sourceEnt);

                var srcPl = source as Polyline;
                var dstPl = target as Polyline;
                if (srcPl != null && dstPl != null) dstPl.ConstantWidth = srcPl.ConstantWidth;

                var hatchSrc = source as Hatch;
                var hatchDst = target as Hatch;
                if (hatchSrc != null && hatchDst != null)
                {
                    // Hatch settings are set in this order: common entity properties, then scale,
                    // angle and spacing, then the pattern, which is built from them.
                    hatchDst.SetPropertiesFrom(hatchSrc);
                    hatchDst.PatternScale = hatchSrc.PatternScale;
                    hatchDst.PatternAngle = hatchSrc.PatternAngle;
                    hatchDst.PatternSpace = hatchSrc.PatternSpace;
                    hatchDst.SetHatchPattern(hatchSrc.PatternType, hatchSrc.PatternName);
                }
                else
                {
                    // Block reference and text fields are checked only when the pair is not two
                    // hatches; each check is independent of the other.
                    var srcBr = source as BlockReference;
                    var dstBr = target as BlockReference;
                    if (srcBr != null && dstBr != null)
                    {
                        dstBr.ScaleFactors = srcBr.ScaleFactors;
                        dstBr.Position = srcBr.Position;
                        dstBr.Rotation = srcBr.Rotation;
                    }
                    var dbsrc = source as DBText;
                    var dbdst = target as DBText;
                    if (dbsrc != null && dbdst != null)
                    {
                        dbdst.Height = dbsrc.Height;
                    }
                }
            }
            catch { }
        }
        /// <summary>
        /// The key list is upper-cased and split on single spaces, so "layer_main color_main"
        /// yields "LAYER_MAIN" and "COLOR_MAIN". Each key is passed upper-cased to the registry
        /// lookup, and a key that contains both words triggers both branches.
        /// </summary>
        public static void SetPropertiesFromRegs(DBObject source, string kpath, string kname_by_kname)
        {
            var kn = kname_by_kname.ToUpper().Split(' ');

            var ent = source as Entity;
            if (ent == null) return;

            foreach (var k in kn)
            {
                if (k.Contains("LAYER"))
                {
                    // The layer is read from the registry key; "0" is the default passed to
                    // SetLayer.
                    ent.SetLayer(kpath, k, "0");
                }
                if (k.Contains("COLOR"))
                {
                    // 256 is the AutoCAD color index for ByLayer, used when the registry key has
                    // no value.
                    int defColor = 256;
                    int clr = Regs.Get<int>(kpath, k, defColor);
                    ent.ColorIndex = clr;
                }
            }
        }
        /// <summary>
        /// Properties are read from the compile-time types T and TU, not the runtime types, so
        /// members that exist only on a derived runtime type are not copied. Only names that are
        /// readable on the source and writable on the destination are paired; null source values
        /// and names matched by excepts are skipped.
        /// </summary>
        public static void CopyPropertiesTo<T, TU>(this T source, TU dest, bool princ = false, params string[] excepts)
        {
            if (princ) EDs.Princ("Try to Copy from " + source + " to " + dest);
            var sourceProps = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(x => x.CanRead).ToList();
            var destProps = typeof(TU).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(x => x.CanWrite).ToList();

            foreach (var sourceProp in sourceProps.Where(x => destProps.Any(x1 => x1.Name == x.Name)))
            {
                object val = sourceProp.GetValue(source, null);
                if (sourceProp.Name.Any(excepts) || val == null) continue;
                try
                {
                    var setv = destProps.First(x => x.Name == sourceProp.Name);

                    // The old destination value is read only for the diagnostic message printed
                    // when princ is true.
                    object destval = setv.GetValue(dest, null);

                    if (setv.PropertyType != sourceProp.PropertyType)
                    {
                        // Mismatched types are converted in two cases: any value going into a
                        // string property becomes its ToString text, and a string going into a
                        // LineWeight property is parsed as an enum name or number. Any other
                        // mismatch passes the raw value, and SetValue throws into the catch below.
                        if (setv.PropertyType == typeof(string))
                        {
                            val = val.ToString();
                        }
                        else if (sourceProp.PropertyType == typeof(string))
                        {
                            if (setv.PropertyType == typeof(LineWeight))
                            {
                                var elw = (LineWeight)setv.GetValue(dest, null);
                                // A string that does not parse skips this property and leaves the
                                // destination as it was.
                                var success = Enum.TryParse(val as string, out elw);
                                if (success)
                                {
                                    val = elw;
                                }
                                else
                                {
                                    continue;
                                }
                            }
                        }
                    }

                    setv.SetValue(dest, val, null);
                    if (princ) EDs.Princ("sourceProp.Name=" + sourceProp.Name + "=" + sourceProp.GetValue(source, null)?.ToString()
                        + " dest=" + destval?.ToString() + "/" + setv.GetValue(dest, null)?.ToString() + "(" + setv.PropertyType?.ToString() + ")");
                }
                catch (System.Exception exc)
                {
                    if (princ) EDs.Princ("Error at: " + sourceProp.Name + " " + sourceProp.GetValue(source, null)?.ToString() + "\n" + exc.Message);
                }
            }
        }
        /// <summary>
        /// Unlike CopyPropertiesTo, this version copies null values and does no type conversion.
        /// Only TargetInvocationException is caught, so other exceptions, such as ArgumentException
        /// from a type mismatch, reach the caller.
        /// </summary>
        static void CopyPropertiesTo1<T, TU>(this T source, TU dest, bool princ = false, params string[] excepts)
        {
            var sourceProps = typeof(T).GetProperties().Where(x => x.CanRead).ToList();
            var destProps = typeof(TU).GetProperties().Where(x => x.CanWrite).ToList();

            foreach (var sourceProp in sourceProps)
            {
                if (sourceProp.Name.Any(excepts)) continue;
                try
                {
                    if (destProps.Any(x => x.Name == sourceProp.Name))
                    {
                        var setv = destProps.First(x => x.Name == sourceProp.Name);
                        if (setv.CanWrite)
                        {
                            setv.SetValue(dest, sourceProp.GetValue(source, null), null);
                            if (princ) EDs.Princ("sourceProp.Name=" + sourceProp.Name + "=" + sourceProp.GetValue(source, null)?.ToString());
                        }
                    }

                }
                catch (System.Reflection.TargetInvocationException) { }
            }
        }
        /// <summary>
        /// Names are excluded by exact, case-sensitive match against strs. Null values are copied,
        /// and each property's failure is swallowed, so one bad property does not stop the rest.
        /// </summary>
        public static void CopyPropertiesToExcept<T, TU>(this T source, TU dest, params string[] strs)
        {
            var sourceProps = typeof(T).GetProperties().Where(x => x.CanRead).ToList();
            var destProps = typeof(TU).GetProperties().Where(x => x.CanWrite).ToList();

            foreach (var sourceProp in sourceProps)
            {
                try
                {
                    if (strs.Contains(sourceProp.Name)) continue;
                    if (destProps.Any(x => x.Name == sourceProp.Name))
                    {
                        var setv = destProps.First(x => x.Name == sourceProp.Name);
                        if (setv.CanWrite)
                        {
                            setv.SetValue(dest, sourceProp.GetValue(source, null), null);
                        }
                    }
                }
                catch { }
            }
        }
        /// <summary>
        /// The comparison is only one level deep: each public property of the shared runtime type
        /// is compared with object.Equals. Reference-type properties without an Equals override
        /// therefore match only when both objects hold the same instance. The loop checks every
        /// property and does not stop at the first mismatch.
        /// </summary>
        public static bool DeepCompare(this object obj, object another)
        {
            if (ReferenceEquals(obj, another)) return true;
            if ((obj == null) || (another == null)) return false;
            //Compare two object's class, return false if they are difference

            if (obj.GetType() != another.GetType()) return false;

            var result = true;
            //Get all properties in object's class using reflection

            foreach (var pro in (obj.GetType()).GetProperties())
            {
                var objValue = pro.GetValue(obj);
                var anotherValue = pro.GetValue(another);
                if (!Equals(objValue, anotherValue)) result = false;
            }

            return result;
        }
        /// <summary>
        /// Non-class types such as structs and enums are compared with Equals directly. For
        /// classes, each property value is compared with DeepCompare, so nested objects are
        /// compared by their own properties, two levels in all. A property that is null on both
        /// sides matches through the ReferenceEquals check.
        /// </summary>
        public static bool CompareEx(this object obj, object another)
        {
            if (ReferenceEquals(obj, another)) return true;
            if ((obj == null) || (another == null)) return false;
            //Compare two object's class, return false if they are difference

            if (obj.GetType() != another.GetType()) return false;

            var classFlag = obj.GetType().IsClass;
            if (!classFlag) return obj.Equals(another);

            var result = true;
            //Get all properties in object's class using reflection

            foreach (var pro in (obj.GetType()).GetProperties())
            {
                var objValue = pro.GetValue(obj);
                var anotherValue = pro.GetValue(another);
                if (!objValue.DeepCompare(anotherValue)) result = false;
            }

            return result;
        }


    }
}
