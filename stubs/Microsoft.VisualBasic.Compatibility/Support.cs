// Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support, ListBoxItem and FixedLengthString:
// the VB6 helpers that the engine's upgraded forms and settings code call.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public sealed class Support
    {
        private Support() { }

        /// <summary>The folder of the running program, without a trailing separator (VB6 App.Path).</summary>
        public static string GetPath()
        {
            return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
        }

        public static string Format(object Expression, string Style = "", FirstDayOfWeek DayOfWeek = FirstDayOfWeek.Sunday, FirstWeekOfYear WeekOfYear = FirstWeekOfYear.Jan1)
        {
            return Strings.Format(Expression, Style);
        }

        public static Font FontChangeBold(Font CurrentFont, bool Bold)
        {
            FontStyle style = Bold ? CurrentFont.Style | FontStyle.Bold : CurrentFont.Style & ~FontStyle.Bold;
            return style == CurrentFont.Style ? CurrentFont : new Font(CurrentFont, style);
        }

        /// <summary>The number kept with item Index of a ListBox or ComboBox filled with ListBoxItem.</summary>
        public static int GetItemData(Control Control, int Index)
        {
            object item = null;
            ListBox list = Control as ListBox;
            ComboBox combo = Control as ComboBox;
            if (list != null) item = list.Items[Index];
            else if (combo != null) item = combo.Items[Index];
            else throw new ArgumentException("GetItemData needs a ListBox or ComboBox.", "Control");
            ListBoxItem data = item as ListBoxItem;
            return data == null ? 0 : data.ItemData;
        }

        public static double PixelsToTwipsX(double X)
        {
            return X * 1440.0 / DpiX();
        }

        public static double PixelsToTwipsY(double Y)
        {
            return Y * 1440.0 / DpiY();
        }

        private static float DpiX()
        {
            using (Graphics g = Graphics.FromHwnd(IntPtr.Zero)) return g.DpiX;
        }

        private static float DpiY()
        {
            using (Graphics g = Graphics.FromHwnd(IntPtr.Zero)) return g.DpiY;
        }
    }

    /// <summary>A list entry that shows ItemString and keeps a number with it.</summary>
    public class ListBoxItem
    {
        public string ItemString;
        public int ItemData;

        public ListBoxItem(string ItemString, int ItemData)
        {
            this.ItemString = ItemString;
            this.ItemData = ItemData;
        }

        public ListBoxItem(string ItemString) : this(ItemString, 0) { }

        public override string ToString()
        {
            return ItemString;
        }
    }

    /// <summary>A string of a fixed length: shorter values are padded with spaces, longer ones cut.</summary>
    public class FixedLengthString
    {
        private readonly int _maxChars;
        private string _value;

        public FixedLengthString(int MaxChars) : this(MaxChars, "") { }

        public FixedLengthString(int MaxChars, string InitialValue)
        {
            _maxChars = MaxChars;
            Value = InitialValue;
        }

        public string Value
        {
            get { return _value; }
            set
            {
                string v = value ?? "";
                _value = v.Length >= _maxChars ? v.Substring(0, _maxChars) : v.PadRight(_maxChars);
            }
        }

        public override string ToString()
        {
            return _value;
        }
    }
}
