/*
 * Declares two enumerations with no logic: ExtentsAlign with nine values and TBType with six.
 */
namespace lorlaVik.AutoCad
{
    public enum ExtentsAlign
    {
        MiddleLeft,
        MiddleRight,
        MiddleCenter,
        BottomLeft,
        BottomCenter,
        BottomRight,
        TopLeft,
        TopRight,
        TopCenter
    }

    public enum TBType
    {
        Block,
        TextStyle,
        DimStyle,
        Layer,
        LineType,
        MLineStyle
    }
}
