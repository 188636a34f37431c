namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Represents pre-set value for a service parameter.
	/// </summary>
	/// <remarks>An instance of node must be creted via MetadataService or its traversing functions.</remarks>
	internal class Shortcut : TypedValue, IShortcut
	{
		/// <summary>
		/// Creates new instance of shortcut value.
		/// </summary>
		/// <param name="_parent">Reference to parent parameter.</param>
		/// <param name="_data">Data of the shortcut.</param>
		public Shortcut(ExportServiceParameter _parent, Bridge.ESObjectData _data)
				: base(_parent, _data.uniqueName)
		{
			// The unique name is passed to the base class as the text value, so UniqueName and
			// TextValue are the same string.
			description = _data.description;
		}

		/// <summary>
		/// Gets unique name of the shortcut value.
		/// </summary>
		public string UniqueName
		{
			get
			{
				return TextValue;
			}
		}

		/// <summary>
		/// Gets small description of shortcut value.
		/// </summary>
		public string Description
		{
			get
			{
				return description;
			}
		}

		/// <summary>
		/// Storage for shortcut's description.
		/// </summary>
		private string description;
	}
}
