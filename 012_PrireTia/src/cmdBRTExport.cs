/*
 * Declares cmdBRTExport, an empty class that has only a parameterless constructor.
 */
namespace PrireTia
{
    class cmdBRTExport
    {
        public cmdBRTExport() { }
      
    }
}
