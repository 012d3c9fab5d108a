namespace CutSteelResultReporter
{
    internal static class Defs
    {
        /// <summary>Title of the tool's message boxes.</summary>
        public const string Caption = "Tối ưu cắt thép";
    }
}
