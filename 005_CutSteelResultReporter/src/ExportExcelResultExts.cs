/*
 * Defines one constant holding the COM ProgID of Excel's automation server.
 */
namespace CutSteelResultReporter
{
    static partial class ExportExcelResultExts
    {
            /// <summary>
            /// A ProgID string, the form that Type.GetTypeFromProgID accepts for COM activation.
            /// </summary>
            public const string _xlClassId = "Excel.Application";
    }
}
