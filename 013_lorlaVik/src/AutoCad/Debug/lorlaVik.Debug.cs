/*
 * Declares two enumerations with no logic: ClearWhen with three values and MarkupHow with eight.
 */
namespace lorlaVik.AutoCad.Debug
{
    public enum ClearWhen
    {
        AnyCommand,
        Regen,
        Specify
    }

    public enum MarkupHow
    {
        Rectangle,
        Cloud,
        RoundRectangle,
        Highlight,
        Offset,
        Leader,
        Center,
        Unknown
    }
}
