/*
 * Declares an internal class with only an empty parameterless constructor.
 */
namespace PrireTia
{
    class Readme
    {
        public Readme()
        {
        }
    }
}
