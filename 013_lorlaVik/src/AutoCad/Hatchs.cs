/*
 * Creates predefined-pattern hatches from boundary object ids and edits existing ones, taking
 * settings from registry values under a key path, from explicit arguments, or from HatchInform
 * records parsed out of xdata. Overloads taking a Transaction and BlockTableRecord work inside the
 * caller's transaction and need the record open for write; the others start their own transaction
 * on the working database's current space, and NewHatchObject adds the hatch to no database. Angle
 * arguments are in degrees and are multiplied by π/180 before being stored.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad;

public static class Hatchs
{
    /// <summary>
    /// Needs at least one id, since i[0] is read unconditionally; it becomes the External loop and
    /// each later id a Default loop. Regs.Get is given Solid, 256, 1 and 0 as the defaults.
    /// </summary>
    public static Hatch New(this ObjectIdCollection i, Transaction tr, BlockTableRecord btr, string kpath)
    {
        Hatch d = new Hatch();
        d.SetHatchPattern(HatchPatternType.PreDefined, Regs.Get<string>(kpath, "HatchPattern", "Solid", RegTFType.YesNo));
        d.ColorIndex = Regs.Get<int>(kpath, "HatchColor", 256, RegTFType.YesNo);//顏色
        d.PatternScale = Regs.Get<double>(kpath, "HatchScale", 1, RegTFType.YesNo);// 比例
        // A HatchRotate of 45 gives 45 × π / 180 ≈ 0.7854 radians.
        d.PatternAngle = Regs.Get<double>(kpath, "HatchRotate", 0, RegTFType.YesNo) * Math.PI / 180; // 角度
        btr.AppendEntity(d);
        tr.AddNewlyCreatedDBObject(d, true);
        d.SetLayer(kpath, "HatchLayer");
        d.AppendLoop(HatchLoopTypes.External, new ObjectIdCollection() { i[0] });
        if (i.Count > 1)
            for (int ip = 1; ip < i.Count; ip++)
            {
                d.AppendLoop(HatchLoopTypes.Default, new ObjectIdCollection() { i[ip] });
            }
        d.EvaluateHatch(true);
        return d;
    }
    /// <summary>
    /// Same registry-driven settings as New, but one boundary that becomes the only, External loop.
    /// </summary>
    public static Hatch NewFromReg(ObjectId i, Transaction tr, BlockTableRecord btr, string kpath)
    {
        Hatch d = new Hatch();
        d.SetHatchPattern(HatchPatternType.PreDefined, Regs.Get<string>(kpath, "HatchPattern", "Solid", RegTFType.YesNo));
        d.ColorIndex = Regs.Get<int>(kpath, "HatchColor", 256, RegTFType.YesNo);//顏色
        d.PatternScale = Regs.Get<double>(kpath, "HatchScale", 1, RegTFType.YesNo);// 比例
        d.PatternAngle = Regs.Get<double>(kpath, "HatchRotate", 0, RegTFType.YesNo) * Math.PI / 180; // 角度
        btr.AppendEntity(d);
        tr.AddNewlyCreatedDBObject(d, true);
        d.SetLayer(kpath, "HatchLayer");
        d.AppendLoop(HatchLoopTypes.External, new ObjectIdCollection() { i });
        d.EvaluateHatch(true);
        return d;
    }
    /// <summary>
    /// Sets no layer; the single id becomes a loop of the given type, Default unless stated.
    /// </summary>
    public static Hatch NewHatch(this ObjectId i, Transaction tr, BlockTableRecord btr, string pattern, int color, double scale = 1, double angle = 0,
         HatchLoopTypes external = HatchLoopTypes.Default)
    {
        Hatch d = new Hatch();
        d.SetHatchPattern(HatchPatternType.PreDefined, pattern);
        d.ColorIndex = color;//顏色
        d.PatternScale = scale;// 比例
        d.PatternAngle = angle * Math.PI / 180; // 角度
        btr.AppendEntity(d);
        tr.AddNewlyCreatedDBObject(d, true);
        d.AppendLoop(external, new ObjectIdCollection() { i });
        d.EvaluateHatch(true);
        return d;
    }
    /// <summary>
    /// Returns the id from AppendEntity. A call that supplies scale and angle but no hl binds to
    /// the seven-parameter overload below, because C# prefers the candidate needing no default
    /// filled in, so this one runs when hl is passed.
    /// </summary>
    public static ObjectId NewHatch(this ObjectIdCollection ids, Transaction tr, BlockTableRecord btr, string pattern, int color, double scale = 1, double angle = 0
       , HatchLoopTypes hl = HatchLoopTypes.Default)
    {
        Hatch d = new Hatch();
        d.SetHatchPattern(HatchPatternType.PreDefined, pattern);
        d.ColorIndex = color;//顏色
        d.PatternScale = scale;// 比例
        d.PatternAngle = angle * Math.PI / 180; // 角度
        ObjectId i = btr.AppendEntity(d);
        tr.AddNewlyCreatedDBObject(d, true);
        foreach (ObjectId id in ids)
        {
            d.AppendLoop(hl, new ObjectIdCollection() { id });
        }

        d.EvaluateHatch(true);
        return i;
    }
    /// <summary>
    /// 開啟交易來作業.
    /// </summary>
    /// <param name="ids"></param>
    /// <param name="pattern"></param>
    /// <param name="color"></param>
    /// <param name="scale"></param>
    /// <param name="angle"></param>
    /// <returns></returns>
    public static ObjectId NewHatch(this ObjectIdCollection ids, string pattern, int color, double scale = 1, double angle = 0)
    {
        // An exception while building skips Commit, and disposing the transaction then rolls the
        // hatch back.
        ObjectId i = ObjectId.Null;
        Database db = HostApplicationServices.WorkingDatabase;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
            // All seven arguments are passed, so this resolves to the seven-parameter overload and
            // every loop is External.
            i = NewHatch(ids, tr, btr, pattern, color, scale, angle);
            tr.Commit();
        }
        return i;
    }
    public static ObjectId NewHatch(this ObjectIdCollection ids, Transaction tr, BlockTableRecord btr, string pattern, int color, double scale = 1, double angle = 0)
    {
        ObjectId i = ObjectId.Null;
        Hatch d = new Hatch();
        d.SetHatchPattern(HatchPatternType.PreDefined, pattern);
        d.ColorIndex = color;//顏色
        d.PatternScale = scale;// 比例
        d.PatternAngle = angle * Math.PI / 180; // 角度
        i = btr.AppendEntity(d);
        tr.AddNewlyCreatedDBObject(d, true);
        foreach (ObjectId id in ids)
        {
            d.AppendLoop(HatchLoopTypes.External, new ObjectIdCollection() { id });
        }
        d.EvaluateHatch(true);
        return i;
    }
    /// <summary>
    /// 不產生關聯性的線於資料庫, 只返回填心實體. 圖層, 關聯性等都要由外部進行設定.
    /// </summary>
    /// <param name="ids"></param>
    /// <param name="pattern"></param>
    /// <param name="color"></param>
    /// <param name="scale"></param>
    /// <param name="angle"></param>
    /// <returns></returns>
    public static Hatch NewHatchObject(this ObjectIdCollection ids, string pattern, int color, double scale = 1, double angle = 0)
    {
        Hatch d = new Hatch();
        d.SetHatchPattern(HatchPatternType.PreDefined, pattern);
        d.ColorIndex = color;//顏色
        d.PatternScale = scale;// 比例
        d.PatternAngle = angle * Math.PI / 180; // 角度
        // The returned hatch still has to be appended to a block table record and added to a
        // transaction before it is part of a drawing.
        foreach (ObjectId id in ids)
        {
            d.AppendLoop(HatchLoopTypes.External, new ObjectIdCollection() { id });
        }
        d.EvaluateHatch(true);
        return d;
    }
    /// <summary>
    /// 產生填心物件並於資料庫內添加物件, 返回id  <b> 開啟資料庫交易來操作 </b>
    /// </summary>
    /// <param name="ids"></param>
    /// <param name="layer"></param>
    /// <param name="pattern"></param>
    /// <param name="color"></param>
    /// <param name="scale"></param>
    /// <param name="angle_degree"></param>
    /// <returns></returns>
    public static ObjectId NewHatchAssociative(this ObjectIdCollection ids, string layer, string pattern, int color, double scale = 1, double angle_degree = 0)
    {
        Database db = HostApplicationServices.WorkingDatabase;
        Hatch d = new Hatch();
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            // If setting the pattern throws, SOLID is used instead of failing the whole call.
            try { d.SetHatchPattern(HatchPatternType.PreDefined, pattern); }
            catch { d.SetHatchPattern(HatchPatternType.PreDefined, "SOLID"); }
            d.ColorIndex = color;//顏色
            // Scales of 0.00001 or less, including 0 and negatives, are ignored and the hatch
            // keeps its own default scale.
            if (scale > 0.00001) d.PatternScale = scale;// 比例
            d.PatternAngle = angle_degree * Math.PI / 180; // 角度
            BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
            btr.AppendEntity(d);
            tr.AddNewlyCreatedDBObject(d, true);
            d.Associative = true;
            foreach (ObjectId id in ids)
            {
                d.AppendLoop(HatchLoopTypes.External, new ObjectIdCollection() { id });
            }
            d.SetLayer(layer);
            d.EvaluateHatch(true);
            // With no try block, an exception before this line leaves the transaction uncommitted
            // and its disposal rolls back the hatch.
            tr.Commit();
        }
        return d.ObjectId;
    }
    /// <summary>
    /// 已知此物件id在資料庫內, 故開啟資料庫交易來操作之.
    /// </summary>
    /// <param name="hatid"></param>
    /// <param name="pattern"></param>
    /// <param name="patternIf"></param>
    /// <param name="newscale"></param>
    /// <param name="newangle_degree"></param>
    public static void TryToSetPatternIf(this ObjectId hatid, string pattern, string patternIf = "SOLID", double newscale = -1, double newangle_degree = -1.2803)
    {
        // Changes only a hatch whose pattern equals patternIf, or any hatch when patternIf is
        // empty; other objects are opened but left alone. With the defaults, a SOLID hatch gets
        // the new pattern and keeps its scale and angle.
        Database db = hatid.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            if (hatid != ObjectId.Null)
            {
                if (tr.GetObject(hatid, OpenMode.ForWrite, false, true) is Hatch hat)
                {
                    if (hat != null)
                    {
                        if (patternIf == "" || hat.PatternName == patternIf)
                        {
                            // -1, or any value up to 0.00001, keeps the current scale.
                            if (newscale > 0.00001) hat.PatternScale = newscale;
                            // -1.2803 marks "keep the angle" and is compared after Round(4); an
                            // argument of 90 sets 90 × π / 180 ≈ 1.5708 radians.
                            if (newangle_degree.Round(4) != -1.2803) hat.PatternAngle = newangle_degree * Math.PI / 180; // 角度
                            hat.SetHatchPattern(HatchPatternType.PreDefined, pattern);
                            hat.EvaluateHatch(true);
                        }
                    }
                }
            }
            tr.Commit();
        }
    }
    /// <summary>
    /// 已知ids列表，查詢這些物件是否有特徵碼，逐一檢查特徵碼，查尋屬於相同填心屬性的id，然後再產生新填心。
    /// <para/>返回新產生填心的id列表
    /// </summary>
    /// <param name="ids"></param>
    /// <param name="appname"></param>
    /// <returns></returns>
    public static ObjectIdCollection NewHatchFromHatchInform(this ObjectIdCollection ids, string appname = "")
    {
        // Groups the objects by hatch settings stored in their xdata and creates one associative
        // hatch per group. Example: three polylines, two tagged layer A, color 1, SOLID, 1, 0 and
        // one with color 2, yield two groups and two new hatches.
        ObjectIdCollection ds = new ObjectIdCollection();
        Database db = HostApplicationServices.WorkingDatabase;
        Hatch h = new Hatch();
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            var hats = new List<HatchInform>();
            foreach (ObjectId item in ids)
            {
                DBObject obj = tr.GetObject(item, OpenMode.ForRead);
                // With no appname all xdata is read, so the parser takes items 1 to 5 after
                // whichever application comes first.
                ResultBuffer rb = appname == "" ? obj.XData : obj.GetXDataForApplication(appname);
                if (rb == null) continue;
                HatchInform hi = new HatchInform(rb);
                if (!hi.HasInform) continue;
                // A new group is added only when none matches; the next line then finds the
                // matching group, hi itself or an earlier equal one.
                if (hats.Count == 0 || !hats.Any(x=>x.CompareTo(hi))) hats.Add(hi);
                HatchInform hi2 = hats.FirstOrDefault(x => x.CompareTo(hi));
                hi2.IDS.AddIfs(item);
            }

            // Each NewHatchAssociative call starts its own transaction, nested inside this open
            // one.
            foreach (var item in hats)  ds.AddIfs(item.NewHatchAssociative());
            tr.Commit();
        }
        return ds;
    }
}
