/*
 * Profile stores its own state as XML text in a single Xrecord value with type code 1000, produced
 * by ToString through XmlIOs.ToXE. Save and Read use the extension dictionary of one DBObject,
 * with the runtime type name as record key. SaveToDatabase and ReadFromDatabase use a
 * database-wide Xrecord under XName of the type, where the record is named after the type. Every
 * constructor runs XmlExtensions.InitialProperties before any Read, so values parsed from XML
 * override the initial ones. ReadProfiles wraps each block reference among the given ids in a
 * Profile or a subtype.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;
using static System.Net.Mime.MediaTypeNames;
using System.Windows;
using System.Runtime.InteropServices;
using System.Configuration.Assemblies;
using System.Xml.Serialization;
using System.Xml.Linq;

using System.Xml.XPath;

using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;



using Autodesk.AutoCAD.Runtime;
using System.Security.Policy;
using Autodesk.AutoCAD.Internal;

namespace lorlaVik.AutoCad.BaseObject
{
    public static class ProfileExtensions
    {
        public static void SaveToDatabase<T>(this T prof) where T : Profile
        {
            // The record is named after the runtime type, while ReadFromDatabase looks it up by
            // typeof(T).Name, so an object must be read back as its own concrete type.
            eXdata.SetXrecord(Profile.XName( typeof(T)), prof.GetType().Name, new TypedValue(1000,prof.ToString()) );
        }
        public static List<Profile> ReadProfiles(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead)
        {
            var list = new List<Profile>();
            foreach (ObjectId id in ids)
            {
                if (tr.GetObject(id, om) is BlockReference br) list.Add(new Profile(br));
            }
            return list;
        }
        public static List<T> ReadProfiles<T>(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead) where T : Profile
        {
            var list = new List<T>();
            foreach (ObjectId id in ids)
            {
                // T must have a public constructor that accepts the BlockReference, otherwise
                // Activator throws; objects that are not block references are skipped.
                if (tr.GetObject(id, om) is BlockReference br) list.Add(Activator.CreateInstance(typeof(T), br) as T);

            }
            return list;
        }
        
    }
    public class Profile 
    {
        public Guid ID { get; set; }
        public string Name { get; set; }
        public ObjectId ObjectId { get; set; }

        [NonSerialized]
        public DBObject DBObject = null;
        public List<DBObject> DBObjectCollection { get; set; }
        public bool HasXrecordPRC = false;
        
        public Profile() {XmlExtensions.InitialProperties(this); }

        public Profile(DBObject cv) { XmlExtensions.InitialProperties(this); Read(cv); }
        public Profile(ObjectId id) { XmlExtensions.InitialProperties(this); Read(id); }
        public void Save(DBObject db)
        {
            eXdata.SetXDictionaryXrecordData(db,  GetType().Name, new TypedValue(1000, ToString()));
            
        }
        public void Read(ObjectId id)
        {
            using (var tr = id.Database.TransactionManager.StartTransaction())
            {
                var dbo = tr.GetObject(id, OpenMode.ForRead);
                DBObject = dbo;
                Read(dbo);
            }
            // ObjectId is assigned after Read(dbo), which has already set it from the opened
            // object.
            ObjectId = id;
        }
        public void Read(DBObject cv)
        {
            var rb = eXdata.GetXDictionaryXrecordData(cv, GetType().Name);
            if( rb != null)
            {
                // Set as soon as a record exists, even if its text is empty and nothing is parsed.
                HasXrecordPRC = true;
                var code = rb.AsArray()[0].Value.ToString();
                // Empty text leaves the properties set by InitialProperties unchanged.
                if(code != "")
                {
                    XmlIOs.ReadXML(this, code);
                }
            }
            
            DBObject = cv;
            ObjectId = cv.ObjectId;
        }
        public static T ReadFromDatabase<T>(Database db = null) where T : Profile, new()
        {
            // When db is null, the extension helpers and the fallback below use the working
            // database.
            var rb = eXdata.GetXrecord(XName(typeof(T)), typeof(T).Name, db );
            if(rb!=null)
            {
                var tvs = rb.AsArray();
                if (tvs.Length > 0)
                {
                    string code = tvs[0].Value.ToString();
                    if (code != "")
                    {
                        T obj = new T();
                        XmlExtensions.InitialList(obj);
                        XmlIOs.ReadXML(obj, code);
                        return obj;
                    }
                }
                
            }
            else
            {
                // A missing record prints its key and lists the records stored under XName to help
                // trace the lookup.
                EDs.Princ("Null: " + ( Profile.XName(typeof(T)) +"/" + typeof(T).Name), "");
                if( ( db ?? HostApplicationServices.WorkingDatabase) != null )eXdata.ListXrecord(db ?? HostApplicationServices.WorkingDatabase, Profile.XName(typeof(T)));
            }
            // A missing, empty or blank record yields a new T built by its constructor alone,
            // without the InitialList call used on the parsed path.
            return new T();
        }

        private void Save(string _ns) { eXdata.SetXrecord( XName(_ns), GetType().Name,new TypedValue(1000, ToString()) ); }

        /// <summary>
        /// An empty namespace gives the bare prefix; otherwise a dot and the namespace with Rem
        /// applied are appended.
        /// </summary>
        private static string XName(string ns) { return "MIVELIA" + ((ns != "") ? "." + ns.Rem(" ") : ""); }
        /// <summary>
        /// Key is "MIVELIA." plus the type's namespace passed through Rem, so every profile type in one
        /// namespace shares a key and is told apart by record name.
        /// </summary>
        public static string XName(Type T) { return "MIVELIA." + T.Namespace.Rem(" "); }
        static bool debug = true;
        public override string ToString() => XmlIOs.ToXE(this).ToString();
    }
}
