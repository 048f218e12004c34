namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources
{
    using System.Globalization;
    using System.Resources;

    /// <summary>The project's resources (My Project\Resources.resx).</summary>
    internal class Resources
    {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan is null)
                    resourceMan = new ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture { get; set; }

        /// <summary>Name under which the satellite's books are registered.</summary>
        internal static string AssemblyName => ResourceManager.GetString("AssemblyName", Culture);
    }
}
