/*
 * Base for manifest entries that read and write an ID and a unique name as XML attributes.
 * Subclasses name the element through DescriptorName and add their own data through LoadInternal
 * and SaveInternal.
 */
using System;
using Torvodex.Common.Tools.Xml;

namespace Torvodex.Reporting.Common
{
	public abstract class ManifestObjectDescriptor
	{
		public Guid Id { get; private set; }
		public string UniqueName { get; set; }
		protected abstract string DescriptorName { get; }

		protected ManifestObjectDescriptor ( Guid id, string uniqueName )
		{
			Id = id;
			UniqueName = uniqueName;
		}

		internal void Load ( XmlLoader loader )
		{
			loader.ReadAttribute<Guid> ( "ID", value => Id = value );
			loader.ReadAttribute<string> ( "UniqueName", value => UniqueName = value );
			LoadInternal ( loader );
		}

		internal void Save ( XmlBuilder builder )
		{
			builder.BeginElement ( DescriptorName );
			builder.AddAttribute ( "ID", Id );
			builder.AddAttribute ( "UniqueName", UniqueName );
			// SaveInternal runs before EndElement, so whatever a subclass writes lands inside this
			// descriptor's element.
			SaveInternal ( builder );
			builder.EndElement ();
		}

		protected virtual void LoadInternal ( XmlLoader loader )
		{
		}

		protected virtual void SaveInternal ( XmlBuilder builder )
		{
		}

	}
}
