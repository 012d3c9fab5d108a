/*
 * Extension methods that assign linetype, layer and text style to entities and create layer and
 * text style records that are missing. A layer name is either given directly or read from a
 * registry value through Regs.Get, and each layer path goes through AddLayer, which returns the id
 * of an existing or newly added layer, or ObjectId.Null for blank or invalid names. Text style
 * assignment looks the style up through Tbls.Search and can create one with AddTextStyle. AddLayer
 * and both AddTextStyle overloads open their own transaction on the target database.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.GraphicsInterface;

namespace lorlaVik.AutoCad
{
    public static class TableRecordExtensions
    {
        /// <summary>
        /// The linetype is looked up in the working database, not in the entity's own, and is
        /// assigned only when the name is non-empty and found; otherwise the entity keeps its
        /// linetype.
        /// </summary>
        public static void SetLinetype(this Entity e, string def)
        {
            Database db = HostApplicationServices.WorkingDatabase;
            if (def.Length > 0 && Tbls.Search(db, def, TBType.LineType) != ObjectId.Null) e.Linetype = def;
        }
        public static void SetLayer(this Entity e, string kpath, string kname, string def = "0")
        {
            string ln = Regs.Get<string>(kpath, kname, def, RegTFType.YesNo);
            // A two-argument call binds to SetLayer(Entity, string), since that overload needs no
            // defaults filled in, so the layer is created in the entity's database when it has
            // one.
            SetLayer(e, ln);
        }
        /// <summary>
        /// A call passing just a name binds to SetLayer(Entity, string) instead, so this overload
        /// serves calls with a database or with no name; the layer is created if missing as
        /// plottable with color index 0 and CONTINUOUS, and assigned only when AddLayer returns a
        /// real id.
        /// </summary>
        public static void SetLayer(this Entity e, string def = "0", Database? db = null)
        {
            if (def.Length > 0)
            {
                ObjectId id = AddLayer(db ?? HostApplicationServices.WorkingDatabase, def, true, 0, "CONTINUOUS", false);
                if (id != ObjectId.Null) e.LayerId = id;
            }
        }

        /// <summary>
        /// Reads the layer name from the registry with default "0", optionally creates it in the
        /// id's own database, then opens the entity for write and sets its layer by name inside one
        /// transaction.
        /// </summary>
        public static void SetLayer(this ObjectId id, string kpath, string kname, bool createnew=true)
        {
            string ln = Regs.Get<string>(kpath, kname, "0", RegTFType.YesNo);
            using (var trans = id.Database.TransactionManager.StartTransaction())
            {
                // AddLayer starts its own transaction, which runs nested inside this one.
                if (createnew) AddLayer(id.Database, ln);
                try
                {
                    // Opened with forceOpenOnLockedLayer true, so entities on locked layers can
                    // still be changed; an exception here is swallowed and the transaction still
                    // commits.
                    var v = trans.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
                    v.Layer = ln;
                }
                catch { }

                trans.Commit();
            }
        }
        public static void SetLayer(this Entity ent, string kpath, string kname, string def,bool createnew=true)
        {
            string ln = Regs.Get<string>(kpath, kname, def, RegTFType.YesNo);
            SetLayer(ent, ln);
        }

        public static void SetLayer(this Entity ent, string la)
        {
            // An entity with a non-null ObjectId lives in a database, so the layer is created
            // there; an entity not yet added uses the working database.
            ObjectId id = AddLayer(ent.ObjectId != ObjectId.Null ? ent.Database : HostApplicationServices.WorkingDatabase, la);

            try
            {
                // Errors while assigning are reported through EDs.Princ and not rethrown; a null
                // id from a blank or invalid name leaves the layer unchanged.
                if (ent != null && id != ObjectId.Null) ent.LayerId = id;
            }
            catch (System.Exception e)
            {
                EDs.Princ($"SetLayer Error: {e.Message}");
            }
        }
        /// <summary>
        /// Example: AddLayer(db, "  ") trims to empty and returns ObjectId.Null at once;
        /// AddLayer(db, "Walls") returns the existing id if Walls exists, else creates it with
        /// color index colorIndex and the named linetype and returns the new id.
        /// </summary>
        public static ObjectId AddLayer(this Database db, string layername, bool isplottable = true, short colorIndex = 0, string line = "CONTINUOUS", bool cmdecho = false)
        {

            if (layername == null || layername.Trim() == "") return ObjectId.Null;

            Editor ed = Curs.Editor;
            ObjectId id = ObjectId.Null;

            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                // The table is opened for read and upgraded only when a record must be added, so
                // the path for an existing layer needs no write access.
                LayerTable lyrTbl = (LayerTable)trans.GetObject(db.LayerTableId, OpenMode.ForRead);

                try
                {
                    if (lyrTbl.Has(layername))
                    {
                        if (cmdecho) ed.WriteMessage("\nLayer \"{0}\" already exists.", layername);
                        id = lyrTbl[layername];
                    }
                    else
                    {

                        // Throws for names that are not valid symbol names; the catch then returns
                        // ObjectId.Null, and leaving the using block without Commit aborts the
                        // transaction, so nothing is added.
                        SymbolUtilityServices.ValidateSymbolName(layername, false);

                        LayerTableRecord lyrTblRec = new()
                        {
                            Name = layername,
                            Color = Color.FromColorIndex(ColorMethod.ByAci, colorIndex),
                            IsPlottable = isplottable
                        };
                        ObjectId lt = Tbls.Search(db, line, TBType.LineType);
                        EDs.Princ($"id={lt.OldIdPtr.ToString()}");
                        // When the linetype is not found, the record keeps its default linetype
                        // instead of failing.
                        if (lt != ObjectId.Null) lyrTblRec.LinetypeObjectId = lt;
                        lyrTbl.UpgradeOpen();
                        
                        id = lyrTbl.Add(lyrTblRec);
                        // The new record has to be registered with the transaction so that it is
                        // committed along with it.
                        trans.AddNewlyCreatedDBObject(lyrTblRec, true);
                        if (cmdecho) ed.WriteMessage("\nLayer \"{0}\" added.", layername);
                    }
                }
                catch
                {
                    if (cmdecho) ed.WriteMessage("\nInvalid layer name.");
                    return ObjectId.Null;
                }
                trans.Commit();
            }
            return id;
        }


        /// <summary>
        /// Looks up style def in the entity's database, or in the working database for an entity
        /// not yet added; when def is missing, createnew is set and name is non-empty, a style
        /// called name (not def) is created with font and used instead. Only DBText and MText
        /// receive the style, and other entity types are left as they are.
        /// </summary>
        public static void SetTextStyle(this Entity e, string def = "Standard", bool createnew = false, string name = "", string font = "Arial.ttf")
        {
            Database db = e.Database;
            if (db == null) db = HostApplicationServices.WorkingDatabase;
            ObjectId id = Tbls.Search(db, def, TBType.TextStyle);
            if (id == ObjectId.Null & createnew && name != "") id = AddTextStyle(db, name, font);
            if (id != ObjectId.Null)
            {
                if (e as DBText is DBText t) { t.TextStyleId = id; } 
                if (e as MText is MText m) { m.TextStyleId = id; } 
            }

        }
        /// <summary>
        /// Adds the specified text style to the database.
        /// </summary>
        /// <param name="db">Database in which to add the textstyle.</param>
        /// <returns>
        /// The ObjectId of the new or existing text style on success, 
        /// ObjectId.Null if the text style name is invalid.
        /// </returns>
        public static ObjectId AddTextStyle(this Database db, string textstylename, string font = "Arial.ttf")
        {
            // Example: AddTextStyle(db, "Notes", "") creates Notes with font file Arial.ttf, while
            // an existing Notes is returned as it is and its font is not changed.
            if (font == "") font = "Arial.ttf";
            EDs.WriteLine($"AddTextStyle: TextstyleName={textstylename} Font={font}");
            ObjectId id = ObjectId.Null;
            using (Curs.LockDocument())
            {
                using (Transaction trans = db.TransactionManager.StartTransaction())
                {
                    TextStyleTable styleTbl = (TextStyleTable)trans.GetObject(db.TextStyleTableId, OpenMode.ForRead);
                    try
                    {
                        SymbolUtilityServices.ValidateSymbolName(textstylename, false);
                        if (styleTbl.Has(textstylename))
                        {
                            // Returning here, or from the catch for an invalid name, disposes the
                            // transaction without Commit and releases the document lock, so
                            // nothing is written.
                            return styleTbl[textstylename];
                        }
                    }
                    catch { return ObjectId.Null; }

                    TextStyleTableRecord styleTblRec = new()
                    {
                        Name = textstylename,
                        FileName = font,
                    };
                    styleTbl.UpgradeOpen();
                    id = styleTbl.Add(styleTblRec);
                    trans.AddNewlyCreatedDBObject(styleTblRec, true);
                    trans.Commit();
                }
            }
            return id;
        }
        /// <summary>
        /// Adds the specified text style to the database.
        /// </summary>
        /// <param name="db">Database in which to add the textstyle.</param>
        /// <returns>
        /// The ObjectId of the new or existing text style on success, 
        /// ObjectId.Null if the text style name is invalid.
        /// </returns>
        public static ObjectId AddTextStyle(this Database db, string textstylename, FontDescriptor font )
        {
            // Same flow as the string overload, but sets the record's Font descriptor instead of a
            // font file; an existing style keeps its current font, and no blank-font fallback
            // applies.
            ObjectId id = ObjectId.Null;
            using (Curs.LockDocument())
            {
                using (Transaction trans = db.TransactionManager.StartTransaction())
                {
                    TextStyleTable styleTbl = (TextStyleTable)trans.GetObject(db.TextStyleTableId, OpenMode.ForRead);
                    try
                    {
                        SymbolUtilityServices.ValidateSymbolName(textstylename, false);
                        if (styleTbl.Has(textstylename))
                        {
                            return styleTbl[textstylename];
                        }
                    }
                    catch { return ObjectId.Null; }

                    TextStyleTableRecord styleTblRec = new()
                    {
                        Name = textstylename,
                        Font = font,
                    };
                    styleTbl.UpgradeOpen();
                    id = styleTbl.Add(styleTblRec);
                    trans.AddNewlyCreatedDBObject(styleTblRec, true);
                    EDs.WriteLine($"AddTextStyle: TextstyleName={textstylename} Font={font.ToString()}");
                    trans.Commit();
                }
            }
            return id;
        }

    }
}
