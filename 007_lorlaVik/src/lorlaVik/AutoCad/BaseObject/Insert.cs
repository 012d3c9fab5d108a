/*
 * A snapshot of a block reference: its geometry, its attributes by tag and by id, its dynamic
 * properties and its XData. The lookup helpers match keys case-insensitively by substring and
 * return the first hit in dictionary order, or a default.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Common;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using IEnumerable = System.Collections.IEnumerable;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Insert
    {
        public string RealName { get; set; }
        public string Layer { get; set; }
        public ObjectId LayerId { get; set; }
        public BlockReference BlockReference { get; set; }
        public Point3d Position { get; set; }
        public DBObjectCollection DBObjectCollection { get; set; }
        public DBObject DBObject { get; set; }

        public Point3d PLeft { get; set; }
        public Point3d PRight { get; set; }
        public Point3d PUp { get; set; }
        public Point3d PDown { get; set; }
        public double Rotation { get; set; }
        public Matrix3d BlockTransform { get; set; }
        public Scale3d ScaleFactors { get; set; }
        public ObjectId ObjectId { get; set; }
        public Extents3d Extents3d { get; set; }

        public Dictionary<string, string> Attributes = new();
        public Dictionary<string, ObjectId> AttributeIDs = new();
        public Dictionary<string, object> DynamicProperties = new();
        public ResultBuffer XData { get; set; }
        public ObjectId BlockTableRecord { get; set; }

        /// <summary>
        /// Returns the first key that contains pros, ignoring case. The value is cast with (T),
        /// which throws if the stored type differs, e.g. a boxed double read as int.
        /// </summary>
        public T GetDynamicProperty<T>(string pros, T def)
        {
            if (DynamicProperties == null)
                return def;

            foreach (var key in DynamicProperties)
                if (key.Key.ToLower().Contains(pros.ToLower()))
                    return (T)key.Value;
            return def;
        }
        /// <summary>
        /// Keys form the outer loop, so dictionary order decides the winner rather than the order
        /// of the names passed in.
        /// </summary>
        public T DynamicProperty<T>(T def, params string[] pross)
        {
            if (DynamicProperties == null)
                return def;

            foreach (var key in DynamicProperties.Keys)
                foreach (var pros in pross)
                    if (key.ToLower().Contains(pros.ToLower()))
                        return (T)DynamicProperties[key];

            return def;
        }
        /// <summary>
        /// A bool value is returned as is. A value that Utils.IsNumber accepts counts as flipped at
        /// 900 or above, e.g. 1000 gives true and 0 gives false. Any other value gives false.
        /// </summary>
        public bool IsFlipped(string pros = "Flip")
        {
            dynamic dy = DynamicProperty<object>(false, pros);

            if (dy is bool)
                return dy;

            else if (Utils.IsNumber(dy))
                return Convert.ToInt32(dy) >= 900;
            return false;
        }

        /// <summary>
        /// The tag is lowered with Utils.ToLowerBetter and the search text with ToLower before the
        /// substring test.
        /// </summary>
        public string GetAttribute(string pros, string def)
        {
            foreach (var att in Attributes)
                if (Utils.ToLowerBetter(att.Key).Contains(pros.ToLower()))
                    return att.Value;
            return def;
        }
        /// <summary>
        /// Tags are tried in argument order, and the first tag with a non-null match wins. Null is
        /// returned when nothing matches, since there is no default value.
        /// </summary>
        public string Attribute(params string[] tags)
        {
            return tags.Select(pros => (from att in Attributes where Utils.ToLowerBetter(att.Key).Contains(pros.ToLower()) select att.Value).FirstOrDefault()).FirstOrDefault(value => value != null);
        }
    }
}
