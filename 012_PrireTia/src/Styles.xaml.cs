/*
 * Holds plugin-wide static state and helpers for beam segment data. Params keeps button settings
 * per item type and a list of segments for each supported type. BeamProfileExtensions builds an
 * ItemSegment either from a quick-properties object or from a drawing object read in a transaction
 * on the working database, and parses diameters from dimension strings.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.Controls;
using Application = System.Windows.Application;

namespace PrireTia
{
    public static class Params
    {
        public static Dictionary<ItemType, ButtonProperty> TTButtons { get; set; } = new Dictionary<ItemType, ButtonProperty>();

        /// <summary>
        /// Built once when Params is first used, with one empty list per entry of
        /// ItemBase.SupportItemType; a duplicate entry would make ToDictionary throw.
        /// </summary>
        public static Dictionary<ItemType, List<ItemSegment>> MissingMasters = ItemBase.SupportItemType.ToDictionary(x => x, x => new List<ItemSegment>());
    }

    /// <summary>
    /// Styles.xaml 的交互逻辑
    /// </summary>
    public partial class Styles : ResourceDictionary
    {
        public Styles()
        {
        }
    }

    public static class BeamProfileExtensions
    {
#pragma warning disable

        public static ItemSegment ReadBRCQ(BeamQuickProperties prcq)
        {
            ItemSegment res = new ItemSegment();
            Palettes.ReadUI(res, prcq, "");
            // Z12 is applied only after ReadUI has filled the segment.
            res.ReadZ12(prcq.Z12.Value);
            return res;
        }

        /// <summary>
        /// 读取梁数据
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public static ItemSegment ReadBeam(this ObjectId id)
        {
            ItemSegment res = new ItemSegment();
            Database db = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                DBObject obj = tr.GetObject(id, OpenMode.ForRead);
                // The object is opened read-only, so Read and ReloadProfileFromCV must not modify
                // it; a non-curve object reaches ReloadProfileFromCV as null.
                res.Read(obj, nameof(ItemSegment));
                res.ReloadProfileFromCV(obj as Curve);
                tr.Commit();
            }

            return res;
        }

        /// <summary>
        /// Takes the first positive number that SplitToDoubleExtra yields for the "（" separator, or
        /// 0 when there is none, and passes it with 5 to Maths.Max.
        /// </summary>
        public static double GetDiameter(this string Dimension) => Maths.Max(5, Dimension.SplitToDoubleExtra("（").FirstOrDefault(x => x > 0));

        /// <summary>
        /// 从CV重新读取
        /// </summary>
        /// <param name="pp"></param>
        /// <param name="cv"></param>
        public static void ReloadProfileFromCV(this ItemSegment pp, Curve cv)
        {
        }
    }
}
