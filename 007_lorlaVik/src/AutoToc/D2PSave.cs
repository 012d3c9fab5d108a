/*
 * JSON-serialisable settings for regions. WDAttribute holds an id, name, value and field text.
 * WDRegion adds flags, text settings and extents, while its live drawing objects are kept out of
 * JSON. WDSave keeps a list of regions for one object type. The extension methods look up values
 * in any attribute list.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Newtonsoft.Json;
using System.Windows.Media;
namespace AutoToc;

public class WDAttribute
{
	[JsonIgnore] public DBText DBText;
	public string Id { get; set; }
	public string Name { get; set; }
	public string Value { get; set; }
	public string Field { get; set; }
	public ObjectId ObjectId { get; set; }
}
public static class WDAttributeExtentions
{
	/// <summary>
	/// Takes the first attribute whose Name matches exactly. A null list, no match or a null Value
	/// returns def. A Brush goes through the Brush() string extension; any other type goes through
	/// Convert.ChangeType under the current culture. For example, GetValue(atts, "W", 0.0) with
	/// Value "2.5" returns 2.5, while the Value "abc" throws FormatException.
	/// </summary>
	public static T GetValue<T>(this IEnumerable<WDAttribute> atts, string name, T def)
	{
		var value = atts?.FirstOrDefault(a => a.Name == name)?.Value;
		if (value == null) return def;
		var type = typeof(T);
		if (type == typeof(Brush)) return (T)(object)(value.Brush());
		return (T)Convert.ChangeType(value, type);
	}
	/// <summary>
	/// Returns the Name of the first attribute with an equal Id. It returns null when the list is
	/// null, nothing matches or that Name is null.
	/// </summary>
	public static string GetName(this IEnumerable<WDAttribute> atts, string id) => atts?.FirstOrDefault(a => a.Id == id)?.Name;
}

public class WDRegion : WDAttribute
{
	[JsonIgnore] public Curve Boundary;
	[JsonIgnore] public Region Region;
	[JsonIgnore] public List<ObjectId> References;
	[JsonIgnore] public List<Entity> Ents;
	public WDRegion() { }
	public bool IsMain { get; set; }
	public bool Visible { get; set; }
	public string Blocks { get; set; }
	public string Layers { get; set; }
	public string Category { get; set; }
	public string Note { get; set; }
	public string Tag { get; set; }
	public string Alignment { get; set; }
	public Extents3d Extents3d { get; set; }
}
public class WDSave : WDAttribute
{
	public static string kpath;
	public WDSave() { }
	public string ObjectType { get; set; }
	public List<WDRegion> WDS { get; set; }
	public override string ToString() => ObjectType;

	public static WDSave GetFromRegistry(string kname)
	{
		return null;
	}
	public void SaveRegistry(string kname)
	{
		return ;
	}
}
