namespace PrireTia
{
    /// <summary>
    /// Kinds of items the tool recognises, counts and exchanges; the names are stored as text in
    /// xdata ("MIVELIA.BRT." + name) and in .brt files.
    /// </summary>
    public enum ItemType
    {
        Unknown, Column, Beam, Floor, Wall, Foundation, GenericModel, Door, Opening, StoryPosition, Level, Grid, Master
    }

    /// <summary>
    /// What a selection isolates by (BeamRecognize, OnOffBySelection).
    /// </summary>
    public enum IsoType
    {
        Color, Layer, Lineweight, Object
    }

    /// <summary>
    /// Quick-palette filter keys (FilterBys).
    /// </summary>
    public enum FilterBy
    {
        Name, Type, Size, Elev
    }

    /// <summary>
    /// Names of the construction settings kept under the ConstructionInfos registry key.
    /// </summary>
    public static class Variables
    {
        public static string ConstructionName { get; set; }
        public static string ConstructionSection { get; set; }
    }
}
