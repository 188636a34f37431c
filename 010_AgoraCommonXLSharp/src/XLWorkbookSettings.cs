/*
 * Holds workbook-wide flags and values that callers can read but only code in this assembly can
 * set, all starting at their field defaults until populated. The colour palette is created with
 * the settings object and exposed without a setter, so it is filled in place through
 * SetPaletteData rather than replaced.
 */
namespace Agora.Common.XLSharp
{
    public class XLWorkbookSettings
    {
        /// <summary>
        /// No initializer, so this and _codePage start at their enum's zero value until assigned.
        /// </summary>
        private XLPopulateModes _popMode;
        private bool _isBiff8 = false;
        private bool _isNineteenFour = false;
        private XLCodePages _codePage;
        private bool _isProtected;
        /// <summary>
        /// Both country fields start as Australia and keep it unless assigned.
        /// </summary>
        private XLCountryIndexes _defaultCountryIndex = XLCountryIndexes.Australia;
        private XLCountryIndexes _countryIndexFromWinIni = XLCountryIndexes.Australia;
        private bool _containsMacros = false;
        private bool _passwordProtected = false;
        /// <summary>
        /// Created eagerly and never reassigned; the same instance is shared by every caller of
        /// ColourPalette.
        /// </summary>
        private XLWorkbookColourPalette _colourPalette = new XLWorkbookColourPalette();
        private XLHideObjectModes _objectHideMode = XLHideObjectModes.ShowAll;
        private bool _precisionAsDisplayed = false;
        /// <summary>
        /// Empty string rather than null, so callers can read it without a null check.
        /// </summary>
        private string _writeAccessUserName = "";
        private bool _refreshAll = false;
        private bool _saveExternalLinkValues = false;
        private bool _backupWorkbook = false;
        private bool _isDoubleStreamFile = false;

        /// <summary>
        /// Internal constructor: instances can only be created inside this assembly.
        /// </summary>
        internal XLWorkbookSettings()
        {
        }

        public XLPopulateModes PopulationMode { get { return _popMode; } internal set { _popMode = value; } }
        public bool IsDoubleStreamFile { get { return _isDoubleStreamFile; } internal set { _isDoubleStreamFile = value; } }
        public string WriteAccessUserName { get { return _writeAccessUserName; } internal set { _writeAccessUserName = value; } }
        public bool BackupWorkbook { get { return _backupWorkbook; } internal set { _backupWorkbook = value; } }
        public bool SaveExternalLinkValues { get { return _saveExternalLinkValues; } internal set { _saveExternalLinkValues = value; } }
        public bool RefreshAll { get { return _refreshAll; } internal set { _refreshAll = value; } }
        public bool PrecisionAsDisplayed { get { return _precisionAsDisplayed; } internal set { _precisionAsDisplayed = value; } }
        public XLHideObjectModes ObjectHideMode { get { return _objectHideMode; } internal set { _objectHideMode = value; } }
        /// <summary>
        /// Read-only reference; populate it with SetPaletteData before its first read, since the
        /// palette loads only once.
        /// </summary>
        public XLWorkbookColourPalette ColourPalette { get { return _colourPalette; } }
        public bool PasswordProtected { get { return _passwordProtected; } internal set { _passwordProtected = value; } }
        public bool ContainsMacros { get { return _containsMacros; } internal set { _containsMacros = value; } }
        public XLCountryIndexes DefaultCountryIndex { get { return _defaultCountryIndex; } internal set { _defaultCountryIndex = value; } }
        public XLCountryIndexes CountryIndexFromWinIni { get { return _countryIndexFromWinIni; } internal set { _countryIndexFromWinIni = value; } }
        public bool IsProtected { get { return _isProtected; } internal set { _isProtected = value; } }
        public XLCodePages CodePage { get { return _codePage; } internal set { _codePage = value; } }
        public bool IsNineteenFour { get { return _isNineteenFour; } internal set { _isNineteenFour = value; } }
        public bool IsBiff8 { get { return _isBiff8; } internal set { _isBiff8 = value; } }
    }
}
