using System;

using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
	/// <summary>
	/// COM Property class to show a single property definition of an object in MyDay
	/// </summary>
	[Guid("67B5E9AF-B2E0-41ad-B9AE-91A7F2E32A92")]
	[ClassInterface(ClassInterfaceType.AutoDual), Description("Property contains on property definition on an object.")]
	[ComVisible(true)]
	public sealed class Property {
		
		/// <summary>
		/// Set only by the Value setter, never reset here; the owning collection reads it through
		/// Changed to find edited properties.
		/// </summary>
		bool m_Changed = false;
		string m_Value = string.Empty;
		string m_PropertyName = string.Empty;
		Properties m_Parent = null;

		internal Property(Properties Parent, string PropertyName, string Value) {
			this.m_Parent = Parent;
			this.m_Value = Value;
			this.m_PropertyName = PropertyName;
		}

        /// <summary>
        /// Property value, read-only in case of not checked out
        /// </summary>
        [DispId(300000), Description("Property value, read-only in case of not checked out")]
        public string Value {
			get { return m_Value; }
			set {
				try {
					// The owning object decides editability, so a property of an object that is
					// not checked out keeps its old value; any failure is wrapped as a
					// COMTreeException for COM callers.
					if (m_Parent.Parent().CanChange(true)) {
						m_Value = value;
						m_Changed = true;
					}
				} catch (Exception ex) { throw new COMTreeException(ex); }
			}
		}

		/// <summary>
		/// name of the property, read-only
		/// </summary>
		[DispId(300001), Description("name of the property, read-only")]
		public string PropertyName {
			get { return m_PropertyName; }
		}

		/// <summary>
		/// Internal so COM clients cannot read it; the save path uses it to skip unedited values.
		/// </summary>
		internal bool Changed {
			get { return m_Changed; }
		}
	}
}
