// Stand-in for the COM application object of the native onVision host (the client application with
// its report engines, not rebuilt here). It keeps the table of report engines that embedded viewers
// register; loading a report needs the native engine, so a load answers false (the report stays
// unloaded), as for an engine the table does not hold.
using System;
using System.Collections.Generic;

namespace Torvodex.onVision.InteropApplication
{
	public class ApplicationClass
	{
		private readonly Dictionary<uint, object> engines = new Dictionary<uint, object>();
		private uint lastID;

		/// <summary>The engines (spreadsheet controls) registered now, by id.</summary>
		public IDictionary<uint, object> Engines { get { return engines; } }

		public uint AddReportEngine(object control)
		{
			if (control == null)
				throw new ArgumentNullException("control");
			engines.Add(++lastID, control);
			return lastID;
		}

		public void RemoveReportEngine(uint id)
		{
			if (!engines.Remove(id))
				throw new ArgumentException("No report engine " + id + ".", "id");
		}

		public bool LoadReportByID(uint engine, string reportID)
		{
			return false;
		}

		public bool LoadReportByUniqueName(uint engine, string uniqueName)
		{
			return false;
		}
	}
}
