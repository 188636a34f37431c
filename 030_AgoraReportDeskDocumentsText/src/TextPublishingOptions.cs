/*
 * Holds the font name, size and foreground and background colours used to publish a text document,
 * starting from the values passed to the constructor. SaveToBuffer writes them as a small XML
 * string and FromBuffer reads the same element names back, so a saved buffer restores the same
 * options. Colours travel as signed ARGB integers.
 */
using System;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Text;

using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Text
{
	public class TextPublishingOptions : ReportDeskPublishingOptions
	{
		private string _fontName = "Arial";
		private Color _foreColour = Color.Black;
		private Color _backColour = Color.White;
		private float _fontSize = 12;
		
		public TextPublishingOptions(ReportDeskDefaultSettings defaultSettings, string fontName, Color foreColor, Color backColor, float fontSize):base(defaultSettings)
		{
			_fontName = fontName;
			_fontSize = fontSize;
			_foreColour = foreColor;
			_backColour = backColor;
		}

		public string FontName
		{
			get { return _fontName; }
			set { _fontName = value; }
		}

		public float FontSize
		{
			get { return _fontSize; }
			set { _fontSize = value; }
		}

		public Color ForeColor
		{
			get { return _foreColour; }
			set { _foreColour = value; }
		}

		public Color BackColor
		{
			get { return _backColour; }
			set { _backColour = value; }
		}

		/// <summary>
		/// Only elements found in the buffer overwrite fields, so missing or unknown elements keep
		/// the constructor values; non-numeric colour or size text makes Parse throw.
		/// </summary>
		public void FromBuffer(string buffer)
		{
			XmlTextReader reader = new XmlTextReader(new StringReader(buffer));
			reader.XmlResolver = null;

			string element = "";
			while(reader.Read())
			{
 
				switch (reader.NodeType)
				{
					case XmlNodeType.Element:
						element = reader.Name;
						break;

					case XmlNodeType.EndElement:
						// The end element at depth 0 is the closing Options tag, so reading stops
						// there and the reader is closed.
						if(reader.Depth==0)
						{
							reader.Close();
							return;
						}
						break;
					case XmlNodeType.Text:
						if(element=="ForeColour")
						{
							// For example, the text "-16777216" gives opaque black, the value
							// Color.Black.ToArgb() returns.
							_foreColour = Color.FromArgb(Int32.Parse(reader.Value));
						}
						else if(element=="BackColour")
						{
							_backColour = Color.FromArgb(Int32.Parse(reader.Value));
						}
						else if(element=="Name")
						{
							_fontName = reader.Value;
						}
						else if(element=="Size")
						{
							_fontSize = float.Parse(reader.Value);
						}
						break;
					case XmlNodeType.Attribute:

						break;
				}
			}
		}

		/// <summary>
		/// Writes an Options root holding ForeColour, BackColour, Name and Size, the names
		/// FromBuffer matches; WriteFullEndElement keeps an explicit end tag even when the text is
		/// empty.
		/// </summary>
		public override string SaveToBuffer()
		{
			StringBuilder sb = new StringBuilder();
			XmlTextWriter writer = new XmlTextWriter(new StringWriter(sb));

			writer.WriteStartElement("Options");
			    writer.WriteStartElement("ForeColour");
					writer.WriteString("" + _foreColour.ToArgb());
				writer.WriteFullEndElement();
				writer.WriteStartElement("BackColour");
					writer.WriteString("" + _backColour.ToArgb());
				writer.WriteFullEndElement();
				writer.WriteStartElement("Name");
					writer.WriteString(_fontName);
				writer.WriteFullEndElement();
				writer.WriteStartElement("Size");
					writer.WriteString("" + _fontSize);
				writer.WriteFullEndElement();
			writer.WriteFullEndElement();
			writer.Close();
			return sb.ToString();
		}
	}
}
