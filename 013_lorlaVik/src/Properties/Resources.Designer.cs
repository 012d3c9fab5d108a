namespace lorlaVik.Properties
{
    /// <summary>
    /// The library's images, read from the embedded lorlaVik.Properties.Resources.
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;
        internal static global::System.Resources.ResourceManager ResourceManager =>
            resourceMan ??= new global::System.Resources.ResourceManager("lorlaVik.Properties.Resources", typeof(Resources).Assembly);
        internal static global::System.Drawing.Bitmap Color => (global::System.Drawing.Bitmap)ResourceManager.GetObject("Color");
        internal static global::System.Drawing.Bitmap Copy24 => (global::System.Drawing.Bitmap)ResourceManager.GetObject("Copy24");
    }
}
