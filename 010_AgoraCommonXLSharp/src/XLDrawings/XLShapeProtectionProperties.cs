namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// The protection (lock) flags of one drawn shape, filled in internally when drawings are read.
    /// </summary>
    public class XLShapeProtectionProperties {
        internal XLShapeProtectionProperties() { }

        public bool LockAgainstGrouping { get; internal set; }
        public bool LockAdjustHandles { get; internal set; }
        public bool LockText { get; internal set; }
        public bool LockVertices { get; internal set; }
        public bool LockCropping { get; internal set; }
        public bool LockAgainstSelect { get; internal set; }
        public bool LockPosition { get; internal set; }
        public bool LockAspectRatio { get; internal set; }
        public bool LockRotation { get; internal set; }
    }
}
