/*
 * Provides a fixed palette of ten named theme colors, each with its own shade entries, built once
 * in the static constructor into a private dictionary keyed by color name. Callers pass the public
 * name constants, such as ColorBlue and LightColor, to GetColorWrapper or GetColor. GetColor first
 * resolves the color, falling back to Turquoise for unknown names, and then looks up the shade.
 * The lowercase getColorWrapper and getColor simply forward to the Pascal-case methods. The
 * returned wrappers are the stored instances, so changes made through them are seen by every later
 * caller.
 */
using System;
using System.Collections.Generic;

namespace Dorveren.ElmeRio.Core.Impl.Common
{
	public static class ThemeManagement
	{
		/// <summary>
		/// Keyed by the color name strings below; the static constructor adds exactly one wrapper
		/// per name, and Add would throw if a name were registered twice.
		/// </summary>
		private static IDictionary<String, ColorWrapper> colorMapping = new Dictionary<String, ColorWrapper> ();

		/// <summary>
		/// These names are the dictionary keys and are matched exactly, case included, so "blue" is
		/// not found and GetColorWrapper falls back to Turquoise.
		/// </summary>
		private static String colorSilver = "Silver";
                private static String colorBlue = "Blue";
                private static String colorTurquoise = "Turquoise";
                private static String colorGreen = "Green";
                private static String colorYellow = "Yellow";
                private static String colorBrown = "Brown";
                private static String colorOrange = "Orange";
                private static String colorRose = "Rose";
                private static String colorRed = "Red";
		private static String colorPurple = "Purple";

		public static String ColorSilver
		{
			get { return colorSilver; }
		}
                public static String ColorBlue
                {
                        get { return colorBlue; }
                }
                public static String ColorTurquoise
                {
                        get { return colorTurquoise; }
                }
                public static String ColorGreen
                {
                        get { return colorGreen; }
                }
                public static String ColorYellow
                {
                        get { return colorYellow; }
                }
                public static String ColorBrown
                {
                        get { return colorBrown; }
                }
                public static String ColorOrange
                {
                        get { return colorOrange; }
                }
                public static String ColorRose
                {
                        get { return colorRose; }
                }
		public static String ColorRed
		{
			get { return colorRed; }
		}
                public static String ColorPurple
                {
                        get { return colorPurple; }
                }

		/// <summary>
		/// Shade keys inside each ColorWrapper; the constructor fills only LightColor and
		/// MediumColor, so DarkColor is exposed but has no entry in any wrapper.
		/// </summary>
		private static String darkColor = "DarkColor";
		private static String mediumColor = "MediumColor";
		private static String lightColor = "LightColor";

		public static String DarkColor
		{
			get { return darkColor; }
		}
		public static String MediumColor
		{
			get { return mediumColor; }
		}
		public static String LightColor
		{
			get { return lightColor; }
		}

		/// <summary>
		/// Runs once before the class is first used, so the table is complete before any lookup.
		/// </summary>
		static ThemeManagement ()
		{
			// Each block builds a fresh ColorWrapper, because reusing one would make several color
			// names share, and overwrite, the same shade dictionary.
			ColorInfo colorInfo = new ColorInfo (0x77, 0x77, 0x77);
			ColorInfo lightColorInfo = new ColorInfo (0xb8, 0xb8, 0xb8);
			ColorWrapper mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
			colorMapping.Add (colorSilver, mappings);
			
			colorInfo = new ColorInfo (0x6a, 0x7f, 0xb8);
			lightColorInfo = new ColorInfo (0xc3, 0xcc, 0xe3);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorBlue, mappings);

			colorInfo = new ColorInfo (0xab, 0xcc, 0xcc);
			lightColorInfo = new ColorInfo (0x56, 0x94, 0x9e);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorTurquoise, mappings);

			colorInfo = new ColorInfo (0x94, 0xb2, 0x28);
			lightColorInfo = new ColorInfo (0xce, 0xdd, 0x6f);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorGreen, mappings);

			colorInfo = new ColorInfo (0xff, 0xcc, 0x33);
			lightColorInfo = new ColorInfo (0xff, 0xef, 0xa3);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorYellow, mappings);

			colorInfo = new ColorInfo (0xba, 0x8b, 0x08);
			lightColorInfo = new ColorInfo (0xe2, 0xd3, 0x7f);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorBrown, mappings);

			colorInfo = new ColorInfo (0xdb, 0x84, 0x3c);
			lightColorInfo = new ColorInfo (0xff, 0xee, 0xbb);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorOrange, mappings);

			colorInfo = new ColorInfo (0xd8, 0x6b, 0x5a);
			lightColorInfo = new ColorInfo (0xcc, 0xcc, 0xcc);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorRose, mappings);

			colorInfo = new ColorInfo (0x99, 0x00, 0x00);
			lightColorInfo = new ColorInfo (0xb3, 0xb3, 0x9d);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorRed, mappings);

			colorInfo = new ColorInfo (0x88, 0x77, 0xac);
			lightColorInfo = new ColorInfo (0xdc, 0xd6, 0xe5);
			mappings = new ColorWrapper ();
			mappings.ColorInfo [lightColor] = lightColorInfo;
			mappings.ColorInfo [mediumColor] = colorInfo;
                        colorMapping.Add (colorPurple, mappings);
		}

		
		/// <summary>
		/// Forwards unchanged to GetColorWrapper, including its Turquoise fallback.
		/// </summary>
		[Obsolete]
		public static ColorWrapper getColorWrapper (String color)
		{
			return GetColorWrapper (color);
		}

		/// <summary>
		/// Unknown names return the Turquoise wrapper instead of null, so callers always get a
		/// wrapper; a null name makes ContainsKey throw ArgumentNullException.
		/// </summary>
		public static ColorWrapper GetColorWrapper (String color)
		{
			if (colorMapping.ContainsKey (color))
			{
				return colorMapping [color];
			}

			return colorMapping [colorTurquoise];
		}

		
		/// <summary>
		/// Forwards unchanged to GetColor, so it has the same fallback and the same null result.
		/// </summary>
		[Obsolete]
		public static ColorInfo getColor (String color, String shade)
		{
			return GetColor (color, shade);
		}

		/// <summary>
		/// Resolves the color first, so the fallback applies here too: GetColor("Pink", LightColor)
		/// returns Turquoise's light entry. A shade the wrapper lacks, such as DarkColor, returns
		/// null.
		/// </summary>
		public static ColorInfo GetColor (String color, String shade)
		{
			ColorWrapper wrapper = GetColorWrapper (color);
			if (wrapper.ColorInfo.ContainsKey (shade))
			{
				return wrapper.ColorInfo [shade];
			}

			return null;
		}
	}
}
