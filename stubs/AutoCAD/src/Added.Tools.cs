// A plain stand-in for AutoCAD's .NET API, written for this project: members that vallavan's drawing
// tools and printing call (area `tools`).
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
        public StringCollection GetPlotDeviceList() { var c = new StringCollection(); c.AddRange(PlotConfigManager.DeviceNames); return c; }
    }
}
