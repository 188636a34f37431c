/*
 * Keeps a list of settings handlers and persists them together in one XML file, each under a
 * RegSettings element named after the handler. Handlers must be added before LoadFromFile, which
 * resets all of them to defaults, creates the file from those defaults when it is missing, and
 * otherwise hands each matching element to its handler. SaveToFile writes a temporary file and
 * copies it over the real one.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml;

namespace Agora.ReportDesk.Common
{
	public delegate void SettingsChangedHandler();
	public class ReportDeskSettingsManager
	{
		private ArrayList _handlers = new ArrayList();
		private string _filename="";
		public ReportDeskSettingsManager(string filename)
		{
			_filename = filename;
		}
		public int Count
		{
			get
			{
				return _handlers.Count  ;
			}
		}
		public ReportDeskSettingsHandler this[int index]
		{
			get
			{
				// Returns null instead of throwing for an out-of-range index.
				if (index < 0 || index >= _handlers.Count) return null;
				return (ReportDeskSettingsHandler) _handlers[index];
			}
		}
		public ReportDeskSettingsHandler this[string name]
		{
			get
			{
				// Linear search by GetSettingsName; the first match wins and null means none.
				for (int i=0; i <  Count ;i++)
				{
					if (this[i].GetSettingsName() == name)
						return this[i];
				}
				return null;
			}
		}
		public void LoadFromFile()
		{
			XmlTextReader reader = null;
			try
			{
				if (Count == 0) { return; }
				// Defaults load first, so a handler whose element is missing or fails to load
				// keeps its defaults.
				for (int i = 0; i < Count; i++)
				{
					this[i].LoadDefaultSettings();
				}
				if (!File.Exists(_filename))
				{
					SaveToFile();
					return;
				}
				
				reader = new XmlTextReader(_filename);
				// A null XmlResolver stops the reader from fetching external DTDs or entities.
				reader.XmlResolver = null;
				
				while (reader.Read())
				{
					switch(reader.NodeType)
					{
						case XmlNodeType.Element : 
							if (reader.Name.Equals("RegSettings"))
							{
								// Each handler with a matching name gets the reader in turn, so
								// with duplicate names the later ones see it wherever the earlier
								// one left it; load errors are swallowed so one bad section does
								// not stop the rest.
								for (int i = 0; i < _handlers.Count; i++)
								{
									if (this[i].GetSettingsName() == reader.GetAttribute("Name"))
									{
										try
										{
											this[i].LoadSettingsFromXML(reader);
										}
										catch (Exception)
										{
											// ignore
										}
									}
								}
							}
						break;
						case XmlNodeType.EndElement : 
							// An end tag at depth 0 closes the root element, so reading stops
							// there.
							if (reader.Depth == 0)
								return;
						break;
					}
				}
			}
			finally
			{
				if (reader!=null)
					reader.Close();
			}
		}
		public void SaveToFile()
		{
			XmlTextWriter w = null;
			try
			{
				if (_handlers.Count == 0) { return; }
				// Clears any stale temp file; the real file is replaced only after the temp one is
				// fully written and closed.
				File.Delete(_filename + ".tmp");
				w = new XmlTextWriter(_filename + ".tmp", System.Text.Encoding.UTF8);
				w.WriteStartElement("Settings");
				for (int i = 0; i < Count; i++)
				{
					// Handlers without settings or with an empty name are skipped, so on the next
					// load they keep their defaults.
					if (this[i].GetSupportsSettings() && this[i].GetSettingsName().Length > 0)
					{
						w.WriteStartElement("RegSettings");
						w.WriteAttributeString("Name", (this[i].GetSettingsName()));
						this[i].SaveSettingsToXML(w);
						w.WriteEndElement();
					}
				}
				w.WriteEndElement();
				w.Close();
				// Nulling the writer keeps the finally block from closing it a second time.
				w = null;
				File.Copy(_filename + ".tmp", _filename, true);
			}
			finally
			{
				if (w != null)
					w.Close();
				// Runs on failure too, so the temp file never remains, and the real file is
				// untouched if writing failed.
				File.Delete(_filename + ".tmp");
			}
		}
		public void Add(ReportDeskSettingsHandler handler)
		{
			_handlers.Add(handler);
		}
	}
}
