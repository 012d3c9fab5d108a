/*
 * Static ordering and lookup helpers over AutoCAD object and point collections, plus plain-text
 * formatting of tabular data. The collection sorters mostly reorder their argument in place with
 * nested swap loops, while Nearest builds a new ordered collection. The point and object lookups
 * return a single element chosen by distance to a base point. The three string helpers join cells
 * with tabs and rows with newlines, giving text with no trailing newline.
 */
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;

using System;
using System.Collections.Generic;
using System.Linq;



namespace lorlaVik.AutoCad
{
    /// <summary>
    ///排序用方法
    /// </summary>
    public static class Sorts
    {

        #region 排序
        /// <summary>
        ///面积最大对象排在前头   
        /// </summary>
        public static void LargestFirst(DBObjectCollection objs)
        {
            // Runs a single pass to find the item with the largest Curves.Area and moves only that
            // one to the front. The other items keep their relative order, and on ties the first
            // maximum found stays, because the comparison is strict.
            if (objs.Count > 1)
            {
                double temp = Curves.Area(objs[0]);
                DBObject tempObject = objs[0];
                foreach (DBObject item in objs)
                {
                    double temp1 = lorlaVik.AutoCad.Curves.Area(item);
                    if (temp1 > temp)
                    {
                        temp = temp1;
                        tempObject = item;
                    }
                }
                objs.Remove(tempObject);
                objs.Insert(0, tempObject);
            }

        }
        /// <summary>
        ///将AutoCAD对象按距离某一点的距离从近到远排序
        /// </summary>
        public static void Near(Point3d p, DBObjectCollection dbs)
        {
            // Every element is cast to Curve, so the collection must contain only curves.
            if (dbs.Count < 2) return;
            for (int i = 0; i < dbs.Count - 1; i++)
            {
                for (int j = i + 1; j < dbs.Count; j++)
                {
                    Curve aa = dbs[j] as Curve;
                    Curve b = dbs[i] as Curve;
                    // Distance is measured to the closest point on each curve without extending
                    // it. Swapping whenever a later item is nearer leaves the nearest of the
                    // remaining items at index i after each outer pass.
                    if (p.DistanceTo(b.GetClosestPointTo(p, false)) > p.DistanceTo(aa.GetClosestPointTo(p, false)))
                    {
                        DBObject  temp = dbs[i];
                        dbs[i] = dbs[j];
                        dbs[j] = temp;
                    }
                }
            }
        }
        /// <summary>
        /// 将DataTable对象转换为字符串，列间以制表符分隔，行间以换行符分隔
        /// </summary>
        public static string ContentToString(System.Data.DataTable datas)
        {
            List<string> ts = new List<string>();
            for (int i = 0; i < datas.Rows.Count; i++)
            {
                List<string> temp = new List<string>();
                for (int j = 0; j < datas.Columns.Count; j++)
                {
                    // Each row's cells are tab-separated, and rows are joined with "\n". For
                    // example, a 2x2 table with a,b / c,d gives "a\tb\nc\td".
                    temp.Add(datas.Rows[i][j] != null ? datas.Rows[i][j].ToString() : "");
                }
                ts.Add(string.Join("\t", temp.ToArray()));
            }
            return string.Join("\n", ts.ToArray());
        }
        /// <summary>
        /// 将DataTable对象表头转换为字符串
        /// </summary>
        public static string CaptionToString(System.Data.DataTable datas)
        {
            List<string> ts = new List<string>();
            for (int j = 0; j < datas.Columns.Count; j++)
            {
                // Uses Caption rather than ColumnName; Caption falls back to the column name when
                // no caption is set.
                ts.Add(datas.Columns[j].Caption);
            }
            
            return string.Join("\t", ts.ToArray());
        }
        /// <summary>
        /// 将List<List<string>>类型转换为字符串
        /// </summary>
        public static string ToString(List<List<string>> datas) 
        {
            List<string> ts = new List<string>();
            foreach(List<string> data in datas) 
            {
                ts.Add(string.Join("\t", data.ToArray()));
            }
            return string.Join("\n", ts.ToArray());
        }
        /// <summary>
        /// 先按Y轴排序，再按X轴排序
        /// </summary>
        public static void Sort_X_Y(ref Point3dCollection pts)
        {
            Point3d aa;
            for (int k = 0; k < pts.Count - 1; k++)
            {
                for (int i = k + 1; i < pts.Count; i++)
                {
                    // Orders by descending Y, then ascending X within a row. Tracing
                    // (0,1),(5,2),(3,2) through the swaps gives (3,2),(5,2),(0,1).
                    if (pts[k].Y == pts[i].Y)
                    {
                        if (pts[k].X > pts[i].X)
                        {
                            aa = pts[k];
                            pts[k] = pts[i];
                            pts[i] = aa;
                        }
                    }
                    else if (pts[k].Y < pts[i].Y)
                    {
                        aa = pts[k];
                        pts[k] = pts[i];
                        pts[i] = aa;
                    }
                }
            }
        }
        /// <summary>
        /// 按距离某一点的距离从远到近排序
        /// </summary>
        public static Point3dCollection MostFar(Point3d bspt, Point3dCollection inputpts)
        {
            // pcl is the same collection object as inputpts, so the caller's collection is
            // reordered in place and also returned.
            Point3dCollection pcl = inputpts;
            Point3d pt;
            for (int k = 0; k < pcl.Count - 1; k++)
            {
                for (int i = k + 1; i < pcl.Count; i++)
                {
                    // A swap happens whenever a later point is farther away, which leaves the
                    // farthest remaining point at index k after each pass.
                    if (bspt.DistanceTo(pcl[k]) < bspt.DistanceTo(pcl[i]))
                    {
                        pt = pcl[k];
                        pcl[k] = pcl[i];
                        pcl[i] = pt;
                    }
                }
            }
            return pcl;
        }
        /// <summary>
        /// 按距离某一点的距离从近到远排序
        /// </summary>
        public static Point3dCollection Nearest(this Point3d bspt, Point3dCollection inputpts)
        {
            Point3dCollection pcl = inputpts;
            // A non-empty input yields a new collection ordered by distance, leaving the input
            // untouched; an empty input is returned as the same instance.
            if (pcl.Count > 0)
            {
                var data = inputpts.ToList();
                data = data.OrderBy(a => a.DistanceTo(bspt)).ToList();
                return new Point3dCollection(data.ToArray());
            }
            else
                return pcl;
        }
        /// <summary>
        /// 获取离基点最近的点
        /// </summary>
        public static Point3d NearestPoint(this Point3d bspt, Point3dCollection inputpts)
        {
            // Reads index 0 of the sorted result, so at least one point must be passed.
            return Nearest(bspt, inputpts)[0];
        }

