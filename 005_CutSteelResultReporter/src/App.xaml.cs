using System.Windows;

namespace CutSteelResultReporter
{
    public partial class App : System.Windows.Application
    {
    }
}
