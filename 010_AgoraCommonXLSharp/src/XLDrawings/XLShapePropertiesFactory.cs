/*
 * Copies the option entries of an Escher OPT record into the typed fields of an XLShapeProperties
 * object. ReadProperties walks the record's options in index order and maps each raw ID onto the
 * XLShapeOptions enumeration. A single switch then writes the converted value into one of the
 * property groups on the target: Transform, Protection, Text, GeoText, Blip, Fill, Line, Shadow,
 * Perspective, ThreeD, ThreeDStyle, Misc or Callout. Values are converted in a few fixed ways: raw
 * integers, unchecked enum casts, 16.16 fixed-point numbers divided by FixedToDoubleNumerator,
 * ARGB colours, strings decoded from byte arrays, and packed bit fields split into booleans. The
 * caller supplies an already-built properties object whose groups are non-null. Only fields for
 * options that appear are overwritten, so anything absent keeps its previous value.
 */
using Agora.Common.XLSharp.Read.Records.Escher;
using System;

namespace Agora.Common.XLSharp.XLDrawings
{
    /// <summary>
    /// The class keeps no instance state; callers use the constant and the static method directly.
    /// </summary>
    internal class XLShapePropertiesFactory
    {
        /// <summary>
        /// Divisor for 16.16 fixed-point values, where the 32-bit integer counts units of 1/65536.
        /// So 0x00018000 (98304) becomes 98304 / 65536.0 = 1.5, and -65536 becomes -1.0. The double
        /// literal forces floating-point division; an integer divisor would truncate 98304 / 65536
        /// to 1.
        /// </summary>
        public const double FixedToDoubleNumerator = 65536.0;

