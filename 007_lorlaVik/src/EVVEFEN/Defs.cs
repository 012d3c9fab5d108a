/*
 * Static settings for the plotting side. Only Layer and DicName are set here; the other fields
 * start as null, and the methods and properties return null, false or 0.
 */
namespace EVVEFEN;

internal class Defs
{
	public static string kpath, AppName;
	public static string Caption;
	public const string Layer = "MIVELIA PTPB", DicName = "MIVELIA.PTPB";
	public static Dictionary<SortPlotOrderType, string> SortPlotOrderName;
	public static Dictionary<string, string> AcadVers;
	public static string AcadVer;
	public static bool Vie()
	{
		return default;
	}
	public static string GetAcadXXXX
	{
		get
		{
			return null;
		}
	}
	public static int GetAcadYear
	{
		get
		{
			return default;
		}
	}
}
