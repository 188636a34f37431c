namespace AlnoLix.Tree
{
	/// <summary>
	/// One extended property (name and value) of a version of an object in its history.
	/// </summary>
	public sealed class PropertyHistory
	{
		private string m_Value = string.Empty;
		private string m_PropertyName = string.Empty;

		internal PropertyHistory(string PropertyName, string Value)
		{
			m_Value = Value;
			m_PropertyName = PropertyName;
		}

		public string Value
		{
			get { return m_Value; }
		}

		public string PropertyName
		{
			get { return m_PropertyName; }
		}
	}
}
