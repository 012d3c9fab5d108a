namespace AutoToc;

/// <summary>AutoCAD colour indexes that the drawing-list table sets on its lines and text.</summary>
internal static class Color
{
    public const int BYBLOCK = 0;
    public const int BYLAYER = 256;
}
