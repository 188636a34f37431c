using System.Drawing;

namespace Agora.Setup.Properties
{
    /// <summary>
    /// The button images of the setup screens. The original pictures are not in the part; each
    /// name gives the same blank placeholder image (Properties/blank.png).
    /// </summary>
    internal static class Resources
    {
        private static Bitmap image()
        {
            using (System.IO.Stream s = typeof(Resources).Assembly.GetManifestResourceStream("Agora.Setup.Properties.blank.png"))
                return new Bitmap(Image.FromStream(s));
        }

        internal static Bitmap delete2 { get { return image(); } }
        internal static Bitmap folder { get { return image(); } }
        internal static Bitmap media_fast_forward { get { return image(); } }
        internal static Bitmap media_rewind { get { return image(); } }
        internal static Bitmap media_step_back { get { return image(); } }
        internal static Bitmap media_step_forward { get { return image(); } }
        internal static Bitmap navigate_left { get { return image(); } }
        internal static Bitmap navigate_right { get { return image(); } }
        internal static Bitmap printer { get { return image(); } }
        internal static Bitmap refresh { get { return image(); } }
    }
}
