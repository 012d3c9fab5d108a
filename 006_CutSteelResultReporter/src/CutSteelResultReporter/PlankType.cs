/*
 * Defines four plank kinds with explicit integer values 0 to 3.
 */
namespace CutSteelResultReporter
{
    public enum PlankType
    {
        W = 0,
        LK = 1,
        Normal = 2,
        F = 3
    }
}
