/*
 * Reads a hatch's Area, returning 0 instead of throwing whenever reading the property raises any
 * exception.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad {
    /// <summary>
    /// 填充扩展
    /// </summary>
    public static class HatchExtensions {
        /// <summary>
        /// 安全获取面积
        /// </summary>
        public static double TryGetArea(this Hatch h) {
            double result = 0;
            try {
                result = h.Area;
            } catch {
            }
            return result;
        }
    }
}
