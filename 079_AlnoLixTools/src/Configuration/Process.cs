using System;
using Torvodex.Common.Tools.Extenders;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// A process.
	/// </summary>
	public class Process
	{
		#region Fields

		private String _name;

		#endregion

		#region Constructors

		/// <summary>
		/// Leaves the name null until Load reads it.
		/// </summary>
		internal Process()
		{
		}

		internal Process(String name, String description)
		{
			this.Name = name;
			this.Description = description;
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Gets or sets the name of the service.
		/// </summary>
		/// <exception cref="DWCoreToolsConfigurationInvalidNameException">
		/// Thrown if the name contains invalid characters or is empty.
		/// </exception>
		public String Name
		{
			get
			{
				return _name;
			}

			set
			{
				// Same blank-name rule as repository names. Load writes the field directly and
				// skips it.
				if (value.IsNullOrEmptyAfterTrim())
				{
					throw new DWCoreToolsConfigurationInvalidNameException();
				}

				_name = value;
			}
		}

		/// <summary>
		/// Gets or sets the description of the service.
		/// </summary>
		public String Description
		{
			get;
			set;
		}

		#endregion

		#region Private methods

		internal void Save(XmlBuilder builder)
		{
			// Load expects the caller to have selected this Service element already and reads only
			// its children.
			builder.BeginElement("Service");
			builder.AddElement<String>("Name", _name);
			builder.AddElement<String>("Description", this.Description);
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			loader.ReadElement("Name", out _name);
			loader.ReadElement<String>("Description", (value) => this.Description = value);
		}

		#endregion
	}
}
