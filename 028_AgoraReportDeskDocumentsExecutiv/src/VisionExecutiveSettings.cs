/*
 * Holds five executive preview options: header, footer and image switches plus a preview page row
 * and column. They round-trip through XML. saveToXML writes one child element per option.
 * loadFromXML reads them back until the enclosing element closes. Field initializers leave footers
 * off, while loadDefaults turns them on.
 */
using System;
using System.Xml;

namespace Agora.ReportDesk.Documents.Executive
{
	public class VisionExecutiveSettings
	{
		private bool _showHeaders = true;
		private bool _showFooters;
		private bool _allowImages = true;
		private int _previewPageRow = 1;
		private int _previewPageColumn = 1;

		public VisionExecutiveSettings()
		{
		}

		/// <summary>
		/// Unlike the field initializers, this sets ShowFooters to true.
		/// </summary>
		public void loadDefaults()
		{
			this._showFooters = true;
			this._showHeaders = true;
			this._allowImages = true;
			this._previewPageColumn = 1;
			this._previewPageRow = 1;
		}

		public Int32 PreviewPageColumn
		{
			get { return this._previewPageColumn; }
			set { this._previewPageColumn = value; }
		}

		public Int32 PreviewPageRow
		{
			get { return this._previewPageRow; }
			set { this._previewPageRow = value; }
		}

		public Boolean AllowImages
		{
			get { return this._allowImages; }
			set { this._allowImages = value; }
		}

		public Boolean ShowHeaders
		{
			get { return this._showHeaders; }
			set { this._showHeaders = value; }
		}

		public Boolean ShowFooters
		{
			get { return this._showFooters; }
			set { this._showFooters = value; }
		}

		/// <summary>
		/// The caller must place the reader on the enclosing start element. That element's Depth is
		/// kept so the loop stops at its matching end tag.
		/// </summary>
		public void loadFromXML(XmlTextReader reader)
		{
			Int32 depth = reader.Depth;
			String element = "";

			while (reader.Read()) {
				switch (reader.NodeType) {
					case XmlNodeType.Element:
						// Remembers the last element name so the text node that follows can be
						// matched to it.
						element = reader.Name;
						break;
					case XmlNodeType.Text:
						// Unknown element names are ignored. An unparsable value makes Parse throw
						// and ends the load partway.
						switch (element) {
							case "ShowHeaders":
								this._showHeaders = Boolean.Parse(reader.Value);
								break;
							case "ShowFooters":
								this._showFooters = Boolean.Parse(reader.Value);
								break;
							case "AllowImages":
								this._allowImages = Boolean.Parse(reader.Value);
								break;
							case "PreviewPageRow":
								this._previewPageRow = Int32.Parse(reader.Value);
								break;
							case "PreviewPageColumn":
								this._previewPageColumn = Int32.Parse(reader.Value);
								break;
						}
						break;
					case XmlNodeType.EndElement:
						// End tags of child elements sit one level deeper, so only the enclosing
						// element's end tag matches the saved depth.
						if (depth == reader.Depth) return;
						break;
				}
			}
		}

		/// <summary>
		/// Writes only the child elements, so the caller opens and closes the enclosing element.
		/// </summary>
		public void saveToXML(XmlTextWriter w)
		{
			w.WriteStartElement("ShowHeaders");
			// Concatenating a bool gives "True" or "False", which Boolean.Parse accepts on load.
			w.WriteString("" + this._showHeaders);
			w.WriteEndElement();

			w.WriteStartElement("ShowFooters");
			w.WriteString("" + this._showFooters);
			w.WriteEndElement();

			w.WriteStartElement("AllowImages");
			w.WriteString("" + this._allowImages);
			w.WriteEndElement();

			w.WriteStartElement("PreviewPageRow");
			w.WriteString("" + this._previewPageRow);
			w.WriteEndElement();

			w.WriteStartElement("PreviewPageColumn");
			w.WriteString("" + this._previewPageColumn);
			w.WriteEndElement();
		}
	}
}
