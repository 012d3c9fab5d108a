// A plain stand-in for AutoCAD's .NET API, written for this project: the plot device list and configurations, the plot
// dialog's texts, and an ObjectId from an old id.
using System;
using System.Collections.Specialized;
using Autodesk.AutoCAD.PlottingServices;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct ObjectId
    {
        /// <summary>An old id (as field codes write it): the handle value of an object of the working database.</summary>
        public ObjectId(IntPtr oldId)
        {
            this = HostApplicationServices.WorkingDatabase != null && HostApplicationServices.WorkingDatabase.TryGetObjectId(new Handle(oldId.ToInt64()), out var id) ? id : Null;
        }
    }

    public partial class PlotSettingsValidator
    {
        /// <summary>As in AutoCAD, the list starts with "None".</summary>
        public StringCollection GetPlotDeviceList() { var c = new StringCollection(); c.Add("None"); c.AddRange(PlotConfigManager.DeviceNames); return c; }
    }
}

namespace Autodesk.AutoCAD.PlottingServices
{
    using System.Linq;
    using Autodesk.AutoCAD.DatabaseServices;

    public enum RefreshCode { All = 0 }

    /// <summary>One plot device's configuration: "None" has no paper, the PDF device the stand-in's sizes.</summary>
    public class PlotConfig
    {
        internal PlotConfig(string name) { DeviceName = name; }
        public string DeviceName { get; }
        public StringCollection CanonicalMediaNames { get; } = new StringCollection();
        public void RefreshMediaNameList()
        {
            CanonicalMediaNames.Clear();
            if (PlotConfigManager.DeviceNames.Contains(DeviceName, StringComparer.OrdinalIgnoreCase)) CanonicalMediaNames.AddRange(PlotSettingsValidator.Media);
        }
        public string GetLocalMediaName(string canonicalName) => PlotSettingsValidator.Current.GetLocaleMediaName(null, canonicalName);
    }

    public static partial class PlotConfigManager
    {
        public static PlotConfig CurrentConfig { get; private set; }
        public static PlotConfig SetCurrentConfig(string deviceName)
        {
            if (deviceName != "None" && !DeviceNames.Contains(deviceName, StringComparer.OrdinalIgnoreCase))
                throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "no plot device " + deviceName);
            return CurrentConfig = new PlotConfig(deviceName);
        }
        public static void RefreshList(RefreshCode code) { }
    }

    /// <summary>The dialog's texts by index, as VB writes them: dlg.PlotMsgString(index) = "...".</summary>
    public class PlotMsgStrings
    {
        private readonly PlotProgressDialog dlg;
        internal PlotMsgStrings(PlotProgressDialog dlg) { this.dlg = dlg; }
        public string this[PlotMessageIndex index] { get => dlg.get_PlotMsgString(index); set => dlg.set_PlotMsgString(index, value); }
    }

    public partial class PlotProgressDialog
    {
        public PlotMsgStrings PlotMsgString => new PlotMsgStrings(this);
    }
}
