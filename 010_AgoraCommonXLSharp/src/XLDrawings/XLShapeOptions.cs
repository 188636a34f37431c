/*
 * Maps named drawing-shape properties to numeric ids and is visible only inside this assembly. The
 * ids fall into blocks of 64 values that start on multiples of 0x40, and each block holds one
 * property group, such as text, picture, fill, line, shadow, perspective, 3D or callout. Most
 * blocks end with a Bools entry at the block's last id, where the low six bits are all set. The
 * highest id is 0x03BF, so every value fits in ten bits.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    internal enum XLShapeOptions
    {
        /// <summary>
        /// Rotation is the only name in the 0x0000 to 0x003F block, and that block has no Bools
        /// entry.
        /// </summary>
        Rotation =                          0x0004,
        /// <summary>
        /// This is the Bools id for the 0x0040 block, since 0x0040 | 0x3F = 0x007F, and it is the
        /// only name in that block.
        /// </summary>
        ProtectionBools =                   0x007F,
        /// <summary>
        /// The text block runs from 0x0080 to 0x00BF. To find the Bools id for any entry, clear its
        /// low six bits and then set them. For example, TextMarginTop 0x0082 becomes 0x0080 and
        /// then 0x00BF, which is TextBools.
        /// </summary>
        TXID =                              0x0080,
        TextMarginLeft =                    0x0081,
        TextMarginTop =                     0x0082,
        TextMarginRight =                   0x0083,
        TextMarginBottom =                  0x0084,
        WrapText =                          0x0085,
        ScaleText =                         0x0086,
        AnchorText =                        0x0087,
        TextFlow =                          0x0088,
        FontDirection =                     0x0089,
        /// <summary>
        /// No name is given to 0x008A, so casting that id to this enum yields a value whose
        /// ToString is the number and not a name.
        /// </summary>
        TextDirection =                     0x008B,
        TextBools =                         0x00BF,
        /// <summary>
        /// The GeoText block runs from 0x00C0 to 0x00FF and holds six consecutive ids, 0x00C0
        /// through 0x00C5, closed by GeoTextBools at 0x00FF.
        /// </summary>
        GeoTextUnicode =                    0x00C0,
        GeoTextRTF =                        0x00C1,
        GeoTextAlignment =                  0x00C2,
        GeoTextPointSize =                  0x00C3,
        GeoTextSpacing =                    0x00C4,
        GeoTextFont =                       0x00C5,
        GeoTextBools =                      0x00FF,
        /// <summary>
        /// The picture block runs from 0x0100 to 0x013F. Its ids from 0x0100 to 0x0111 are
        /// consecutive, which makes eighteen names, and BlipBools sits at the block's end, 0x013F.
        /// </summary>
        CropFromTop =                       0x0100,
        CropFromBottom =                    0x0101,
        CropFromLeft =                      0x0102,
        CropFromRight =                     0x0103,
        PIB =                               0x0104,
        PIBName =                           0x0105,
        PIBFlags =                          0x0106,
        PictureTransparent =                0x0107,
        PictureContrast =                   0x0108,
        PictureBrightness =                 0x0109,
        PictureGamma =                      0x010A,
        PictureID =                         0x010B,
        PictureDoubleShadowColour =         0x010C,
        PictureFillColour =                 0x010D,
        PictureLineColour =                 0x010E,
        PIBPrint =                          0x010F,
        PIBPrintName =                      0x0110,
        PIBPrintFlags =                     0x0111,
        BlipBools =                         0x013F,
        /// <summary>
        /// The fill block starts here, after the 0x0140 to 0x017F block, which has no names. The
        /// fill ids run without a break from 0x0180 to 0x019C, which is 29 values, and FillBools
        /// sits at 0x01BF.
        /// </summary>
        FillType =                          0x0180,
        FillColour =                        0x0181,
        FillOpacity =                       0x0182,
        FillBackgroundColour =              0x0183,
        FillBackgroundOpacity =             0x0184,
        FillBlackWhiteMods =                0x0185,
        FillBlip =                          0x0186,
        FillBlipName =                      0x0187,
        FillBlipFlags =                     0x0188,
        FillWidth =                         0x0189,
        FillHeight =                        0x018A,
        FillAngle =                         0x018B,
        FillFocus =                         0x018C,
        FillToLeft =                        0x018D,
        FillToTop =                         0x018E,
        FillToRight =                       0x018F,
        FillToBottom =                      0x0190,
        FillRectLeft =                      0x0191,
        FillRectTop =                       0x0192,
        FillRectRight =                     0x0193,
        FillRectBottom =                    0x0194,
        FillMeasureMode =                   0x0195,
        FillShadePreset =                   0x0196,
        FillShadeColours =                  0x0197,
        FillOriginX =                       0x0198,
        FillOriginY =                       0x0199,
        FillShapeOriginX =                  0x019A,
        FillShapeOriginY =                  0x019B,
        FillShadeType =                     0x019C,
        FillBools =                         0x01BF,
        /// <summary>
        /// The line block runs from 0x01C0 to 0x01FF and holds 24 consecutive ids, 0x01C0 to
        /// 0x01D7. The arrow settings come in order: the start head is 0x01D0 and the end head
        /// 0x01D1, the start width and length are 0x01D2 and 0x01D3, and the end width and length
        /// are 0x01D4 and 0x01D5.
        /// </summary>
        LineColour =                        0x01C0,
        LineOpacity =                       0x01C1,
        LineBackgroundColour =              0x01C2,
        LineBWViewMods =                    0x01C3,
        LineType =                          0x01C4,
        LineFillBlip =                      0x01C5,
        LineFillBlipName =                  0x01C6,
        LineFillBlipFlags =                 0x01C7,
        LineFillWidth =                     0x01C8,
        LineFillHeight =                    0x01C9,
        LineFillMeasurements =              0x01CA,
        LineWidth =                         0x01CB,
        LineMiterLimit =                    0x01CC,
        LineStyle =                         0x01CD,
        LineDashing =                       0x01CE,
        LineDashStyle =                     0x01CF,
        LineStartArrowHead =                0x01D0,
        LineEndArrowHead =                  0x01D1,
        LineStartArrowWidth =               0x01D2,
        LineStartArrowLength =              0x01D3,
        LineEndArrowWidth =                 0x01D4,
        LineEndArrowLength =                0x01D5,
        LineJoinStyle =                     0x01D6,
        LineEndCapStyle =                   0x01D7,
        LineBools =                         0x01FF,
        /// <summary>
        /// The shadow block runs from 0x0200 to 0x023F. The offsets, the second offsets and the
        /// four scale terms take the consecutive ids 0x0205 to 0x020C.
        /// </summary>
        ShadowType =                        0x0200,
        ShadowColour =                      0x0201,
        ShadowHighlight =                   0x0202,
        ShadowBWViewMods =                  0x0203,
        ShadowOpacity =                     0x0204,
        ShadowOffsetX =                     0x0205,
        ShadowOffsetY =                     0x0206,
        ShadowSecondOffsetX =               0x0207,
        ShadowSecondOffsetY =               0x0208,
        ShadowScaleXToX =                   0x0209,
        ShadowScaleYToX =                   0x020A,
        ShadowScaleXToY =                   0x020B,
        ShadowScaleYToY =                   0x020C,
        ShadowPerspectiveX =                0x020D,
        ShadowPerspectiveY =                0x020E,
        ShadowWeight =                      0x020F,
        ShadowOriginX =                     0x0210,
        ShadowOriginY =                     0x0211,
        ShadowBools =                       0x023F,
        /// <summary>
        /// The perspective block runs from 0x0240 to 0x027F and holds twelve consecutive ids,
        /// 0x0240 to 0x024B, followed by PerspectiveBools at 0x027F.
        /// </summary>
        PerspectiveType =                   0x0240,
        PerspectiveOffsetX =                0x0241,
        PerspectiveOffsetY =                0x0242,
        PerspectiveScaleXToX =              0x0243,
        PerspectiveScaleYToX =              0x0244,
        PerspectiveScaleXToY =              0x0245,
        PerspectiveScaleYToY =              0x0246,
        PerspectiveX =                      0x0247,
        PerspectiveY =                      0x0248,
        PerspectiveWeight =                 0x0249,
        PerspectiveOriginX =                0x024A,
        PerspectiveOriginY =                0x024B,
        PerspectiveBools =                  0x027F,
        /// <summary>
        /// There are two 3D blocks. ThreeD covers 0x0280 to 0x0288 with its Bools at 0x02BF, and
        /// ThreeDStyle covers 0x02C0 to 0x02DA with its Bools at 0x02FF, so each group has its own
        /// Bools id.
        /// </summary>
        ThreeDSpecularAmount =              0x0280,
        ThreeDDiffuseAmount =               0x0281,
        ThreeDShininess =                   0x0282,
        ThreeDEdgeThickness =               0x0283,
        ThreeDExtrudeForward =              0x0284,
        ThreeDExtrudeBackwards =            0x0285,
        ThreeDExtrudePlane =                0x0286,
        ThreeDExtrusionColour =             0x0287,
        ThreeDBWViewMods =                  0x0288,
        ThreeDBools =                       0x02BF,
        ThreeDStyleYRotationAngle =         0x02C0,
        ThreeDStyleXRotationAngle =         0x02C1,
        ThreeDStyleRotationAxisX =          0x02C2,
        ThreeDStyleRotationAxisY =          0x02C3,
        ThreeDStyleRotationAxisZ =          0x02C4,
        ThreeDStyleRotationAngle =          0x02C5,
        ThreeDStyleRotationCenterX =        0x02C6,
        ThreeDStyleRotationCenterY =        0x02C7,
        ThreeDStyleRotationCenterZ =        0x02C8,
        ThreeDStyleRenderMode =             0x02C9,
        ThreeDStyleTolerance =              0x02CA,
        ThreeDStyleXViewPoint =             0x02CB,
        ThreeDStyleYViewPoint =             0x02CC,
        ThreeDStyleZViewPoint =             0x02CD,
        ThreeDStyleOriginX =                0x02CE,
        ThreeDStyleOriginY =                0x02CF,
        ThreeDStyleSkewAngle =              0x02D0,
        ThreeDStyleSkewAmount =             0x02D1,
        ThreeDStyleAmbientIntensity =       0x02D2,
        ThreeDStyleKeyX =                   0x02D3,
        ThreeDStyleKeyY =                   0x02D4,
        ThreeDStyleKeyZ =                   0x02D5,
        ThreeDStyleKeyIntensity =           0x02D6,
        ThreeDStyleFillX =                  0x02D7,
        ThreeDStyleFillY =                  0x02D8,
        ThreeDStyleFillZ =                  0x02D9,
        ThreeDStyleFillIntensity =          0x02DA,
        ThreeDStyleBools =                  0x02FF,
        /// <summary>
        /// The shape block runs from 0x0300 to 0x033F. It gives no name to 0x0300 or 0x0302, so
        /// ShapeMaster 0x0301 and ShapeStyle 0x0303 are not next to each other.
        /// </summary>
        ShapeMaster =                       0x0301,
        ShapeStyle =                        0x0303,
        ShapeBWMode =                       0x0304,
        ShapeBWModePureBW =                 0x0305,
        ShapeBWModeBW =                     0x0306,
        ShapeBools =                        0x033F,
        /// <summary>
        /// The callout block runs from 0x0340 to 0x037F and holds six consecutive ids, 0x0340 to
        /// 0x0345, followed by CalloutBools at 0x037F.
        /// </summary>
        CalloutType =                       0x0340,
        CalloutGap =                        0x0341,
        CalloutAngle =                      0x0342,
        CalloutDropType =                   0x0343,
        CalloutDropSpecified =              0x0344,
        CalloutLengthSpecified =            0x0345,
        CalloutBools =                      0x037F,
        /// <summary>
        /// The last block runs from 0x0380 to 0x03BF. It gives no name to 0x0383, so the wrap
        /// distances start at 0x0384, and ShapeGroupBools at 0x03BF is the highest value in this
        /// enum.
        /// </summary>
        ShapeName =                         0x0380,
        ShapeDescription =                  0x0381,
        ShapeHyperLink =                    0x0382,
        ShapeWrapDistanceLeft =             0x0384,
        ShapeWrapDistanceTop =              0x0385,
        ShapeWrapDistanceRight =            0x0386,
        ShapeWrapDistanceBottom =           0x0387,
        ShapeRegroupID =                    0x0388,
        ShapeGroupBools =                   0x03BF
    }
}
