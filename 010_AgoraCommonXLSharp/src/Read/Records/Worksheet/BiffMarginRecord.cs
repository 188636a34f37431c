/*
 * Holds one page margin value, read as a double from the start of the record. Which side it
 * belongs to comes from the caller, not from the data.
 */
using System;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffMarginRecord : BiffBaseRecord
    {
        double _margin;
        XLMargins _type=XLMargins.Left;

        public BiffMarginRecord(BiffRecord record, XLMargins type) : base(record)
        {
            _type = type;
            _margin = DoubleHelper.GetDouble(Record.Data);
        }

        public XLMargins Type
        {
            get { return _type; }
        }

        public double Margin
        {
            get { return _margin; }
        }

        public override string ToString()
        {
            string text = base.ToString();
            // ToString appends a side label and the value, for example " Left:0.75" after the base
            // text. An XLMargins value outside the four cases gets no label, only the number.
            switch (_type)
            {
                case XLMargins.Top:
                    text += " Top:";
                    break;
                case XLMargins.Left:
                    text += " Left:";
                    break;
                case XLMargins.Right:
                    text += " Right:";
                    break;
                case XLMargins.Bottom:
                    text += " Bottom:";
                    break;
            }
            text += _margin;
            return text;
        }
    }
}
