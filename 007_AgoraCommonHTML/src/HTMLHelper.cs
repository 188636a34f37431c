/*
 * Escapes text for HTML display and builds inline CSS declaration strings for borders and fonts
 * from enums and System.Drawing values. MakeHTMLSafe encodes markup characters and turns leading
 * spaces into non-breaking spaces. Most GetHTMLBorder overloads turn their width into text and
 * pass it to the overload that takes a string width, and GetHTMLFont does the same with its
 * five-argument overload. The ToString overloads map each enum value to its CSS word, with a
 * fallback for values outside the enum. All members are static and no state is kept.
 */
namespace Agora.Common.HTML
{
	public class HTMLHelper
	{
		/// <summary>
		/// The buffer must not be null, because Trim is called on it at once. A buffer of only
		/// whitespace becomes one &amp;nbsp;, so an empty table cell still renders.
		/// </summary>
		public static string MakeHTMLSafe(string buffer)
		{
			string result;
			// empty strings have to have a nonbreakable space inserted
			if (buffer.Trim().Length == 0)
			{
			    return Space;
			}

			// A buffer already equal to "&nbsp;" in any case is returned unchanged. Escaping it
			// would give "&amp;nbsp;", which shows as literal text.
			if (buffer.ToLower() == HTMLHelper.Space) 
			{
				return HTMLHelper.Space;
			}
	
			// & must be dealt with first
			result = buffer.Replace("&",Ampersand);

			// replace less than
			result = result.Replace("<",LessThan);

			// replace greater than
			result = result.Replace(">",GreaterThan);

			//replace quotes
			result = result.Replace("\"",Quote);

			// find how far the string was trimmed
			int sizeOld = result.Length;
			// Only leading ' ' characters are counted, so tabs are not padded. For example, "  a"
			// gives sizeOld 3, sizeNew 1 and trimmed 2, which becomes "&nbsp;&nbsp;a".
			int sizeNew = result.TrimStart(' ').Length;
			int trimmed = sizeOld - sizeNew;

			// if any padding, replace the white space with nonbreakable spaces 
			if (trimmed > 0)
			{
				string paddingBuffer = "";
				for (int count = 0; count < trimmed ; count++)
				{
					paddingBuffer += Space;
				}
				// Escaping neither adds nor removes spaces, so Substring(trimmed) drops exactly
				// the counted leading spaces. Interior and trailing spaces are left as they are.
				result = paddingBuffer + result.Substring(trimmed);
			}
			return result;
		}

		#region Constants

		// constants for replacing HTML input with something that won't be 
		// treated as markup

		public const string Space		= "&nbsp;";

		/// <summary>
		/// MakeHTMLSafe inserts these entities, and it returns Space on its own for blank input.
		/// </summary>
		public const string Ampersand	= "&amp;";
		public const string GreaterThan = "&gt;";
		public const string LessThan	= "&lt;";
		public const string Quote		= "&quot;";
		#endregion

		#region HTML Border Formatting functions

		/// <summary>
		/// The number and the unit suffix are joined with no space. For example, width 2 with
		/// Pixels gives "2px".
		/// </summary>
		public static string GetHTMLBorder( HTMLBorderLocations location , HTMLBorderStyles style, System.Drawing.Color color, int width, HTMLSizeUnits unit)
		{
			return GetHTMLBorder(location, style, color, width.ToString() + ToString(unit));
		}

        public static string GetHTMLBorder( HTMLBorderLocations location , HTMLBorderStyles style, System.Drawing.Color color, HTMLBorderWidths width)
		{
			// UserDefined has no CSS keyword, so it is rejected here. Callers with a custom width
			// use the numeric overload instead.
			if (width == HTMLBorderWidths.UserDefined)
				throw new System.Exception("Invalid Border Width Type Used");

			return GetHTMLBorder(location, style, color, ToString(width));
		}


		public static string GetHTMLBorder( HTMLBorderLocations location , HTMLBorderStyles style, System.Drawing.Color color)
		{
			// With an empty width the result has no width part, for example "border-left: solid
			// #FF0000;".
			return GetHTMLBorder(location, style, color, "");
		}

