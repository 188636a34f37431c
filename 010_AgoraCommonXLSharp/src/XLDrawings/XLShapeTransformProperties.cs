namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// The transform (rotation) properties of one drawn shape, filled in internally when drawings are read.
    /// </summary>
    public class XLShapeTransformProperties {
        internal XLShapeTransformProperties() { }

        public double Rotation { get; internal set; }
    }
}
