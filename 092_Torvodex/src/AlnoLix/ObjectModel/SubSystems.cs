/*
 * Builds the project's subsystem table by loading three object-model assemblies at the
 * application's own version and creating one subsystem from each, keyed by the subsystem's ID.
 * Lookups by ID, position or type return null instead of throwing when nothing matches. Callbacks
 * reach a subsystem through a non-public SetCallback method found by reflection.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Torvodex.Reporting.Common;
using Torvodex.Common.Tools;

namespace AlnoLix.ObjectModel
{
	internal sealed class SubSystems : Dictionary< Guid, ISubSystem >, ISubSystems
	{
		private readonly ProjectEx project;

		public SubSystems ( ProjectEx _project )
		{
			project = _project;

			// The application root is three parents above the project; it supplies the log, the
			// version string and the message stack used below.
			IObjectModelRoot root = project.Parent.Parent.Parent;
			root.ApplicationLog.Debug ( LogId.DWCoreModel, "Installing subsystems for project {0}.", project.Name );
			// Every CreateInstance call below gets this same argument array, so each subsystem
			// constructor receives the project.
			object [] args = new object[] { project };

			try {
				Assembly asmb = Assembly.Load ( "Torvodex.Reporting.CommonObjectModel, Culture=neutral, PublicKeyToken=b7f40b7c5f6de4a1, Version=" + root.ApplicationInfo.LongVersion );
				ISubSystem sys = asmb.CreateInstance ( "Torvodex.Common.ObjectModel.CommonSubSystem", false, BindingFlags.CreateInstance, null, args, null, null ) as ISubSystem;
				Add ( sys.ID, sys );

				asmb = Assembly.Load ( "Torvodex.Reporting.OlapObjectModel, Culture=neutral, PublicKeyToken=b7f40b7c5f6de4a1, Version=" + root.ApplicationInfo.LongVersion );
				sys = asmb.CreateInstance ( "Torvodex.Olap.ObjectModel.OlapSubSystem", false, BindingFlags.CreateInstance, null, args, null, null ) as ISubSystem;
				Add ( sys.ID, sys );

				asmb = Assembly.Load ( "Torvodex.Reporting.ObjectModel, Culture=neutral, PublicKeyToken=b7f40b7c5f6de4a1, Version=" + root.ApplicationInfo.LongVersion );
				sys = asmb.CreateInstance ( "Torvodex.Reporting.ObjectModel.ReportingSubSystem", false, BindingFlags.CreateInstance, null, args, null, null ) as ISubSystem;
				Add ( sys.ID, sys );
			} catch ( Exception e ) {
				// Any failure lands here, including a type that cannot be created, which leaves
				// sys null before sys.ID is read. Clear drops entries added before the failure, so
				// the table holds either all three subsystems or none.
				root.MessageStack.Add ( e );
				root.MessageStack.Add ( "Cannot install subsystems." );
				Clear ();
			}
		}

		#region ISubSystems Members

		public IProject Parent
		{
			get { return project; }
		}

		public new ISubSystem this[ Guid id ]
		{
			// Unlike the base dictionary indexer, an unknown ID gives null instead of an
			// exception.
			get { return ( ContainsKey ( id ) ? base[ id ] : null ); }
		}

		public ISubSystem this[ int index ]
		{
			get
			{
				// Walks Values in dictionary enumeration order on every call; a negative or
				// too-large index gives null.
				int i = 0;
				foreach ( ISubSystem sys in Values ) {
					if ( ( i++ ) == index ) {
						return sys;
					}
				}
				return null;
			}
		}

		public ISubSystem this[ SubSystemType type ]
		{
			get
			{
				// The Common type is answered by the security subsystem two parents above the
				// project, not by the entry loaded into this table.
				if ( type == SubSystemType.Common ) {
					return Parent.Parent.SecuritySubSystem;
				}
				foreach ( ISubSystem sys in Values ) {
					if ( sys.Type == type ) {
						return sys;
					}
				}
				return null;
			}
		}

		#endregion

		#region IEnumerable<ISubSystem> Members

		public new IEnumerator< ISubSystem > GetEnumerator ()
		{
			return Values.GetEnumerator ();
		}

		#endregion

		#region ISubSystems Members

		public bool SetSubSystemCallback ( SubSystemType type, ISubSystemCallback callback )
		{
			if ( callback == null ) {
				return false;
			}
			ISubSystem subSystem = this[ type ];
			if ( subSystem == null ) {
				project.Parent.Parent.Parent.ApplicationLog.Error ( LogId.DWCoreModel, "Callback cannot be set because subsystem '{0}' was not found.", type );
				return false;
			}
			// SetCallback is looked up as a non-public instance method on the concrete type, and
			// its bool result becomes this method's result.
			MethodInfo mi = subSystem.GetType ().GetMethod ( "SetCallback", BindingFlags.Instance | BindingFlags.NonPublic );
			if ( mi == null ) {
				project.Parent.Parent.Parent.ApplicationLog.Error ( LogId.DWCoreModel, "Callback cannot be set because subsystem '{0}' does not implement required method.", type );
				return false;
			}
			return ( bool ) mi.Invoke ( subSystem, new object[] { callback } );
		}

		#endregion
	}
}
