/*
 * Defines four options whose implicit values run 0 to 3 in declaration order.
 */
namespace jalviRen
{
    public enum RegTFType
    {
        YesNo,
        TrueFalse,
        N01,
        CoKhong
    }
}
