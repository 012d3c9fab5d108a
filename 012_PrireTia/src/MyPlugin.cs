/*
 * Registers two command classes with AutoCAD and names MyPlugin as the extension application,
 * whose Initialize and Terminate hooks run on load and unload but do nothing.
 */
using System.Resources;
using System.Security.Policy;
using System.Windows.Forms;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using lorlaVik;
using lorlaVik.Controls;

[assembly: CommandClass(typeof(PrireTia.MyCommands))]
[assembly: CommandClass(typeof(GalleRia.MyCommands))]
[assembly: ExtensionApplication(typeof(PrireTia.MyPlugin))]

namespace PrireTia
{
    public class MyPlugin : IExtensionApplication
    {
        void IExtensionApplication.Initialize()
        {
        }

        void IExtensionApplication.Terminate()
        {
        }
    }
}
