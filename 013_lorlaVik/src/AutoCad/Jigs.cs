/*
 * Lets callers preview entities that follow the cursor while the user picks a point or an angle,
 * then hands the picked value back through ref parameters. Each public method gets jig prompt
 * options, either converted from a PromptPointOptions by JigUtilities.ToJPPO or built inline,
 * passes them with the entities to a jig object and calls Editor.Drag. On OK it copies the jig's
 * point or result into a ref argument; on Keyword it copies the keyword string; in every case the
 * Drag status is returned for the caller to branch on. The table methods build their objects once
 * at the origin for the preview and again at the picked point, which is the set appended to the
 * current space. Many overloads only forward to a fuller overload with an empty keyword or
 * message. JigRowColumn, at the end, draws the whole collection once per precomputed array
 * location, shifted by the cursor point.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using System.Collections.Generic;
namespace lorlaVik.AutoCad
{
    /// <summary>
    /// 自定义JIG类扩展
    /// </summary>
    public static class Jigs
    {
        #region JigRowColumn
        /// <summary>
        /// 矩形阵列布局
        /// </summary>
        /// <param name="source">按此点为基础布局，非实体基点</param>
        /// <param name="basePoint">实际实体的插入点</param>
        public static PromptStatus GetJigRowColumn(this DBObjectCollection source, Point3d basePoint, ref Point3d retPoint, ref string retkword, bool usebasepoint, int Count, int row, int col, double distance_row, double distance_col, double blocky)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            PromptPointOptions ppo = new PromptPointOptions("\n")
            {
                Message = "\nXác định điểm đặt: ",
            };
            // The prompt only rubber-bands from basePoint when asked to, but basePoint still
            // reaches the jig in every case as the point its array locations are computed from.
            if (usebasepoint)
            {
                ppo.BasePoint = basePoint;
                ppo.UseBasePoint = true;
            }
            // The jig computes Count locations from basePoint with the row, column and spacing
            // values once, in its constructor, so they stay fixed while the cursor moves.
            JigRowColumn jp = new JigRowColumn(source, basePoint, JigUtilities.ToJPPO(ppo), Count, row, col, distance_row, distance_col, blocky);
            // Drag keeps calling the jig's Sampler and WorldDraw until the user picks a point,
            // types a keyword or cancels.
            PromptResult acPP = ed.Drag(jp);
            PromptStatus status = acPP.Status;

            // retPoint gets the raw cursor point held in the jig, not any of the array locations;
            // on any other status both ref outputs keep their incoming values.
            if (status == PromptStatus.OK)
                retPoint = jp.dragPoint;
            else if (status == PromptStatus.Keyword)
                retkword = acPP.StringResult; ;
            return status;

        }


        #endregion

        #region JigTable
        /// <summary>
        /// 插入表格
        /// </summary>
        public static PromptStatus InsertTableGetPoint(PromptPointOptions ppo, string contents, ref string retcontents, string header, ref int sort, ref string kw, double textsize, bool stt = true)
        {
            Database db = HostApplicationServices.WorkingDatabase;
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            // The table objects built here at the origin are used only for the preview;
            // CreateTable also writes retcontents through its ref parameter.
            DBObjectCollection colltable = JigTables.CreateTable(new Point3d(0, 0, 0), contents, ref retcontents, header, sort, textsize, stt);

            JigPromptPointOptions jigppo = JigUtilities.ToJPPO(ppo);
            InsertTalbeJig jp = new InsertTalbeJig(jigppo, colltable);

            PromptResult acPP = ed.Drag(jp);
            PromptStatus status = acPP.Status;
            switch (status)
            {
                case PromptStatus.OK:
                    // After a pick the table is built a second time at the picked point, and it is
                    // this second collection, not the preview one, that goes into the drawing;
                    // retcontents is written again by this call.
                    using (Transaction myT = db.TransactionManager.StartTransaction())
                    {
                        // The last two arguments are openErased false and forceOpenOnLockedLayer
                        // true, so the current space opens for write even when its layer state
                        // would otherwise block it.
                        BlockTableRecord curSpace = myT.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                        List<Field> susedfield = new List<Field>();
                        colltable = JigTables.CreateTable(jp.DragPoint, contents, ref retcontents, header, sort, textsize, stt);
                        foreach (DBObject obj in colltable)
                        {
                            // Each object CreateTable returns must be an Entity, because the
                            // result of the cast is appended directly.
                            Entity areaGeneratedEntity = obj as Entity;
                            curSpace.AppendEntity(areaGeneratedEntity);
                            myT.AddNewlyCreatedDBObject(areaGeneratedEntity, true);
                        }
                        // Without Commit the transaction is aborted when it is disposed, and the
                        // appended entities are discarded.
                        myT.Commit();
                    }
                    break;
                case PromptStatus.Keyword:
                    // On a keyword nothing is inserted; the caller gets the keyword in kw and
                    // decides whether to prompt again.
                    kw = acPP.StringResult;
                    break;
                default:
                    break;
            }
            return status;

        }

        /// <summary>
        /// Same preview, pick and insert sequence as the overload above, but the table comes from
        /// contents, header, title and KeyPath, with no text size, sort or returned contents.
        /// </summary>
        public static PromptStatus InsertTableGetPoint(PromptPointOptions ppo, string contents, string header, string title, ref string kw, string KeyPath, bool stt = true)
        {
            Database db = HostApplicationServices.WorkingDatabase;
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            DBObjectCollection colltable = JigTables.CreateTable(new Point3d(0, 0, 0), contents, header, title, KeyPath, stt);

            JigPromptPointOptions jigppo = JigUtilities.ToJPPO(ppo);
            InsertTalbeJig jp = new InsertTalbeJig(jigppo, colltable);

            PromptResult acPP = ed.Drag(jp);
            PromptStatus status = acPP.Status;
            switch (status)
            {
                case PromptStatus.OK:
                    using (Transaction myT = db.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord curSpace = myT.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                        List<Field> susedfield = new List<Field>();
                        colltable = JigTables.CreateTable(jp.DragPoint, contents, header, title, KeyPath, stt);
                        foreach (DBObject obj in colltable)
                        {
                            Entity areaGeneratedEntity = obj as Entity;
                            curSpace.AppendEntity(areaGeneratedEntity);
                            myT.AddNewlyCreatedDBObject(areaGeneratedEntity, true);
                        }
                        myT.Commit();
                    }
                    break;
                case PromptStatus.Keyword:
                    kw = acPP.StringResult;
                    break;
                default:
                    break;
            }
            return status;

        }

        public static PromptStatus InsertRealTableGetPoint(PromptPointOptions ppo, string contents, string header, string title, ref string kw, string KeyPath, bool stt = true)
        {
            Database db = HostApplicationServices.WorkingDatabase;
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            // CreateRealTable returns a single Table, which is wrapped in a one-element collection
            // because the jig takes a collection.
            Table table = JigTables.CreateRealTable(new Point3d(0, 0, 0), contents, header, title, KeyPath, stt);
            DBObjectCollection coll = new DBObjectCollection { table };
            JigPromptPointOptions jigppo = JigUtilities.ToJPPO(ppo);
            InsertTalbeJig jp = new InsertTalbeJig(jigppo, coll);

            PromptResult acPP = ed.Drag(jp);
            PromptStatus status = acPP.Status;
            switch (status)
            {
                case PromptStatus.OK:
                    using (Transaction myT = db.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord curSpace = myT.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                        // The Table is rebuilt at the picked point and that instance is appended,
                        // leaving the preview instance out of the drawing.
                        table = JigTables.CreateRealTable(jp.DragPoint, contents, header, title, KeyPath, stt);
                        curSpace.AppendEntity(table);
                        myT.AddNewlyCreatedDBObject(table, true);
                        myT.Commit();
                    }
                    break;
                case PromptStatus.Keyword:
                    kw = acPP.StringResult;
                    break;
                default:
                    break;
            }
            return status;

        }
        #endregion
        /// <summary>
        /// 公用坐标系
        /// </summary>
        public static Matrix3d UCS = Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem;
        #region JigTranslationAndRotate
        /// <summary>
        /// basePoint is both the input the jig starts from and, on OK only, the output point picked
        /// through CopyAndRotateJig.
        /// </summary>
        public static PromptStatus JigTranslationAndRotate(DBObjectCollection source1, ref Point3d basePoint, PromptPointOptions ppo, ref string retkword)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            CopyAndRotateJig jp = new CopyAndRotateJig(source1, basePoint, JigUtilities.ToJPPO(ppo));
            PromptResult acPP = ed.Drag(jp);

            if (acPP.Status == PromptStatus.OK)
                basePoint = jp.dragPoint;
            else if (acPP.Status == PromptStatus.Keyword)
                retkword = acPP.StringResult;
            return acPP.Status;
        }
        #endregion
        #region JigTranslation
        public static PromptStatus JigTranslation(this List<ObjectId> source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
        {
            // The id list goes through ToCollection and Clone to become a DBObjectCollection, then
            // the keyword overload below does the work.
            DBObjectCollection source1 = source.ToCollection().Clone();
            return JigTranslation(source1, ref basePoint, kword, ref retkword, mes);
        }

        public static PromptStatus JigTranslation(this ObjectIdCollection source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
        {
            DBObjectCollection source1 = source.Clone();
            return JigTranslation(source1, ref basePoint, kword, ref retkword, mes);
        }
        /// <summary>
        /// No keywords are offered; the keyword result goes into a local variable and is dropped.
        /// </summary>
        public static PromptStatus JigTranslation(this List<ObjectId> source, ref Point3d basePoint, string mes = "")
        {
            string retkword = "";
            DBObjectCollection source1 = source.ToCollection().Clone();
            return JigTranslation(source1, ref basePoint, "", ref retkword, mes);
        }

        /// <summary>
        /// Unlike the overload that builds its own options, this one uses the caller's prompt
        /// options as they are and returns the Drag status unchanged, including Cancel.
        /// </summary>
        public static PromptStatus JigTranslation(this DBObjectCollection source, ref Point3d basePoint, PromptPointOptions ppo, ref string retkword)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            CopyJig jp = new CopyJig(source, basePoint, JigUtilities.ToJPPO(ppo));
            PromptResult acPP = ed.Drag(jp);
            PromptStatus status = acPP.Status;
            if (acPP.Status == PromptStatus.OK)
                basePoint = jp.dragPoint;
            else if (acPP.Status == PromptStatus.Keyword)
                retkword = acPP.StringResult;
            return status;
        }

        public static PromptStatus JigTranslation(this DBObjectCollection source, Point3d basePoint, ref Point3d retPoint, string mes = "")
        {
            string retkword = "";
            // retPoint is seeded with basePoint, so it is the rubber-band origin for the drag and
            // is still that point if the drag does not end in OK.
            retPoint = basePoint;

            return JigTranslation(source, ref retPoint, "", ref retkword, mes);
        }

        public static PromptStatus JigTranslation(this DBObjectCollection source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            // Starts as None and is only set on OK or Keyword, so a cancel is reported to the
            // caller as None, unlike the other overloads, which pass the Drag status through.
            PromptStatus status = PromptStatus.None;
            // NullResponseAccepted lets the user press Enter without picking, and the rubber band
            // is drawn from basePoint; an empty mes falls back to the default message.
            JigPromptPointOptions ppo = new JigPromptPointOptions("\n")
            {
                Message = mes != "" ? mes : "\nSpecify a point",
                BasePoint = basePoint,
                UseBasePoint = true,
                Cursor = CursorType.RubberBand,
                UserInputControls = (UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted)
            };
            // Keywords from kword are added through Vars.AddKword here without checking for an
            // empty string, while the rotation overload only calls it when kword is not empty.
            Vars.AddKword(ppo.Keywords, kword);
            CopyJig jp = new CopyJig(source, basePoint, ppo);
            PromptResult acPP = ed.Drag(jp);
            if (acPP.Status == PromptStatus.OK)
            {
                basePoint = jp.dragPoint;
                status = acPP.Status;
            }
            else if (acPP.Status == PromptStatus.Keyword)
            {
                retkword = acPP.StringResult;
                status = acPP.Status;
            }
            return status;
        }
        #endregion
        #region JigRotation
        public static PromptStatus JigRotation(this DBObjectCollection source, Point3d basePoint, ref double angle, string mes = "")
        {
            string retkword = "";
            return JigRotation(source, basePoint, ref angle, "", ref retkword, mes);
        }

        /// <summary>
        /// Both generic overloads accept any list of Entity subtypes, turn it into a
        /// DBObjectCollection with ToCollection and forward to the collection overload.
        /// </summary>
        public static PromptStatus JigRotation<T>(this List<T> source, Point3d basePoint, ref double angle, string mes = "") where T : Entity
        {
            string retkword = "";
            return JigRotation(source.ToCollection(), basePoint, ref angle, "", ref retkword, mes);
        }
        public static PromptStatus JigRotation<T>(this List<T> source, Point3d basePoint, ref double angle, string kword, ref string retkword, string mes = "") where T : Entity
        {
            return JigRotation(source.ToCollection(), basePoint, ref angle, kword, ref retkword, mes);
        }

        public static PromptStatus JigRotation(this DBObjectCollection source, Point3d basePoint, ref double angle, string kword, ref string retkword, string mes = "")
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            // NoZeroResponseAccepted and NoNegativeResponseAccepted reject a typed angle of zero
            // or a negative angle, so a typed value must be positive; the rubber band runs from
            // basePoint.
            JigPromptAngleOptions ppo = new JigPromptAngleOptions("\n")
            {
                Message = mes != "" ? mes : "\nSpecify rotate angle",
                BasePoint = basePoint,
                UseBasePoint = true,
                Cursor = CursorType.RubberBand,
                UserInputControls = (UserInputControls.Accept3dCoordinates | UserInputControls.NoZeroResponseAccepted | UserInputControls.NoNegativeResponseAccepted)
            };
            if (kword != "") Vars.AddKword(ppo, kword);
            RotateJig jp = new RotateJig(source, basePoint, ppo);
            PromptResult acPP = ed.Drag(jp);
            PromptStatus status = acPP.Status;
            if (acPP.Status == PromptStatus.OK)
            {
                // The angle comes from the jig's Result property, not from the PromptResult that
                // Drag returned.
                angle = jp.Result.Value;
            }
            else if (acPP.Status == PromptStatus.Keyword)
                retkword = acPP.StringResult;

            return status;
        }

        public static PromptStatus JigTranslationWithoutBasePoint(this DBObjectCollection source, ref Point3d basePoint, string mes = "")
        {
            string retkword = "";
            return JigTranslationWithoutBasePoint(source, ref basePoint, "", ref retkword, mes);
        }
        /// <summary>
        /// The prompt has no base point, so no rubber band is drawn, though basePoint is still
        /// given to CopyJig as the reference for the preview.
        /// </summary>
        public static PromptStatus JigTranslationWithoutBasePoint(this DBObjectCollection source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            JigPromptPointOptions ppo = new JigPromptPointOptions("\n")
            {
                Message = mes != "" ? mes : "\nSpecify a point",
            };

            ppo.UserInputControls = (UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted);
            if (kword != "")
            {
                // kword is split on single spaces, so "Copy Rotate" becomes the two keywords Copy
                // and Rotate, which are then appended to the prompt message.
                string[] kwords = kword.Split(' ');
                foreach (string item in kwords)
                {
                    ppo.Keywords.Add(item);
                }
                ppo.AppendKeywordsToMessage = true;
            }
            CopyJig jp = new CopyJig(source, basePoint, ppo);
            // Any exception thrown during the drag is reported as PromptStatus.Error, and
            // basePoint and retkword are then left as they were.
            try
            {
                PromptResult acPP = ed.Drag(jp);
                PromptStatus status = acPP.Status;
                if (acPP.Status == PromptStatus.OK)
                {
                    basePoint = jp.dragPoint;
                }
                else if (acPP.Status == PromptStatus.Keyword)
                    retkword = acPP.StringResult;
                return status;
            }
            catch
            {
                return PromptStatus.Error;
            }




        }
        #endregion
        #region JigGetPoint



        public static PromptStatus JigGetPoint(this DBObject jigdb, PromptPointOptions ppo, ref Point3d out_bspt, ref string stringresult)
        {
            // A single object is wrapped in a one-element collection so the collection overload
            // handles it.
            DBObjectCollection coll = new DBObjectCollection { jigdb };
            return JigGetPoint(coll, ppo, ref out_bspt, ref stringresult);
        }
        /// <summary>
        /// 捕获点
        /// </summary>
        public static PromptStatus JigGetPoint(this DBObjectCollection jigdbs, PromptPointOptions ppo, ref Point3d out_bspt, ref string stringresult)
        {
            Database db = HostApplicationServices.WorkingDatabase;//JigGetPoint
            PromptStatus status = PromptStatus.None;

            using (Transaction myT = db.TransactionManager.StartTransaction())
            {
                // The jig options are rebuilt from the plain point options: the message, every
                // keyword with its global, local and display names, AppendKeywordsToMessage and,
                // when a base point is used, the base point with a rubber-band cursor.
                JigPromptPointOptions jigppo = new JigPromptPointOptions(ppo.Message);
                if (ppo.Keywords.Count > 0)
                {
                    foreach (Keyword item in ppo.Keywords)
                    {
                        jigppo.Keywords.Add(item.GlobalName, item.LocalName, item.DisplayName);
                    }
                    jigppo.AppendKeywordsToMessage = ppo.AppendKeywordsToMessage;
                }
                if (ppo.UseBasePoint)
                {
                    jigppo.Cursor = CursorType.RubberBand;
                    jigppo.BasePoint = ppo.BasePoint;
                    jigppo.UseBasePoint = true;
                }
                // The AllowNone branch assigns instead of combining flags, so when AllowNone is
                // set the controls are NullResponseAccepted alone and Accept3dCoordinates no
                // longer applies.
                jigppo.UserInputControls = (UserInputControls.Accept3dCoordinates);
                if (ppo.AllowNone) jigppo.UserInputControls = (UserInputControls.NullResponseAccepted);


                // ppo.BasePoint goes to the jig even when UseBasePoint is false.
                JigGetPoint jp = new JigGetPoint(jigdbs, ppo.BasePoint, jigppo);
                PromptResult acPP = Application.DocumentManager.MdiActiveDocument.Editor.Drag(jp);

                status = acPP.Status;
                if (acPP.Status == PromptStatus.OK)
                    out_bspt = jp.dragPoint;
                else if (acPP.Status == PromptStatus.Keyword)
                    stringresult = acPP.StringResult;

                // The transaction is committed after every status that returns normally, because
                // the status is kept in a local and returned after the using block.
                myT.Commit();
            }
            return status;

        }
        #endregion

        #region MoveAndExtendGetPoint
        /// <summary>
        /// 移动和延伸对象
        /// </summary>
        public static PromptStatus MoveAndExtendGetPoint(this Entity Bound_ent, Entity inc_ent, ref Point3d out_bspt, string kword, ref string retkword)
        {
            Database db = HostApplicationServices.WorkingDatabase;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptStatus status = PromptStatus.None;

            using (Transaction myT = db.TransactionManager.StartTransaction())
            {
                JigPromptPointOptions jigppo = new JigPromptPointOptions("\nSpecify point on side to offset");
                if (kword != "")
                {
                    Vars.AddKword(jigppo, kword);
                    jigppo.AppendKeywordsToMessage = true;
                }
                // out_bspt is read as the rubber-band origin before the drag and overwritten only
                // after a successful move and extend.
                jigppo.BasePoint = out_bspt;
                jigppo.UseBasePoint = true;
                jigppo.Cursor = CursorType.RubberBand;
                jigppo.UserInputControls = (UserInputControls.Accept3dCoordinates);


                // This assignment replaces the Accept3dCoordinates value set just above, so the
                // drag runs with NullResponseAccepted alone.
                jigppo.UserInputControls = (UserInputControls.NullResponseAccepted);

                MoveAndExtendJig jp = new MoveAndExtendJig(Bound_ent, inc_ent, out_bspt, jigppo);
                PromptResult acPP = Application.DocumentManager.MdiActiveDocument.Editor.Drag(jp);

                status = acPP.Status;
                if (acPP.Status == PromptStatus.OK)
                {
                    // inc_ent must be a Line, since the clone is cast to Line and used without a
                    // null check; inc_ent itself is not changed, only its clone.
                    Line templine = inc_ent.Clone() as Line;
                    // The clone is moved by the vector from out_bspt to the picked point and
                    // extended to Bound_ent; for example, out_bspt (0,0,0) and a pick at (5,2,0)
                    // give the move vector (5,2,0).
                    if (templine.MoveAndExtend(Bound_ent as Curve,
                        out_bspt.GetVectorTo(jp.dragPoint), Intersect.ExtendThis))
                    {

                        // The midpoint of the moved and extended clone, converted by ToUCS,
                        // becomes the new out_bspt; returning here leaves the using block before
                        // Commit, so the transaction ends uncommitted.
                        out_bspt = templine.StartPoint.MidPoint(templine.EndPoint).ToUCS();
                        return status;
                    }
                    else return PromptStatus.Error;
                }
                else if (acPP.Status == PromptStatus.Keyword)
                    retkword = acPP.StringResult;

                // Reached only on Keyword, Cancel or None, because both results of the OK branch
                // return before this line.
                myT.Commit();
            }
            return status;

        }
        #endregion

    }
    /// <summary>
    /// A DrawJig that shows the same set of entities at every array location at once, all offset by
    /// the current cursor point.
    /// </summary>
    internal class JigRowColumn : DrawJig
    {
        /// <summary>
        /// The last point accepted by Sampler; it is read by WorldDraw for the offset and by
        /// GetJigRowColumn as the result.
        /// </summary>
        public Point3d dragPoint;
        private JigPromptPointOptions moptions;
        public DBObjectCollection IncreaseEnts;
        /// <summary>
        /// The array locations, filled once in the constructor and only read afterwards.
        /// </summary>
        private List<Point3d> PTS = new List<Point3d>();
        private int row;
        private int col;
        private double distance_row;
        private double distance_col;
        private double blocky;
        public JigRowColumn(DBObjectCollection in_IncreaseEnts, Point3d bspt, JigPromptPointOptions options, int Count, int _row, int _col, double _distance_row, double _distance_col, double _blocky)
        {
            moptions = options;
            IncreaseEnts = in_IncreaseEnts;
            row = _row;
            col = _col;
            distance_col = _distance_col;
            distance_row = _distance_row;
            blocky = _blocky;
            // Exactly Count locations are computed by index through Arranges.CalculateLocation,
            // whatever row and col are; a Count of zero leaves the list empty, so the jig draws
            // nothing.
            for (int i = 0; i < Count; i++)
                PTS.Add(Arranges.CalculateLocation(bspt, i, row, col, distance_col, distance_row, blocky));
        }
        protected override bool WorldDraw(WorldDraw draw)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            WorldGeometry geom = draw.Geometry;
            if (geom != null)
            {
                for (int i = 0; i < PTS.Count; i++)
                {
                    // The displacement is the sum of the cursor vector and the location vector; a
                    // cursor at (10,0,0) and a location of (0,5,0) draw that copy shifted by
                    // (10,5,0).
                    geom.PushModelTransform(Matrix3d.Displacement(this.dragPoint.GetAsVector() + PTS[i].GetAsVector()));
                    WorldGeometryExtensions.Draw(geom, IncreaseEnts);
                    // Popping after each copy keeps each displacement from adding to the next one.
                    geom.PopModelTransform();
                }
            }
            return true;
        }
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            // Any prompt status other than OK ends the sample with Cancel, and dragPoint keeps the
            // last point that was accepted.
            PromptPointResult acPromptPres = prompts.AcquirePoint(this.moptions);
            if (acPromptPres.Status != PromptStatus.OK) return SamplerStatus.Cancel;
            this.dragPoint = acPromptPres.Value;
            // OK is returned for every accepted point, so WorldDraw runs again after each sample.
            return SamplerStatus.OK;
        }
    }
}
