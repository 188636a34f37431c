/*
 * Immutable pair of property name and value that describes one property of a history entry. Only
 * this assembly can create it, and COM callers can only read the two strings.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
	[ComVisible(true),
		ClassInterface(ClassInterfaceType.AutoDual),
		Guid("AFEEB284-0D22-43d9-94E6-F5178E403626"),
	Description("PropertyHistory contains on property definition on an History object.")]
	public sealed class PropertyHistory
	{
		private string  m_Value = string.Empty;
		private string  m_PropertyName = string.Empty;

		/// <summary>
		/// Takes the name first and the value second; a null argument replaces the empty-string
		/// default.
		/// </summary>
		internal PropertyHistory(string PropertyName, string Value)
		{
			m_Value = Value;
			m_PropertyName = PropertyName;
		}

        [ComVisible(true)]
        [DispId(300000)]
        [Description("Value read-only")]
		public string Value
		{
			get { return m_Value; }
		}

        [ComVisible(true)]
        [DispId(300001)]
        [Description("name of the property, read-only")]
		public string PropertyName
		{
			get { return m_PropertyName; }
		}

	}
}
