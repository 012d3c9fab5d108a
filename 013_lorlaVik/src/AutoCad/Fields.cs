/*
 * Makes each attribute of one block reference display, through an AutoCAD field, the text of the
 * same-tag attribute in another reference; the ObjectId overloads open the references and pass
 * them to the BlockReference pair version.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;
using System.Linq;


namespace lorlaVik.AutoCad
{
    public static class Fields
    {
        /// <summary>
        /// The text must already be open for write; the new field is added to tr so it is committed
        /// or discarded with that transaction.
        /// </summary>
        public static void SetField(this DBText txt, string field, Transaction tr)
        {
            Field fld = new Field(field);
            fld.Evaluate();
            txt.SetField(fld);
            tr.AddNewlyCreatedDBObject(fld, true);
        }

        public static void CopyFields(this Transaction tr, BlockReference br, BlockReference frombr)
        {
            // Source attributes are gathered first so each target tag can be matched against the
            // whole list.
            List<AttributeReference> copyatrs = new List<AttributeReference>();
            foreach (ObjectId atrid in frombr.AttributeCollection)
            {
                var atr = tr.GetObject(atrid, OpenMode.ForRead) as AttributeReference;
                if (atr != null)
                    copyatrs.Add(atr);
            }
            EDs.Princ("atr0.tag=" + string.Join(",",copyatrs.Select(x=>x.Tag)),"");
            foreach (ObjectId atrid in br.AttributeCollection)
            {
                // Forcing open on locked layers lets attributes there still receive fields.
                var atr = tr.GetObject(atrid, OpenMode.ForWrite, false, true) as AttributeReference;
                if (atr != null && !atr.IsConstant)
                {
                    EDs.Princ("atr.tag=" + atr.Tag, "");
                    // Tags match ignoring case, and the first source with a duplicate tag wins;
                    // unmatched targets keep their text.
                    var copyatr = copyatrs.FirstOrDefault(x=>x.Tag.ToUpper() == atr.Tag.ToUpper());
                    if(copyatr != null )
                        SetField(atr, $@"%<\AcObjProp Object(%<\_ObjId {copyatr.ObjectId.OldIdPtr.ToString()}>%).TextString>%", tr);
                }
            }
        }

        public static void CopyFields(this Transaction tr, ObjectId brid, ObjectId frombrid)
        {
            var br = tr.GetObject(brid, OpenMode.ForWrite, false, true) as BlockReference;
            CopyFields(tr, br,frombrid);
        }
        public static void CopyFields(this Transaction tr, BlockReference br, ObjectId frombrid)
        {
            var br2 = tr.GetObject(frombrid, OpenMode.ForRead) as BlockReference;
            CopyFields(tr,br,br2);
        }
    }
}
