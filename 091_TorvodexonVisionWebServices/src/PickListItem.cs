namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// An element of the pick-list manager: names, the three attribute values, level, flag (expandable),
	/// selection and position in the list.
	/// </summary>
	public class PickListItem
	{
		public PickListItem(string displayName)
		{
			this.DisplayName = displayName;
		}

		public string DisplayName { get; set; }
		public string UniqueName { get; set; }
		public string Attribut1 { get; set; }
		public string Attribut2 { get; set; }
		public string Attribut3 { get; set; }
		public int Level { get; set; }
		public int Flag { get; set; }
		public bool Selected { get; set; }
		public int Index { get; set; }
		public int ParentIndex { get; set; }
		public bool Expanded { get; set; }
	}

	/// <summary>Raised when a control has checked its client data.</summary>
	public delegate void HasValidDataEventHandler(object sender, ValidDataEventArgs e);
}
