namespace lorlaVik.Controls
{
    /// <summary>
    /// The shared properties of the property palettes, kept by Palettes.PaletteProperties.
    /// </summary>
    public class PaletteProperties
    {
    }
}
