/*
 * Maps the numeric type attribute of an XML element onto ElementValueType, with 0 to 7 in enum
 * order.
 */
using System;

namespace Torvodex.onVision.WebServices.Application.Classes.Document
{
	using System;
	using System.Xml;

	internal class ElementHelpers
	{
		internal static ElementValueType GetValueType(XmlElement xmlElement)
		{
			string sElemType = xmlElement.GetAttribute("type");
			// A missing attribute yields an empty string, so Int32.Parse throws; a number outside
			// 0 to 7 reaches the default branch instead.
			int nElemType = Int32.Parse(sElemType);
			switch ( nElemType )
			{
				case 0: return ElementValueType.Null;
				case 1: return ElementValueType.Boolean;
				case 2: return ElementValueType.Int;
				case 3: return ElementValueType.Long;
				case 4: return ElementValueType.Double;
				case 5: return ElementValueType.String;
				case 6: return ElementValueType.Element;
				case 7: return ElementValueType.Array;
				default: throw new DocumentException("Unknown element type");
			}
		}
	}
}
