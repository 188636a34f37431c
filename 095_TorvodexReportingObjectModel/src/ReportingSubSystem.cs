using System;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.ObjectModel
{
	/// <summary>
	/// The reporting subsystem of a project, which SubSystems installs last. It holds no context
	/// objects yet: a reporting context object is not found.
	/// </summary>
	public class ReportingSubSystem : ISubSystem, IContextObjects
	{
		private static readonly Guid id = new Guid("8C4F1D2E-7A36-4B5C-A1E8-3F9B6D0C2A54");
		private readonly IProject project;

		public ReportingSubSystem(IProject project)
		{
			this.project = project;
		}

		public Guid ID
		{
			get { return id; }
		}

		public SubSystemType Type
		{
			get { return SubSystemType.Reporting; }
		}

		public IContextObjects ContextObjects
		{
			get { return this; }
		}

		public IContextObject Find(ContextObjectID id)
		{
			return null;
		}

		public IContextObject Find(ContextObjectID id, IContextObject context)
		{
			return null;
		}
	}
}
