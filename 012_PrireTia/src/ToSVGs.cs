/*
 * Declares an internal class with only an empty parameterless constructor.
 */
using PrireTia;


namespace PrireTia
{
    internal class ToSVGs
    {
        public ToSVGs()
        {

        }
    }
}
