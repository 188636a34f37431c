/*
 * Static catalogue of paper sizes identified by RawKind, plus a "<Default>" sentinel with RawKind
 * -1 that stands for the printer's own default and is kept outside the list. Lookups and
 * comparisons go by RawKind only. Resolve turns a catalogue entry into the matching size a given
 * printer reports.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Linq;

namespace Torvodex.Reporting.Common
{
	public sealed class PaperSizes
	{
		/// <summary>
		/// Built once in the static constructor. Sizes hands out this same list, so a caller that
		/// changes it changes what both Find overloads see.
		/// </summary>
		private static readonly List<PaperSize> sizes;

		private static readonly PaperSize defaultSize;
		public static PaperSize DefaultSize => defaultSize;

	    public static IList<PaperSize> Sizes => sizes;

	    public static PaperSize Find ( int rawKind )
		{
			// The sentinel is not in sizes, so it is tested first: Find(-1) returns defaultSize,
			// and a kind absent from the list returns null.
			if ( DefaultSize.RawKind == rawKind ) {
				return defaultSize;
			}
			return sizes.FirstOrDefault ( size => size.RawKind == rawKind );
		}

		public static PaperSize Find ( PaperKind rawKind )
		{
			// This overload only searches the list and does not test for the sentinel.
			return sizes.FirstOrDefault ( size => size.RawKind == ( int ) rawKind );
		}

		public static PaperSize Resolve ( PrinterSettings settings, PaperSize value )
		{
			// This is a reference comparison, so only the defaultSize instance itself maps to the
			// printer's default page size. Another PaperSize with RawKind -1 goes on to the search
			// below.
			if ( value == defaultSize ) {
				return settings.DefaultPageSettings.PaperSize;
			}
			// A kind the printer does not list gives null, and a null value throws when its
			// RawKind is read.
			return settings.PaperSizes.Cast<PaperSize> ().FirstOrDefault ( size => size.RawKind == value.RawKind );
		}

		/// <summary>
		/// Static overload that compares RawKind only, so names and dimensions are ignored; two
		/// nulls are equal, and one null against a size is not. For example, defaultSize against
		/// the A4 entry compares -1 with the A4 kind and gives false.
		/// </summary>
		public static bool Equals ( PaperSize a, PaperSize b )
		{
			if ( a == null && b == null ) {
				return true;
			}
			if ( a == null || b == null ) {
				return false;
			}
			return a.RawKind == b.RawKind;
		}

		static PaperSizes ()
		{
			// RawKind -1 is what lets Find(int) hand back this instance.
			defaultSize = new PaperSize
			{
				PaperName = "<Default>",
				RawKind = -1
			};

			// Capacity is preset so the list does not grow while the entries below are added;
			// their order here is the order Sizes exposes.
			sizes = new List<PaperSize> ( 80 )
			{
				Create ( PaperKind.A2, "A2" ),
				Create ( PaperKind.A3, "A3" ),
				Create ( PaperKind.A3Extra, "A3 Extra" ),
				Create ( PaperKind.A3ExtraTransverse, "A3 Extra Transverse" ),
				Create ( PaperKind.A3Rotated, "A3 Rotated" ),
				Create ( PaperKind.A3Transverse, "A3 Transverse" ),
				Create ( PaperKind.A4, "A4" ),
				Create ( PaperKind.A4Extra, "A4 Extra" ),
				Create ( PaperKind.A4Plus, "A4 Plus" ),
				Create ( PaperKind.A4Rotated, "A4 Rotated" ),
				Create ( PaperKind.A4Small, "A4 Small" ),
				Create ( PaperKind.A4Transverse, "A4 Transverse" ),
				Create ( PaperKind.A5, "A5" ),
				Create ( PaperKind.A5Extra, "A5 Extra" ),
				Create ( PaperKind.A5Rotated, "A5 Rotated" ),
				Create ( PaperKind.A5Transverse, "A5 Transverse" ),
				Create ( PaperKind.A6, "A6" ),
				Create ( PaperKind.A6Rotated, "A6 Rotated" ),
				Create ( PaperKind.IsoB4, "B4 (ISO)" ),
				Create ( PaperKind.B4, "B4 (JIS)" ),
				Create ( PaperKind.B4JisRotated, "B4 (JIS) Rotated" ),
				Create ( PaperKind.B5Extra, "B5 (ISO) Extra" ),
				Create ( PaperKind.B5, "B5 (JIS)" ),
				Create ( PaperKind.B5JisRotated, "B5 (JIS) Rotated" ),
				Create ( PaperKind.B5Transverse, "B5 (JIS) Transverse" ),
				Create ( PaperKind.B6Jis, "B6 (JIS)" ),
				Create ( PaperKind.B6JisRotated, "B6 (JIS) Rotated" ),
				Create ( PaperKind.CSheet, "C size sheet" ),
				Create ( PaperKind.DSheet, "D size sheet" ),
				Create ( PaperKind.ESheet, "E size sheet" ),
				Create ( PaperKind.ItalyEnvelope, "Envelope" ),
				Create ( PaperKind.B4Envelope, "Envelope B4" ),
				Create ( PaperKind.B5Envelope, "Envelope B5" ),
				Create ( PaperKind.B6Envelope, "Envelope B6" ),
				Create ( PaperKind.C3Envelope, "Envelope C3" ),
				Create ( PaperKind.C4Envelope, "Envelope C4" ),
				Create ( PaperKind.C5Envelope, "Envelope C5" ),
				Create ( PaperKind.C6Envelope, "Envelope C6" ),
				Create ( PaperKind.C65Envelope, "Envelope C65" ),
				Create ( PaperKind.DLEnvelope, "Envelope DL" ),
				Create ( PaperKind.InviteEnvelope, "Envelope Invite" ),
				Create ( PaperKind.MonarchEnvelope, "Envelope Monarch" ),
				Create ( PaperKind.PersonalEnvelope, "6 3/4 Envelope" ),
				Create ( PaperKind.Number9Envelope, "Envelope #9" ),
				Create ( PaperKind.Number10Envelope, "Envelope #10" ),
				Create ( PaperKind.Number11Envelope, "Envelope #11" ),
				Create ( PaperKind.Number12Envelope, "Envelope #12" ),
				Create ( PaperKind.Number14Envelope, "Envelope #14" ),
				Create ( PaperKind.Executive, "Executive" ),
				Create ( PaperKind.GermanLegalFanfold, "German Legal Fanfold" ),
				Create ( PaperKind.GermanStandardFanfold, "German Standard Fanfold" ),
				Create ( PaperKind.USStandardFanfold, "US Standard Fanfold" ),
				Create ( PaperKind.Folio, "Folio" ),
				Create ( PaperKind.JapanesePostcard, "Japanese Postcard" ),
				Create ( PaperKind.JapanesePostcardRotated, "Japanese Postcard Rotated" ),
				Create ( PaperKind.JapaneseDoublePostcard, "Japanese Double Postcard" ),
				Create ( PaperKind.JapaneseDoublePostcardRotated, "Japanese Double Postcard Rotated" ),
				Create ( PaperKind.Ledger, "Ledger" ),
				Create ( PaperKind.Legal, "Legal" ),
				Create ( PaperKind.LegalExtra, "Legal Extra" ),
				Create ( PaperKind.Letter, "Letter" ),
				Create ( PaperKind.LetterExtra, "Letter Extra" ),
				Create ( PaperKind.LetterExtraTransverse, "Letter Extra Transverse" ),
				Create ( PaperKind.LetterPlus, "Letter Plus" ),
				Create ( PaperKind.LetterRotated, "Letter Rotated" ),
				Create ( PaperKind.LetterSmall, "Letter Small" ),
				Create ( PaperKind.LetterTransverse, "Letter Transverse" ),
				Create ( PaperKind.Note, "Note" ),
				Create ( PaperKind.Quarto, "Quarto" ),
				Create ( PaperKind.Statement, "Statement" ),
				Create ( PaperKind.Tabloid, "Tabloid" ),
				Create ( PaperKind.Standard9x11, "9x11" ),
				Create ( PaperKind.Standard10x11, "10x11" ),
				Create ( PaperKind.Standard10x14, "10x14" ),
				Create ( PaperKind.Standard11x17, "11x17" ),
				Create ( PaperKind.Standard12x11, "12x11" ),
				Create ( PaperKind.Standard15x11, "15x11" ),
			};
		}

		private static PaperSize Create ( PaperKind rawKind, string name )
		{
			// Only RawKind and PaperName are set, so width and height keep the defaults of the
			// parameterless PaperSize constructor; matching in this class uses RawKind alone.
			return new PaperSize
			{
				RawKind = ( int ) rawKind,
				PaperName = name
			};
		}
	}
}
