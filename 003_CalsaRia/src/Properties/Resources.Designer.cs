namespace CalsaRia.Properties
{
    /// <summary>
    /// Images of the forms, read from Properties/Resources.resx.
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (ReferenceEquals(resourceMan, null))
                {
                    resourceMan = new global::System.Resources.ResourceManager("CalsaRia.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Drawing.Bitmap web
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("web"))); }
        }

        internal static global::System.Drawing.Bitmap safe
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("safe"))); }
        }

        internal static global::System.Drawing.Bitmap buy
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("buy"))); }
        }

        internal static global::System.Drawing.Bitmap licenses
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("licenses"))); }
        }

        internal static global::System.Drawing.Bitmap child_protected1
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("child_protected1"))); }
        }

        internal static global::System.Drawing.Bitmap addLic
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("addLic"))); }
        }

        internal static global::System.Drawing.Bitmap removepw
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("removepw"))); }
        }

        internal static global::System.Drawing.Bitmap password
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("password"))); }
        }

        internal static global::System.Drawing.Bitmap setting
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("setting"))); }
        }

        internal static global::System.Drawing.Bitmap text
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("text"))); }
        }

        internal static global::System.Drawing.Bitmap bottom
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("bottom"))); }
        }
    }
}