        /// <summary>
        /// Applies every recognised option of the record to properties in place and returns
        /// nothing. Options are applied in index order, so when the same ID appears twice the later
        /// entry wins. IDs that match no case are skipped without error. Both arguments and each
        /// property group a case reaches are dereferenced without checks, so a null there raises
        /// NullReferenceException.
        /// </summary>
        internal static void ReadProperties(EscherOptRecord options, XLShapeProperties properties)
        {
            EscherOption option = null;
            // Indices run from 0 to OptionCount - 1. With an OptionCount of zero the body never
            // runs and properties is left exactly as passed in.
            for (int i = 0; i < options.OptionCount; i++)
            {
                // The loop does not filter by ID, so every entry fetched here goes through the
                // switch below.
                option = options.GetOptionAt(i);
                // C# does not validate enum casts, so an ID with no named member still produces a
                // value. It simply matches no case.
                var optionId = (XLShapeOptions)option.ID;
                // Each case writes one group of fields. There is no default branch, so
                // unrecognised IDs leave properties unchanged.
                switch (optionId)
                {
                    // Rotation is 16.16 fixed point: a stored 0x005A0000 (5898240) becomes 5898240
                    // / 65536 = 90.0. Negative stored integers give negative results.
                    case XLShapeOptions.Rotation:
                        properties.Transform.Rotation = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    // Nine protection flags are packed into bits 0x1 through 0x100, one boolean
                    // per bit. Each flag is assigned either true or false, so this option fully
                    // replaces earlier protection values. Example: 0x41 sets LockAgainstGrouping
                    // (0x1) and LockPosition (0x40) and clears the other seven. Bits above 0x100
                    // are not read.
                    case XLShapeOptions.ProtectionBools:
                        properties.Protection.LockAgainstGrouping = ((int)option.Value & 0x1) != 0;
                        properties.Protection.LockAdjustHandles = ((int)option.Value & 0x2) != 0;
                        properties.Protection.LockText = ((int)option.Value & 0x4) != 0;
                        properties.Protection.LockVertices = ((int)option.Value & 0x8) != 0;
                        properties.Protection.LockCropping = ((int)option.Value & 0x10) != 0;
                        properties.Protection.LockAgainstSelect = ((int)option.Value & 0x20) != 0;
                        properties.Protection.LockPosition = ((int)option.Value & 0x40) != 0;
                        properties.Protection.LockAspectRatio = ((int)option.Value & 0x80) != 0;
                        properties.Protection.LockRotation = ((int)option.Value & 0x100) != 0;
                        break;
                    // TXID and the four text margins are copied as raw integers with no unit
                    // conversion or fixed-point scaling.
                    case XLShapeOptions.TXID:
                        properties.Text.TXID = (int)option.Value;
                        break;
                    case XLShapeOptions.TextMarginLeft:
                        properties.Text.TextMarginLeft = (int)option.Value;
                        break;
                    case XLShapeOptions.TextMarginTop:
                        properties.Text.TextMarginTop = (int)option.Value;
                        break;
                    case XLShapeOptions.TextMarginRight:
                        properties.Text.TextMarginRight = (int)option.Value;
                        break;
                    case XLShapeOptions.TextMarginBottom:
                        properties.Text.TextMarginBottom = (int)option.Value;
                        break;
                    // The wrap, anchor, flow and direction values are cast to their enums without
                    // range checks. An unknown number is kept as an unnamed enum value rather than
                    // rejected.
                    case XLShapeOptions.WrapText:
                        properties.Text.WrapMode = (XLTextWrapModes)(int)option.Value;
                        break;
                    case XLShapeOptions.ScaleText:
                        properties.Text.ScaleText = (int)option.Value;
                        break;
                    case XLShapeOptions.AnchorText:
                        properties.Text.AnchorText = (XLTextAnchors)(int)option.Value;
                        break;
                    case XLShapeOptions.TextFlow:
                        properties.Text.TextFlow = (XLTextFlows)(int)option.Value;
                        break;
                    case XLShapeOptions.FontDirection:
                        properties.Text.FontDirection = (XLFontDirection)(int)option.Value;
                        break;
                    case XLShapeOptions.TextDirection:
                        properties.Text.TextDirection = (XLTextDirection)(int)option.Value;
                        break;
                    // Five text flags occupy bits 0x1 to 0x10. For example, 0x6 sets
                    // FitShapeToText and RotateText and clears FitTextToShape, AutoTextMargin and
                    // SelectText.
                    case XLShapeOptions.TextBools:
                        properties.Text.FitTextToShape = ((int)option.Value & 0x1) != 0;
                        properties.Text.FitShapeToText = ((int)option.Value & 0x2) != 0;
                        properties.Text.RotateText = ((int)option.Value & 0x4) != 0;
                        properties.Text.AutoTextMargin = ((int)option.Value & 0x8) != 0;
                        properties.Text.SelectText = ((int)option.Value & 0x10) != 0;
                        break;
                    // String options carry their text as a byte array, so Value is cast to byte[]
                    // here. After decoding, TrimEnd strips trailing '\0' characters so a stored
                    // terminator does not end up in the text; nulls in the middle of the string
                    // are kept.
                    case XLShapeOptions.GeoTextUnicode:
                        properties.GeoText.TextUnicode = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;
                    // The RTF text is decoded with the ASCII helper rather than the Unicode one
                    // used for the other strings, then trimmed of trailing '\0' the same way.
                    case XLShapeOptions.GeoTextRTF:
                        properties.GeoText.TextRTF = Helpers.StringHelper.getASCIIString((byte[])option.Value).TrimEnd('\0');
                        break;
                    case XLShapeOptions.GeoTextAlignment:
                        properties.GeoText.TextAlignment = (XLGeoTextAlignments)(int)option.Value;
                        break;
                    // The point size is stored as a raw integer, while the spacing below is 16.16
                    // fixed point: 0x00010000 gives 1.0 and 0x00008000 gives 0.5.
                    case XLShapeOptions.GeoTextPointSize:
                        properties.GeoText.TextPointSize = (int)option.Value;
                        break;
                    case XLShapeOptions.GeoTextSpacing:
                        properties.GeoText.TextSpacing = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.GeoTextFont:
                        properties.GeoText.FontFamilyName = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;
                    // GeoText packs sixteen flags into the low sixteen bits. They are tested from
                    // the highest bit (0x8000, IsReverseRowOrder) down to the lowest (0x0001,
                    // IsStrikeThrough). Example: 0x0030 sets IsBold (0x20) and IsItalic (0x10) and
                    // clears the other fourteen. Bits above 0x8000 are not read.
                    case XLShapeOptions.GeoTextBools:
                        properties.GeoText.IsReverseRowOrder = ((int)option.Value & 0x8000) != 0;
                        properties.GeoText.HasTextEffect = ((int)option.Value & 0x4000) != 0;
                        properties.GeoText.RotateCharacters = ((int)option.Value & 0x2000) != 0;
                        properties.GeoText.KernCharacters = ((int)option.Value & 0x1000) != 0;
                        properties.GeoText.Tight = ((int)option.Value & 0x0800) != 0;
                        properties.GeoText.Stretch = ((int)option.Value & 0x0400) != 0;
                        properties.GeoText.ShrinkFit = ((int)option.Value & 0x0200) != 0;
                        properties.GeoText.BestFit = ((int)option.Value & 0x0100) != 0;
                        properties.GeoText.Normalize = ((int)option.Value & 0x0080) != 0;
                        properties.GeoText.NoMeasure = ((int)option.Value & 0x0040) != 0;
                        properties.GeoText.IsBold = ((int)option.Value & 0x0020) != 0;
                        properties.GeoText.IsItalic = ((int)option.Value & 0x0010) != 0;
                        properties.GeoText.IsUnderline = ((int)option.Value & 0x0008) != 0;
                        properties.GeoText.IsShadow = ((int)option.Value & 0x0004) != 0;
                        properties.GeoText.IsSmallCaps = ((int)option.Value & 0x0002) != 0;
                        properties.GeoText.IsStrikeThrough = ((int)option.Value & 0x0001) != 0;
                        break;
                    // The four crop values are copied as raw integers; no fixed-point division is
                    // applied to them here.
                    case XLShapeOptions.CropFromTop:
                        properties.Blip.CropFromTop = (int)option.Value;
                        break;
                    case XLShapeOptions.CropFromLeft:
                        properties.Blip.CropFromLeft = (int)option.Value;
                        break;
                    case XLShapeOptions.CropFromRight:
                        properties.Blip.CropFromRight = (int)option.Value;
                        break;
                    case XLShapeOptions.CropFromBottom:
                        properties.Blip.CropFromBottom = (int)option.Value;
                        break;
                    // PIB is an integer identifier copied as is. The matching name is decoded and
                    // trimmed like the other Unicode strings, and the flags are cast to
                    // XLBlipFlags without validation.
                    case XLShapeOptions.PIB:
                        properties.Blip.PIB = (int)option.Value;
                        break;
                    case XLShapeOptions.PIBName:
                        properties.Blip.PIBName = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;
                    case XLShapeOptions.PIBFlags:
                        properties.Blip.PIBFlags = (XLBlipFlags)(int)option.Value;
                        break;
                    case XLShapeOptions.PictureTransparent:
                        properties.Blip.PictureTransparent = (int)option.Value;
                        break;
                    case XLShapeOptions.PictureContrast:
                        properties.Blip.PictureContrast = (int)option.Value;
                        break;
                    // Among the picture adjustments only gamma is treated as 16.16 fixed point, so
                    // 0x00020000 gives 2.0. Transparency, contrast and brightness stay raw
                    // integers.
                    case XLShapeOptions.PictureGamma:
                        properties.Blip.PictureGamma = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.PictureBrightness:
                        properties.Blip.PictureBrightness = (int)option.Value;
                        break;
                    case XLShapeOptions.PictureID:
                        properties.Blip.PictureID = (int)option.Value;
                        break;
                    // Color.FromArgb(int) reads the integer as 0xAARRGGBB, taking the top byte as
                    // alpha. So a stored 0x00FF0000 gives red 255 with alpha 0, and -16777216
                    // (0xFF000000) gives opaque black. Every colour option in this method uses the
                    // same conversion.
                    case XLShapeOptions.PictureFillColour:
                        properties.Blip.PictureFillColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.PictureLineColour:
                        properties.Blip.PictureLineColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.PictureDoubleShadowColour:
                        properties.Blip.PictureDoubleShadowColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    // The print picture mirrors the display picture: an integer ID, a trimmed
                    // Unicode name and XLBlipFlags, each set only if its own option is present.
                    case XLShapeOptions.PIBPrint:
                        properties.Blip.PIBPrint = (int)option.Value;
                        break;
                    case XLShapeOptions.PIBPrintName:
                        properties.Blip.PIBPrintName = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;
                    case XLShapeOptions.PIBPrintFlags:
                        properties.Blip.PIBPrintFlags = (XLBlipFlags)(int)option.Value;
                        break;
                    // Four picture flags sit in bits 0x1 to 0x8. For example, 0x4 sets
                    // IsPictureGray alone and clears IsPictureActive, IsPictureBiLevel and
                    // NoHitTest.
                    case XLShapeOptions.BlipBools:
                        properties.Blip.IsPictureActive = ((int)option.Value & 0x1) != 0;
                        properties.Blip.IsPictureBiLevel = ((int)option.Value & 0x2) != 0;
                        properties.Blip.IsPictureGray = ((int)option.Value & 0x4) != 0;
                        properties.Blip.NoHitTest = ((int)option.Value & 0x8) != 0;
                        break;
                    case XLShapeOptions.FillType:
                        properties.Fill.Type = (XLFillTypes)(int)option.Value;
                        break;
                    case XLShapeOptions.FillColour:
                        properties.Fill.Colour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    // Fill opacity is 16.16 fixed point, so 0x00010000 gives 1.0 and 0x00008000
                    // gives 0.5. The background opacity below uses the same scaling.
                    case XLShapeOptions.FillOpacity:
                        properties.Fill.Opacity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.FillBackgroundColour:
                        properties.Fill.BackgroundColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.FillBackgroundOpacity:
                        properties.Fill.BackgroundOpacity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    // The black-and-white view option goes through FromArgb like the real colours
                    // and is stored as a colour in BWViewColour.
                    case XLShapeOptions.FillBlackWhiteMods:
                        properties.Fill.BWViewColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.FillBlip:
                        properties.Fill.BlipID = (int)option.Value;
                        break;
                    case XLShapeOptions.FillBlipName:
                        properties.Fill.BlipName = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;
                    case XLShapeOptions.FillBlipFlags:
                        properties.Fill.BlipFlags = (XLBlipFlags)(int)option.Value;
                        break;
                    // Fill width and height stay raw integers. The angle, focus and To* values
                    // that follow are divided by 65536; for example, a FillAngle of -2949120
                    // becomes -45.0.
                    case XLShapeOptions.FillWidth:
                        properties.Fill.Width = (int)option.Value;
                        break;
                    case XLShapeOptions.FillHeight:
                        properties.Fill.Height = (int)option.Value;
                        break;
                    case XLShapeOptions.FillAngle:
                        properties.Fill.Angle = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.FillFocus:
                        properties.Fill.Focus = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.FillToLeft:
                        properties.Fill.ToLeft = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.FillToTop:
                        properties.Fill.ToTop = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.FillToRight:
                        properties.Fill.ToRight = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.FillToBottom:
                        properties.Fill.ToBottom = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    // The fill rectangle edges are copied as raw integers. Case order in a switch
                    // has no effect, so Bottom appearing before Right changes nothing.
                    case XLShapeOptions.FillRectLeft:
                        properties.Fill.RectLeft = (int)option.Value;
                        break;
                    case XLShapeOptions.FillRectTop:
                        properties.Fill.RectTop = (int)option.Value;
                        break;
                    case XLShapeOptions.FillRectBottom:
                        properties.Fill.RectBottom = (int)option.Value;
                        break;
                    case XLShapeOptions.FillRectRight:
                        properties.Fill.RectRight = (int)option.Value;
                        break;

                    // The measurement type and shade type are unchecked enum casts. The shade
                    // preset and both pairs of origins stay integers and, unlike the To* values,
                    // are not divided by 65536.
                    case XLShapeOptions.FillMeasureMode:
                        properties.Fill.MeasurementType = (XLMeasurementTypes)(int)option.Value;
                        break;
                    case XLShapeOptions.FillShadePreset:
                        properties.Fill.ShadePreset = (int)option.Value;
                        break;
                    case XLShapeOptions.FillOriginX:
                        properties.Fill.OriginX = (int)option.Value;
                        break;
                    case XLShapeOptions.FillOriginY:
                        properties.Fill.OriginY = (int)option.Value;
                        break;
                    case XLShapeOptions.FillShapeOriginX:
                        properties.Fill.ShapeOriginX = (int)option.Value;
                        break;
                    case XLShapeOptions.FillShapeOriginY:
                        properties.Fill.ShapeOriginY = (int)option.Value;
                        break;
                    case XLShapeOptions.FillShadeType:
                        properties.Fill.ShadeType = (XLShadeTypes)(int)option.Value;
                        break;
                    // Five fill flags sit in bits 0x1 to 0x10. For example, 0x10 alone sets
                    // IsFilled and clears IsNoFillHitTest, IsUseRect, IsShape and IsHitTestFill.
                    case XLShapeOptions.FillBools:
                        properties.Fill.IsNoFillHitTest = ((int)option.Value & 0x1) != 0;
                        properties.Fill.IsUseRect = ((int)option.Value & 0x2) != 0;
                        properties.Fill.IsShape = ((int)option.Value & 0x4) != 0;
                        properties.Fill.IsHitTestFill = ((int)option.Value & 0x8) != 0;
                        properties.Fill.IsFilled = ((int)option.Value & 0x10) != 0;
                        break;
                    // Line colours use the same FromArgb conversion. Line opacity is 16.16 fixed
                    // point, so 0x00004000 gives 0.25.
                    case XLShapeOptions.LineColour:
                        properties.Line.Colour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.LineOpacity:
                        properties.Line.Opacity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.LineBackgroundColour:
                        properties.Line.BackgroundColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.LineBWViewMods:
                        properties.Line.BWViewMods = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.LineType:
                        properties.Line.Type = (XLLineTypes)(int)option.Value;
                        break;
                    // The line fill picture is described by an integer ID, a Unicode name,
                    // XLBlipFlags, integer width and height, and a measurement type cast to
                    // XLMeasurementTypes.
                    case XLShapeOptions.LineFillBlip:
                        properties.Line.FillBlipID = (int)option.Value;
                        break;
                    case XLShapeOptions.LineFillBlipName:
                        properties.Line.FillBlipName = Helpers.StringHelper.getUnicodeString((byte[])option.Value);
                        break;
                    case XLShapeOptions.LineFillBlipFlags:
                        properties.Line.FillBlipFlags = (XLBlipFlags)(int)option.Value;
                        break;
                    case XLShapeOptions.LineFillWidth:
                        properties.Line.FillWidth = (int)option.Value;
                        break;
                    case XLShapeOptions.LineFillHeight:
                        properties.Line.FillHeight = (int)option.Value;
                        break;
                    case XLShapeOptions.LineFillMeasurements:
                        properties.Line.FillMeasureType = (XLMeasurementTypes)(int)option.Value;
                        break;
                    // Width and miter limit are raw integers. The style, dashing, arrow, join and
                    // cap values that follow are enum casts with no range check.
                    case XLShapeOptions.LineWidth:
                        properties.Line.Width = (int)option.Value;
                        break;
                    case XLShapeOptions.LineMiterLimit:
                        properties.Line.MiterLimit = (int)option.Value;
                        break;
                    case XLShapeOptions.LineStyle:
                        properties.Line.Style = (XLLineStyle)(int)option.Value;
                        break;
                    case XLShapeOptions.LineDashing:
                        properties.Line.Dashing = (XLLineDashing)(int)option.Value;
                        break;
                    // Each arrow takes three separate options (head, length and width). These are
                    // read independently, so a record may set some of them without the others.
                    case XLShapeOptions.LineStartArrowHead:
                        properties.Line.StartArrowHead = (XLLineEnd)(int)option.Value;
                        break;
                    case XLShapeOptions.LineStartArrowLength:
                        properties.Line.StartArrowLength = (XLLineEndLength)(int)option.Value;
                        break;
                    case XLShapeOptions.LineStartArrowWidth:
                        properties.Line.StartArrowWidth = (XLLineEndWidth)(int)option.Value;
                        break;
                    case XLShapeOptions.LineEndArrowHead:
                        properties.Line.EndArrowHead = (XLLineEnd)(int)option.Value;
                        break;
                    case XLShapeOptions.LineEndArrowLength:
                        properties.Line.EndArrowLength = (XLLineEndLength)(int)option.Value;
                        break;
                    case XLShapeOptions.LineEndArrowWidth:
                        properties.Line.EndArrowWidth = (XLLineEndWidth)(int)option.Value;
                        break;
                    case XLShapeOptions.LineJoinStyle:
                        properties.Line.JoinStyle = (XLLineJoin)(int)option.Value;
                        break;
                    case XLShapeOptions.LineEndCapStyle:
                        properties.Line.EndCapStyle = (XLLineCap)(int)option.Value;
                        break;
                    // Five line flags sit in bits 0x1 to 0x10. For example, 0x18 sets IsLine and
                    // IsArrowHeadsOK and clears the remaining three.
                    case XLShapeOptions.LineBools:
                        properties.Line.IsNoLineDrawDash = ((int)option.Value & 0x1) != 0;
                        properties.Line.IsFillShape = ((int)option.Value & 0x2) != 0;
                        properties.Line.IsHitTestLine = ((int)option.Value & 0x4) != 0;
                        properties.Line.IsLine = ((int)option.Value & 0x8) != 0;
                        properties.Line.IsArrowHeadsOK = ((int)option.Value & 0x10) != 0;
                        break;
                    // The shadow type is an enum cast, and the three colour options use FromArgb.
                    // Opacity is divided by 65536, while both pairs of offsets are kept as raw
                    // integers.
                    case XLShapeOptions.ShadowType:
                        properties.Shadow.Type = (XLShadowTypes)(int)option.Value;
                        break;
                    case XLShapeOptions.ShadowColour:
                        properties.Shadow.Colour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.ShadowHighlight:
                        properties.Shadow.HighlightColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.ShadowBWViewMods:
                        properties.Shadow.BwViewMods = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.ShadowOpacity:
                        properties.Shadow.Opacity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowOffsetX:
                        properties.Shadow.OffsetX = ((int)option.Value);
                        break;
                    case XLShapeOptions.ShadowOffsetY:
                        properties.Shadow.OffsetY = (int)option.Value;
                        break;
                    case XLShapeOptions.ShadowSecondOffsetX:
                        properties.Shadow.SecondOffsetX = (int)option.Value;
                        break;
                    case XLShapeOptions.ShadowSecondOffsetY:
                        properties.Shadow.SecondOffsetY = (int)option.Value;
                        break;
                    // The four shadow scale terms and the two perspective terms are 16.16 fixed
                    // point; for example, 0x00010000 in ScaleXToX gives 1.0. Weight and origins
                    // below stay integers.
                    case XLShapeOptions.ShadowScaleXToX:
                        properties.Shadow.ScaleXToX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowScaleXToY:
                        properties.Shadow.ScaleXToY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowScaleYToX:
                        properties.Shadow.ScaleYToX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowScaleYToY:
                        properties.Shadow.ScaleYToY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowPerspectiveX:
                        properties.Shadow.PerspectiveX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowPerspectiveY:
                        properties.Shadow.PerspectiveY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ShadowWeight:
                        properties.Shadow.Weight = (int)option.Value;
                        break;
                    case XLShapeOptions.ShadowOriginX:
                        properties.Shadow.OriginX = ((int)option.Value);
                        break;

                    case XLShapeOptions.ShadowOriginY:
                        properties.Shadow.OriginY = ((int)option.Value);
                        break;
                    // Only two shadow flags are read: 0x1 goes to IsShadowObsured and 0x2 to
                    // IsShadow. A value of 0x2 turns the shadow on and clears the other flag.
                    case XLShapeOptions.ShadowBools:
                        properties.Shadow.IsShadowObsured = ((int)option.Value & 0x1) != 0;
                        properties.Shadow.IsShadow = ((int)option.Value & 0x2) != 0;
                        break;
                    // Perspective follows the shadow pattern. Offsets, PerspectiveX/Y, weight and
                    // origins are kept as integers, and the four scale terms are 16.16 fixed
                    // point.
                    case XLShapeOptions.PerspectiveType:
                        properties.Perspective.Type = (XLPerspectiveTypes)(int)option.Value;
                        break;
                    case XLShapeOptions.PerspectiveOffsetX:
                        properties.Perspective.OffsetX = ((int)option.Value);
                        break;
                    case XLShapeOptions.PerspectiveOffsetY:
                        properties.Perspective.OffsetY = ((int)option.Value);
                        break;
                    case XLShapeOptions.PerspectiveScaleXToX:
                        properties.Perspective.ScaleXToX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.PerspectiveScaleXToY:
                        properties.Perspective.ScaleXToY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.PerspectiveScaleYToX:
                        properties.Perspective.ScaleYToX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.PerspectiveScaleYToY:
                        properties.Perspective.ScaleYToY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.PerspectiveX:
                        properties.Perspective.PerspectiveX = ((int)option.Value);
                        break;
                    case XLShapeOptions.PerspectiveY:
                        properties.Perspective.PerspectiveY = ((int)option.Value);
                        break;
                    case XLShapeOptions.PerspectiveWeight:
                        properties.Perspective.Weight = ((int)option.Value);
                        break;
                    case XLShapeOptions.PerspectiveOriginX:
                        properties.Perspective.OriginX = ((int)option.Value);
                        break;

                    case XLShapeOptions.PerspectiveOriginY:
                        properties.Perspective.OriginY = ((int)option.Value);
                        break;
                    // Only bit 0x1 is read here, setting IsPerspective; all higher bits are
                    // ignored.
                    case XLShapeOptions.PerspectiveBools:
                        properties.Perspective.IsPerspective = ((int)option.Value & 0x1) != 0;
                        break;
                    // Specular and diffuse amounts are 16.16 fixed point. Shininess, edge
                    // thickness, the extrusion distances and the extrude plane are copied as
                    // integers.
                    case XLShapeOptions.ThreeDSpecularAmount:
                        properties.ThreeD.SpecularAmount = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDDiffuseAmount:
                        properties.ThreeD.DiffuseAmount = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDShininess:
                        properties.ThreeD.Shininess = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDEdgeThickness:
                        properties.ThreeD.EdgeThickness = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDExtrudeForward:
                        properties.ThreeD.ExtrudeForward = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDExtrudeBackwards:
                        properties.ThreeD.ExtrudeBackwards = ((int)option.Value);
                        break;

                    case XLShapeOptions.ThreeDExtrudePlane:
                        properties.ThreeD.ExtrudePlane = ((int)option.Value);
                        break;
                    // The extrusion colour and the black-and-white modifier both go through
                    // FromArgb, with the top byte taken as alpha.
                    case XLShapeOptions.ThreeDExtrusionColour:
                        properties.ThreeD.ExtrusionColour = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDBWViewMods:
                        properties.ThreeD.BwViewMods = System.Drawing.Color.FromArgb((int)option.Value);
                        break;
                    // Four 3-D flags sit in bits 0x1 to 0x8. For example, 0xC sets IsMetallic and
                    // Is3D and clears IsLightFace and IsUseExtrusionColour.
                    case XLShapeOptions.ThreeDBools:
                        properties.ThreeD.IsLightFace = ((int)option.Value & 0x1) != 0;
                        properties.ThreeD.IsUseExtrusionColour = ((int)option.Value & 0x2) != 0;
                        properties.ThreeD.IsMetallic = ((int)option.Value & 0x4) != 0;
                        properties.ThreeD.Is3D = ((int)option.Value & 0x8) != 0;
                        break;
                    // The rotation angles, axis components, rotation angle and rotation centre are
                    // all 16.16 fixed point. For example, -65536 (0xFFFF0000 as a signed int)
                    // gives -1.0.
                    case XLShapeOptions.ThreeDStyleYRotationAngle:
                        properties.ThreeDStyle.YRotationAngle = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleXRotationAngle:
                        properties.ThreeDStyle.XRotationAngle = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleRotationAxisX:
                        properties.ThreeDStyle.RotationAxisX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleRotationAxisY:
                        properties.ThreeDStyle.RotationAxisY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleRotationAxisZ:
                        properties.ThreeDStyle.RotationAxisZ = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleRotationAngle:
                        properties.ThreeDStyle.RotationAngle = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleRotationCenterX:
                        properties.ThreeDStyle.RotationCenterX = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleRotationCenterY:
                        properties.ThreeDStyle.RotationCenterY = ((int)option.Value) / FixedToDoubleNumerator;
                        break;

                    case XLShapeOptions.ThreeDStyleRotationCenterZ:
                        properties.ThreeDStyle.RotationCenterZ = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    // RenderMode is an unchecked enum cast. Tolerance is fixed point, while the
                    // view-point coordinates and origins below are kept as integers.
                    case XLShapeOptions.ThreeDStyleRenderMode:
                        properties.ThreeDStyle.RenderMode = (XLRenderModes)(int)option.Value;
                        break;
                    case XLShapeOptions.ThreeDStyleTolerance:
                        properties.ThreeDStyle.Tolerance = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleXViewPoint:
                        properties.ThreeDStyle.XViewPoint = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleYViewPoint:
                        properties.ThreeDStyle.YViewPoint = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleZViewPoint:
                        properties.ThreeDStyle.ZViewPoint = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleOriginX:
                        properties.ThreeDStyle.OriginX = ((int)option.Value);
                        break;

                    case XLShapeOptions.ThreeDStyleOriginY:
                        properties.ThreeDStyle.OriginY = ((int)option.Value);
                        break;
                    // Skew angle and amount, and the ambient, key and fill intensities, are
                    // divided by 65536. The key and fill light coordinates stay raw integers.
                    case XLShapeOptions.ThreeDStyleSkewAngle:
                        properties.ThreeDStyle.SkewAngle = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleSkewAmount:
                        properties.ThreeDStyle.SkewAmount = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleAmbientIntensity:
                        properties.ThreeDStyle.AmbientIntensity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleKeyX:
                        properties.ThreeDStyle.KeyX = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleKeyY:
                        properties.ThreeDStyle.KeyY = ((int)option.Value);
                        break;

                    case XLShapeOptions.ThreeDStyleKeyZ:
                        properties.ThreeDStyle.KeyZ = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleKeyIntensity:
                        properties.ThreeDStyle.KeyIntensity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    case XLShapeOptions.ThreeDStyleFillX:
                        properties.ThreeDStyle.FillX = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleFillY:
                        properties.ThreeDStyle.FillY = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleFillZ:
                        properties.ThreeDStyle.FillZ = ((int)option.Value);
                        break;
                    case XLShapeOptions.ThreeDStyleFillIntensity:
                        properties.ThreeDStyle.FillIntensity = ((int)option.Value) / FixedToDoubleNumerator;
                        break;
                    // Five style flags sit in bits 0x1 to 0x10. For example, 0x9 sets IsFillHarsh
                    // and IsRotationAutoCenter and clears IsKeyHarsh, IsParallel and
                    // IsConstrainRotation.
                    case XLShapeOptions.ThreeDStyleBools:
                        properties.ThreeDStyle.IsFillHarsh = ((int)option.Value & 0x1) != 0;
                        properties.ThreeDStyle.IsKeyHarsh = ((int)option.Value & 0x2) != 0;
                        properties.ThreeDStyle.IsParallel = ((int)option.Value & 0x4) != 0;
                        properties.ThreeDStyle.IsRotationAutoCenter = ((int)option.Value & 0x8) != 0;
                        properties.ThreeDStyle.IsConstrainRotation = ((int)option.Value & 0x10) != 0;
                        break;
                    // The Misc group collects shape-level options. The master shape is stored as
                    // an integer; the connector style and the three black-and-white modes are cast
                    // without validation.
                    case XLShapeOptions.ShapeMaster:
                        properties.Misc.MasterShape = ((int)option.Value);
                        break;

                    case XLShapeOptions.ShapeStyle:
                        properties.Misc.ConnectorStyle = (XLConnectorStyles)(int)option.Value;
                        break;
                    case XLShapeOptions.ShapeBWMode:
                        properties.Misc.BWMode = (XLBlackAndWhiteModes)(int)option.Value;
                        break;
                    case XLShapeOptions.ShapeBWModeBW:
                        properties.Misc.BWModeBW = (XLBlackAndWhiteModes)(int)option.Value;
                        break;
                    case XLShapeOptions.ShapeBWModePureBW:
                        properties.Misc.BWModePureBW = (XLBlackAndWhiteModes)(int)option.Value;
                        break;
                    // Five shape flags sit in bits 0x1 to 0x10. ShapeBools and ShapeGroupBools
                    // both write into Misc but touch disjoint fields, so their order in the record
                    // does not affect the result.
                    case XLShapeOptions.ShapeBools:
                        properties.Misc.IsBackground = ((int)option.Value & 0x1) != 0;
                        properties.Misc.IsDeleteAttachedObject = ((int)option.Value & 0x2) != 0;
                        properties.Misc.IsLockShapeType = ((int)option.Value & 0x4) != 0;
                        properties.Misc.IsPreferRelativeResize = ((int)option.Value & 0x8) != 0;
                        properties.Misc.IsOleIcon = ((int)option.Value & 0x10) != 0;
                        break;
                    // Callout type, angle and drop are enum casts. The gap and the specified drop
                    // distance and length are raw integers, stored regardless of the callout flags
                    // below.
                    case XLShapeOptions.CalloutType:
                        properties.Callout.Type = (XLCalloutTypes)(int)option.Value;
                        break;
                    case XLShapeOptions.CalloutGap:
                        properties.Callout.Gap = (int)option.Value;
                        break;
                    case XLShapeOptions.CalloutAngle:
                        properties.Callout.Angle = (XLCalloutAngles)(int)option.Value;
                        break;
                    case XLShapeOptions.CalloutDropType:
                        properties.Callout.Drop = (XLCalloutDrops)(int)option.Value;
                        break;
                    case XLShapeOptions.CalloutDropSpecified:
                        properties.Callout.SpecifiedDropDistance = (int)option.Value;
                        break;
                    case XLShapeOptions.CalloutLengthSpecified:
                        properties.Callout.SpecifiedLength = (int)option.Value;
                        break;
                    // Seven callout flags sit in bits 0x1 to 0x40. For example, 0x41 sets
                    // IsCallout and IsLengthSpecified and clears the other five.
                    case XLShapeOptions.CalloutBools:
                        properties.Callout.IsLengthSpecified = ((int)option.Value & 0x1) != 0;
                        properties.Callout.IsDropAuto = ((int)option.Value & 0x2) != 0;
                        properties.Callout.IsMinusY = ((int)option.Value & 0x4) != 0;
                        properties.Callout.IsMinusX = ((int)option.Value & 0x8) != 0;
                        properties.Callout.IsHasTextBorder = ((int)option.Value & 0x10) != 0;
                        properties.Callout.IsHasAccentBar = ((int)option.Value & 0x20) != 0;
                        properties.Callout.IsCallout = ((int)option.Value & 0x40) != 0;
                        break;
                    // The name and description are decoded as Unicode and stripped of trailing
                    // '\0' characters, like the other string options.
                    case XLShapeOptions.ShapeName:
                        properties.Misc.ShapeName = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;
                    case XLShapeOptions.ShapeDescription:
                        properties.Misc.Description = Helpers.StringHelper.getUnicodeString((byte[])option.Value).TrimEnd('\0');
                        break;

                    // The four wrap distances and the regroup ID are copied as raw integers with
                    // no scaling.
                    case XLShapeOptions.ShapeWrapDistanceBottom:
                        properties.Misc.WrapDistanceBottom = (int)option.Value;
                        break;
                    case XLShapeOptions.ShapeWrapDistanceLeft:
                        properties.Misc.WrapDistanceLeft = (int)option.Value;
                        break;
                    case XLShapeOptions.ShapeWrapDistanceRight:
                        properties.Misc.WrapDistanceRight = (int)option.Value;
                        break;
                    case XLShapeOptions.ShapeWrapDistanceTop:
                        properties.Misc.WrapDistanceTop = (int)option.Value;
                        break;
                    case XLShapeOptions.ShapeRegroupID:
                        properties.Misc.RegroupID = (int)option.Value;
                        break;
                    // Seven group flags sit in bits 0x1 to 0x40. For example, 0x3 sets IsPrint and
                    // IsHidden and clears the other five. This is the last handled ID; any other
                    // ID falls through the switch untouched.
                    case XLShapeOptions.ShapeGroupBools:
                        properties.Misc.IsPrint = ((int)option.Value & 0x1) != 0;
                        properties.Misc.IsHidden = ((int)option.Value & 0x2) != 0;
                        properties.Misc.IsOneD = ((int)option.Value & 0x4) != 0;
                        properties.Misc.IsButton = ((int)option.Value & 0x8) != 0;
                        properties.Misc.IsOnDoubleClickNotify = ((int)option.Value & 0x10) != 0;
                        properties.Misc.IsBehindDocument = ((int)option.Value & 0x20) != 0;
                        properties.Misc.IsEditedWrap = ((int)option.Value & 0x40) != 0;
                        break;
                }
            }
        }
    }
}