		public static string GetHTMLBorder( HTMLBorderLocations location , HTMLBorderStyles style, System.Drawing.Color color, string width)
		{
			// For example, Top, Dashed, a colour of 255,0,0 that has no name, and "1px" give
			// "border-top:1px dashed #FF0000;".
			return ToString(location) + ":" + width + " " + ToString(style) + " " + ToString(color) + ";";
		}

		public static string GetHTMLBorder( HTMLBorderLocations location)
		{
			// Gives, for example, "border-left:none;", which switches off that one side.
			return ToString(location) + ":" + ToString(HTMLBorderStyles.None) + ";" ;
		}

		public static string GetHTMLFont( System.Drawing.Font font)
		{
			// Only italic and bold are carried over. Font.Size is passed as is and tagged with
			// Point units.
			HTMLFontStyles style = (font.Italic == true ? HTMLFontStyles.Italic : HTMLFontStyles.Normal);
			HTMLFontWeights weight =  (font.Bold == true ? HTMLFontWeights.Bold : HTMLFontWeights.Normal);

			return GetHTMLFont(font.FontFamily.Name, font.Size, HTMLSizeUnits.Point, weight, style);
		}


		public static string GetHTMLFont( string family, float size, HTMLSizeUnits units)
		{
			return GetHTMLFont(family, size, units, HTMLFontWeights.Normal, HTMLFontStyles.Normal);
		}


		public static string GetHTMLFont( string family, float size, HTMLSizeUnits units, HTMLFontWeights weight, HTMLFontStyles style)
		{
			// Each part is emitted only when it differs from its "unset" value: an empty family,
			// size -1, or Normal weight and style. For example, ("Arial", 12, Point) gives
			// "font-family:Arial;font-size:12pt;".
			string result = "";
			if (family != "")
			result += "font-family:" + family + ";";

			if (size != -1)
			result += "font-size:" + size + ToString(units) + ";";

			if (weight != HTMLFontWeights.Normal)
			result += "font-weight:" + ToString(weight) + ";";

			if (style != HTMLFontStyles.Normal)
			result += "font-style:" + ToString(style) + ";";

			return result;
		}


		#endregion

		#region To String methods

		public static string ToString( HTMLFontStyles style)
		{
			switch (style) 
			{
				case HTMLFontStyles.Normal:
					return "normal";

				case HTMLFontStyles.Italic:
					return "italic";

				case HTMLFontStyles.Oblique:
					return "oblique"; 

				// Reached only for a value cast outside the enum.
				default: 
					return "normal";
			}
		}

		public static string ToString(HTMLFontWeights weight)
		{
			switch (weight) 
			{
				case HTMLFontWeights.Bold:
					return "bold";

				case HTMLFontWeights.Bolder:
					return "bolder";

				case HTMLFontWeights.Lighter:
					return "lighter";

				case HTMLFontWeights.Normal:
					return "normal";

				// w100 to w900 become the numeric CSS weights 100 to 900.
				case HTMLFontWeights.w100:
					return "100";

				case HTMLFontWeights.w200:
					return "200";

				case HTMLFontWeights.w300:
					return "300";

				case HTMLFontWeights.w400:
					return "400";

				case HTMLFontWeights.w500:
					return "500";

				case HTMLFontWeights.w600:
					return "600";

				case HTMLFontWeights.w700:
					return "700";

				case HTMLFontWeights.w800:
					return "800";

				case HTMLFontWeights.w900:
					return "900"; 

				default: 
					return "normal";
			}
		}



		public static string ToString(System.Drawing.Color color)
		{
			// ColorTranslator.ToHtml returns a colour name for named colours and "#RRGGBB" for
			// others.
			return System.Drawing.ColorTranslator.ToHtml(color);
		}

		public static string ToString( HTMLBorderLocations location)
		{
			switch (location) 
			{
				case HTMLBorderLocations.Bottom:
					return "border-bottom";

				case HTMLBorderLocations.Left:
					return "border-left";

				case HTMLBorderLocations.Right:
					return "border-right";

				case HTMLBorderLocations.Top:
					return "border-top";

				default: 
					return "Border-Left";
			}
		}

