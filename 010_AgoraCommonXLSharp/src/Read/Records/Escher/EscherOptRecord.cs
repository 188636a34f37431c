/*
 * Parses a property table whose entry count is the header's instance field. Each 6-byte entry
 * holds a 16-bit word with the ID and flags, then a 32-bit value. A simple entry keeps that value.
 * A complex entry treats it as a byte length and takes that many bytes from the data after the
 * table, in entry order. ToString lists every option and shows complex data as hex bytes.
 */
using System;

using System.Text;

using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher
{
	/// <summary>
	/// Summary description for EscherOptRecord.
	/// </summary>
	internal class EscherOptRecord : EscherBaseRecord
	{
		private System.Collections.Generic.List<EscherOption> _options = new System.Collections.Generic.List<EscherOption>();

		public EscherOptRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.OPT, length, version, offset, record, false)
		{
			int propValue;
			int optionID;
			int blipID;
			XLOptionType type = XLOptionType.Blip;
			// Complex data starts right after the table: with Instance 3 and offset 8 it begins at
			// 26, and each complex entry moves it on by its own length.
			int complexPos = (6 * this.Instance) + offset;

			for (int i = 0; i < this.Instance; i++)
			{
				propValue = IntegerHelper.getInt2(record.Data, offset + (i * 6));
				blipID = IntegerHelper.getInt4(record.Data, offset + (i * 6) + 2);
				// The low 14 bits are the option ID. Bit 15 is tested before bit 14, so 0xC104
				// counts as complex with ID 0x0104.
				optionID = propValue & 0x3fff;
				if ((propValue & 0x8000) != 0)
					type = XLOptionType.Complex;
				else if ((propValue & 0x4000) != 0)
					type = XLOptionType.Blip;
				else
					type = XLOptionType.Unknown;

				switch(type)
				{
					case XLOptionType.Blip:
						this._options.Add(new EscherOption(optionID, blipID));
						break;
					// The int constructor of EscherOption is used here too, so these entries end
					// up with Type Blip.
					case XLOptionType.Unknown:
						this._options.Add(new EscherOption(optionID, blipID));
						break;
					case XLOptionType.Complex:
						// A negative length, or data running past the end of the record, throws
						// ArgumentException; when this record is read as a container's child, that
						// throw ends the container's child loop.
						if (blipID < 0 || complexPos < 0 || (long)complexPos + blipID > record.Data.Length)
						{
							throw new ArgumentException("Complex option data exceeds the record length.", "record");
						}
						byte[] val = new byte[blipID];
						Array.Copy(record.Data, complexPos, val, 0, blipID);
						this._options.Add(new EscherOption(optionID, val));
						complexPos += blipID;
						break;
				}
			}
		}

		public override string ToString()
		{
			string str = "Options Record Information\r\n";
			str += " Number Of Options = " + this._options.Count + "\r\n";
			for (int i = 0; i < this._options.Count; i++)
			{
				str += "  " + i + " Option ID = " + this._options[i].ID + ", Type = " + this._options[i].Type + "\r\n";
				switch(this._options[i].Type)
				{
					case XLOptionType.Blip:
						str += "   Value = " + this._options[i].Value + "\r\n";
						break;
					case XLOptionType.Unknown:
						str += "   Value = " + this._options[i].Value + "\r\n";
						break;
					case XLOptionType.Complex:
						StringBuilder sb = new StringBuilder();
						byte[] b = (byte[])this._options[i].Value;
						for (int j = 0; j < b.Length; j++)
						{
							// Each byte becomes two lowercase hex digits and a space, so the value
							// 10 prints as "0a ".
							sb.Append(String.Format("{0:x2}", b[j]) + " ");
						}
						str += "   Value = " + sb.ToString() + "\r\n";
						break;
				}
			}
			return str;
		}

		public int OptionCount { get { return this._options.Count; } }

		public EscherOption GetOptionAt(int index) { return this._options[index]; }
	}
}
