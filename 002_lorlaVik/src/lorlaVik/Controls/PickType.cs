/*
 * Lists the kinds of value a picking control can ask for; None is the first member and so is the
 * default value.
 */
using System.Windows.Controls;
using lorlaVik.UI;

namespace lorlaVik.Controls
{
    public enum PickType
    {
        None,
        Distance,
        Angle,
        BlockName,
        Textstring,
        Layername,
        LineWeight,
        Clear,
        GetFile,
        MultipleBlockName,
        MultipleLayername
    }
}
