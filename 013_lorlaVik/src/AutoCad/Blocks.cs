/*
 * Creates block definitions and block references in the working AutoCAD database, and reads or
 * writes attribute and dynamic-block property values on block references. Most methods open their
 * own transaction and commit it before returning. New defines a block table record from free
 * entities and then inserts a reference into the current space, while the NewBlockTableRecord
 * overloads only define or reuse the record. Attribute and dynamic-property lookups compare names
 * case-insensitively through ToUpper. The typed getters and SetPros all go through the same name
 * matching as Property(BlockReference, ...), which reads when value is null and writes with a
 * unit-dependent conversion otherwise.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Acx = Autodesk.AutoCAD.Runtime.DisposableWrapper;


namespace lorlaVik.AutoCad
{
    /// <summary>
    /// 基本模块2018.11.18
    /// </summary>
    public static class Blocks
    {
        /// <summary>
        /// 按模板名称定义块.
        /// </summary>
        public static ObjectId New(this DBObjectCollection dbs, Point3d bspt, string name, ResultBuffer rb = null)
        { return New(dbs, bspt, ref name, rb); }

        /// <summary>
        /// 随机定义块名
        /// </summary>
        /// <returns></returns>
        public static ObjectId New(this DBObjectCollection dbs, Point3d bspt, ResultBuffer rb = null)
        { string name = ""; return New(dbs, bspt, ref name, rb); }

        /// <summary>
        /// 按模板名称定义块,并直接转块插入
        /// </summary>
        /// <param name="dbs"></param>
        /// <param name="bspt"></param>
        /// <param name="blkname"></param>
        /// <returns></returns>
        public static ObjectId New(this DBObjectCollection dbs, Point3d bspt, ref string blkname, ResultBuffer rb = null)
        {
            var id = ObjectId.Null;
            // An empty name is replaced by "NEO" plus eight random characters. The ref parameter
            // is never written back, so the caller does not learn the final name.
            var name = blkname == "" ? "NEO" + Maths.RandomString(8) : blkname;
            // The name is validated before any transaction starts, so an invalid name throws
            // without touching the database.
            SymbolUtilityServices.ValidateSymbolName(name, false);
            var db = HostApplicationServices.WorkingDatabase;
            using (var trans = db.TransactionManager.StartTransaction())
            {
                var blkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                // A caller-supplied name that already exists is also replaced by a random one
                // here, so a new definition is always created and no existing one is reused.
                while (blkTbl.Has(name))//随机blkName
                    name = "NEO" + Maths.RandomString(8);

                // 正式定义块名
                var tR = new BlockTableRecord();
                tR.Name = name;
                tR.Origin = bspt;
                // The table was opened ForRead, so it must be upgraded before Add can insert the
                // new record.
                blkTbl.UpgradeOpen();
                id = blkTbl.Add(tR);
                // Registering the new record with the transaction ties it to Commit; if the
                // transaction is disposed without committing, the record is discarded.
                trans.AddNewlyCreatedDBObject(tR, true);

                // 将角色添加到块名
                foreach (Entity ent in dbs)
                {
                    // Each item must be an Entity that is not yet in a database, because the
                    // foreach cast throws otherwise. Once appended, the entities belong to the new
                    // definition.
                    tR.AppendEntity(ent);
                    trans.AddNewlyCreatedDBObject(ent, true);
                }
                // 插入块参照到模型空间
                var spcR = trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                var blkRef = new BlockReference(bspt, id);
                // id is overwritten here, so this method returns the ObjectId of the inserted
                // BlockReference, not of the block definition.
                id = spcR.AppendEntity(blkRef);//不能一起定义块参照和块名表
                trans.AddNewlyCreatedDBObject(blkRef, true);
                // XData is assigned after the reference is in the database. The application names
                // inside rb must be registered in the drawing, or the assignment throws.
                if (rb != null) blkRef.XData = rb;

                trans.Commit();
            }

            // Prints the numeric old-style pointer of the returned reference id to the command
            // line.
            EDs.Princ("new btr=" + id.OldIdPtr.ToString());
            return id;
        }

        /// <summary>
        /// 来自一个列表
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="dbs"></param>
        /// <param name="bspt"></param>
        public static ObjectId NewBlockTableRecord<T>(this System.Collections.Generic.List<T> dbs, Point3d bspt, ResultBuffer rb = null)
            where T : DBObject
        { var name = ""; return dbs.ToCollection().NewBlockTableRecord(bspt, ref name); }

        /// <summary>
        /// Converts the list with ToCollection and passes it on to a NewBlockTableRecord overload
        /// with the given name. No block reference is inserted.
        /// </summary>
        public static ObjectId NewBlockTableRecord<T>(this System.Collections.Generic.List<T> dbs, Point3d bspt, string name, ResultBuffer rb = null)
            where T : DBObject
        { return dbs.ToCollection().NewBlockTableRecord(bspt, ref name); }

        /// <summary>
        /// 没有块参照
        /// </summary>
        /// <param name="ids"></param>
        /// <param name="bspt"></param>
        /// <param name="blkname"></param>
        /// <returns></returns>
        public static ObjectId NewBlockTableRecord(this ObjectIdCollection ids, Point3d bspt, ref string blkname)
        {
            var id = ObjectId.Null;
            // Unlike New, an existing name is reused here: the record is only created when the
            // table lacks it.
            var name = blkname == "" ? "NEO" + Maths.RandomString(8) : blkname;

            SymbolUtilityServices.ValidateSymbolName(name, false);
            var db = HostApplicationServices.WorkingDatabase;

            using (var trans = db.TransactionManager.StartTransaction())
            {
                var blkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                if (!blkTbl.Has(name))
                {
                    blkTbl.UpgradeOpen();
                    var tR = new BlockTableRecord();//block recode
                    tR.Name = name;
                    tR.Origin = bspt;
                    blkTbl.Add(tR);
                    trans.AddNewlyCreatedDBObject(tR, true);
                }
                // Reads the record id by name, so this covers both the existing and the new
                // record.
                id = blkTbl[name];
                trans.Commit();
            }

            // The mapping receives the original-to-clone id pairs but is discarded once the method
            // returns.
            var idmap = new IdMapping();
            // Deep cloning runs after the commit, so the target record already exists. The source
            // objects stay where they are and copies are added to the record. DeepCloneObjects
            // expects all ids to share one owner.
            db.DeepCloneObjects(ids, id, idmap, false);

            return id;
        }

        /// <summary>
        /// 而没得到块定义，内部实体没有名称。
        /// 重复定义会返回bjkname 如果相同的话
        /// </summary>
        public static ObjectId NewBlockTableRecord(this DBObjectCollection dbs, Point3d bspt, ref string blkname)
        {
            var id = ObjectId.Null;
            // Returns the block table record id and never inserts a reference.
            var name = blkname == "" ? "NEO" + Maths.RandomString(8) : blkname;
            SymbolUtilityServices.ValidateSymbolName(name, false);
            var db = HostApplicationServices.WorkingDatabase;
            using (var trans = db.TransactionManager.StartTransaction())
            {
                var blkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                // For an existing name, the existing definition is returned unchanged and the
                // entities in dbs are not added anywhere.
                if (blkTbl.Has(name))
                {
                    //如果相同的block块定义名字已然存在则直接获取其ID；使用随机名字的话就会抛出异常。
                    id = blkTbl[name];
                }
                else
                {
                    while (blkTbl.Has(name))//随机blkName
                        name = "NEO" + Maths.RandomString(8);
                    // 正式定义块名
                    var tR = new BlockTableRecord();//block recode
                    tR.Name = name;
                    tR.Origin = bspt;
                    blkTbl.UpgradeOpen();
                    id = blkTbl.Add(tR);
                    trans.AddNewlyCreatedDBObject(tR, true);

                    // 将角色添加到块名
                    foreach (Entity ent in dbs)
                    {
                        // Same ownership rule as in New: each item must be a non-resident Entity,
                        // which now belongs to the new record.
                        tR.AppendEntity(ent);
                        trans.AddNewlyCreatedDBObject(ent, true);
                    }


                }
                trans.Commit();
            }
            return id;
        }

        /// <summary>
        /// 添加一个字符串属性块
        /// tag 大小写敏感
        /// </summary>
        /// <param name="id"></param>
        /// <param name="tag"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Attribute(ObjectId id, string tag, string value = null)
        {
            string result = "";
            var db = HostApplicationServices.WorkingDatabase;
            using (var tx = db.TransactionManager.StartTransaction())
            {
                var dbobj = tx.GetObject(id, OpenMode.ForRead);
                // Only block references are handled; any other object yields "".
                if (dbobj is BlockReference br)
                {
                    tx.Commit();
                    // The transaction is committed before delegating, and the extension overload
                    // opens its own transaction.
                    return Attribute(br, tag, value);
                }

                tx.Commit();
            }

            return result;
        }

        /// <summary>
        /// 无值为获取，有值为设置！
        /// </summary>
        /// <param name="br"></param>
        /// <param name="tag"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Attribute(this BlockReference br, string tag, string value = null)
        {
            string result = "";
            var db = HostApplicationServices.WorkingDatabase;
            using (var tx = db.TransactionManager.StartTransaction())
            {
                try
                {
                    // Enumerating AttributeCollection normally yields ObjectIds, so the cast below
                    // is usually null and the attribute is opened through the transaction instead.
                    foreach (var id in br.AttributeCollection)
                    {
                        var item = id as AttributeReference;
                        if (item == null) item = tx.GetObject((ObjectId)id, OpenMode.ForRead) as AttributeReference;
                        // Tags are compared after ToUpper, so "Title" matches "TITLE". Every
                        // matching attribute is visited, so when reading, the last match wins.
                        if (item != null && item.Tag.ToUpper() == tag.ToUpper())
                        {
                            // A null value means read. When writing, result stays "" because the
                            // set path never assigns it.
                            if (value == null)
                                result = item.TextString;//如果没有值为get 属性模式
                            else//否则为set 属性 得到DBText
                            {
                                try
                                {
                                    // Upgrading can fail, for example on an object that cannot be
                                    // opened for write. Such a failure is swallowed and the
                                    // attribute keeps its old text.
                                    item.UpgradeOpen();
                                    item.TextString = value;
                                }
                                catch
                                { }
                            }
                        }
                    }
                }
                catch (Exception e0) { EDs.WriteLine("BlockReference Attribute ee=" + e0); }

                // The transaction still commits after a logged exception, so any attributes
                // already changed are kept.
                tx.Commit();
            }

            return result;
        }

        public static void SetAttributes(this BlockReference br, params string[] tagandvalue)
        {
            // At least one tag and one value are required; otherwise nothing happens.
            if (tagandvalue.Length < 2) return;
            var db = HostApplicationServices.WorkingDatabase;
            using (var tx = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in br.AttributeCollection)
                {
                    // Opened for write with the locked-layer override, so attributes on locked
                    // layers can still be changed.
                    var ar = tx.GetObject(id, OpenMode.ForWrite, false, true) as AttributeReference;//解锁方式获取
                    if (ar == null || ar.IsConstant) continue;//不管常数属性
                    // Every element except the last is tried as a tag, with the following element
                    // as its value. With ("A","1","B","2"), an attribute tagged "1" would receive
                    // "B".
                    for (int i = 0; i < tagandvalue.Length - 1; i++)
                    {
                        var key = tagandvalue[i];
                        if (ar.Tag.ToUpper() == key.ToUpper())
                        {
                            ar.TextString = tagandvalue[i + 1];
                        }
                    }
                }
                tx.Commit();
            }
        }

        #region 动态块范围，和属性

        /// <summary>
        /// ObjectId 无值为获取，有值为设置！
        /// </summary>
        /// <param name="id">dynamic block ID</param>
        /// <param name="pros"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public static object Property(ObjectId id, string pros, string value = null)
        {
            // Returns null when the id is not a block reference.
            object result = null;
            var db = HostApplicationServices.WorkingDatabase;
            using (var tx = db.TransactionManager.StartTransaction())
            {
                var dbobj = tx.GetObject(id, OpenMode.ForRead);
                if (dbobj is BlockReference br)
                {
                    tx.Commit();
                    // Casting the string to object keeps null as null, so an omitted value still
                    // reads rather than writes.
                    return Property(br, pros, (object)value);
                }

                tx.Commit();
            }

            return result;
        }

        /// <summary>
        /// 获取动态块属性点
        /// </summary>
        /// <param name="br"></param>
        /// <param name="pros"></param>
        /// <returns></returns>
        public static Point3d GetPoint3dProperty(this BlockReference br, string pros)
            => br.GetDynamicProperty(pros, Point3d.Origin);

        /// <summary>
        /// 我不亲自定义这个。动态块的XY尺度问题。
        /// </summary>
        /// <param name="br"></param>
        /// <param name="pros"></param>
        /// <param name="def"></param>
        /// <returns></returns>
        public static double GetDoubleProperty(this BlockReference br, string pros, double def = 0)
        => br.GetDynamicProperty(pros, def);

        /// <summary>
        /// Point3d and double get dedicated branches; any other T goes through Property and a
        /// direct cast. Every exception results in def.
        /// </summary>
        public static T GetDynamicProperty<T>(this BlockReference br, string pros, T def)//T只能是值类型
        {
            T result = def;
            try
            {
                //范围不是dynamic 里的 value 
                if (typeof(T) == typeof(Point3d))
                {
                    // 注意 WC 需另相运算。
                    var kk = new Point3d(
                       br.GetDynamicProperty(pros + " X", 0.0),
                       br.GetDynamicProperty(pros + " Y", 0.0),
                       0)
                       .TransformBy(br.BlockTransform);
                    return (T)((object)kk);
                }

                // Returns the first case-insensitive name match whose value is a boxed double. If
                // there is no match, or the value is not a double, def is returned.
                if (typeof(T) == typeof(double))
                {
                    // 一些动态块的尺度 这样似可解决 一般不行 做其它处理 。其它作用不明。
                    foreach (DynamicBlockReferenceProperty pro in br.DynamicBlockReferencePropertyCollection)
                        if ((pro.PropertyName.ToUpper() == pros.ToUpper()) && (pro.Value is double))
                            return (T)pro.Value;
                }
                else
                {
                    var v = Property(br, pros);
                    // The cast is an unboxing conversion, so a stored value of another type
                    // throws, and the catch leaves def.
                    if (v != null) result = (T)v;
                }
            }
            catch { }

            return result;
        }

        /// <summary>
        /// value is the default returned when the property is missing or its boxed value is not a
        /// double.
        /// </summary>
        public static double DoubleProperty(this BlockReference br, string pros, double value = 0)
        {
            double result = value;
            try
            {
                var v = Property(br, pros);
                if (v != null) result = (double)v;
            }
            catch { }

            return result;
        }

        public static string StringProperty(this BlockReference br, string pros, string value = "")
        {
            string result = value;
            try
            {
                // A missing property makes Property return null, so the result is null rather than
                // the default. A non-string value throws, which keeps the default.
                result = (string)Property(br, pros);
            }
            catch { }

            return result;
        }

        /// <summary>
        /// 无值为获取，有值为设置 属性块属性设置时，block和数据库所有的数据类型是系统自动分配的, 
        /// 先获取属性值的数据类型，然后将赋值转化类型。-----2020.10.8
        /// 重要被上边函数调用用于获取和设置动态块属性。
        /// </summary>
        /// <param name="id"></param>
        /// <param name="pros">属性名</param>
        /// <param name="value">设置为NULL 或不设置为获取。有值为设置；</param>
        /// <returns></returns>
        public static object Property(this ObjectId id, string pros, object value = null)
        {
            object result = null;
            var db = HostApplicationServices.WorkingDatabase;
            using (var tx = db.TransactionManager.StartTransaction())
            {
                try
                {
                    // Opened for write with the locked-layer override so the write path can change
                    // properties. A non-reference becomes null, and the callee catches the
                    // resulting exception and returns null.
                    var br = tx.GetObject(id, OpenMode.ForWrite, false, true) as BlockReference;//解锁方式获取
                    result = Property(br, pros, value);
                }
                catch (Exception e)
                {
                    EDs.Princ(e.Message);
                }

                // Commits whether or not an exception was printed, so writes made before a failure
                // are kept.
                tx.Commit();
            }

            return result;
        }
        /// <summary>
        /// 设置和获取动态块属性 反正读写都用同一代码分支。
        /// </summary>
        /// <param name="br">ATT 属性块</param>
        /// <param name="pros">属性名，同属性嵌入框的Tag 一般是大小写敏感的</param>
        /// <param name="value">设置为NULL 或不设置为获取。不为0时为设置；</param>
        /// <returns>result 为属性框的值 如果注意转行</returns>
        public static object Property(this BlockReference br, string pros, object value = null)
        {
            // Only the read path returns a value; writing always returns null.
            object result = null;

            try
            {
                // Reading returns the raw Value of the first property whose name matches
                // case-insensitively.
                if (value == null)
                {
                    foreach (DynamicBlockReferenceProperty pro in br.DynamicBlockReferencePropertyCollection)
                        if (pro.PropertyName.ToUpper() == pros.ToUpper())
                            return pro.Value;
                }
                else
                {
                    foreach (DynamicBlockReferenceProperty pro in br.DynamicBlockReferencePropertyCollection)
                    {
                        try
                        {
                            // Read-only properties are skipped, so a read-only match falls through
                            // to later properties with the same name.
                            if (pro.PropertyName.ToUpper() == pros.ToUpper() && !pro.ReadOnly)
                            {
                                // Unitless properties are converted according to their current
                                // value's type: Int16 values take the integer from Maths.CInt with
                                // fallback 0, and all others take value.ToString().
                                if (pro.UnitsType == DynamicBlockReferencePropertyUnitsType.NoUnits)
                                {
                                    //读取属性为可变长字符串（VL_STR）的时候PropertyType为System.String。
                                    //属性为定长字符串（STR），布尔（BOOL）型的PropertyType为System.int16
                                    if (pro.Value.GetType() == typeof(Int16)) pro.Value = (Int16)Maths.CInt(value.ToString(), 0);
                                    else pro.Value = value.ToString();

                                }
                                else if (pro.UnitsType == DynamicBlockReferencePropertyUnitsType.Angular)
                                {
                                    // Angular input is treated as degrees and stored in radians:
                                    // 90 becomes 90 × π / 180 ≈ 1.5708.
                                    pro.Value = Maths.CDouble(value, 1) * Math.PI / 180;
                                }
                                else
                                {
                                    // Distance and other unit types take the number from
                                    // Maths.CDouble, with 1 as its second argument.
                                    pro.Value = Maths.CDouble(value, 1);
                                }
                                //如果有重名框 就只改第一个
                                break;
                            }
                        }
                        catch (Exception) { }
                    }
                }
            }
            catch (Exception e) { EDs.Princ(e.Message); }

            return result;
        }

        /// <summary>
        /// 有了swap块按钮功能不用这个了
        /// </summary>
        /// <param name="br"></param>
        /// <returns></returns>
        public static List<DynamicBlockReferenceProperty> GetPros(this BlockReference br)
        {
            // Copies the collection into a list so callers can use list operations on it.
            List<DynamicBlockReferenceProperty> dbs = new List<DynamicBlockReferenceProperty>();
            foreach (DynamicBlockReferenceProperty pro in br.DynamicBlockReferencePropertyCollection)
                dbs.Add(pro);
            return dbs;
        }

        /// <summary>
        /// Set BlockProsertys from another br
        /// 两个都设置
        /// </summary>
        /// <param name="br"></param>
        /// <param name="br0"></param>
        public static void SetProsFrom(this BlockReference br, BlockReference br0)
        {
            // For each property of br, the first property of br0 with the same name
            // (case-insensitive) supplies the value. The raw Value is copied without the unit
            // conversion that Property applies.
            foreach (DynamicBlockReferenceProperty pro in br.DynamicBlockReferencePropertyCollection)
            {
                foreach (DynamicBlockReferenceProperty pro0 in br0.DynamicBlockReferencePropertyCollection)
                    if (pro.PropertyName.ToUpper() == pro0.PropertyName.ToUpper() && !pro.ReadOnly)
                    {
                        EDs.Princ("SetProsFrom: " + pro.PropertyName + " " + pro0.Value?.ToString());
                        // Read-only properties of br never reach this line; an exception here
                        // propagates to the caller, since there is no catch.
                        pro.Value = pro0.Value;
                        break;
                    }
            }
        }

        /// <summary>
        /// 设置多个属性框 以 (object, value, object, value) 形式设置 应当对变量进行转换
        /// 同上功能 框名大小写敏感？
        /// </summary>
        /// <param name="br"></param>
        public static void SetPros(this BlockReference br, params object[] objs)
        {
            // A null reference does nothing.
            if (br == null) return;
            foreach (DynamicBlockReferenceProperty pro in br.DynamicBlockReferencePropertyCollection)
            {
                // objs is read as name/value pairs. It must hold an even count, because a string
                // in the last slot makes objs[i + 1] throw outside the try.
                for (int i = 0; i < objs.Length; i = i + 2)
                {
                    // Entries that are not strings are skipped together with the value after them.
                    string str = objs[i] as string;
                    if (str != null)
                    {
                        var val = objs[i + 1];
                        try
                        {
                            if (pro.PropertyName.ToUpper() == str.ToUpper() && !pro.ReadOnly)
                            {
                                if (pro.UnitsType == DynamicBlockReferencePropertyUnitsType.NoUnits)
                                {
                                    //读取属性为可变长字符串（VL_STR）的时候PropertyType为System.String。
                                    //属性为定长字符串（STR），布尔（BOOL）型的PropertyType为System.int16
                                    if (pro.Value.GetType() == typeof(Int16)) pro.Value = (Int16)Maths.CInt(val.ToString(), 0);
                                    else pro.Value = val.ToString();

                                }
                                else if (pro.UnitsType == DynamicBlockReferencePropertyUnitsType.Angular)
                                {
                                    // Same degree-to-radian conversion as Property: 45 becomes
                                    // about 0.7854.
                                    pro.Value = Maths.CDouble(val, 1) * Math.PI / 180;
                                }
                                else
                                {
                                    pro.Value = Maths.CDouble(val, 1);
                                }
                                // Stops scanning pairs for this property once one is applied, so
                                // when names repeat, the first matching pair wins.
                                break;
                            }
                        }
                        catch (Exception e) { EDs.Princ("SetPros Error at: " + pro.PropertyName + " " + val?.ToString() + " " + e.Message); }
                    }
                }
            }
        }

        /// <summary>
        /// 获取块名
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public static string GetName(ObjectId id)
        {
            // Uses the active document's database rather than the working database used elsewhere
            // in this class.
            var doc = AcApp.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            string result = "";
            using (var tx = db.TransactionManager.StartTransaction())
            {
                var dbobj = tx.GetObject(id, OpenMode.ForRead);
                // Returns "" when the object cannot be named, including when it is not a block
                // reference.
                if (dbobj != null) result = GetName(dbobj);
                tx.Commit();
            }

            return result;
        }

        /// <summary>
        ///  2020.10.31
        ///   为了显示动态块的用户名
        /// </summary>
        public static string GetName(DBObject obj)
        {
            var doc = AcApp.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            string result = "";

            if (obj is BlockReference br)
            {
                using (var tx = db.TransactionManager.StartTransaction())
                {
                    BlockTableRecord btr = null;
                    // A dynamic block reference points to an anonymous record, so
                    // DynamicBlockTableRecord is used to get the name of the user-visible
                    // definition.
                    if (br.IsDynamicBlock)//动块要获取匿名块表的
                        btr = tx.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                    else
                        btr = tx.GetObject(br.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;

                    result = btr.Name;
                    tx.Commit();
                }
            }
            return result;
        }

        #endregion

    }
}
