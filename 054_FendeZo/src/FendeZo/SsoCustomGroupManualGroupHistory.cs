/*
 * Read-only snapshot of a stored custom group to manual group mapping, held as three Guids that
 * RefreshMember fills from a history DataRow. Each public property calls GetMembers first while
 * Loaded is false, so nothing is loaded until a property is read. It then returns its Guid as a
 * string and wraps any failure in COMTreeException.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

using AlnoLix.Tools;

namespace FendeZo
{
	[ComVisible(true),
		ClassInterface(ClassInterfaceType.AutoDual),
		Guid("e7cc41ca-9c66-4f8d-9344-ba3a0e6e3c88"),
		Description("SsoCustomGroupManualGroupHistory containing an old version of SsoCustomGroupManualGroup ")]
	public class SsoCustomGroupManualGroupHistory : HistoryBase
	{
		private Guid        m_ID;
		private Guid        m_IDCustomGroup;
		private Guid        m_IDManualGroup;

		// Internal Ctor.
		internal SsoCustomGroupManualGroupHistory(Root root, DataObjectBase Parent)
			: base(root, Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			// The cell values go to DWConvertion.ToGuid as they are, without a ToString conversion
			// first.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDCustomGroup = DWConvertion.ToGuid(dr["IDCustomGroup"]);
			m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);
		}

        [ComVisible(true)]
		[Description("ID of the object")]
		[DispId(100)]
		public string ID
		{
			get
			{
				try
				{
					// The first read of any property triggers the load; later reads use the stored
					// fields.
					if(!Loaded)GetMembers();
					return m_ID.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[ComVisible(true)]
		[Description("Referenced ID of the custom group")]
		[DispId(110)]
		public string IDCustomGroup
		{
			get
			{
				try
				{
					if(!Loaded)GetMembers();
					return m_IDCustomGroup.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[ComVisible(true)]
		[Description("Referenced ID of the manual group")]
		[DispId(120)]
		public string IDManualGroup
		{
			get
			{
				try
				{
					if(!Loaded)GetMembers();
					return m_IDManualGroup.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	}
}
