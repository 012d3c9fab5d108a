/*
 * Gives static shortcuts to the active document, its editor and the working database, along with
 * the current layer, text style and dimension style ids read from that database. Each member reads
 * the application state again on every call, so it follows whichever drawing is active or working
 * at that moment. The transaction helpers fall back to the working database when given null. The
 * name lists come from the application's UI binding collections, not from a transaction.
 */
using System;
using System.Collections.Generic;


using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using lorlaVik.AutoCad.Debug;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// work with-  document, database, editor, current layer and styles
    /// </summary>
    public static class Curs
    {
        /// <summary>
        /// markup settings
        /// </summary>
        public static void ClearMarkup(this Editor ed) => MarkupItem.ClearMarkup();
        /// <summary>
        /// Has the same effect as the Editor extension above, which ignores its editor argument;
        /// both hand off to MarkupItem.
        /// </summary>
        public static void ClearMarkup() => MarkupItem.ClearMarkup();

        /// <summary>
        /// layer
        /// </summary>
        public static ObjectId LayerId
            => HostApplicationServices.WorkingDatabase.Clayer;

        /// <summary>
        /// textstyle 
        /// </summary>
        public static ObjectId TextStyleId
            => HostApplicationServices.WorkingDatabase.Textstyle;

        /// <summary>
        /// dimention style 
        /// </summary>
        public static ObjectId DimStyleId
            => HostApplicationServices.WorkingDatabase.Dimstyle;

        /// <summary>
        /// database
        /// </summary>
        public static Transaction StartTransaction(this Database db)
        {
            // A null database falls back to the working database, so db.StartTransaction() and
            // Start() reach the same transaction manager; the caller owns the returned transaction
            // and must commit or dispose it.
            return (db ?? HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction();
        }
        public static Transaction Start(Database db = null)
        {
            // Database below is the working database, so calling this with no argument matches
            // StartTransaction(null).
            return (db ?? Database).TransactionManager.StartTransaction();
        }

        /// <summary>
        /// document
        /// </summary>
        public static Document Document
            => Application.DocumentManager.MdiActiveDocument;

        /// <summary>
        /// Needs an active document, because Document is null when no drawing is open.
        /// </summary>
        public static DocumentLock LockDocument() => Document.LockDocument();

        /// <summary>
        /// database
        /// </summary>
        public static Database Database
            => HostApplicationServices.WorkingDatabase;

        /// <summary>
        /// editor
        /// </summary>
        public static Editor Editor
            => Application.DocumentManager.MdiActiveDocument == null
               ? null : Application.DocumentManager.MdiActiveDocument.Editor;

        /// <summary>
        /// Goes through Editor, which is null when no document is active, so this needs an open
        /// drawing.
        /// </summary>
        public static void Regen()
            => Editor.Regen();

        /// <summary>
        /// Setting an empty id array as the implied selection empties the pickfirst set.
        /// </summary>
        public static void ClearImpliedSelection()
            => Editor.SetImpliedSelection(new ObjectId[0]);

        public static void ClearImpliedSelection(this Editor ed)
            => ed.SetImpliedSelection(new ObjectId[0]);

        /// <summary>
        /// returns all block names, sorted
        /// </summary>
        public static List<string> GetBlockNames()
        {
            // Each item is read through ICustomTypeDescriptor by its "Name" property, so no
            // transaction is opened, and the cast expects a string. Sort uses the default string
            // comparer, which is culture-sensitive.
            var btrs = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Blocks;
            List<string> names = new List<string>();
            foreach (System.ComponentModel.ICustomTypeDescriptor btr in btrs)
                names.Add((string)btr.GetProperties()["Name"].GetValue(btr));
            names.Sort();
            return names;
        }

        public static List<string> GetLayerNames()
        {
            var layers = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Layers;
            List<string> names = new List<string>();
            foreach (System.ComponentModel.ICustomTypeDescriptor layer in layers)
                names.Add((string)layer.GetProperties()["Name"].GetValue(layer));
            names.Sort();
            return names;
        }

        /// <summary>
        /// Uses the same pattern as GetLayerNames, applied to text styles; the loop variable names
        /// are carried over from that method.
        /// </summary>
        public static List<string> GetTextstyles()
        {
            var layers = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.TextStyles;
            List<string> names = new List<string>();
            foreach (System.ComponentModel.ICustomTypeDescriptor layer in layers)
                names.Add((string)layer.GetProperties()["Name"].GetValue(layer));
            names.Sort();
            return names;
        }

    }
}
