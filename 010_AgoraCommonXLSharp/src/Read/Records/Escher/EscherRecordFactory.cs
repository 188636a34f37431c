/*
 * Turns the Escher header found at a byte offset inside a BIFF record's data into a typed record
 * object. ReadEscherRecord reads three header fields and picks a record class from the type field.
 * It hands every constructor the owning BiffRecord and the offset just past the header, so each
 * record reads its own body from the same shared buffer. Type codes with no case of their own fall
 * to a range test that yields a blip record, and any other code becomes an unsupported record, so
 * every header it reads gets an object.
 */
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Escher.Global;

namespace Agora.Common.XLSharp.Read.Records.Escher
{
    /// <summary>
    /// Holds no state; all work happens in the static ReadEscherRecord, which the drawing group
    /// record calls with its record and a start offset of 0.
    /// </summary>
    internal class EscherRecordFactory
    {
        /// <summary>
        /// The index is a byte offset into record.Data where a header starts; the body of the
        /// returned record begins at index + EscherHeaderSize.
        /// </summary>
        public static EscherBaseRecord ReadEscherRecord(BiffRecord record, int index)
        {
            // The three fields read here span eight bytes: two for version at index, two for type
            // at index + 2, and four for length at index + 4.
            int version = IntegerHelper.getInt2(record.Data, index);
            int type = IntegerHelper.getInt2(record.Data, index + 2);
            // Length is passed on unchanged; this method does not compare it with the size of
            // record.Data.
            int length = IntegerHelper.getInt4(record.Data, index + 4);

            EscherBaseRecord esr = null;
            // Casting an int to an enum never fails in C#, so a code missing from
            // XLEscherRecordTypes still reaches the default branch instead of throwing.
            switch ((XLEscherRecordTypes)type)
            {
                case XLEscherRecordTypes.DggContainer:
                    esr = new Global.EscherDggContainerRecord(length,version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.BStoreContainer:
                    esr = new Global.EscherBStoreContainer(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.OPT:
                    esr = new EscherOptRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.Dgg:
                    esr = new Global.EscherDggRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.BSE:
                    esr = new Global.EscherBSERecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.SplitMenuColors:
                    esr = new Global.EscherSplitMenuColorsRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.CLSID:
                    esr = new Global.EscherCLSIDRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ColorMRU:
                    esr = new Global.EscherColorMRURecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.DgContainer:
                    esr = new Local.EscherDGContainerRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.Dg:
                    esr = new Local.EscherDGRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.RegroupItems:
                    esr = new Local.EscherRegroupItemsRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ColorScheme:
                    esr = new Local.EscherColorSchemeRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.SpgrContainer:
                    esr = new Local.EscherSpgrContainerRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.SpContainer:
                    esr = new Local.EscherSpContainerRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.SolverContainer:
                    esr = new Local.EscherSolverContainerRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.Spgr:
                    esr = new Local.EscherSpgrRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.Sp:
                    esr = new Local.EscherSpRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.Textbox:
                    esr = new Local.EscherTextboxRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ClientTextbox:
                    esr = new Local.EscherClientTextboxRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.Anchor:
                    esr = new Local.EscherAnchorRecord( length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ClientAnchor:
                    esr = new Local.EscherClientAnchorRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ChildAnchor:
                    esr = new Local.EscherChildAnchorRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ClientData:
                    esr = new Local.EscherClientDataRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.OleObject:
                    esr = new Local.EscherOleObjectRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.DeletedPspl:
                    esr = new Local.EscherDeletedPsplRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ConnectorRule:
                    esr = new Local.EscherConnectorRuleRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.AlignRule:
                    esr = new Local.EscherAlignRuleRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ArcRule:
                    esr = new Local.EscherArcRuleRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.ClientRule:
                    esr = new Local.EscherClientRuleRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                case XLEscherRecordTypes.CalloutRule:
                    esr = new Local.EscherCalloutRuleRecord(length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    break;
                default:
                    // Only codes matched by no case above get here, so a named type inside this
                    // inclusive range still takes its own branch; 0xF018 and 0xF117 both become
                    // blip records, while 0xF118, unless named above, becomes unsupported.
                    if (type >= 0xF018 && type <= 0xF117)
                    {
                        // Unlike the other constructors, the blip record also receives the raw
                        // type code, since many codes share this one class.
                        esr = new Global.EscherBlipRecord(type, length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    }
                    else  // Unsupported
                    {
                        // The raw code is kept in the enum type even when no member has that
                        // value, so the record still carries the type it was read with.
                        esr = new EscherUnsupportedRecord((XLEscherRecordTypes)type, length, version, index + EscherBaseRecord.EscherHeaderSize, record);
                    }
                    break;
            }

            // Every branch of the switch assigns esr, so the null initialiser never reaches the
            // caller.
            return esr;
        }
    }
}
