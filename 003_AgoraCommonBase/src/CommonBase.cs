using System;
using System.Collections.Generic;
using System.Text;
using System.Reflection;
using System.Drawing;
using System.Runtime.InteropServices;

namespace Agora.Common.Base
{
    public static class CommonBase
    {
        private static CommonResourceManager _resources = new CommonResourceManager();
        public static Dictionary<string, Icon> IconLocalResources
        {
            get
            {
                // Built lazily on first use from whatever Resources holds at that moment;
                // replacing Resources afterwards does not rebuild this dictionary.
                if (_iconLocalResources == null)
                {
                    _iconLocalResources = Resources.GetIconDictionary(Assembly.GetExecutingAssembly());
                }
                return _iconLocalResources;
            }
        }
        public static CommonResourceManager Resources
        { get { return _resources; } set { _resources = value; } }

        /// <summary>
        /// Resizes a bitmap
        /// </summary>
        /// <param name="source">The source image</param> 
        /// <param name="targetWidth">The target width</param>
        /// <param name="targetHeight">The target height</param> 
        public static Bitmap ResizeBitmap(Bitmap source, int targetWidth, int targetHeight)
        {
            // Create a blank bitmap of the target size
            Bitmap result = new Bitmap(targetWidth, targetHeight);
            // Draw the bitmap into the result
            using (Graphics g = Graphics.FromImage(result))
            {
                g.DrawImage(source, 0, 0, targetWidth, targetHeight);
            }
            // Return the result
            return result;
        }
        /// <summary>
        /// Converts a bitmap to an icon and returns a reference to the icon
        /// </summary>
        /// <param name="source">The bitmap to convert</param>
        public static Icon ConvertBitmapToIcon(Bitmap source)
        {
            // Icon.FromHandle does not take ownership of the handle from GetHicon, so the
            // returned icon is a clone that owns its own copy and the original handle is destroyed
            // (on Windows: Mono has no user32 DestroyIcon).
            IntPtr hIcon = source.GetHicon();
            try
            {
                using (Icon temp = Icon.FromHandle(hIcon))
                {
                    return (Icon)temp.Clone();
                }
            }
            finally
            {
                if (Environment.OSVersion.Platform == PlatformID.Win32NT) DestroyIcon(hIcon);
            }
        }

        [DllImport("user32.dll", SetLastError = true)]
        private static extern bool DestroyIcon(IntPtr hIcon);

        /// <summary>
        /// Changes the brightness of a specified colour and returns the new colour (from http://www.stackoverflow.com/questions/258714/c-change-the-brightness-of-a-colour )
        /// </summary>
        /// <param name="c">The colour to change</param>
        /// <param name="factor">A number between 0.0 and 1.0 to adjust towards, where 0.0 does not change the colour and 1.0 makes it white</param>
        /// <returns>The changed colour</returns>
        public static Color ColourAdjustBrightness(Color c, float factor)
        {
            // Out-of-range factors return the colour unchanged rather than clamping.
            if (factor > 1.0f) { return c; } // no numbers over 1
            if (factor < 0.0f) { return c; } // no negative numbers

            float red = (float)c.R / 255.0f;
            float green = (float)c.G / 255.0f;
            float blue = (float)c.B / 255.0f;

            // Each channel moves toward 1.0 by the factor; for example R=100 with factor 0.5 gives
            // 100/255 + (155/255)*0.5, which truncates to 177.
            red += (1.0f - red) * factor;
            green += (1.0f - green) * factor;
            blue += (1.0f - blue) * factor;

            // Alpha is not carried over, so the result is always fully opaque.
            return Color.FromArgb((int)(255.0f * red), (int)(255.0f * green), (int)(255.0f * blue));
        }

        /// <summary>
        /// Converts a Colour object to a hex string. Transparent is handled
        /// as a special case and is returned the value "Transparent"
        /// </summary>
        /// <param name="c">The colour to convert</param>
        /// <returns>A string representing the colour</returns>
        public static string ConvertColourToString(Color c)
        {
            // Colour equality compares more than the ARGB value, so a colour with the same ARGB as
            // Transparent but made another way is written as hex instead.
            if (c == Color.Transparent) { return "Transparent"; }
            // The output is eight hex digits in AARRGGBB order, which ConvertStringToColour reads
            // back.
            return c.ToArgb().ToString("X8");
        }

        /// <summary>
        /// Converts a colour string to a colour
        /// </summary>
        /// <param name="s">The string to convert</param>
        /// <returns>The colour</returns>

