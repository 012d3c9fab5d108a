namespace PrireTia.Properties
{
    /// <summary>
    /// Item-type images (blank placeholders), read by name through ResourceManager (UpdateImages).
    /// </summary>
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new System.Resources.ResourceManager("PrireTia.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }
    }
}
