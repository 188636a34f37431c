using System;
using System.Collections;
using System.Collections.Generic;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// Collection of links.
	/// </summary>
	/// <remarks>
	/// This is a collection of references to existing common object stores. Use these references
	/// to group and organize common object stores.
	/// </remarks>
	public class Links : IEnumerable<Link>
	{
		#region Fields

		private List<Link> _links;

		#endregion

		#region Constructors

		internal Links(Configuration parent)
		{
			this.Parent = parent;
			_links = new List<Link>();
		}

		#endregion

		#region Public members

		/// <summary>
		/// Gets the count of the links in collection.
		/// </summary>
		public Int32 Count
		{
			get
			{
				return _links.Count;
			}
		}

		/// <summary>
		/// Gets the link at the specified index.
		/// </summary>
		public Link this[Int32 index]
		{
			get
			{
				return _links[index];
			}
		}

		/// <summary>
		/// Adds a link to the end collection.
		/// </summary>
		/// <param name="link"> 
		/// The link to add. 
		/// </param> 
		public void Add(Link link)
		{
			// Add reassigns the link's Parent, so a link taken from another collection points here
			// but is not removed from the other one.
			link.Parent = this;
			_links.Add(link);
		}

		/// <summary>
		/// Removes the specified link from the link collection.
		/// </summary>
		public void Remove(Link link)
		{
			_links.Remove(link);
		}

		/// <summary>
		/// Removes all links from collection.
		/// </summary>
		public void Clear()
		{
			_links.Clear();
		}

		#endregion

		#region IEnumerable<ILink> Members

		/// <summary>
		/// Returns an enumerator that iterates through the collection.
		/// </summary>
		/// <returns></returns>
		public IEnumerator<Link> GetEnumerator()
		{
			return _links.GetEnumerator();
		}

		#endregion

		#region IEnumerable Members

		/// <summary>
		/// Returns an enumerator that iterates through the collection.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}

		#endregion

		internal Configuration Parent { get; private set; }

		internal Links DeepCopy()
		{
			// The copy keeps the same parent configuration. Each link is deep-copied and given the
			// copy as its parent through Add.
			var copy = new Links(Parent);
			foreach (var link in _links)
			{
				copy.Add(link.DeepCopy());
			}

			return copy;
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("Links");
			foreach (Link link in _links)
			{
				link.Save(builder);
			}
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			// A missing Links element leaves the collection unchanged. Loaded links are appended
			// to any existing ones directly, not through Add.
			if (loader.SelectElement("Links"))
			{
				loader.ForEachChildElement(() =>
				{
					var link = new Link(this);
					link.Load(loader, this);
					_links.Add(link);
				});
				loader.UnselectElement();
			}
		}
	}
}
