/*
 * Maps an entity to frame extents. A block reference whose GetRealName is a key in frame_ext gets
 * that entry; any other entity gets GetNullExtents3d.
 */
using Autodesk.AutoCAD.DatabaseServices;
using static lorlaVik.AutoCad.AcEntities;
using lorlaVik.AutoCad;
namespace AutoToc;
internal static class GetFrames
{
    public static Extents3d GetFrame(this Dictionary<string, Extents3d> frame_ext, Entity d)
    {
        var extents3d = GetNullExtents3d;
        var isFrame = d is BlockReference blkref && frame_ext.ContainsKey(blkref.GetRealName());
        if (isFrame) extents3d = frame_ext[((BlockReference)d).GetRealName()];
        return extents3d;
    }
}
