using static lorlaVik.AutoCad.EDs;
using static lorlaVik.AutoCad.XmlExtensions;

namespace PrireTia
{
}