        /// <summary>
        /// 获取离基点最远的点
        /// </summary>
        public static Point3d MostfarPoint(Point3d bspt, Point3dCollection inputpts)
        {
            // Reads inputpts[0] before any count check, so at least one point must be passed; with
            // strict comparison, the first of equally distant points wins.
            Point3d pt = inputpts[0];
            if (inputpts.Count > 1)
            {
                double dis = pt.DistanceTo(bspt);
                for (int i = 1; i < inputpts.Count; i++)
                {
                    if (inputpts[i].DistanceTo(bspt) > dis)
                    {
                        pt = inputpts[i];
                        dis = inputpts[i].DistanceTo(bspt);
                    }
                }
            }
            return pt;
        }
        /// <summary>
        /// 中心与某一点最近的对象
        /// </summary>
        /// <param name="bspt">某一点</param>
        /// <param name="dbs">对象集合</param>
        public static DBObject NearestCenterPoint(Point3d bspt, DBObjectCollection dbs)
        {
            DBObject ds = null;
            if (dbs.Count > 0)
            {
                ds = dbs[0];
                if (dbs.Count == 1) return ds;
                // Items are compared by the Coords.MidPoint of their bounds. Every item must be an
                // Entity with bounds, because reading Bounds.Value on a null value throws.
                Extents3d ex = (ds as Entity).Bounds.Value;
                Point3d temp = Coords.MidPoint(ex);
                double dis = temp.DistanceTo(bspt);
                for (int i = 1; i < dbs.Count; i++)
                {
                    ex = (dbs[i] as Entity).Bounds.Value;
                    temp = Coords.MidPoint(ex);
                    double dis1 = temp.DistanceTo(bspt);
                    if (dis1 < dis)
                    {
                        ds = dbs[i];
                        dis = dis1;
                    }
                }
            }
            // Returns null for an empty collection and the only item when there is just one.
            return ds;
        }
        #endregion
    }
}
