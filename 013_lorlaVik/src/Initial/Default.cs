/*
 * Holds two mutable static strings, kpath and Caption, which any caller can reassign.
 */
namespace lorlaVik.Initial
{
    public class Default
    {
        public static string kpath = @"MIVELIA\";
        public static string Caption = " | vallaVan";
    }
}
