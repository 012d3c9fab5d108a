/*
 * Declares the RegTFType enumeration of six values, YesNo through Local.
 */
namespace lorlaVik
{
    public enum RegTFType
    {
        YesNo,
        TrueFalse,
        N01,
        CoKhong,
        HKCU,
        Local
    }
}
