/*
 * Defines JSON-serialisable records for named attributes, drawing regions and a saved set of
 * regions, plus lookups over attribute lists. A WDSave is stored in the registry as JSON text
 * under a path built from Defs.kpath and the class name, and is read back by the same key name.
 * Loading falls back to a sample held in embedded resources when the stored text is empty, parses
 * to null, or has no regions, and then fills blank Alignment and Id values. Members marked
 * JsonIgnore hold live drawing objects and are left out of the stored text.
 */
using lorlaVik;

using Newtonsoft.Json;

using System.Collections.Generic;
using System.Linq;

namespace AutoToc;
public class WDAttribute

{
    /// <summary>
    /// Each new instance gets a fresh GUID as Id, and deserialisation can then overwrite it.
    /// </summary>
    public WDAttribute() { Id = System.Guid.NewGuid().ToString(); }
    public string Id { get; set; }

    [JsonIgnore] public Autodesk.AutoCAD.DatabaseServices.DBText DBText;
    public string Name { get; set; }
    public string Value { get; set; }
    public string Field { get; set; }
    public Autodesk.AutoCAD.DatabaseServices.ObjectId ObjectId { get; set; }
}

public static class WDAttributeExtentions
{
    /// <summary>
    /// Uses the first attribute whose Name matches through Eq and converts its Value to T; when no
    /// name matches, def is returned.
    /// </summary>
    public static T GetValue<T>(this IEnumerable<WDAttribute> atts, string name, T def)
         => atts.Any(x => x.Name.Eq(name)) ? atts.FirstOrDefault(x => x.Name.Eq(name)).Value.Convert(def) : def;

    /// <summary>
    /// Returns an empty string when no attribute has the given Id.
    /// </summary>
    public static string GetName(this IEnumerable<WDAttribute> atts, string id)
         => atts.Any(x => x.Id.Eq(id)) ? atts.FirstOrDefault(x => x.Id.Eq(id)).Name : "";
}

public class WDRegion : WDAttribute
{

    public WDRegion() { Id = System.Guid.NewGuid().ToString(); }
    public bool IsMain { get; set; }
    public bool Visible { get; set; }
    public string Blocks { get; set; }
    public string Layers { get; set; }
    public string Category { get; set; }
    public string Note { get; set; }
    public string Tag { get; set; }
    public string Alignment { get; set; }

    public Autodesk.AutoCAD.DatabaseServices.Extents3d Extents3d { get; set; }
    [JsonIgnore] public Autodesk.AutoCAD.DatabaseServices.Curve Boundary;
    [JsonIgnore] public Autodesk.AutoCAD.DatabaseServices.Region Region;
    [JsonIgnore] public List<Autodesk.AutoCAD.DatabaseServices.ObjectId> References = new();
    [JsonIgnore] public List<Autodesk.AutoCAD.DatabaseServices.Entity> Ents = new();
}

public class WDSave : WDAttribute
{
    public static string kpath = Defs.kpath + "\\" + typeof(WDSave).Name.RemoveUnicode();
    public WDSave() { Id = System.Guid.NewGuid().ToString(); }

    public string ObjectType { get; set; }
    public List<WDRegion> WDS { get; set; }

    public override string ToString() => JsonConverters.ToJson(this);

    public static WDSave GetFromRegistry(string kname)
    {
        string item = lorlaVik.Regs.Get(kpath, kname.RemoveUnicode(), "");
        try
        {
            // The sample is parsed on every call, before the stored value is looked at, so it is
            // ready for each fallback below.
            var item2 = JsonConverters.ToObject<WDSave>(EVVEFEN.Properties.Resources.VNISampleDefines);
            WDSave wDSave = !string.IsNullOrEmpty(item) ? JsonConverters.ToObject<WDSave>(item) : item2;
            if (wDSave == null)
                wDSave = item2;
            if (wDSave.WDS == null)
                wDSave.WDS = item2.WDS;
            if (wDSave.WDS.Count == 0)
                wDSave.WDS = item2.WDS;
            if (wDSave != null && wDSave.WDS != null && wDSave.WDS.Count > 0)
            {
                foreach (WDRegion w in wDSave.WDS)
                {
                    // Blank alignments default to "A", and blank ids get a new GUID so every
                    // loaded region has one.
                    if (w.Alignment == null || w.Alignment == "") w.Alignment = "A";
                    if (w.Id == null || w.Id == "") w.Id = System.Guid.NewGuid().ToString();
                }
            }

            return wDSave;
        }
        catch
        {
        }

        return null;
    }

    public void SaveRegistry(string kname)
    {
        // Writes this object's JSON under the same cleaned key name that GetFromRegistry reads.
        lorlaVik.Regs.Set(kpath, kname.RemoveUnicode(), ToString());
    }
}
