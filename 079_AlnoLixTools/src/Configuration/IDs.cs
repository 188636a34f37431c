/*
 * Ordered list of ID ranges with a semicolon-separated text form and an "IDs" XML element.
 * DisplayName joins each DisplayValue with ";". Its setter validates the text and then replaces
 * every entry with the parsed ranges.
 */
using System;
using System.Linq;
using System.Collections;
using System.Collections.Generic;
using System.Text.RegularExpressions;

using Torvodex.Common.Tools.Extenders;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
	public class IDs : IEnumerable<ID>
	{
		private List<ID> _ids;

		internal IDs()
		{
			_ids = new List<ID>();
		}

		public int Count { get { return _ids.Count; } }

		public string DisplayName
		{
			get
			{
				if (_ids.Count == 0)
				{
					return String.Empty;
				}

				return _ids.Select(id => id.DisplayValue).Aggregate((s, value) => s + ";" + value);
			}
			set
			{
				Validate(value);
				Load(value);
			}
		}

		public ID this[int index] { get { return _ids[index]; } }

		public void Add(ID id)
		{
			_ids.Add(id);
		}

		public void Remove(ID id)
		{
			_ids.Remove(id);
		}

		public void Clear()
		{
			_ids.Clear();
		}

		public IEnumerator<ID> GetEnumerator()
		{
			return _ids.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}

		internal IDs DeepCopy()
		{
			IDs ids = new IDs();

			foreach(ID id in _ids)
			{
				ids._ids.Add(id.DeepCopy());
			}

			return ids;
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("IDs");

			foreach(ID id in _ids)
			{
				id.Save(builder);
			}

			builder.EndElement();
		}

		/// <summary>
		/// Appends to the existing entries rather than replacing them, and keeps only children
		/// whose ID.Load returns true. When there is no IDs element, nothing changes.
		/// </summary>
		internal void Load(XmlLoader loader)
		{
			if(loader.SelectElement("IDs"))
			{
				loader.ForEachChildElement(() =>
					{
						ID id = new ID();
						if(id.Load(loader))
						{
							_ids.Add(id);
						}
					});

				loader.UnselectElement();
			}
		}

		/// <summary>
		/// Rejects blank text and any character other than digits, '-', '*' and ';'. For example,
		/// "10-20;3*" passes the pattern check while "10,20" throws.
		/// </summary>
		private void Validate(string ids)
		{
			if (ids.IsNullOrEmptyAfterTrim())
				throw new DWCoreToolsConfigurationBadLogFilterValueException();

			ids = ids.Trim();

			Match m = Regex.Match(ids, @"[^0-9\-\*;]+");
			if (m.Success)
				throw new DWCoreToolsConfigurationBadLogFilterMatchException();

			int from = 0, to = 0;

			string[] parts = ids.Split(';');
			foreach (string s in parts)
			{
				if(!String.IsNullOrEmpty(s))
					ID.TryParse(s, out from, out to);
			}
		}

		/// <summary>
		/// Clears first, then trims each non-blank segment and turns it into an ID. For example,
		/// "10-20; 5;" splits into "10-20", " 5" and "", which gives two IDs.
		/// </summary>
		private void Load(string ids)
		{
			_ids.Clear();

			int from, to;

			string[] parts = ids.Split(';');
			foreach (string s in parts)
			{
				if (!s.IsNullOrEmptyAfterTrim())
				{
					from = 0; to = 0;
					ID.TryParse(s.Trim(), out from, out to);

					_ids.Add(new ID(from, to));
				}
			}
		}
	}
}
