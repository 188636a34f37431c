/*
 * Defines XLOptionType, a three-way classification, and XLEscherRecordTypes, which names drawing
 * record codes.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher {
    /// <summary>
    /// The values are implicitly 0, 1 and 2 in declaration order, so Blip is the default.
    /// </summary>
    public enum XLOptionType {
        Blip,
        Complex,
        Unknown,
    }

    /// <summary>
    /// Members are listed out of numeric order, so code must not rely on declaration order. Apart
    /// from Unknown and Blip, every value falls between 0xF000 and 0xF122.
    /// </summary>
    public enum XLEscherRecordTypes {
        Unknown = 0x0000,
        Blip = 0x0001,
        DggContainer = 0xF000,
        Dgg = 0xF006,
        CLSID = 0xF016,
        OPT = 0xF00B,
        ColorMRU = 0xF11A,
        SplitMenuColors = 0xF11E,
        BStoreContainer = 0xF001,
        BSE = 0xF007,
        BlipMin = 0xF018,
        BlipMax = 0xF117,
        DgContainer = 0xF002,
        Dg = 0xF008,
        RegroupItems = 0xF118,
        ColorScheme = 0xF120,
        SpgrContainer = 0xF003,
        SpContainer = 0xF004,
        Spgr = 0xF009,
        Sp = 0xF00A,
        Textbox = 0xF00C,
        ClientTextbox = 0xF00D,
        Anchor = 0xF00E,
        ChildAnchor = 0xF00F,
        ClientAnchor = 0xF010,
        ClientData = 0xF011,
        OleObject = 0xF11F,
        DeletedPspl = 0xF11D,
        SolverContainer = 0xF005,
        ConnectorRule = 0xF012,
        AlignRule = 0xF013,
        ArcRule = 0xF014,
        ClientRule = 0xF015,
        CalloutRule = 0xF017,
        Selection = 0xF119,
        UserDefined = 0xF122
    }
}
