using System;
using System.Xml;

using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// This class is used for ensure that the entire Xml Node is read when serializing a business object.
	/// The database Adapters use this class extensively, so rather than write the try finally block every time we have this class.
	/// 
	/// After a number of years of this object being part of the product, it was discovered that some objects have elements
	/// INSIDE the object they are serializing(for example, the ColDefn class will serialize Note and Validation objects in some
	/// cases).  When this happens, the EndElementReader can get confused and try to re-read as end element that isn't there.  In
	/// many cases, this doesn't cause any problems, but line applicatin rules can and this was causing a significant problem with
	/// the line application rule form - sometimes the rule wasn't read in properly.
	/// 
	/// To  fix this problem, we use the XML reader to query the name of the element we are trying to read, and compare it to our
	/// element name, which we grab at construcor time.  This means that the constructor must always be on the opening element.
	/// </summary>
	public class EndElementReader : IDisposable
	{
		private static readonly ISSLog log = new SSLog(typeof (EndElementReader));

		private readonly string _nodeName;
		private readonly XmlReader _reader;
		private readonly bool _readEndElement;

		/// <summary>
		/// Constructor. 
		/// </summary>
		/// <param name="reader">The reader reading the element.  CAUTION: The reader must be on the start element when this is constructed.</param>
		public EndElementReader(XmlReader reader)
		{
			// The name is captured here because Dispose compares it with the reader's position. If
			// the reader is not on the start element, that check fails and the end tag is never
			// read.
			_nodeName = reader.Name;
			_reader = reader;
			// An empty element such as <X/> has no separate end tag, so Dispose must not try to
			// read one.
			_readEndElement = !_reader.IsEmptyElement;
		}

		#region IDisposable Members

		///<summary>
		///Reads the end tag if we know it's there, and if we'we haven't been fooled by
		/// embedded end elements that would otherwise confuse a plain old read.
		///</summary>
		public void Dispose()
		{
			// Nothing is read when the element was empty, whatever the reader's position.
			if (_readEndElement)
			{
				//We might no longer be on the end element (see comments in class remarks).
				if (!_reader.Name.Equals(_nodeName) || _reader.NodeType != XmlNodeType.EndElement)
				{
					// This is logged rather than thrown, so Dispose never raises for a misplaced
					// reader. The end tag is left unread and the caller carries on from there.
					var e = new ApplicationException(string.Format("Could not read the end element for the XML node {0} - reader was positioned at {1} ({2})", _nodeName, _reader.Name, _reader.NodeType));
					log.Error(e);
				}
				else
				{
					// This is only reached when the reader sits on the end tag with the name
					// captured at construction.
					_reader.ReadEndElement();
				}
			}
		}

		#endregion
	}
}
