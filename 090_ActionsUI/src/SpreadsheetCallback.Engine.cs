using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Torvodex.onVision.Forms.Colors;
using Torvodex.Reporting.Base;

internal unsafe partial class SpreadsheetCallback
{
	/// <summary>Wraps the native callback of one spreadsheet engine; the events object is made here and freed by Destroy.</summary>
	public SpreadsheetCallback(Torvodex.onVision.Application.OVSession session, ISpreadsheetCallback* pCallback)
	{
		m_pSession = session;
		m_pCallback = pCallback;
		m_pEvents = (SpreadsheetEventsCallback*)Marshal.AllocHGlobal(sizeof(SpreadsheetEventsCallback));
		*m_pEvents = default(SpreadsheetEventsCallback);
		m_pReportState = null;
	}

	/// <summary>The engine is gone: the registered events callback is let go and the events object freed.</summary>
	public void Destroy()
	{
		if (m_pEvents != null)
		{
			m_pEvents->m_pEvents.RegisterEventsCallback(null);
			Marshal.FreeHGlobal((IntPtr)m_pEvents);
			m_pEvents = null;
		}
		m_pCallback = null;
	}

	/// <summary>Lets the engine's pick-list dialog edit the definition.</summary>
	public virtual void ShowPickListDialog(ref string definition, bool editMode)
	{
		m_pCallback->ShowPickListDialog(ref definition, editMode);
	}

	/// <summary>Has the engine enter the ids of the objects its report refers to into the updater.</summary>
	public virtual bool GetReportDependencies(Torvodex.Common.ObjectModel.ContextObjectIDManager updater)
	{
		return m_pCallback->GetReportDependencies(updater);
	}

	/// <summary>Has the engine rewrite its report's references through the updater (new ids where asked).</summary>
	public virtual bool UpdateReportDependencies(Torvodex.Common.ObjectModel.ContextObjectIDManager updater, bool generateNewObjectIDs)
	{
		return m_pCallback->UpdateReportDependencies(updater, generateNewObjectIDs);
	}

	/// <summary>The colour table of the engine (its colours read by index).</summary>
	public virtual IColorTable GetColorTable(EngineContextID context)
	{
		return new EngineColorTable(m_pCallback);
	}

	/// <summary>The colours of an engine's colour table, read through its native callback.</summary>
	private sealed class EngineColorTable : IColorTable
	{
		private readonly ISpreadsheetCallback* m_pCallback;

		public EngineColorTable(ISpreadsheetCallback* pCallback)
		{
			m_pCallback = pCallback;
		}

		/// <summary>The engine answers 0x00BBGGRR.</summary>
		public Color GetColor(int index)
		{
			uint bgr = m_pCallback->GetColorTableColor(index);
			return Color.FromArgb((int)(bgr & 0xFF), (int)((bgr >> 8) & 0xFF), (int)((bgr >> 16) & 0xFF));
		}

		public int Count
		{
			get { return m_pCallback->GetColorTableCount(); }
		}

		public Color this[int index]
		{
			get { return GetColor(index); }
		}
	}
}
