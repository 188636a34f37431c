using System;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.Common;

namespace Torvodex.Common.ObjectModel
{
	/// <summary>
	/// The common subsystem of a project, which SubSystems installs first. It holds no context
	/// objects of its own: the project's common context objects are answered by the connection's
	/// security subsystem (SubSystems[SubSystemType.Common]).
	/// </summary>
	public class CommonSubSystem : ISubSystem, IContextObjects
	{
		private static readonly Guid id = new Guid("5B0E2A7C-3D51-4C8B-9E0F-6A2D4C1B7E93");
		private readonly IProject project;

		public CommonSubSystem(IProject project)
		{
			this.project = project;
		}

		public Guid ID
		{
			get { return id; }
		}

		public SubSystemType Type
		{
			get { return SubSystemType.Common; }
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
