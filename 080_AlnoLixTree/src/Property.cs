/*
 * Holds one named string value of a Properties collection and marks itself changed on each
 * accepted write.
 */
namespace AlnoLix.Tree
{
	/// <summary>
	/// A named property value of a properties collection
	/// </summary>
	public sealed class Property
	{
		private bool m_Changed;
		private Properties m_Parent;
		private string m_Value = string.Empty;
		private string m_PropertyName = string.Empty;

		internal Property(Properties Parent, string PropertyName, string Value)
		{
			m_Parent = Parent;
			m_Value = Value;
			m_PropertyName = PropertyName;
		}

		public string Value
		{
			get { return m_Value; }
			set
			{
				// A write is accepted only when m_Parent.Parent() allows it through
				// CanChange(true); otherwise the old value stays and Changed is not set.
				if (m_Parent.Parent().CanChange(true))
				{
					m_Value = value;
					m_Changed = true;
				}
			}
		}

		public string PropertyName
		{
			get { return m_PropertyName; }
		}

		internal bool Changed
		{
			get { return m_Changed; }
		}
	}
}
