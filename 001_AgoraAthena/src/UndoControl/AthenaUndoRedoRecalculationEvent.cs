/*
 * Records a single cell's value and error state before and after a recalculation. Undo puts the
 * old state back and Redo puts the current state back. Both go through UpdateCell, which looks up
 * the cell and stores the value, then sets or clears the error. The sheet and position come from
 * the constructor, and the two states come from SetOldDetails and SetCurrentDetails. Save writes
 * the position, then a current block, then an old block of the same shape. Load reads the same
 * fields in the same order.
 */
using System;
using System.Text;
using Agora.Athena.Datasources;
using System.IO;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoRecalculationEvent : AthenaUndoRedoEvent
    {
        /// <summary>
        /// Sheet ID and zero-based row and column of the target cell. Details adds one to the row
        /// and column before building a cell reference.
        /// </summary>
        private int _sheetID;
        private int _row;
        private int _column;
        /// <summary>
        /// The old value is restored by Undo and the current value by Redo. Each must be the CLR
        /// type its Identities entry implies, because Save unboxes it by that type.
        /// </summary>
        private object _oldValue;
        private object _currentValue;
        /// <summary>
        /// The value types start as Unknown. A record built without SetOldDetails or
        /// SetCurrentDetails saves as an Unknown type with no value bytes.
        /// </summary>
        private Identities _oldValueType = Identities.Unknown;
        private Identities _currentValueType = Identities.Unknown;
        /// <summary>
        /// Error flags decide whether a message is written by Save and whether UpdateCell sets or
        /// clears the cell's error.
        /// </summary>
        bool _oldHasError;
        bool _currentHasError;
        string _oldErrorMessage="";
        string _currentErrorMessage="";

        /// <summary>
        /// Parameterless constructor used before Load. Until Load runs, the position fields are
        /// zero and both value types are Unknown.
        /// </summary>
        public AthenaUndoRedoRecalculationEvent()
        {
        
        }

        /// <summary>
        /// Fixes which cell the event targets. The value states still have to be supplied through
        /// SetOldDetails and SetCurrentDetails.
        /// </summary>
        public AthenaUndoRedoRecalculationEvent(int sheetID,int row,int column)
        {
            _sheetID = sheetID;
            _row = row;
            _column = column;
        }

        /// <summary>
        /// Captures the state before recalculation, which Undo restores. The value must be bool for
        /// Boolean, DateTime for Date, double for Number and string for String, or the cast in Save
        /// throws InvalidCastException. If hasError is true, errorMessage must not be null, because
        /// BinaryWriter.Write(string) throws on null.
        /// </summary>
        public void SetOldDetails(Object value,Identities type,bool hasError,string errorMessage)
        {
            _oldValue=value;
            _oldValueType=type;
            _oldHasError=hasError;
            _oldErrorMessage=errorMessage;
        }
        
        /// <summary>
        /// Captures the state after recalculation, which Redo restores. The same type pairing rules
        /// apply as for SetOldDetails.
        /// </summary>
        public void SetCurrentDetails(Object value,Identities type,bool hasError,string errorMessage)
        {
            _currentValue=value;
            _currentValueType=type;
            _currentHasError=hasError;
            _currentErrorMessage=errorMessage;
        }		

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type
        {
            get { return AthenaUndoRedoTypes.Recalculation; }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            // Undo and Redo differ only in which of the two saved states they hand to UpdateCell.
            UpdateCell(workbook, _oldValue, _oldValueType, _oldHasError, _oldErrorMessage);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            UpdateCell(workbook, _currentValue, _currentValueType, _currentHasError, _currentErrorMessage);
        }

        /// <summary>
        /// Looks up the sheet by ID and then the cell by row and column. The value and its type are
        /// stored before the error is set or cleared. A state recorded without an error therefore
        /// also removes any error the cell currently shows.
        /// </summary>
        private void UpdateCell(AthenaWorkbook workbook, object value, Identities type, bool hasError, string errorMessage)
        {
            AthenaCell cell = workbook.GetSheet(_sheetID).GetCellAt(_row, _column);

            cell.SetStoredObject(value, type);

            if (hasError)
            {
                cell.SetErrorMessage(errorMessage);
            }
            else
            {
                cell.ClearErrorMessage();
            }


        }

        /// <summary>
        /// Writes three Int32 values in the order row, sheet ID, column. This differs from the
        /// constructor's argument order, and Load depends on exactly this order.
        /// </summary>
        public void Save(BinaryWriter bw)
        {
            bw.Write(_row);
            bw.Write(_sheetID);
            bw.Write(_column);

            // The flag comes before its message, and the message is only present when the flag is
            // true. Load uses the flag to know whether to read a string.
            bw.Write(_currentHasError);

            if (_currentHasError)
            {
                bw.Write(_currentErrorMessage);

            }

            // A null value is saved as an Unknown type with no payload, and Load turns Unknown back
            // into null. This also changes the in-memory type, so Details shows Unknown after a
            // save.
            if (_currentValue == null)
            {
                _currentValueType = Identities.Unknown;
            }

            // The type is written as a single byte, so the Identities values used here must fit in
            // 0 to 255.
            bw.Write((byte)_currentValueType);

            // Payload by type: Boolean takes 1 byte, Date its ticks as an 8-byte long, Number an
            // 8-byte double, and String a length-prefixed string. Any other type writes only the
            // type byte, and Load reads no payload for it either, so the stream stays aligned.
            switch (_currentValueType)
            {
                case Identities.Boolean:
                    {
                        bw.Write((bool)_currentValue);
                        break;
                    }
                case Identities.Date:
                    {
                        // Only Ticks are saved, so the DateTime Kind is not kept. Load rebuilds
                        // the value with new DateTime(ticks), which gives Kind Unspecified.
                        DateTime date = (DateTime)_currentValue;
                        bw.Write(date.Ticks);
                        break;
                    }
                case Identities.Number:
                    {
                        bw.Write((double)_currentValue);
                        break;
                    }
                case Identities.String:
                    {
                        bw.Write((string)_currentValue);

                        break;
                    }
                case Identities.Unknown:
                    {
                        break;
                    }
            }


            // The old block follows the current block and uses the same layout: flag, optional
            // message, type byte, payload.
            bw.Write(_oldHasError);

            if (_oldHasError)
            {
                bw.Write(_oldErrorMessage);

            }

            if (_oldValue == null)
            {
                _oldValueType = Identities.Unknown;
            }

            bw.Write((byte)_oldValueType);

            // The cases return rather than break because this block is the last thing written.
            switch (_oldValueType)
            {
                case Identities.Boolean:
                    {
                        bw.Write((bool)_oldValue);
                        return;
                    }
                case Identities.Date:
                    {
                        DateTime date = (DateTime)_oldValue;
                        bw.Write(date.Ticks);
                        return;
                    }
                case Identities.Number:
                    {
                        bw.Write((double)_oldValue);
                        return;
                    }
                case Identities.String:
                    {
                        bw.Write((string)_oldValue);
                        return;
                    }
                case Identities.Unknown:
                    {
                        return;
                    }
            }



        }

        /// <summary>
        /// Reads the fields in the exact order Save wrote them: row, sheet ID, column, the current
        /// block, then the old block.
        /// </summary>
        public void Load(BinaryReader br)
        {
            _row = br.ReadInt32();
            _sheetID = br.ReadInt32();
            _column = br.ReadInt32();

            // When the flag is false, no string is read and the message is reset to an empty
            // string.
            _currentHasError = br.ReadBoolean();
            if (_currentHasError)
            {
                _currentErrorMessage = br.ReadString();
            }
            else
            {
                _currentErrorMessage = "";
            }

            // Turns the stored byte back into an Identities value, which then selects how many
            // payload bytes to read.
            _currentValueType = (Identities)br.ReadByte();

            switch (_currentValueType)
            {
                case Identities.Boolean:
                    {
                        _currentValue = br.ReadBoolean();
                        break;
                    }
                case Identities.Date:
                    {
                        // Rebuilds the date from its saved 64-bit tick count.
                        _currentValue = new DateTime(br.ReadInt64());
                        break;
                    }
                case Identities.Number:
                    {
                        _currentValue = br.ReadDouble();
                        break;
                    }
                case Identities.String:
                    {
                        _currentValue = br.ReadString();
                        break;
                    }
                // Unknown (an error or empty value) carries no payload and always maps back to a null value.
                case Identities.Unknown:
                    {
                        _currentValue = null;
                        break;
                    }
            }

            // The old block mirrors the current block and is the last data in the record.
            _oldHasError = br.ReadBoolean();
            if (_oldHasError)
            {
                _oldErrorMessage = br.ReadString();
            }
            else
            {
                _oldErrorMessage = "";
            }

            _oldValueType = (Identities)br.ReadByte();

            switch (_oldValueType)
            {
                case Identities.Boolean:
                    {
                        _oldValue = br.ReadBoolean();
                        return;
                    }
                case Identities.Date:
                    {
                        _oldValue = new DateTime(br.ReadInt64());
                        return;
                    }
                case Identities.Number:
                    {
                        _oldValue = br.ReadDouble();
                        return;
                    }
                case Identities.String:
                    {
                        _oldValue = br.ReadString();
                        return;
                    }
                case Identities.Unknown:
                    {
                        _oldValue = null;
                        return;
                    }
            }




        }

        /// <summary>
        /// Builds a one-line summary. For example, sheet 2 with an old Number 5 and a current
        /// String "x" gives "2!", a cell reference, then ",OVT:Number,OV:5,CVT:String,CV:x". The OV
        /// or CV part is left out when that value is null.
        /// </summary>
        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();

                sb.Append(_sheetID + "!" + ExcelFunctions.ToCellReference(_row + 1, _column + 1));
                sb.Append(",OVT:" + _oldValueType.ToString());
                if (_oldValue != null)
                {
                    sb.Append(",OV:" + _oldValue.ToString());
                }

                sb.Append(",CVT:" + _currentValueType.ToString());
                if (_currentValue != null)
                {
                    sb.Append(",CV:" + _currentValue.ToString());
                }

                return sb.ToString();
            }
        }

        #endregion
    }
}
