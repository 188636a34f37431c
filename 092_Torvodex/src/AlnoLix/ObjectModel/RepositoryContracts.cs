using System;
using System.Collections.Generic;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;

namespace AlnoLix.ObjectModel
{
	/// <summary>What the current user may do with a repository object.</summary>
	[Flags]
	public enum ObjectPermissionAccess
	{
		None = 0,
		Read = 1,
		Modify = 2,
		Edit = Modify,
		Delete = 4,
		Administer = 8,
		Add = 16
	}

	/// <summary>What the current user may do with a repository collection.</summary>
	[Flags]
	public enum CollectionPermissionAccess
	{
		None = 0,
		Read = 1,
		Insert = 2,
		Add = Insert
	}

	/// <summary>Which objects a check-out takes along.</summary>
	public enum CheckOutFlag
	{
		CurrentObjectOnly,
		Parent,
		SelfAndParent,
		Recursive
	}

	/// <summary>Check-out state of a repository object for the current user.</summary>
	public enum CheckStatus
	{
		CheckIn,
		Checkout,
		CheckedOutByOther,
		Forbidden
	}

	/// <summary>How a stored project version compares with the one this program supports.</summary>
	public enum ReportingVersion
	{
		Supported,
		Older,
		Newer
	}

	/// <summary>The project format version this program supports, and whether an older project is upgraded.</summary>
	public interface IVersionService
	{
		int SupportedProjectVersion { get; }
		bool CanAutoUpgrade ( IProject project );
	}

	public enum SubSystemType
	{
		Common,
		Olap,
		Reporting,
		PrimaryReporting,
		PrimaryStatistical
	}

	/// <summary>One subsystem (common, OLAP, reporting) installed in a project.</summary>
	public interface ISubSystem
	{
		Guid ID { get; }
		SubSystemType Type { get; }
		IContextObjects ContextObjects { get; }
	}

	/// <summary>Callback a host hands to a subsystem.</summary>
	public interface ISubSystemCallback
	{
	}

	public interface ISubSystems : IEnumerable< ISubSystem >
	{
		IProject Parent { get; }
		ISubSystem this[ Guid id ] { get; }
		ISubSystem this[ int index ] { get; }
		ISubSystem this[ SubSystemType type ] { get; }
		bool SetSubSystemCallback ( SubSystemType type, ISubSystemCallback callback );
	}

	public interface IRepositoryObject
	{
		Guid ID { get; }
		/// <summary>Reads the object again from the repository.</summary>
		bool Refresh ();
		/// <summary>Deletes the object from the repository.</summary>
		bool Delete ();
	}

	public interface IRepositoryObjects
	{
		int Count { get; }
	}

	/// <summary>Repository objects of one kind, found by their id.</summary>
	public interface IRepositoryObjects< T > : IRepositoryObjects, IEnumerable< T >
	{
		T this[ Guid id ] { get; }
	}

	public interface IProject : IRepositoryObject
	{
		string Name { get; }
		string UniqueName { get; set; }
		string Description { get; set; }
		ReportingVersion Version { get; }
		ObjectPermissionAccess Permission { get; }
		ICOSConnection Parent { get; }
		ISubSystems SubSystems { get; }
		bool Refresh ();
		bool Update ();
		bool Delete ();
		T Service< T > () where T : class;
	}

	public interface IProjects : IRepositoryObjects, IEnumerable< IProject >
	{
		ICOSConnection Parent { get; }
		IProject this[ int index ] { get; }
		IProject this[ Guid guid ] { get; }
		IProject this[ string name ] { get; }
		CollectionPermissionAccess Permission { get; }
		bool Refresh ();
		IProject Add ( string name );
		IProject Add ( string name, string description );
		event EventHandler< ProjectEventArgs > Added;
		event EventHandler< EventArgs > Refreshed;
	}

	/// <summary>A repository collection of named objects with its add and refresh events.</summary>
	public interface INamedRepositoryObjects< T, TEventArgs > : IRepositoryObjects, IEnumerable< T >
	{
		T this[ Guid guid ] { get; }
		T this[ string name ] { get; }
		CollectionPermissionAccess Permission { get; }
		bool Refresh ();
		event EventHandler< TEventArgs > Added;
		event EventHandler< EventArgs > Refreshed;
	}

	/// <summary>A connection to one repository (its COS): the projects and the security subsystem.</summary>
	public interface ICOSConnection
	{
		IApplicationConnection Parent { get; }
		IProjects Projects { get; }
		ISubSystem SecuritySubSystem { get; }
		/// <summary>How the user logged in to the repository.</summary>
		IAuthentication Authentication { get; }
	}

	/// <summary>The kinds of login to the repository (single sign-on providers).</summary>
	public enum SsoType
	{
		Legacy,
		Windows,
		Ldap
	}

	public interface IAuthentication
	{
		SsoType Type { get; }
	}

	/// <summary>The login of a repository connection.</summary>
	public sealed class Authentication : IAuthentication
	{
		public Authentication ( SsoType type )
		{
			Type = type;
		}

		public SsoType Type { get; private set; }
	}

	/// <summary>The object permissions under the names the clients test them by.</summary>
	public static class Permission
	{
		public const ObjectPermissionAccess Create = ObjectPermissionAccess.Add;
	}

	/// <summary>Event argument carrying an object just added to a collection.</summary>
	public class AddedEventArgs< T > : EventArgs
	{
		private readonly T item;

		public AddedEventArgs ( T item )
		{
			this.item = item;
		}

		public T Item
		{
			get { return item; }
		}

		/// <summary>The added object (the name the OLAP model's handlers read it under).</summary>
		public T Object
		{
			get { return item; }
		}
	}
}
