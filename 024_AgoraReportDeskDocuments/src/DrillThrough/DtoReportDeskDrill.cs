/*
 * Holds the settings and history of drill-through reports. ReportDeskDrillOptions carries style
 * and output settings and can be built from an XML fragment. ReportDeskDrillProfile pairs a query
 * item with those options plus usage data. ReportDeskDrillProfileCollection keeps an ordered,
 * size-limited list of profiles. In that list, static profiles stay at the front and are never
 * replaced by Add, new non-static ones are inserted ahead of older ones, and the oldest fall off
 * the end.
 */
using System;
using System.Xml;
using System.IO;
using System.Collections.Generic;

using Agora.Engine;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents.DrillThrough
{
	[Serializable]
	public class ReportDeskDrillOptions
	{
		string _cssStyleName = "Default";
		string _cssStyleSource = @"ReportCss/Default.css";
		string _title = "";
		bool _isOutputTableNames = true;
		bool _isOutputDataItemNames = true;
		bool _isSuppressZeroRows = false;

		public ReportDeskDrillOptions()
		{

		}

		public ReportDeskDrillOptions(string styleName, string styleSource, bool isOutputTableNames, bool isOutputDataItemNames)
		{
			_cssStyleName = styleName;
			_cssStyleSource = styleSource;
			_isOutputTableNames = isOutputTableNames;
			_isOutputDataItemNames = isOutputDataItemNames;
		}

		/// <summary>
		/// Reads settings from XML by remembering the name of the most recent start element and
		/// assigning each following text node to the matching field. Unknown element names are
		/// ignored, and fields without a matching element keep their defaults. Reading stops at the
		/// closing tag of the root element, which is depth 0.
		/// </summary>
		public ReportDeskDrillOptions(string buffer)
		{
			StringReader r = new StringReader(buffer);
			XmlTextReader x = new XmlTextReader(r);
			// With no resolver set, the reader does not fetch external resources referenced by the
			// document.
			x.XmlResolver = null;
			string context = "";

			while (x.Read())
			{
				XmlNodeType nType = x.NodeType;

				switch(nType)
				{
					case XmlNodeType.Element:
						context = x.Name;
						break;

					case XmlNodeType.EndElement:
						if(x.Depth == 0)
						{
							x.Close();
							return;
						}
						break;

					case XmlNodeType.Text:

						switch(context)
						{
							case "StyleName" :
								_cssStyleName = x.Value;
								break;

							case "StyleSource" :
								_cssStyleSource = x.Value;
								break;

							case "Title" :
								_title = x.Value;
								break;

							case "SupZeroRows":
								// A value that bool.TryParse rejects, for example "yes", leaves
								// the flag false.
								if(!bool.TryParse(x.Value, out _isSuppressZeroRows))
									_isSuppressZeroRows = false;
								break;

							case "OutputTableNames" :
								if(!bool.TryParse(x.Value, out _isOutputTableNames))
									_isOutputTableNames = false;
								break;

							case "OutputDataItemNames" :
								if(!bool.TryParse(x.Value, out _isOutputDataItemNames))
									_isOutputDataItemNames = false;
								break;

						}
						break;

				}
			}
		}

		public string CSSStyleSource
		{
			get { return _cssStyleSource; }
			set {_cssStyleSource = value; }
		}

		public string CSSStyleName
		{
			get { return _cssStyleName; }
			set { _cssStyleName = value; }
		}

		public string Title
		{
			get { return _title; }
			set { _title = value; }
		}

		public bool IsOutputTableNames
		{
			get { return _isOutputTableNames; }
			set { _isOutputTableNames = value; }
		}

		public bool IsOutputDataItemNames
		{
			get { return _isOutputDataItemNames; }
			set { _isOutputDataItemNames = value; }
		}

		public bool IsSuppressZeroRows
		{
			get { return _isSuppressZeroRows; }
			set { _isSuppressZeroRows = value; }
		}

	}

	[Serializable]
	public class ReportDeskDrillProfile
	{
		csDtoQueryItem _queryItem = null;
		ReportDeskDrillOptions _options = null;
		bool _isStatic = false;
		int _usageCount = 0;
		/// <summary>
		/// Both timestamps start at the moment the profile is created, in local time.
		/// </summary>
		DateTime _firstUsed = DateTime.Now;
		DateTime _lastUsed = DateTime.Now;
		string _title = "";

		public ReportDeskDrillProfile()
		{

		}

		public DateTime FirstUsed
		{
			get { return _firstUsed; }
			set { _firstUsed = value; }
		}

		public DateTime LastUsed
		{
			get { return _lastUsed; }
			set { _lastUsed = value; }
		}

		public string Title
		{
			get { return _title; }
			set { _title = value; }
		}

		public int UsageCount
		{
			get {return _usageCount; }
			set { _usageCount = value; }
		}

		public bool IsStatic
		{
			get { return _isStatic; }
			set { _isStatic = value; }
		}

		public ReportDeskDrillOptions Options
		{
			get { return _options; }
			set { _options = value; }
		}

		public csDtoQueryItem QueryItem
		{
			get { return _queryItem; }
			set { _queryItem = value; }
		}
	}

	[Serializable]
	public class ReportDeskDrillProfileCollection
	{
		List<ReportDeskDrillProfile> _drillProfiles = new List<ReportDeskDrillProfile>();
		int _maxDrills = 10;

		public ReportDeskDrillProfileCollection()
		{

		}

		/// <summary>
		/// Removes the profile by reference, then passes it back through Add so it gets Add's
		/// ordering and the size limit is applied again.
		/// </summary>
		public void UpdateDrill(ReportDeskDrillProfile drill)
		{
			_drillProfiles.Remove(drill);
			Add(drill);
		}

		/// <summary>
		/// Matches on exact, case-sensitive title and returns the first hit, or null when nothing
		/// matches. Each successful lookup also increments that profile's UsageCount, so Find
		/// changes state.
		/// </summary>
		public ReportDeskDrillProfile Find(string title)
		{
			for(int i = 0; i < _drillProfiles.Count; i++)
			{
				if(_drillProfiles[i].Title == title)
				{
					_drillProfiles[i].UsageCount += 1;
					return _drillProfiles[i];
				}
			}
			return null;
		}

		public void Clear()
		{
			_drillProfiles.Clear();
		}

		/// <summary>
		/// Example with MaxDrills 3 and the list [S1, S2, A, B], where S1 and S2 are static. Adding
		/// C, a new title, inserts it at index 2, the first non-static slot, giving [S1, S2, C, A,
		/// B]. Trimming then leaves [S1, S2, C]. Adding a profile whose title belongs to a static
		/// entry changes nothing.
		/// </summary>
		public void Add(ReportDeskDrillProfile drill)
		{
			#region Find single item with the same title & remove.

			// Only the first profile with the same title is examined. If it is static the new
			// profile is dropped; otherwise the old one is removed so the title is not held twice.
			for(int i = 0; i < _drillProfiles.Count; i++)
			{
				if(_drillProfiles[i].Title == drill.Title)
				{
					// allow static drill types to remain.
					if(_drillProfiles[i].IsStatic)
					{
						return;
					}
					else
					{
						_drillProfiles.RemoveAt(i);
						break;
					}
				}
			}

			#endregion

			#region Find when to insert
			
			bool isAdded = false;

			// Static profiles form the leading block, so the first non-static index is where the
			// newest drill goes.
			for(int i = 0; i < _drillProfiles.Count; i++)
			{
					if(!_drillProfiles[i].IsStatic)
					{
						_drillProfiles.Insert(i, drill);
						isAdded = true;
						break;
					}
			}

			#endregion

			#region If nothing was inserted add it.

			// Reached when the list is empty or holds only static profiles.
			if(!isAdded)
				_drillProfiles.Add(drill);

			#endregion

			#region trim off any items are the end that exceed the max

			if(_drillProfiles.Count > _maxDrills)
				_drillProfiles.RemoveRange(_maxDrills, _drillProfiles.Count - _maxDrills);

			#endregion
		}


		public List<ReportDeskDrillProfile> DrillProfiles
		{
			get { return _drillProfiles; }
			set { _drillProfiles = value; }
		}

		public int MaxDrills
		{
			get { return _maxDrills; }
			set 
			{ 
				_maxDrills = value;

				// Lowering the limit drops profiles from the end at once. This can include static
				// ones when the static profiles alone exceed the limit.
				if(_drillProfiles.Count > _maxDrills)
					_drillProfiles.RemoveRange(_maxDrills, _drillProfiles.Count - _maxDrills);
			
			}
		}

	}

}
