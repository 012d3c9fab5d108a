/*
 * Declares the PickType enumeration of twenty-four values, with None first and numbered 0. Values
 * are numbered by position, so inserting one shifts every value after it.
 */
namespace lorlaVik.Controls
{
    public enum PickType
    {
        None,
        Distance,
        Coordinates,
        Angle,
        BlockName,
        Textstring,
        MultipleTextstring,
        Layername,
        Layernames,
        MultipleLayername,
        LineWeight,
        LineType,
        Clear,
        Copy,
        GetFile,
        GetSavePath,
        lhColor,
        OpenFolder,
        MultipleBlockName,
        OpenFileName,
        OpenFilesDia,
        DWG,
        Text,
        Text3d
    }
}
