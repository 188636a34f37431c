/*
 * Holds a fixed list of the suite's applications and works out which one the running process
 * belongs to. Get looks one up by its id.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;

namespace Torvodex.Common.Tools
{
	public enum DorverenBiApplicationRealm
	{
		Client,
		Admin,
		DwService
	}

	public enum DorverenBiApplicationType
	{
		Reporting,
		DWSecurity,
		LogService
	}

	/// <summary>
	/// The applications of the BI suite, and the one the current process belongs to.
	/// </summary>
	public static class DorverenBiApplications
	{
		/// <summary>
		/// The order matters. The first entry is the fallback for Current, and an earlier entry
		/// wins when several match.
		/// </summary>
		private static readonly List<DorverenBiApplication> _applications = new List<DorverenBiApplication>
		{
			new DorverenBiApplication(new Guid("0B1C7A52-6F0E-4C57-9C61-6A2E8F1D3A01"), "Reporting", "Reporting client",
				DorverenBiApplicationRealm.Client, DorverenBiApplicationType.Reporting, new List<string>(), null),
			new DorverenBiApplication(new Guid("0B1C7A52-6F0E-4C57-9C61-6A2E8F1D3A02"), "Administration", "Repository administration",
				DorverenBiApplicationRealm.Admin, DorverenBiApplicationType.DWSecurity, new List<string> { "mmc", "AlnoLix.AdminSnapIn" }, null),
			new DorverenBiApplication(new Guid("0B1C7A52-6F0E-4C57-9C61-6A2E8F1D3A03"), "Log Service", "Repository log service",
				DorverenBiApplicationRealm.DwService, DorverenBiApplicationType.LogService, new List<string> { "AlnoLix.LogService" }, null),
		};

		private static DorverenBiApplication _current;

		public static IEnumerable<DorverenBiApplication> Applications
		{
			get { return _applications; }
		}

		/// <summary>
		/// The application whose process (or, under a host such as mono, whose entry assembly) is
		/// running; any other process counts as the reporting client.
		/// </summary>
		public static DorverenBiApplication Current
		{
			get
			{
				// The result is stored in _current on the first read, and later reads return it
				// unchanged.
				if (_current == null)
				{
					Process process = Process.GetCurrentProcess();
					Assembly entry = Assembly.GetEntryAssembly();
					string entryName = entry != null ? entry.GetName().Name : null;
					// Each application's IsMyProcess test on the process is tried first. Next, the
					// entry assembly's name is compared with each application's process names,
					// ignoring case, so "alnolix.logservice" picks Log Service. Reporting lists no
					// names, so it is reached only as the fallback.
					_current = _applications.FirstOrDefault(app => app.IsMyProcess(process))
						?? _applications.FirstOrDefault(app => entryName != null && app.ProcessNames.Any(name => string.Compare(name, entryName, true) == 0))
						?? _applications[0];
				}
				return _current;
			}
		}

		public static DorverenBiApplication Get(Guid id)
		{
			// Returns null when no application has the id.
			return _applications.FirstOrDefault(app => app.Id == id);
		}
	}
}
