/*
 * Declares the WindowFeature enumeration with two values, PressESC and SaveAndLoadState.
 */
namespace lorlaVik.WPFs
{
    public enum WindowFeature
    {
        PressESC,
        SaveAndLoadState
    }
}
