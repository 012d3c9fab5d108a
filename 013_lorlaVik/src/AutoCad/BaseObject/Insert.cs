/*
 * Copies an AutoCAD block reference into plain fields: placement and transform, layer, extended
 * data, attribute texts and ids keyed by tag, and dynamic property values keyed by name. The
 * constructor reads attributes and dynamic properties in its own transaction on the reference's
 * database. The getters then use only the dictionaries and return the caller's default when a key
 * is missing or a cast fails. Save and Read keep the object as XML in a drawing object's extension
 * dictionary.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Insert
    {
        public Point3d Position { get; set; }
        public Point3d PLeft { get; set; }
        public Point3d PRight { get; set; }
        public Point3d PUp { get; set; }
        public Point3d PDown { get; set; }
        public double Rotation { get; set; }
        public Matrix3d BlockTransform { get; set; }

        public Scale3d ScaleFactors { get; set; }
        public ObjectId ObjectId { get; set; }
        public Extents3d Extents3d { get; set; }

        /// <summary>
        /// Keys ignore case, so "NAME" and "name" find the same attribute.
        /// </summary>
        public Dictionary<string, string> Attributes = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<string, ObjectId> AttributeIDs = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);

        public Dictionary<string, object> DynamicProperties = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public string Name { get; set; }

        public string RealName { get; set; }
        public string Layer { get; set; }

        public ObjectId LayerId { get; set; }

        public BlockReference BlockReference { get; set; }

        public DBObjectCollection DBObjectCollection { get; set; }
        public DBObject DBObject { get; set; }
        public ResultBuffer XData { get; set; }

        public ObjectId BlockTableRecord { get; set; }

        public Insert()
        {
        }
        public Insert(BlockReference br)
        {
            BlockReference = br;
            Position = br.Position;
            Rotation = br.Rotation;
            if (br.Bounds.HasValue) Extents3d= br.Bounds.Value;
            BlockTransform = br.BlockTransform;
            ObjectId = br.ObjectId;
            ScaleFactors = br.ScaleFactors;


            // Name keeps the value from RealName(). For dynamic blocks RealName is replaced
            // further down with the dynamic definition's name, so the two can differ.
            RealName = br.RealName();
            Name = RealName;

            LayerId = br.LayerId;
            Layer = br.Layer;
            XData = br.XData;
            // For dynamic blocks the dynamic definition record is stored instead of the record the
            // reference points at directly.
            BlockTableRecord = br.IsDynamicBlock ? br.DynamicBlockTableRecord : br.BlockTableRecord;
            // Points 20 units left, right, above and below the block origin, moved through the
            // block transform so they follow position, rotation and scale. For example, with no
            // rotation, unit scale and position (100,50,0), PLeft is (80,50,0).
            PLeft = new Point3d(-20, 0, 0).TransformBy(BlockTransform);
            PRight = new Point3d(20, 0, 0).TransformBy(BlockTransform);
            PUp = new Point3d(0, 20, 0).TransformBy(BlockTransform);
            PDown = new Point3d(0, -20, 0).TransformBy(BlockTransform);
            Database db = br.Database;
            // With no database, the attribute and dynamic property dictionaries stay empty.
            if (db != null)
            {
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId id in br.AttributeCollection)
                    {
                        if (tr.GetObject(id, OpenMode.ForRead) is AttributeReference ar)
                        {
                            // Only the first attribute with a given tag is kept. A later one with
                            // the same tag, in any letter case, is skipped.
                            if (ar != null && !Attributes.ContainsKey(ar.Tag) && !AttributeIDs.ContainsKey(ar.Tag))
                            {
                                Attributes.Add(ar.Tag, ar.TextString);
                                AttributeIDs.Add(ar.Tag, id);
                            }
                        }
                    }
                    if (br.IsDynamicBlock)
                    {
                        // The first property with a given name wins, and later ones with the same
                        // name are ignored.
                        foreach (DynamicBlockReferenceProperty prop in br.DynamicBlockReferencePropertyCollection)
                            if (!DynamicProperties.ContainsKey(prop.PropertyName))
                                DynamicProperties.Add(prop.PropertyName, prop.Value);
                        BlockTableRecord btr = tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                        RealName = btr.Name;
                    }
                    tr.Commit();
                }
            }
        }

        /// <summary>
        /// Returns the stored value cast to T, or def when the name is missing or the cast throws.
        /// The cast unboxes, so the stored type must match T exactly: a stored double asked for as
        /// int returns def. A Point3d is built from the doubles stored under "&lt;name&gt; X" and
        /// "&lt;name&gt; Y", each defaulting to 0, with Z set to 0.
        /// </summary>
        public  T GetDynamicProperty<T>(string pros, T def)
        {
            try
            {
                if (typeof(T) == typeof(Point3d))
                {
                    object p3d = new Point3d(GetDynamicProperty<double>(pros + " X", 0), GetDynamicProperty<double>(pros + " Y", 0), 0);
                    return (T)p3d;
                }
                else if (DynamicProperties.ContainsKey(pros))
                {
                    return (T)DynamicProperties[pros];
                }
            }
            catch (Exception)
            {
                EDs.Princ("GetDynamicProperty: " + pros + " " + typeof(T) + " / " + DynamicProperties[pros].GetType(), "");
            }
            return def;
        }

        /// <summary>
        /// Tries the names in order and casts the first one present. If that cast throws, def is
        /// returned and the later names are not tried.
        /// </summary>
        public T DynamicProperty<T>(T def, params string[] pross)
        {
            try
            {
                foreach (string pros in pross)
                    if (DynamicProperties.ContainsKey(pros)) return (T)DynamicProperties[pros];
            }
            catch (Exception ex)
            {
                EDs.Princ("GetDynamicProperty=" + ex.Message, "");
            }
            return def;
        }

        /// <summary>
        /// Reads the value as a short, so it gives true only when a short equal to 1 is stored. A
        /// value of any other type falls back to 0 and gives false.
        /// </summary>
        public bool IsFlipped(string pros = "Flip")
        {
            short flip = GetDynamicProperty(pros, (short)0);
            return flip == 1;
        }

        public string GetAttribute(string pros, string def)
        {
            if (Attributes.ContainsKey(pros)) return Attributes[pros];
            return def;
        }

        /// <summary>
        /// With no tags it returns an empty string, and with one tag it returns that attribute or
        /// an empty string. With several, it searches the tags from RemoveLast in order, and if
        /// none match it returns Last(1) itself as a literal value rather than looking it up.
        /// </summary>
        public string Attribute(params string[] tags)
        {
            if (tags == null || tags.Length == 0)
            {
                return "";
            }
            else if (tags.Length == 1)
            {
                if (Attributes.ContainsKey(tags[0])) return Attributes[tags[0]];
            }
            else
            {
                foreach (string tag in tags.RemoveLast())
                    if (Attributes.ContainsKey(tag)) return Attributes[tag];
                return tags.Last(1);
            }
            return "";
        }
        /// <summary>
        /// Stored under the class name as a single string record in the object's extension
        /// dictionary, as the XML text that Read parses.
        /// </summary>
        public void Save(DBObject db) => db.SetXDictionaryXrecordData(GetType().Name, new TypedValue(1000, XmlIOs.ToXE(this).ToString()));
        /// <summary>
        /// Reads back the record written by Save, under the same class-name key. A missing record
        /// or an empty first string leaves the fields unchanged.
        /// </summary>
        public void Read(DBObject cv)
        {
            ResultBuffer rb = cv.GetXDictionaryXrecordData(GetType().Name);
            if (rb != null)
            {
                string xmlstring = rb.AsArray()[0].Value.ToString();
                if (xmlstring != "") XmlIOs.ReadXML(this, xmlstring);
            }
        }
    }
}