        public static Color ConvertStringToColour(string s)
        {
            if (s == "Transparent") { return Color.Transparent; }
            // The hex text is read as a signed int, so values with the alpha high bit set parse as
            // negative and still round-trip through FromArgb.
            return Color.FromArgb(int.Parse(s, System.Globalization.NumberStyles.HexNumber));
        }

        /// <summary>
        /// String holding the last point where we created a unique string. If this
        /// point changes it indicates some more than a millisecond has passed and 
        /// any strings we've generated with this prefix should be removed.
        /// </summary>
        private static string _lastSerialisedStringCheckPoint = null;
        /// <summary>
        /// Strings generated for the current time period
        /// </summary>
        private static List<string> _lastSerialisedStrings = new List<string>();
        /// <summary>
        /// Holds how many times we've had a collision
        /// </summary>
        private static int _lastSerialisedCollisionCount = 0;
        /// <summary>
        /// The modulus keeps the seed inside the positive int range before the cast.
        /// </summary>
        private static Random myRandom = new Random((int)(DateTime.Now.Ticks % 0x7ffffffe));

        /// <summary>
        /// Generates a unique string from a specified date.
        /// </summary>
        /// <param name="d">The date to use to generate the string</param>
        public static string GetSerialisedString(DateTime d)
        {
            StringBuilder sb = new StringBuilder();
            // Each field is padded to the width of its maximum in base 62, so the checkpoint has a
            // fixed length; for example year 9999 takes three characters and month takes one.
            sb.Append(NumberToText(d.Year, 9999));
            sb.Append(NumberToText(d.Month, 12));
            sb.Append(NumberToText(d.Day, 31));
            sb.Append(NumberToText(d.Hour, 23));
            sb.Append(NumberToText(d.Minute, 59));
            sb.Append(NumberToText(d.Second, 59));
            string checkPoint = sb.ToString();
            // The collision list only covers the current second, so it is cleared whenever the
            // second changes. This state is static and unsynchronised.
            if (_lastSerialisedStringCheckPoint != checkPoint)
            {
                _lastSerialisedStringCheckPoint = checkPoint;
                _lastSerialisedStrings.Clear();
            }
            sb.Append(NumberToText(d.Millisecond, 999));
            // The random suffix is two characters wide, because 3600 in base 62 takes two
            // characters.
            sb.Append(NumberToText(myRandom.Next(3600), 3600));

            int failureCount = 0;
            string ret = sb.ToString();
            while (_lastSerialisedStrings.Contains(ret))
            {
                _lastSerialisedCollisionCount++;
                failureCount++;
                // After 3600 retries, the last candidate is returned even though it collides with
                // an earlier string.
                if (failureCount > 3600)
                {
                    System.Windows.Forms.MessageBox.Show("Can't generate new serialised String");
                    return ret;
                }
                System.Threading.Thread.Sleep(30);
                // Retries keep the original second's checkpoint but use the current millisecond,
                // so the result can mix two different times.
                ret = checkPoint +
                      NumberToText(DateTime.Now.Millisecond, 999) +
                      NumberToText(myRandom.Next(3600), 3600);
            }
            _lastSerialisedStrings.Add(ret);
            return ret;
        }

        /// <summary>
        /// Converts the specified number to text. Max number allows us to specify
        /// an upper limit so it is zero padded properly
        /// </summary>
        /// <param name="number">The number to convert to text</param>
        /// <param name="maxNumber">The max number so it gets padded as desired</param>
        private static string NumberToText(int number, int maxNumber)
        {
            string ret = NumberToTextHelper(number);                             
            if (maxNumber > 0)
            {
                // A maxNumber of 0 means no padding, which also stops the recursion when this call
                // measures the width.
                int maxLength = NumberToText(maxNumber, 0).Length;         
                if (ret.Length < maxLength)
                { 
                    ret = new string('0', maxLength - ret.Length) + ret;
                }
            }
            return ret;
        }

        private static string NumberToTextHelper(int number)
        {
            // Digits map to 0-9, 10-35 to A-Z and 36-61 to a-z, which makes this base 62. Negative
            // numbers fall into the first branch and give characters below '0'.
            if (number <= 9)
            {
                return ((char)(48 + number)).ToString();
            }
            if (number <= (26 + 10 - 1))
            {
                return ((char)(65 + number - 10)).ToString();
            }
            if (number <= (62 - 1))
            {
                return ((char)(97 + number - 36)).ToString();
            }
            // Higher digits come first; for example 3600 = 58*62 + 4 gives "w4".
            int high = number / 62;
            int remainder = number - (high * 62);

            return NumberToTextHelper(high) + NumberToTextHelper(remainder);
        }

        private static Dictionary<string, Icon> _iconLocalResources = null;

    }
}
