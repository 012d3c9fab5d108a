using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;

using Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace lorlaVik.AutoCad
{
    /// <summary>
    ///  Một số hàm liên qua đến select trên màn hình động.
    /// </summary>
    public static class Gets
    {
        /// <summary>
        /// Trả về kết quả khi gọi một hàm lấy điểm.
        /// </summary>
        public static PromptStatus LastResult { get { return GetResult; } }

        #region GetPoints

        /// <summary>
        /// Trả về 2 giá trị chứa điểm đầu tiên và điểm thứ 2 cho việc lấy khung hình chữ nhật.
        /// </summary>
        /// <param name="ed">Editor gọi hàm.</param>
        /// <param name="p1">Điểm thứ nhất.</param>
        /// <param name="p2">Điểm thứ 2.</param>
        /// <returns>Trả về obout là kết quạ của người dùng nhấn ESC.</returns>
        public static PromptStatus GetRectangle(this Editor ed,
            out Point3d p1, out Point3d p2,
            string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
        {
            PromptPointResult p = ed.GetPoint(mes1);
            if (p.Status != PromptStatus.OK)
            {
                // On cancel both outputs are Origin and GetResult is left unchanged. Only a full
                // success records its status.
                p1 = Point3d.Origin; p2 = Point3d.Origin;
                return p.Status;
            }
            // p1 is stored in WCS, but the raw UCS value is still passed as the base of GetCorner,
            // because the rubber band works in the current UCS.
            p1 = p.Value.ToWCS();
            p = ed.GetCorner(mes2, p.Value);
            if (p.Status != PromptStatus.OK)
            {
                p2 = Point3d.Origin;
                return p.Status;
            }
            p2 = p.Value.ToWCS();
            GetResult = p.Status;
            return p.Status;
        }

        /// <summary>
        /// Hàm lấy hình chữ nhật trên màn hình đồ họa.
        /// Trả về đối tượng Extents3d là thường có kích thước >0.
        /// Nếu rỗng thì người dùng đã Cancel.
        /// </summary>
        /// <param name="ed">Giao diện đồ họa AutoCAD</param>
        /// <param name="mes1">Câu hỏi làm điểm đầu tiên</param>
        /// <param name="mes2">CÂu hỏi làm điểm thứ 2</param>
        /// <returns>Đối tượng Extents3d, hoặc Empty</returns>
        public static Extents3d GetRectangle(this Editor ed,
            string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
        {
            // A default Extents3d is returned untouched on cancel, Enter or keyword, so callers
            // can tell that no rectangle was drawn.
            Extents3d ret = new Extents3d();
            PromptPointOptions ppo1 = new PromptPointOptions(mes1);
            ppo1.AllowNone = true;

            PromptPointResult pr1 = ed.GetPoint(ppo1);
            if (pr1.Status != PromptStatus.OK)
            {
                GetResult = pr1.Status;
                return ret;
            }
            Point3d p1 = pr1.Value.ToWCS();
            PromptPointResult pr2 = ed.GetCorner(mes2, pr1.Value);
            GetResult = pr2.Status;
            if (pr2.Status != PromptStatus.OK) return ret;
            Point3d p2 = pr2.Value.ToWCS();
            // Adding both corners puts them in order, so MinPoint and MaxPoint are correct however
            // the user dragged.
            ret = new Extents3d(p1, p1);
            ret.AddPoint(p2);
            return ret;
        }

        /// <summary>
        /// Hàm lấy hình chữ nhật trên màn hình đồ họa có khả năng cho
        /// người dùng nhắp một từ khóa nào đó.
        /// Trả về đối tượng Extents3d là thường có kích thước >0.
        /// Nếu rỗng thì người dùng đã Cancel hoặc nhắp một từ khóa.
        /// Từ khóa sẽ được trả lại thông qua biến string kw, khi kw="" tức là
        /// người dùng vẽ hình chữ nhật.
        /// </summary>
        /// <param name="ed">Giao diện đồ họa AutoCAD</param>
        /// <param name="kws">Danh sách các từ khóa cách nhau bằng khoảng
        /// trắng, hoặc dấu ,</param>
        /// <param name="kw">Từ khóa được người dùng chọn.</param>
        /// <param name="mes1">Câu hỏi làm điểm đầu tiên</param>
        /// <param name="mes2">CÂu hỏi làm điểm thứ 2</param>
        /// <returns>Đối tượng Extents3d, hoặc Empty</returns>
        public static Extents3d GetRectangle(this Editor ed, string kws, out string kw,
            string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
        {
            kw = "";
            Extents3d ret = new Extents3d();
            PromptPointOptions ppo1 = new PromptPointOptions(mes1);
            ppo1.AllowNone = true;
            // kws is passed on whole to AddKword as one string.
            ppo1.AddKword(kws);
            PromptPointResult pr1 = ed.GetPoint(ppo1);
            if (pr1.Status != PromptStatus.OK)
            {
                GetResult = pr1.Status;
                // kw is set only for a keyword result. Otherwise it stays "", both on a cancel and
                // on a drawn rectangle.
                if (pr1.Status == PromptStatus.Keyword) kw = pr1.StringResult;
                return ret;
            }
            Point3d p1 = pr1.Value.ToWCS();
            PromptPointResult pr2 = ed.GetCorner(mes2, pr1.Value);
            GetResult = pr2.Status;
            if (pr2.Status != PromptStatus.OK) return ret;
            Point3d p2 = pr2.Value.ToWCS();
            ret = new Extents3d(p1, p1);
            ret.AddPoint(p2);
            return ret;
        }

        /// <summary>
        /// Hàm lấy một điểm WCS bằng hàm lấy của AutoCAD.
        /// </summary>
        /// <param name="ed">Editor cần lấy</param>
        /// <param name="msg">Câu nhắc khi lấy</param>
        /// <param name="allowNone">Cho nhắp phím Enter để thoát</param>
        /// <returns>Điểm WCS, hoặc nếu user nhắp phím Escape thì trả về điểm
        /// Origin.</returns>
        public static Point3d GetPointWCS(this Editor ed, string msg,
            bool allowNone = true)
        {
            PromptPointOptions ppo = new PromptPointOptions(msg);
            ppo.AllowNone = allowNone;
            PromptPointResult ppr = ed.GetPoint(ppo);
            GetResult = ppr.Status;
            // A non-OK result gives Origin, which cannot be told apart from a real pick at the
            // origin. Check LastResult instead.
            return ppr.Status == PromptStatus.OK ? ppr.Value.ToWCS() :
                Point3d.Origin;
        }

        /// <summary>
        /// Hàm lấy một điểm WCS bằng hàm lấy của AutoCAD.
        /// </summary>
        /// <param name="ed">Editor cần lấy</param>
        /// <param name="msg">Câu nhắc khi lấy</param>
        /// <param name="allowNone">Cho nhắp phím Enter để thoát</param>
        /// <returns>Điểm WCS, hoặc nếu user nhắp phím Escape thì trả về điểm
        /// Origin.</returns>
        public static Point3d GetPointWCS(this Editor ed, string msg,
            Point3d wcsp1, bool allowNone = true)
        {
            PromptPointOptions ppo = new PromptPointOptions(msg);
            // The base point is used as given, although the caller passes a WCS value, and AutoCAD
            // draws the rubber band from it.
            ppo.BasePoint = wcsp1;
            ppo.AllowNone = allowNone;
            ppo.UseBasePoint = true;
            PromptPointResult ppr = ed.GetPoint(ppo);
            GetResult = ppr.Status;
            return ppr.Status == PromptStatus.OK ? ppr.Value.ToWCS() :
                Point3d.Origin;
        }

        #endregion

        #region GetObjects

        /// <summary>
        /// Lấy AttributeReference từ trên màn hình
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static string GetAttribute(bool vie = false)
        {
            string ret = "";
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Editor ed = ThisDrawing.Editor;
            Database db = ThisDrawing.Database;

            PromptNestedEntityOptions peo = new PromptNestedEntityOptions(vie ?
                "\nLựa chọn đối tượng" : "\nSelect an entity:");
            // Picks that are not attribute references leave ret empty and ask again. Only Escape
            // or another non-OK status ends the loop with "".
            while (true)
            {
                PromptNestedEntityResult r = ed.GetNestedEntity(peo);
                if (r.Status == PromptStatus.OK)
                {
                    using (Transaction T = db.TransactionManager.StartTransaction())
                    {
                        AttributeReference ent = T.GetObject(
                            r.ObjectId, OpenMode.ForRead) as AttributeReference;
                        if (ent != null) ret = ent.Tag;
                        T.Commit();
                    }
                    // ret is never reset, so once a tag is found the loop always exits.
                    if (ret == "") continue; else break;
                }
                else
                    break;
            }
            return ret;
        }

        //----------------- Object -----------------//

        /// <summary>
        /// Lấy DBText
        /// </summary>
        /// <param name="message"></param>
        /// <param name="reject"></param>
        /// <returns></returns>
        public static string GetText(string message, string reject)
        {
            Editor ed = Curs.Editor;
            PromptEntityOptions peo = new PromptEntityOptions(message);
            // Only DBText is allowed here. The other overload also accepts MText.
            peo.SetRejectMessage(reject);
            peo.AddAllowedClass(typeof(DBText), false);

            PromptEntityResult per = ed.GetEntity(peo);
            if (per.Status == PromptStatus.OK)
                return per.ObjectId.GetText();
            return "";
        }

        /// <summary>
        /// Lấy DBText
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static string GetText(bool vie = false)
        {
            Editor ed = Curs.Editor;
            PromptEntityOptions peo = new PromptEntityOptions(vie ?
                "\nLựa chọn đối tượng" : "\nSelect an entity:");
            peo.SetRejectMessage(vie ? "Chỉ sử dụng Text" : "Using Text only");
            peo.AddAllowedClass(typeof(DBText), false);
            peo.AddAllowedClass(typeof(MText), false);

            var per = ed.GetEntity(peo);
            if (per.Status == PromptStatus.OK)
                return per.ObjectId.GetText();
            return "";
        }

        /// <summary>
        /// Lấy tên khối
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static string GetBlock(bool vie = false)
        {
            Editor ed = Curs.Editor;
            PromptEntityOptions peo = new PromptEntityOptions(vie ?
                "\nLựa chọn đối tượng" : "\nSelect an entity:");
            peo.SetRejectMessage(vie ? "Chỉ sử dụng block" : "Using Block only");
            // true allows classes derived from BlockReference, such as tables, to be picked as
            // well.
            peo.AddAllowedClass(typeof(BlockReference), true);
            var per = ed.GetEntity(peo);
            if (per.Status == PromptStatus.OK)
                return per.ObjectId.RealName();
            return "";
        }
        //----------------- Block -----------------//

        /// <summary>
        /// Lấy tỷ lệ của khối (trục X)
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static double GetBlockSacle(bool vie = false)
        {
            Editor ed = Curs.Editor;
            PromptEntityOptions peo = new PromptEntityOptions(vie ?
                "\nLựa chọn đối tượng" : "\nSelect an entity:");
            peo.SetRejectMessage(vie ? "Chỉ sử dụng block" : "Using Block only");
            peo.AddAllowedClass(typeof(BlockReference), true);
            var per = ed.GetEntity(peo);
            if (per.Status == PromptStatus.OK)
            {
                BlockProperties bp = new BlockProperties(per.ObjectId);
                // Only the X scale is returned, and 0 means the pick was cancelled.
                return bp.Scale.X;
            }
            return 0;
        }

        /// <summary>
        /// Lấy một tập polyline hoặc hatch trên màn hình. Và trả về tập tin
        /// chứa các Boundaries của Hatch thành các Polyline đơn.
        /// </summary>
        /// <returns></returns>
        public static DBObjectCollection PolylineAndHatch(bool vie = false)
        {
            DBObjectCollection ret = new DBObjectCollection();
            Document acDoc = Acap.DocumentManager.MdiActiveDocument;
            Database acCurDb = acDoc.Database;
            Editor ed = acDoc.Editor;
            // A "*LINE" wildcard matches the DXF names of lines and polylines, and arcs and
            // hatches are listed on their own.
            TypedValue[] sf = { new TypedValue((int)DxfCode.Start, "*LINE,ARC,HATCH") };
            SelectionFilter filter = new SelectionFilter(sf);
            PromptSelectionResult psr = ed.GetSelection(filter);

            if (psr.Status != PromptStatus.OK) return ret;

            using (Transaction trans = acCurDb.TransactionManager.StartTransaction())
            {
                foreach (SelectedObject objSelected in psr.Value)
                {
                    DBObject dbObj = trans.GetObject(
                        objSelected.ObjectId, OpenMode.ForRead);
                    Curve crv = dbObj as Curve;
                    if (crv != null)
                    {
                        // Curves without bounds are skipped. The kept curves are clones, so they
                        // do not belong to the database.
                        if (!crv.Bounds.HasValue) continue;
                        ret.Add(dbObj.Clone() as DBObject);
                    }
                    else
                    {
                        var hatch = dbObj as Hatch;
                        if (hatch != null)
                        {
                            // For a hatch, its boundary objects are added to the result in place
                            // of the hatch itself.
                            var dbs = hatch.GetBoundaries();
                            ret.Add(dbs);
                        }
                    }
                }
                trans.Commit();
            }
            return ret;
        }

        /// <summary>
        /// Hàm tạo lập danh sách layer trong tổ hợp tên chung được lưu trữ trong
        /// tham số kname lưu vào đường dẫn kpath được người dùng nhấn chọn đối tượng
        /// trên màn hình.
        /// </summary>
        /// <param name="vie"></param>
        /// <param name="kpath"></param>
        /// <param name="kname"></param>
        /// <returns></returns>
        public static List<string> GetMultiLayerName(bool vie, string kpath, string kname)
        {
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Database db = ThisDrawing.Database;
            Editor ed = ThisDrawing.Editor;

            PromptNestedEntityOptions peo = new PromptNestedEntityOptions(
                vie ? "\nChọn đối tượng để lấy layer" :
                "\nSelect object to get Layer");
            // The layer list is stored as a single string with '@' between names. A stored value
            // of "A@B" is shown as "A B" and returns ["A","B"].
            string lay = Regs.Get(kpath, kname, "");
            if (lay != "")
            {
                EDs.WriteLine("Last=" + lay.Replace("@", " "));
                peo.Keywords.Add("Last");
                peo.Keywords.Default = "Last";
                peo.AllowNone = true;
            }

            // When a remembered list exists, pressing Enter takes the default keyword "Last" and
            // returns that list without asking again.
            PromptEntityResult per = ed.GetNestedEntity(peo);
            if (per.Status == PromptStatus.Keyword)
                return lay.Split('@').ToList();
            var layers = new List<string>();
            while ((per.Status == PromptStatus.OK))
            {
                string layname = "";
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    Entity entity = T.GetObject(
                        per.ObjectId, OpenMode.ForRead) as Entity;

                    if (entity != null) layname = entity.Layer;

                    T.Commit();
                }
                // An empty layer name, meaning the pick was not an Entity, ends the loop. The
                // picks so far are still saved and returned.
                if (layname != "")
                {
                    EDs.WriteLine((vie ? "Layer được chọn: " : "Selected Layer: ") + layname);
                    layers.Add(layname);
                }
                else
                    break;
                per = ed.GetNestedEntity(vie ? "\nChọn đối tượng tiếp theo" :
                    "\nSelect next entity");
            }
            // The stored list is overwritten only when at least one layer was picked, so
            // cancelling at once keeps the previous value.
            if (layers.Count > 0)
                Regs.Set(kpath, kname, string.Join("@", layers));
            return layers;
        }

        /// <summary>
        /// Lấy layer name khi bấm vào đối tượng
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static string GetLayerName(bool vie = false)
        {
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Database db = ThisDrawing.Database;
            Editor ed = ThisDrawing.Editor;
            string ret = "";
            PromptEntityResult per = ed.GetNestedEntity(
                vie ? "\nChọn đối tượng để lấy layer" :
                "\nSelect object to get Layer");
            if (per.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    Entity entity = T.GetObject(
                        per.ObjectId, OpenMode.ForRead) as Entity;
                    if (entity != null)
                        ret = entity.Layer;
                    T.Commit();
                }
            }
            return ret;
        }

        /// <summary>
        /// Lấy Color Object
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static Autodesk.AutoCAD.Colors.Color GetColor(bool vie = false)
        {
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Database db = ThisDrawing.Database;
            Editor ed = ThisDrawing.Editor;
            Autodesk.AutoCAD.Colors.Color ret = null;
            PromptEntityResult per = ed.GetNestedEntity(
                vie ? "\nChọn đối tượng để lấy color" :
                "\nSelect object to get Color");
            if (per.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    Entity entity = T.GetObject(
                        per.ObjectId, OpenMode.ForRead) as Entity;
                    // A null result means nothing was picked or the pick was not an Entity.
                    if (entity != null) ret = entity.Color;
                    T.Commit();
                }
            }
            return ret;
        }

        /// <summary>
        /// Lấy LineWeight
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static string GetLineWeight(bool vie = false)
        {
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Database db = ThisDrawing.Database;
            Editor ed = ThisDrawing.Editor;
            string ret = "";
            PromptEntityResult per = ed.GetNestedEntity(
                vie ? "\nChọn đối tượng để lấy LineWeight" :
                "\nSelect object to get LineWeight");
            if (per.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    Entity entity = T.GetObject(
                        per.ObjectId, OpenMode.ForRead) as Entity;
                    if (entity != null) ret = entity.LineWeight.ToString();
                    T.Commit();
                }
            }
            return ret;
        }

        /// <summary>
        /// Lay LineType
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static string GetLineType(bool vie = false)
        {
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Database db = ThisDrawing.Database;
            Editor ed = ThisDrawing.Editor;
            string ret = "";
            PromptEntityResult per = ed.GetNestedEntity(
                vie ? "\nChọn đối tượng để lấy LineWeight" :
                "\nSelect object to get LineWeight");
            if (per.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    Entity entity = T.GetObject(
                        per.ObjectId, OpenMode.ForRead) as Entity;
                    // RealLineType is used instead of the Linetype property, so a ByLayer or
                    // ByBlock value is not returned as is.
                    if (entity != null) ret = entity.RealLineType().ToString();
                    T.Commit();
                }
            }
            return ret;
        }

        /// <summary>
        /// Lấy chiều cao chữ của Text, Attribute hoặc MText được chọn.
        /// </summary>
        /// <param name="vie"></param>
        /// <returns></returns>
        public static double GetTextHeight(bool vie)
        {
            Document ThisDrawing = Acap.DocumentManager.MdiActiveDocument;
            Database db = ThisDrawing.Database;
            Editor ed = ThisDrawing.Editor;
            double ret = 0;
            PromptEntityResult per = ed.GetNestedEntity(
                vie ? "\nChọn đối tượng để lấy chiều cao" :
                "\nSelect object to get height");
            // The loop keeps asking until a picked object has a height greater than 0, or the user
            // cancels. On cancel the result is 0.
            while (per.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    DBObject dbo = T.GetObject(per.ObjectId, OpenMode.ForRead);

                    var text = dbo as DBText;
                    if (text != null) ret = text.Height;
                    else
                    {
                        var atr = dbo as AttributeReference;
                        if (atr != null) ret = atr.Height;
                        else
                        {
                            var mt = dbo as MText;
                            if (mt != null) ret = mt.Height;
                        }
                    }

                    T.Commit();
                }
                // This notice is printed after every pick, including a valid one just before it
                // returns.
                EDs.WriteLine(vie ? "Vui lòng chọn đối tượng khác (Text, Attribute, MText)" :
                    "Using Text/Attribute/MText only");
                if (ret > 0) return ret;
                per = ed.GetNestedEntity(
                    vie ? "\nChọn đối tượng để lấy chiều cao" :
                    "\nSelect object to get height");
            }
            return ret;
        }

        #endregion

        #region Select

        /// <summary>
        /// Hàm tinh lọc các đối tượng ObjectIds trong tập ids của những layer không bật.
        /// </summary>
        /// <param name="ids"></param>
        /// <returns></returns>
        public static ObjectIdCollection RejectOnOffLayer(this List<ObjectId> ids)
        {
            return RejectOnOffLayer(ids.ToCollection());
        }

        /// <summary>
        /// Hàm tinh lọc các đối tượng ObjectIds trong tập ids của những layer không bật.
        /// </summary>
        /// <param name="ids"></param>
        /// <returns></returns>
        public static ObjectIdCollection RejectOnOffLayer(this ObjectIdCollection ids)
        {
            ObjectIdCollection ret = new ObjectIdCollection();
            if (ids.Count == 0) return ret;
            Database db = HostApplicationServices.WorkingDatabase;
            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                // Collects the ids of layers that are turned off. Frozen layers are not checked,
                // so their objects are kept.
                ObjectIdCollection lTberepido = new ObjectIdCollection();
                LayerTable lt = trans.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;
                foreach (ObjectId item in lt)
                {
                    LayerTableRecord ltr = trans.GetObject(item, OpenMode.ForRead)
                        as LayerTableRecord;

                    if (ltr.IsOff)
                        lTberepido.Add(item);
                }

                foreach (ObjectId item in ids)
                {
                    Entity ent = trans.GetObject(item, OpenMode.ForRead) as Entity;
                    // ent is used without a null check, so every id must open as an Entity;
                    // otherwise a NullReferenceException is thrown.
                    if (lTberepido.Contains(ent.LayerId)) continue;
                    ret.Add(item);
                }
                trans.Commit();
            }
            return ret;
        }

        /// <summary>
        /// Hàm lấy các đối tượng Entity với mọi Filter kể cả *.*
        /// NẾu ejectOffLayer thì các đối tượng của các layer tắt động se bị loại ra.
        /// </summary>
        /// <param name="sf"></param>
        /// <param name="ejectOffLayer"></param>
        /// <returns></returns>
        public static ObjectIdCollection SelectEntities(SelectionFilter sf = null,
            bool ejectOffLayer = true)
        {
            ObjectIdCollection ret = new ObjectIdCollection();
            Document doc = Acap.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = Curs.Editor;
            // With no filter only block references ("INSERT") are selected, not every entity.
            PromptSelectionResult psr = ed.SelectAll(sf == null ?
                new SelectionFilter(new TypedValue[] {
                    new TypedValue((int)DxfCode.Start, "INSERT") }) : sf);
            if (psr.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    ObjectIdCollection lTberepido = new ObjectIdCollection();
                    // With ejectOffLayer false the set stays empty and nothing is filtered out.
                    if (ejectOffLayer)
                    {
                        LayerTable lt = T.GetObject(
                            db.LayerTableId, OpenMode.ForRead) as LayerTable;
                        foreach (ObjectId item in lt)
                        {
                            LayerTableRecord ltr = T.GetObject(
                                item, OpenMode.ForRead) as LayerTableRecord;
                            if (ltr.IsOff)
                                lTberepido.Add(item);
                        }
                    }
                    foreach (SelectedObject item in psr.Value)
                    {
                        Entity ent = T.GetObject(
                            item.ObjectId, OpenMode.ForRead) as Entity;
                        if (ent == null) continue;
                        if (lTberepido.Contains(ent.LayerId)) continue;
                        ret.Add(item.ObjectId);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Hàm lấy danh sách khối qua danh sách block names và filter.
        /// </summary>
        /// <param name="blks"></param>
        /// <param name="sf"></param>
        /// <param name="ejectOffLayer"></param>
        /// <returns></returns>
        public static ObjectIdCollection SelectBlocks(List<string> blks,
            SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            ObjectIdCollection ret = new ObjectIdCollection();
            Document doc = Acap.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = Curs.Editor;
            PromptSelectionResult psr = ed.SelectAll(sf == null ?
                new SelectionFilter(new TypedValue[] {
                    new TypedValue((int)DxfCode.Start, "INSERT") }) : sf);
            if (psr.Status == PromptStatus.OK)
            {
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    ObjectIdCollection lTberepido = new ObjectIdCollection();
                    if (ejectOffLayer)
                    {
                        LayerTable lt = T.GetObject(
                            db.LayerTableId, OpenMode.ForRead) as LayerTable;
                        foreach (ObjectId item in lt)
                        {
                            LayerTableRecord ltr = T.GetObject(
                                item, OpenMode.ForRead) as LayerTableRecord;
                            if (ltr.IsOff)
                                lTberepido.Add(item);
                        }
                    }
                    foreach (SelectedObject item in psr.Value)
                    {
                        // Selected objects that are not block references are skipped even when a
                        // custom filter lets them through.
                        BlockReference ent = T.GetObject(
                            item.ObjectId, OpenMode.ForRead) as BlockReference;
                        if (ent == null) continue;
                        if (lTberepido.Contains(ent.LayerId)) continue;
                        // The real block name is compared against each requested name through Eq,
                        // so dynamic block references are matched by their base block name.
                        if (!blks.Any(x => x.Eq(ent.REALNAME()))) continue;
                        ret.Add(item.ObjectId);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Hàm lấy danh sách khối qua danh sách block name duy
        /// nhất - block được mặc định trỏ đến.
        /// </summary>
        /// <param name="blkname"></param>
        /// <param name="sf"></param>
        /// <param name="ejectOffLayer"></param>
        /// <returns></returns>
        public static ObjectIdCollection SelectAllBlocks(string blkname,
            SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            return SelectBlocks(new List<string> { blkname }, sf, ejectOffLayer);
        }

        /// <summary>
        /// Hàm lấy được danh sách đối tượng từ một Filter.
        /// </summary>
        /// <param name="sf"></param>
        /// <returns></returns>
        public static ObjectIdCollection SelectAll(SelectionFilter sf,
            bool ejectOffLayer = true)
        {
            ObjectIdCollection ret = new ObjectIdCollection();
            Editor ed = Curs.Editor;
            // SelectAll is given sf as passed. Objects on layers that are off are removed
            // afterwards only when ejectOffLayer is set.
            PromptSelectionResult pr = ed.SelectAll(sf);
            if (pr.Status == PromptStatus.OK)
            {
                ret = pr.Value.IDS();
                if (ejectOffLayer)
                    ret = RejectOnOffLayer(ret);
            }
            return ret;
        }

        /// <summary>
        /// Hàm lấy được danh sách đối tượng từ một Filter, được gọi từ
        /// Editor.
        /// </summary>
        /// <param name="ed"></param>
        /// <param name="types"></param>
        /// <returns></returns>
        public static ObjectIdCollection SelectOld(this Editor ed, params Type[] types)
        {
            EDs.Princ("Select with filter: " + string.Join(",", types.Select(x => x.Name)));
            // The filter is built from the .NET type names joined by commas. This only selects
            // something where those class names match DXF entity names.
            TypedValue[] tvs = { new TypedValue((int)DxfCode.Start,
                                   string.Join(",", types.Select(x => x.Name))) };
            PromptSelectionResult pr = ed.GetSelection(new SelectionFilter(tvs));
            ObjectIdCollection ret = new ObjectIdCollection();
            if (pr.Status == PromptStatus.OK)
            {
                ret = pr.Value.IDS();
            }
            return ret;
        }

        /// <summary>
        /// Hàm xử lý sự kiện nhập từ khóa khi lựa chọn đối tượng.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private static void pso_KeywordInput(object sender, SelectionTextInputEventArgs e)
        {
        }

        /// <summary>
        /// Hàm dùng để lấy selection có PromptSelectionOption có thể
        /// nhập từ khóa trên màn hình
        /// </summary>
        /// <param name="pso"></param>
        /// <param name="sf"></param>
        /// <param name="ids"></param>
        /// <param name="kw"></param>
        /// <returns></returns>
        public static PromptStatus SelectWithKwords(PromptSelectionOptions pso,
            SelectionFilter sf, out ObjectIdCollection ids, out string kw)
        {
            Document doc = Acap.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            // ids and kw stay null unless a selection or a keyword actually comes back. Callers
            // must check the returned status before using them.
            ids = null; kw = null;
            var ret = PromptStatus.Error;
            // Subscribing can throw, for example when the options have no keywords. That failure
            // is ignored so that the selection still runs.
            try
            {
                pso.KeywordInput += pso_KeywordInput;
            }
            catch { }
            try
            {
                PromptSelectionResult psr = ed.GetSelection(pso, sf);
                if (psr.Status == PromptStatus.OK)
                {
                    ids = psr.Value.IDS();
                    ret = PromptStatus.OK;
                }
            }
            catch (System.Exception ex)
            {
                // The catch works as the keyword channel. An AutoCAD exception with ErrorStatus OK
                // is treated as a typed keyword, and its message is returned as kw. Any other
                // exception leaves the status at Error with ids and kw still null.
                if (ex is Exception)
                {
                    Exception e = ex as Exception;
                    if (e.ErrorStatus == Autodesk.AutoCAD.Runtime.ErrorStatus.OK)
                    {
                        kw = ex.Message;
                        ret = PromptStatus.Keyword;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Hàm dùng để lấy selection có PromptSelectionOption có thể
        /// nhập từ khóa trên màn hình, có vexrsion tiếng anh và tiếng Việt.
        /// </summary>
        /// <param name="pso"></param>
        /// <param name="sf"></param>
        /// <param name="ids"></param>
        /// <param name="kw"></param>
        /// <returns></returns>
        public static PromptStatus SelectWithKwords(PromptSelectionOptions pso,
            SelectionFilter sf, out ObjectIdCollection ids, out string kw, bool vie)
        {
            Document doc = Acap.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            ids = null; kw = null;
            var ret = PromptStatus.Error;
            try
            {
                pso.KeywordInput += pso_KeywordInput;
                // The prompt texts are built from the display string of the keywords, so the
                // keywords must already have been added to pso before this call.
                string keywords = pso.Keywords.GetDisplayString(true);
                pso.MessageForAdding = (vie ? "\nLựa chọn đối tượng hoặc " :
                    "\nAdd objects or ") + keywords;
                pso.MessageForRemoval = (vie ? "\nBỏ chọn đối tượng hoặc " :
                    "\nRemove objects from selection or ") + keywords;
            }
            catch { }
            try
            {
                PromptSelectionResult psr = ed.GetSelection(pso, sf);
                if (psr.Status == PromptStatus.OK)
                {
                    ids = psr.Value.IDS();
                    ret = PromptStatus.OK;
                }
            }
            catch (System.Exception ex)
            {
                if (ex is Exception)
                {
                    Exception e = ex as Exception;
                    if (e.ErrorStatus == Autodesk.AutoCAD.Runtime.ErrorStatus.OK)
                    {
                        kw = ex.Message;
                        ret = PromptStatus.Keyword;
                    }
                }
            }
            return ret;
        }

        #endregion

        /// <summary>
        /// Hàm kết quả đối tượng trả về sau khi gọi một hàm PromptStatus GetXXX
        /// </summary>
        public static PromptStatus GetResult = PromptStatus.None;

        #region Onscreen
        /// <summary>
        /// Lấy các đối tượng trên cửa sổ hiển thị.
        /// </summary>
        /// <param name="cross"></param>
        /// <param name="sf"></param>
        /// <returns></returns>
        public static ObjectIdCollection OnScreen(bool cross,
            SelectionFilter sf, Point3d pt, double dx, double dy)
        {
            //get at camera
            if (dx == 0) dx = 4 * Sysvar.Double("VIEWSIZE");
            if (dy == 0) dy = 0.5 * dx;
            Point3d p = pt;
            Point3d p1 = new Point3d(p.X - dx, p.Y - dy, 0);
            Point3d p2 = new Point3d(p.X + dx, p.Y + dy, 0);
            Editor ed = Curs.Editor;
            PromptSelectionResult psr;
            if (cross) psr = ed.SelectCrossingWindow(p1, p2, sf);
            else psr = ed.SelectWindow(p1, p2, sf);
            // When the selection does not return OK, Value is null. The result then depends on how
            // IDS treats null.
            return psr.Value.IDS();
        }

        /// <summary>
        /// Hàm trả Extents3d hay khung tạm norlazo log các đối tượng
        /// trên màn hình hiển thị..
        /// </summary>
        /// <param name="ed"></param>
        /// <returns></returns>
        public static Extents3d ScreenExtents(this Editor ed)
        {
            //get at camera
            double dx = 2 * Sysvar.Double("VIEWSIZE");
            double dy = 0.5 * dx;
            Point3d p = Sysvar.VIEWCTR;
            Point3d p1 = new Point3d(p.X - dx, p.Y - dy, 0);
            Point3d p2 = new Point3d(p.X + dx, p.Y + dy, 0);
            return new Extents3d(p1, p2);
        }

        /// <summary>
        /// Hàm lấy các đối tượng trên cửa sổ hiển thị.
        /// </summary>
        /// <param name="cross"></param>
        /// <param name="sf"></param>
        /// <returns></returns>
        public static ObjectIdCollection OnScreen(bool cross = true,
            SelectionFilter sf = null, double dx = 0, double dy = 0)
        {
            //get at camera
            if (dx == 0 || dy == 0)
            {
                dx = 4 * Sysvar.Double("VIEWSIZE");
                dy = 0.5 * dx;
            }
            Point3d p = Sysvar.Point3d("VIEWCTR");
            Point3d p1 = new Point3d(p.X - dx, p.Y - dy, 0);
            Point3d p2 = new Point3d(p.X + dx, p.Y + dy, 0);
            Editor ed = Curs.Editor;
            PromptSelectionResult psr;
            if (cross) psr = ed.SelectCrossingWindow(p1, p2, sf);
            else psr = ed.SelectWindow(p1, p2, sf);
            return psr.Value.IDS();
        }

        /// <summary>
        /// Lấy các đối tượng trên cửa sổ hiển thị.
        /// </summary>
        /// <param name="cross"></param>
        /// <param name="sf"></param>
        /// <returns></returns>
        public static ObjectIdCollection OnScreen(Point3d p1, Point3d p2,
            bool cross = true, SelectionFilter sf = null)
        {
            Editor ed = Curs.Editor;
            PromptSelectionResult psr;
            if (cross) psr = ed.SelectCrossingWindow(p1, p2, sf);
            else psr = ed.SelectWindow(p1, p2, sf);
            return psr.Value.IDS();
        }
        #endregion

        #region OutOfScreem
        /// <summary>
        /// Lấy tất cả các ý nằm trong trung tâm WCS_PT một khoảng
        /// DIST, cái này xem ngoài màn hình
        /// </summary>
        /// <param name="wcs_pt"></param>
        /// <param name="dist"></param>
        /// <param name="sf"></param>
        /// <returns></returns>
        public static ObjectIdCollection NearThan(Point3d wcs_pt, double dist,
            SelectionFilter sf = null)
        {
            ObjectIdCollection ret = new ObjectIdCollection();
            Database db = HostApplicationServices.WorkingDatabase;
            Editor ed = Curs.Editor;
            // A null sf selects everything in the current space. Each object's distance to wcs_pt
            // is then compared strictly against dist.
            PromptSelectionResult psr = ed.SelectAll(sf);
            if (psr.Status == PromptStatus.OK)
            {
                var ids = psr.Value.IDS();
                using (Transaction T = db.TransactionManager.StartTransaction())
                {
                    ObjectIdCollection lTberepido = new ObjectIdCollection();
                    LayerTable lt = T.GetObject(
                        db.LayerTableId, OpenMode.ForRead) as LayerTable;
                    foreach (ObjectId item in lt)
                    {
                        LayerTableRecord ltr = T.GetObject(
                            item, OpenMode.ForRead) as LayerTableRecord;
                        if (ltr.IsOff)
                            lTberepido.Add(item);
                    }
                    foreach (ObjectId item in ids)
                    {
                        Entity ent = T.GetObject(item, OpenMode.ForRead) as Entity;
                        if (lTberepido.Contains(ent.LayerId)) continue;
                        if (ent.DistToPoint(wcs_pt) < dist)
                            ret.Add(item);
                    }
                    T.Commit();
                }
            }
            return ret;
        }

        /// <summary>
        /// Lọc danh sách thực thể cách wcs_pt trong dist
        /// </summary>
        /// <param name="wcs_pt"></param>
        /// <param name="dist"></param>
        /// <param name="dbs"></param>
        /// <returns></returns>
        public static DBObjectCollection NearThan(Point3d wcs_pt,
            double dist, DBObjectCollection dbs)
        {
            DBObjectCollection ret = new DBObjectCollection();
            foreach (DBObject item in dbs)
            {
                var ent = item as Entity;
                // Every item must be an Entity, otherwise ent is null and DistToPoint throws.
                if (ent.DistToPoint(wcs_pt) < dist)
                    ret.Add(ent);
            }
            return ret;
        }

        /// <summary>
        /// Trả về tập các đối tượng trong bởi Polyline trả vào.
        /// </summary>
        /// <param name="pl"></param>
        /// <param name="indbs"></param>
        /// <returns></returns>
        public static DBObjectCollection TrimOutside(Polyline pl, DBObjectCollection indbs)
        {
            DBObjectCollection ret = new DBObjectCollection();
            DBObjectCollection hats = new DBObjectCollection();
            List<Type> blocktypes = new List<Type>
            {
                typeof(DBText),typeof(MText),typeof(Circle),typeof(Leader),typeof(BlockReference)
            };
            // The vertices are used to test whether a point is inside the outline, and the
            // bounding box is used for the objects that are kept whole. The polyline must be
            // closed and have bounds, otherwise Bounds.Value throws.
            var vertexes = pl.Get();
            var center = pl.Centroid();
            var extents = pl.Bounds.Value;
            foreach (DBObject dbo in indbs)
            {
                // Texts, circles, leaders and block references are never cut. One is kept whole,
                // as a clone, when the midpoint of its bounding box lies strictly inside the
                // bounding box of the outline. The test uses the box only, not the outline's own
                // shape.
                if (blocktypes.Contains(dbo.GetType()))
                {
                    var ent = dbo as Entity;
                    if (ent == null || !ent.Bounds.HasValue) continue;
                    var p = ent.Bounds.Value.MidPoint();
                    // Strict comparisons mean a midpoint lying exactly on an edge of the box is
                    // left out.
                    if (p.X < extents.MaxPoint.X && p.Y < extents.MaxPoint.Y
                        && p.X > extents.MinPoint.X && p.Y > extents.MinPoint.Y)
                        ret.Add(dbo.Clone() as DBObject);
                }
                else if (dbo.GetType() == typeof(Hatch))
                {
                    var hatch = dbo as Hatch;
                    var region = hatch.ToRegion();
                    if (region != null)
                    {
                        // A fresh region is built from the outline for each hatch, because
                        // BooleanOperation changes regoutside in place and so the result of one
                        // hatch must not carry over to the next.
                        var regoutside = pl.ToRegion();
                        regoutside.BooleanOperation(BooleanOperationType.BoolIntersect,
                            region);
                        try
                        {
                            // Every polyline of the intersected region becomes one loop of a
                            // single new hatch, and each vertex keeps its bulge so that arcs
                            // survive. The properties of the source hatch are then copied onto it.
                            var polylines = regoutside.GetPolylines();
                            Hatch nhatch = new Hatch();
                            for (int i = 0; i < polylines.Count; i++)
                            {
                                var poly = polylines[i] as Polyline;
                                var pts = new Point2dCollection();
                                var broges = new DoubleCollection();
                                for (int j = 0; j < poly.NumberOfVertices; j++)
                                {
                                    pts.Add(poly.GetPoint2dAt(j));
                                    broges.Add(poly.GetBulgeAt(j));
                                }
                                nhatch.AppendLoop(HatchLoopTypes.Default,
                                    pts, broges);
                            }
                            Utils.CopyProperties(hatch, nhatch);
                            nhatch.EvaluateHatch(true);
                            hats.Add(nhatch);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                else
                {
                    // Each piece cut at the outline has an end on the outline, so it would touch
                    // an offset of 0.1 drawing units on one side; pieces that touch it are
                    // dropped. Whether the kept side is the inside therefore depends on the
                    // direction in which GetFirstOffsetCurve offsets this polyline.
                    var first = pl.GetFirstOffsetCurve(0.1);
                    var curve = dbo as Curve;
                    if (curve != null)
                    {
                        var pts = new Point3dCollection();
                        pl.IntersectWith(curve, Intersect.OnBothOperands, new Plane(), pts,
                            IntPtr.Zero, IntPtr.Zero);
                        // With no intersection the curve lies entirely on one side of the outline,
                        // so testing its start point alone decides whether the whole curve is
                        // kept.
                        if (pts.Count == 0)
                        {
                            //check start point
                            if (curve.StartPoint.InsideP(vertexes))
                                ret.Add(curve);
                        }
                        else
                        {
                            // The curve is split at every point where it meets the outline, so
                            // each resulting piece lies wholly inside or wholly outside the
                            // outline.
                            var curves = curve.BreakByPoints(pts);
                            foreach (DBObject crv in curves)
                            {
                                var pts2 = new Point3dCollection();
                                var c = crv as Entity;
                                c.IntersectWith(first, Intersect.OnBothOperands, new Plane(),
                                    pts2, IntPtr.Zero, IntPtr.Zero);
                                if (pts2.Count > 0) continue;
                                ret.Add(crv);
                            }
                        }
                    }
                }
            }
            //insert hatch bounds first
            foreach (DBObject dbo in hats)
                if (ret.Count > 0)
                    ret.Insert(0, dbo);
                else ret.Add(dbo);
            return ret;
        }
        #endregion
    }
}
