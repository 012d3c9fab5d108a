/*
 * Same method names as AutoToc.ConfirmRegions, but ConfirmRegion has no options; as written both
 * return null.
 */
namespace EVVEFEN;
internal static class ConfirmRegions
{
	public static List<BlockToPlot> RemoveRegion(this List<BlockToPlot> bls)
	{
		return null;
	}
	public static List<BlockToPlot> ConfirmRegion(this List<BlockToPlot> bls)
	{
		return null;
	}
}
