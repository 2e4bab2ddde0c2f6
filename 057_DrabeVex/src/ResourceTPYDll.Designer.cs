namespace DrabeVex
{
    /// <summary>
    /// Strongly typed access to the images in ResourceTPYDll.resx (tree view icons).
    /// </summary>
    internal class ResourceTPYDll
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                    resourceMan = new global::System.Resources.ResourceManager("DrabeVex.ResourceTPYDll", typeof(ResourceTPYDll).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Drawing.Bitmap SymbolImage
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("SymbolImage"); }
        }

        internal static global::System.Drawing.Bitmap PlcLogo
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("PlcLogo"); }
        }

        internal static global::System.Drawing.Bitmap TypeImage
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("TypeImage"); }
        }
    }
}
