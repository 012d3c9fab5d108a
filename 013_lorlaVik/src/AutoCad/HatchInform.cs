/*
 * Carries a hatch's layer, color, pattern name, scale and angle, taken either from an existing
 * Hatch or from an xdata ResultBuffer in the layout ToXData writes. Boundary ids are gathered into
 * IDS while objects with matching settings are grouped, and NewHatchAssociative then builds one
 * hatch whose loops are those ids. HasInform tells callers whether construction succeeded, so
 * entries from short or malformed xdata can be skipped.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;

namespace lorlaVik.AutoCad;
public class HatchInform
{
    public string Layer { get; set; }
    public int ColorIndex { get; set; }
    public string PatternName { get; set; }
    public double PatternScale { get; set; }
    public double PatternAngle { get; set; }
    public bool Associative = true;
    public bool HasInform = false;
    /// <summary>
    /// Boundary ids of this settings group; each becomes its own External loop when the hatch is
    /// built.
    /// </summary>
    public ObjectIdCollection IDS = new ObjectIdCollection();
    public HatchInform(Hatch hat)
    {
        Utils.CopyPropertiesTo(hat, this);
        HasInform = true;
    }

    /// <summary>
    /// Item 0 is the application name and items 1 to 5 hold the values in the order the
    /// ResultBuffer constructor reads them back; the application must be registered before this is
    /// attached as xdata.
    /// </summary>
    public ResultBuffer ToXData(string appname)
    {
        ResultBuffer rb = new ResultBuffer();
        rb.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, appname));
        rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, Layer));
        rb.Add(new TypedValue((int)DxfCode.ExtendedDataInteger16, ColorIndex));
        rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, PatternName));
        rb.Add(new TypedValue((int)DxfCode.ExtendedDataReal, PatternScale));
        rb.Add(new TypedValue((int)DxfCode.ExtendedDataReal, PatternAngle));
        return rb;
    }
    public HatchInform(ResultBuffer rb)
    {
        var rbArr = rb.AsArray();
        // Fewer than six items leaves HasInform false and every property at its default; item 0,
        // the application name, is skipped.
        if (rbArr.Length >= 6)
        {
            try
            {
                Layer = rbArr[1].Value.ToString();
                ColorIndex = rbArr[2].Value.ToString().ToInt(0);
                PatternName = rbArr[3].Value.ToString();
                PatternScale=rbArr[4].Value.ToString().ToDouble(1);
                PatternAngle = rbArr[5].Value.ToString().ToDouble(0);
                HasInform = true;
            }
            catch (Exception ex)
            {
                // On a conversion error the message and buffer are printed and HasInform stays
                // false, so NewHatchFromHatchInform ignores the entry.
                EDs.Princ("new HatchInform error: " + ex.Message);
                rb.Princ();
            }
        }
    }
    /// <summary>
    /// Exact equality on all five values, doubles included: a scale of 1 and one of 1.0000001 fall
    /// into different groups.
    /// </summary>
    public bool CompareTo(HatchInform h2) 
        => Layer == h2.Layer && ColorIndex == h2.ColorIndex && PatternName == h2.PatternName && PatternScale == h2.PatternScale && PatternAngle == h2.PatternAngle;

    /// <summary>
    /// 產生填心物件並於資料庫內添加物件, 返回id
    /// </summary>
    /// <returns></returns>
    public ObjectId NewHatchAssociative()
    {
        if (IDS.Count == 0) return ObjectId.Null;
        Database db = HostApplicationServices.WorkingDatabase;
        ObjectId hatchId = ObjectId.Null;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            try
            {
                Hatch d = new Hatch();
                d.SetHatchPattern(HatchPatternType.PreDefined, PatternName);
                d.ColorIndex = ColorIndex;//顏色
                d.PatternScale = PatternScale;// 比例
                // The angle is assigned as stored, without the degree conversion the Hatchs
                // helpers apply.
                d.PatternAngle = PatternAngle; // 角度
                BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                hatchId = btr.AppendEntity(d);
                tr.AddNewlyCreatedDBObject(d, true);
                d.Associative = Associative;
                foreach (ObjectId id in IDS)
                {
                    d.AppendLoop(HatchLoopTypes.External, new ObjectIdCollection() { id });
                }
                d.SetLayer(Layer);
                d.EvaluateHatch(true);
            }
            catch (Exception ex)
            {
                EDs.Princ("NewHatchAssociative error : " + ex);
                EDs.ClassPrinc(this);
                tr.Abort();
                return ObjectId.Null;
            }
            // The transaction commits only when no error occurred; after an error it is aborted,
            // so a hatch appended before the failure does not stay in the drawing.
            tr.Commit();
        }
        return hatchId;
    }
}