		public static string ToString(HTMLBorderStyles style)
		{
		 switch (style) 
		   {
			case HTMLBorderStyles.Dashed:
				return "dashed";

			case HTMLBorderStyles.Dotted:
				return "dotted";

			case HTMLBorderStyles.Double:
				return "double";

			case HTMLBorderStyles.Groove:
				return "groove";

			case HTMLBorderStyles.Hidden:
				return "hidden";

			case HTMLBorderStyles.Inset:
				return "inset";

			case HTMLBorderStyles.None:
				return "none";

			case HTMLBorderStyles.Outset:
				return "outset";

			case HTMLBorderStyles.Ridge:
				return "ridge";

			case HTMLBorderStyles.Solid:
                return "solid";

			// Out-of-range values render as solid.
			default:
				return "solid";
		   }
		}

		public static string ToString(HTMLSizeUnits unit)
		{
			switch (unit)
			{
				case HTMLSizeUnits.Centimeter:
					return "cm";

				case HTMLSizeUnits.Inches:
					return "in";

				case HTMLSizeUnits.Millimeter:
					return "mm";

				case HTMLSizeUnits.Percent:
					return "%";

				case HTMLSizeUnits.Picas:
					return "pc";

				case HTMLSizeUnits.Em:
					return "em";

				case HTMLSizeUnits.Ex:
					return "ex";

				case HTMLSizeUnits.Pixels:
					return "px";

				case HTMLSizeUnits.Point:
					return "pt";

				// Out-of-range units fall back to pixels.
				default:
					return "px";
			}
		}

		public static string ToString(HTMLBorderWidths width)
		{
		 switch (width) 
		   {
			case HTMLBorderWidths.Medium:
				return "medium";
			
			case HTMLBorderWidths.Thick:
                return "thick";
						
			case HTMLBorderWidths.Thin:
				return "thin";
			
			// UserDefined would land here as "medium", but the GetHTMLBorder overload that takes
			// HTMLBorderWidths throws before calling this.
			default:
				return "medium";
		   }
		}

		/// <summary>
		/// Unlike the other overloads, which return lowercase CSS keywords, these names are
		/// returned capitalized.
		/// </summary>
		public static string ToString( HTMLHorizontalAlignments alignment)
		{
			switch (alignment)
			{
				case HTMLHorizontalAlignments.Left:
					return "Left";

				case HTMLHorizontalAlignments.Center:
					return "Center";

				case HTMLHorizontalAlignments.Right:
					return "Right";

				default :
					return "Center";
			}
		}

		public static string ToString( HTMLVerticalAlignments alignment)
		{
			switch (alignment)
			{
				case HTMLVerticalAlignments.Top:
					return "Top";
					
				case HTMLVerticalAlignments.Center:
					return "Center";
					
				case HTMLVerticalAlignments.Bottom:
					return "Bottom";

				default :
					return "Top";
			}
		}
		#endregion
	}

  /// <summary>
  /// The ToString overloads translate these values. No shown code depends on their numeric order.
  /// </summary>
  public enum HTMLHorizontalAlignments
  {
	Left,
	Center,
	Right
  };

  public enum HTMLVerticalAlignments
  {
	Top,
	Center,
	Bottom
  };
	public enum HTMLSizeUnits
	{
		Centimeter,
		Millimeter,
		Inches,
		Point,
		Picas,
		Em,
		Ex,
		Pixels,
		Percent
  };

  public enum HTMLBorderLocations
  {
	Left,
	Right,
	Top,
	Bottom
  };

	public enum HTMLBorderStyles
  {
	None,
	Hidden,
	Solid,
	Dashed,
	Dotted,
	Double,
	Groove,
	Ridge,
	Inset,
	Outset
  };

	/// <summary>
	/// UserDefined marks a width that has no keyword; passing it to the HTMLBorderWidths overload
	/// of GetHTMLBorder throws.
	/// </summary>
	public enum HTMLBorderWidths
  {
	Medium,
	Thin,
	Thick,
	UserDefined
  };

	public enum HTMLFontStyles
	{
		Normal,
		Italic,
		Oblique
	};

	/// <summary>
	/// GetHTMLFont leaves out a font-weight entry only when the weight is Normal.
	/// </summary>
	public enum HTMLFontWeights
	{
		Normal,
		Bold,
		Bolder,
		Lighter,
		w100,
		w200,
		w300,
		w400,
		w500,
		w600,
		w700,
		w800,
		w900
	};



}
