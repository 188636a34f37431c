/*
 * Holds one drawing property. The constructor chosen sets its type: an int value gives Blip and a
 * byte array gives Complex. Value returns the stored object, which callers cast back according to
 * Type.
 */
using System;


namespace Agora.Common.XLSharp.Read.Records.Escher
{
	/// <summary>
	/// Summary description for EscherOption.
	/// </summary>
	internal class EscherOption
	{
		private int _id;
		private XLOptionType _type;
		private object _value = 0;

		internal EscherOption(int id, int value)
		{
			this._id = id;
			this._type = XLOptionType.Blip;
			this._value = value;
		}

		internal EscherOption(int id, byte[] value)
		{
			this._id = id;
			this._type = XLOptionType.Complex;
			this._value = value;
		}

		public int ID { get { return this._id; } }
		public XLOptionType Type { get { return this._type; } }
		public object Value { get { return this._value; } }
	}
}
