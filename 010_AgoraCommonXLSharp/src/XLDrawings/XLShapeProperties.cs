/*
 * Bundles a shape's settings into thirteen sub-objects, each created once when this object is
 * built and handed out through get-only properties. Callers change settings by editing those
 * shared sub-objects in place, since none can be replaced.
 */
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.XLSharp.XLDrawings
{
    public class XLShapeProperties
    {
        /// <summary>
        /// Internal, so only code in this assembly can create these, and outside callers get them
        /// from an owning object.
        /// </summary>
        internal XLShapeProperties()
        {
        }

        /// <summary>
        /// English Metric Unit factors that agree with each other: 914400 / 360000 gives 2.54 cm
        /// per inch, and 914400 / 12700 gives 72 points per inch. For example, 2 cm is 720000 EMU.
        /// </summary>
        public const int EMUsPerInch = 914400;
        public const int EMUsPerCentimeter = 360000;
        public const int EMUsPerPoint = 12700;

        /// <summary>
        /// Field initializers run before the constructor, and no member here reassigns them, so
        /// none of these is ever null.
        /// </summary>
        XLShapeProtectionProperties _protection = new XLShapeProtectionProperties();
        XLShapeTransformProperties _transform = new XLShapeTransformProperties();
        XLShapeTextProperties _text = new XLShapeTextProperties();
        XLShapeGeoTextProperties _geoText = new XLShapeGeoTextProperties();
        XLShapeBlipProperties _blip = new XLShapeBlipProperties();
        XLShapeFillProperties _fill = new XLShapeFillProperties();
        XLShapeLineProperties _line = new XLShapeLineProperties();
        XLShapeShadowProperties _shadow = new XLShapeShadowProperties();
        XLShapePerspectiveProperties _perspective = new XLShapePerspectiveProperties();
        XLShape3DProperties _3D = new XLShape3DProperties();
        XLShape3DStyleProperties _3DStyle = new XLShape3DStyleProperties();
        XLShapeMiscProperties _misc = new XLShapeMiscProperties();
        XLShapeCalloutProperties _callout = new XLShapeCalloutProperties();

        #region Public properties

        /// <summary>
        /// Each getter returns the same instance every time, so an edit made through one reference
        /// is seen by every later read.
        /// </summary>
        public XLShapeCalloutProperties Callout { get { return _callout; } }

        public XLShapeMiscProperties Misc { get { return _misc; } }

        public XLShape3DStyleProperties ThreeDStyle { get { return _3DStyle; } }

        public XLShape3DProperties ThreeD { get { return _3D; } }

        public XLShapePerspectiveProperties Perspective { get { return _perspective; } }

        public XLShapeShadowProperties Shadow { get { return _shadow; } }

        public XLShapeLineProperties Line { get { return _line; } }

        public XLShapeFillProperties Fill { get { return _fill; } }

        public XLShapeBlipProperties Blip { get { return _blip; } }

        public XLShapeGeoTextProperties GeoText { get { return _geoText; } }

        public XLShapeTextProperties Text { get { return _text; } }

        public XLShapeTransformProperties Transform { get { return _transform; } }

        public XLShapeProtectionProperties Protection { get { return _protection; } }

        #endregion Public properties
    }
}
