/*
 * Gathers integer codes for spreadsheet options into one Constants enum, grouped only by name
 * prefix, plus a ColorTableIndex pair that bounds a range. Because the families share one enum,
 * equal numbers recur across unrelated members, which affects any conversion from a value back to
 * a name.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System.Windows.Forms;

    /// <summary>
    /// cindFirst and cindLast bound an inclusive span of 64 indices, from 1 to 0x40.
    /// </summary>
    public enum ColorTableIndex
    {
        cindFirst = 1,
        cindLast = 0x40
    }

    /// <summary>
    /// Many members share a value: adA1, adAdapt, adWhite and adPortrait all equal 1. Enum.ToString
    /// or Enum.GetName on such a value may return any of the matching names, so compare by value,
    /// not by name.
    /// </summary>
    public enum Constants
    {
        adA1 = 1,
        adAdapt = 1,
        adAutoFillArithmetic = 0,
        adAutoFillAutomatic = 3,
        adAutoFillDate = 2,
        adAutoFillDay = 0,
        adAutoFillGeometric = 1,
        adAutoFillMonth = 2,
        adAutoFillWorkday = 1,
        adAutoFillYear = 3,
        adBitmap = 2,
        adBlack = 2,
        adBlue = 7,
        adBlueGreen = 14,
        /// <summary>
        /// The border members from adBorderLeft to adBorderHCenter are the single bits 1, 2, 4, 8,
        /// 0x10 and 0x20, and adBorderAll is their sum, 0x3f. For example, adBorderLeft |
        /// adBorderBottom gives 9, but with no Flags attribute ToString on 9 yields an unrelated
        /// name such as adPaperA4 or adDarkGreen.
        /// </summary>
        adBorderAll = 0x3f,
        adBorderBottom = 8,
        adBorderHCenter = 0x20,
        adBorderLeft = 1,
        adBorderRight = 4,
        adBorderTop = 2,
        adBorderVCenter = 0x10,
        adBoth = 3,
        adBrown = 12,
        adCellTypeLastCell = 0,
        adClockWise = 0x300,
        adCounterClockWise = 0x200,
        adCSV = 7,
        adDarkBlue = 11,
        adDarkGreen = 9,
        adDarkGrey = 0x10,
        adDarkRed = 10,
        adDash = 2,
        adDash2Dot = 4,
        adDashDot = 3,
        adDot = 1,
        adDouble = 6,
        adEditorArc = 0x4e5a,
        adEditorArrow = 0x4e58,
        adEditorCircle = 0x4e49,
        adEditorEmptyArc = 0x4e5b,
        adEditorEmptyCircle = 0x4e57,
        adEditorEmptyPolygon = 0x4e59,
        adEditorEmptyRect = 0x4e56,
        adEditorLine = 0x4e4a,
        adEditorPicture = 0x4e5d,
        adEditorPolygon = 0x4e51,
        adEditorRect = 0x4e48,
        adEditorSelect = 0x4e47,
        adEditorText = 0x4e53,
        adFillNone = 0x18,
        adFillSolid = 1,
        adFreeFloating = 3,
        adGrey = 15,
        adHairline = 5,
        /// <summary>
        /// Horizontal alignment codes stay within 0 to 5, vertical ones are multiples of 0x10 up to
        /// 0x30, and the rotation codes sit at 0x100 and above, so the three sets use disjoint
        /// bits.
        /// </summary>
        adHAlignCenter = 2,
        adHAlignFill = 4,
        adHAlignGeneral = 0,
        adHAlignJustify = 5,
        adHAlignLeft = 1,
        adHAlignRight = 3,
        adHorizontal = 1,
        adLandscape = 2,
        adLightBlue = 6,
        adLightGreen = 5,
        adMagenta = 8,
        adMaximized = 1,
        adMinimized = 2,
        adMove = 2,
        adMoveAndSize = 1,
        /// <summary>
        /// adNone shares 0 with adNoRotation, adNormal, adR1C1, adVAlignTop, adHAlignGeneral and
        /// adCellTypeLastCell among others, so default(Constants) equals each of them.
        /// </summary>
        adNone = 0,
        adNoRotation = 0,
        adNormal = 0,
        adPaper10X14 = 0x10,
        adPaper11X17 = 0x11,
        adPaperA3 = 8,
        adPaperA4 = 9,
        adPaperA4SMALL = 10,
        adPaperA5 = 11,
        adPaperB4 = 12,
        adPaperB5 = 13,
        adPaperCSHEET = 0x18,
        adPaperDSHEET = 0x19,
        adPaperENV_10 = 20,
        adPaperENV_11 = 0x15,
        adPaperENV_12 = 0x16,
        adPaperENV_14 = 0x17,
        adPaperENV_9 = 0x13,
        adPaperENV_B4 = 0x21,
        adPaperENV_B5 = 0x22,
        adPaperENV_B6 = 0x23,
        adPaperENV_C3 = 0x1d,
        adPaperENV_C4 = 30,
        adPaperENV_C5 = 0x1c,
        adPaperENV_C6 = 0x1f,
        adPaperENV_C65 = 0x20,
        adPaperENV_DL = 0x1b,
        adPaperENV_ITALY = 0x24,
        adPaperENV_MONARCH = 0x25,
        adPaperENV_PERSONAL = 0x26,
        adPaperESHEET = 0x1a,
        adPaperEXECUTIVE = 7,
        adPaperFANFOLD_LGL_GERMAN = 0x29,
        adPaperFANFOLD_STD_GERMAN = 40,
        adPaperFANFOLD_US = 0x27,
        adPaperFOLIO = 14,
        adPaperLEDGER = 4,
        adPaperLEGAL = 5,
        adPaperLETTER = 1,
        adPaperLETTERSMALL = 2,
        adPaperNOTE = 0x12,
        adPaperQUARTO = 15,
        adPaperSTATEMENT = 6,
        adPaperTABLOID = 3,
        adPicture = -4147,
        adPortrait = 1,
        adPrinter = 2,
        adR1C1 = 0,
        adRed = 3,
        adScreen = 1,
        adSheet = 4,
        adSingle = 8,
        adSolid = 0x10,
        adText = 6,
        adTopToBottom = 0x100,
        adTriple = 7,
        adVAlignBottom = 0x20,
        adVAlignCenter = 0x10,
        adVAlignJustify = 0x30,
        adVAlignTop = 0,
        adVertical = 2,
        adViolett = 13,
        adWhite = 1,
        adXLS95 = 4,
        adXLS97 = 2,
        adXLT95 = 5,
        adXLT97 = 3,
        adYellow = 4
    }
}
