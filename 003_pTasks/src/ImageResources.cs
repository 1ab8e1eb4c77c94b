using System.Drawing;
using System.Globalization;
using System.Resources;

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class ImageResources
    {

        private static global::System.Resources.ResourceManager resourceManager;
        private static global::System.Globalization.CultureInfo resourceCulture;

        internal ImageResources() { }

        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        internal static global::System.Resources.ResourceManager GetResourceManager()
        {
            if ((object.ReferenceEquals(resourceManager, null)))
            {
                global::System.Resources.ResourceManager manager = new global::System.Resources.ResourceManager(StringTable.GetString(843171290), typeof(ImageResources).Assembly);
                resourceManager = manager;
            }
            return resourceManager;
        }

        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        internal static global::System.Globalization.CultureInfo GetResourceCulture()
        {
            return resourceCulture;
        }

        internal static void SetResourceCulture(global::System.Globalization.CultureInfo culture)
        {
            resourceCulture = culture;
        }

        /// <summary>
        ///   Looks up a localized resource of type System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap GetIconHigh()
        {
            object image = GetResourceManager().GetObject(StringTable.GetString(843171490), resourceCulture);
            return ((System.Drawing.Bitmap)(image));
        }

        /// <summary>
        ///   Looks up a localized resource of type System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap GetIconLow()
        {
            object image = GetResourceManager().GetObject(StringTable.GetString(843171530), resourceCulture);
            return ((System.Drawing.Bitmap)(image));
        }

    }
