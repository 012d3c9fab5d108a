/*
 * Collects the attributes, attribute definitions and dynamic properties of one block, read from a
 * placed reference, a block definition's ObjectId, or a block name in the working database. Each
 * constructor that reads the drawing either opens its own transaction or reuses one passed in.
 * Block references go through Initial, which fills the parallel lists Names, Values and Prompts
 * with attribute entries first and dynamic properties after them. Has, Get and GetF then look
 * entries up by name, relying on the index alignment between Names, Values and Atts.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;
using System;

namespace lorlaVik
{
    public class BlockProperties
    {
        public Scale3d Scale { get; set; }
        public Matrix3d BlockTransform { get; set; }
        public ObjectId BlockReferenceId { get; set; }
        public ObjectId BlockTableRecordId { get; set; }

        /// <summary>
        /// 此图块是否可访问指定属性.
        /// </summary>
        public bool Has(string name)
        {
            // The lookup is case-sensitive, unlike the case-insensitive dictionaries below, so
            // "no" does not match a tag "NO".
            return Names.Contains(name);
        }
        /// <summary>
        /// 访问图块的属性对应值.
        /// </summary>
        public object Get(string name)
        {
            // Only the first entry with that name is reached, so a repeated tag's later values
            // can't be returned here. The count check returns null instead of throwing when Names
            // has grown past Values.
            if (Has(name) && Names.IndexOf(name) < Values.Count)
                return Values[Names.IndexOf(name)];
            else
                return null;
        }
        /// <summary>
        /// 返回图块的属性对应场域代码.
        /// </summary>
        public object GetF(string name)
        {
            // Atts holds only attribute ids. A name found below Atts.Count is therefore an
            // attribute, while dynamic properties sit after the attributes in Names and fall
            // through to Get's plain value.
            if (Has(name) && Names.IndexOf(name) < Atts.Count)
            {
                // Builds an AutoCAD field expression that points at the attribute's object id, so
                // text using it follows that attribute's TextString.
                return $"%<\\AcObjProp Object(%<\\_ObjId {Atts[Names.IndexOf(name)].OldIdPtr.ToString()}>%).Textstring>%";
            }
            else
                return Get(name);
        }

        public List<string> Prompts = new List<string>();
        /// <summary>
        /// Names, Values and Prompts share indices. For a reference with attributes A and B and
        /// dynamic property D, Names is [A, B, D], Values holds their current values, and Prompts
        /// is [prompt of A, prompt of B, D].
        /// </summary>
        public List<string> Names = new List<string>();
        /// <summary>
        /// Keyed by tag ignoring case, holding only the first attribute seen for each tag.
        /// </summary>
        public Dictionary<string, string> NameAndPrompt = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        public Dictionary<string, string> NameAndValue = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        /// <summary>
        /// Holds only dynamic properties that are not read-only, each value stored as its ToString
        /// text.
        /// </summary>
        public Dictionary<string, string> EditableDynamicPros = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        public ObjectIdCollection Atts = new ObjectIdCollection();
        public List<object> Values = new List<object>();
        public string BlockName = "";
        /// <summary>
        /// DefPrompts and DefTags come from the attribute definitions in the block definition and
        /// stay index-aligned. DefValues is filled only by the name-based constructor.
        /// </summary>
        public List<string> DefPrompts = new List<string>();
        public List<string> DefTags = new List<string>();
        public List<string> DefValues = new List<string>();

        /// <summary>
        /// 图块动态性的相关属性.
        /// </summary>
        public List<string> DynamicProperties = new List<string>();
        /// <summary>
        /// 图块动态性的相关属性,对应值.
        /// </summary>
        public List<object> DynamicValues = new List<object>();
        /// <summary>
        /// 依据图块的ID0读取相应的图块属性.
        /// </summary>
        /// <param name="id0">对象ID</param>
        public BlockProperties(ObjectId id0, Database sourcedb = null)
        {
            // Falls back to the working database when no database is given.
            Database db = sourcedb == null ? HostApplicationServices.WorkingDatabase : sourcedb;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                //获取参照图块=============================查找图块参照
                var br = tr.GetObject(id0, OpenMode.ForRead) as BlockReference;
                // A reference takes the full path through Initial; any other object is tried as a
                // block definition.
                if (br != null)
                {
                    Initial(tr, br);
                    this.BlockReferenceId = id0;
                }
                else
                {
                    //判断传入对象Id是否为块定义
                    var br1 = tr.GetObject(id0, OpenMode.ForRead) as BlockTableRecord;
                    // Layout records (model and paper space), and ids that are neither references
                    // nor block records, leave every list empty.
                    if (br1 == null || br1.IsLayout)
                    {
                    }
                    else
                    {
                        this.BlockTableRecordId = id0;
                        this.BlockName = (br1).Name;
                        // Only attribute definitions are kept; other entities in the definition
                        // are skipped.
                        foreach (ObjectId item in br1)
                        {
                            //ok, 块内包含多种实体类型. 只查找属性定义,
                            var att = tr.GetObject(item, OpenMode.ForRead) as AttributeDefinition;
                            if (att == null) 
                                continue;
                            DefTags.Add(att.Tag);
                            DefPrompts.Add(att.Prompt);
                        }//foreach
                        if (br1.IsDynamicBlock)
                        {
                            // Dynamic properties are read through a temporary reference to this
                            // definition, placed at the origin and passed to the transaction
                            // constructor. It is never added to the database, so its ObjectId is
                            // Null and Initial skips the attribute loop. Only the property names
                            // are copied, not their values.
                            BlockReference ob = new BlockReference(new Point3d(0, 0, 0), br1.ObjectId);
                            var bp = new BlockProperties(tr, ob);
                            foreach (var item in bp.DynamicProperties)
                                this.DynamicProperties.Add(item);
                        }
                    }//if
                }

                // Nothing is opened for write, so committing only ends the transaction.
                tr.Commit();
            }//using
        }

        /// <summary>
        /// Reads an already opened reference inside the caller's transaction; the caller owns
        /// commit and disposal.
        /// </summary>
        public BlockProperties(Transaction tr, BlockReference br)
        {
             Initial(tr, br);
        }

        public BlockProperties()
        {

        }
        /// <summary>
        /// Looks the definition up by name in the working database. A missing name or a layout
        /// prints a message and leaves every list empty.
        /// </summary>
        public BlockProperties(string blkName)
        {
            Database db = HostApplicationServices.WorkingDatabase;
            // Without a working database nothing is read.
            if (db == null) return;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead) as BlockTable;
                if (bt != null && bt.Has(blkName))
                {
                    var br1 = tr.GetObject(bt[blkName], OpenMode.ForRead) as BlockTableRecord;
                    if (br1 != null && !br1.IsLayout)
                    {
                        this.BlockName = (br1).Name;
                        foreach (ObjectId item in br1)
                        {
                            //ok, 块内包含多种实体类型. 只查找属性定义,
                            var att = tr.GetObject(item, OpenMode.ForRead) as AttributeDefinition;
                            if (att == null)
                                continue;
                            DefTags.Add(att.Tag);
                            DefPrompts.Add(att.Prompt);
                            // Unlike the ObjectId path, this also records each definition's
                            // default text.
                            DefValues.Add(att.TextString);
                        }//foreach
                        if (br1.IsDynamicBlock)
                        {
                            BlockReference ob = new BlockReference(new Point3d(0, 0, 0), br1.ObjectId);
                            var bp = new BlockProperties(tr, ob);
                            foreach (var item in bp.DynamicProperties)
                                this.DynamicProperties.Add(item);
                        }
                    }//if
                    else
                        lorlaVik.AutoCad.EDs.Princ("Block is Layout or Null: " + blkName);
                }
                else
                    lorlaVik.AutoCad.EDs.Princ("No block found: " + blkName);
                tr.Commit();
            }//using
        }
        private void Initial(Transaction tr, BlockReference br)
        {
            BlockTableRecord br1 = null;
            // A dynamic reference's BlockTableRecord may be an anonymous variant. The name and
            // definitions are therefore read from DynamicBlockTableRecord, the definition the
            // reference was made from.
            if (!br.IsDynamicBlock)
                br1 = tr.GetObject(br.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
            else
                br1 = tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead) as BlockTableRecord;

            this.BlockName = (br1).Name;
            this.Scale = br.ScaleFactors;
            this.BlockTransform = br.BlockTransform;
            // Fresh lists replace any earlier contents before the definitions are read.
            this.DefPrompts = new List<string>();
            this.DefTags = new List<string>();
            foreach (ObjectId item in br1)
            {
                //ok, 块内包含多种实体类型. 只查找属性定义,
                var att = tr.GetObject(item, OpenMode.ForRead) as AttributeDefinition;
                if (att == null)
                    continue;
                DefTags.Add(att.Tag);
                DefPrompts.Add(att.Prompt);
            }//foreach
            // A reference that is not in a database, such as the temporary one built from a
            // definition, has a Null id, so its attributes are not read.
            if (br.ObjectId != ObjectId.Null)
            {
                foreach (ObjectId item in br.AttributeCollection)
                {
                    var b = tr.GetObject(item, OpenMode.ForRead) as AttributeReference;

                    this.Atts.Add(item);
                    this.Names.Add(b.Tag);
                    this.Values.Add(b.TextString);
                    // The prompt comes from the first definition with the same tag, or is the tag
                    // itself. For example, tag "NO" defined with prompt "Number" gives "Number";
                    // an attribute with no matching definition gives "NO".
                    var prompt = DefTags.Contains(b.Tag) && (DefTags.IndexOf(b.Tag) < DefPrompts.Count) ? DefPrompts[DefTags.IndexOf(b.Tag)] : b.Tag;
                    this.Prompts.Add(prompt);
                    // Duplicate tags, including ones that differ only in case, keep only the first
                    // prompt and value in the dictionaries, while the lists keep every occurrence.
                    if (!NameAndPrompt.ContainsKey(b.Tag))
                    {
                        NameAndPrompt.Add(b.Tag, prompt);
                        NameAndValue.Add(b.Tag, b.TextString);
                    }
                }//foreach
            }//if
            if (br.IsDynamicBlock)
            {
                foreach (DynamicBlockReferenceProperty item in br.DynamicBlockReferencePropertyCollection)
                {
                    // Dynamic properties are appended after all attributes, with the property name
                    // doubling as its prompt.
                    this.Names.Add(item.PropertyName);
                    this.Values.Add(item.Value);
                    this.Prompts.Add(item.PropertyName);
                    DynamicProperties.Add(item.PropertyName);
                    DynamicValues.Add(item.Value);
                    if (!item.ReadOnly && !EditableDynamicPros.ContainsKey(item.PropertyName))
                    {
                        EditableDynamicPros.Add(item.PropertyName, item.Value.ToString());
                    }
                }
            }//if

        }

    }

}
