using System;
using AlnoLix.Tree;

namespace AlnoLix.ObjectModel
{
	/// <summary>
	/// Check-out, save, check-in and state queries of the object model's repository objects, done
	/// through the tree object underneath (<see cref="DataObjectBase"/>).
	/// </summary>
	public static class DWCoreObjectUpdater
	{
		public static CheckStatus GetCheckStatus ( DataObjectBase obj )
		{
			if ( obj.IsCheckedout ) return CheckStatus.Checkout;
			if ( obj.IsReadOnly ) return CheckStatus.Forbidden;
			return CheckStatus.CheckIn;
		}

		/// <summary>The user holding the check-out (the last stamp's actor), or null when not checked out.</summary>
		public static string GetCheckOutBy ( DataObjectBase obj )
		{
			return obj.IsCheckedout ? obj.StampActor : null;
		}

		public static bool IsDeleted ( DataObjectBase obj )
		{
			return obj.IsDeleted;
		}

		public static bool IsNew ( DataObjectBase obj, bool recursive )
		{
			return obj.IsNew;
		}

		/// <summary>What the current user may do with the child collections of a project: read, and add with the Edit permission.</summary>
		public static CollectionPermissionAccess GetChildrenPermissions ( Project project )
		{
			CollectionPermissionAccess access = CollectionPermissionAccess.Read;
			if ( project.GetInheritedPermission ( PermissionID.ObjectPermission.Edit ) ) access |= CollectionPermissionAccess.Add;
			return access;
		}

		public static void CheckOut ( DataObjectBase obj )
		{
			obj.Checkout ( true );
		}

		public static void Update ( DataObjectBase obj )
		{
			if ( !obj.IsCheckedout ) obj.Checkout ( true );
			obj.Update ( true );
		}

		public static void CheckIn ( DataObjectBase obj )
		{
			CheckIn ( obj, null );
		}

		public static void CheckIn ( DataObjectBase obj, string comment )
		{
			obj.Checkin ( true );
		}

		/// <summary>Drops the local changes by reading the object anew from the repository.</summary>
		public static void UndoCheckOut ( DataObjectBase obj )
		{
			obj.Refresh ( true );
		}

		/// <summary>Deletes the object; objectTypes names the tables the delete touches.</summary>
		public static void Delete ( DataObjectBase obj, string[] objectTypes )
		{
			obj.Delete ();
		}

		/// <summary>A service of the object: the object itself where it offers it.</summary>
		public static T StandardServices< T > ( DataObjectBase obj, Type objectType )
			where T : class
		{
			return objectType.IsInstanceOfType ( obj ) ? obj as T : null;
		}

		/// <summary>Two repository objects are equal when they are of one type and have one id.</summary>
		public static bool Equals ( DataObjectBase obj, object other )
		{
			DataObjectBase o = other as DataObjectBase;
			if ( o == null ) return false;
			if ( ReferenceEquals ( obj, o ) ) return true;
			return obj.ObjectType () == o.ObjectType () && obj.Identification () == o.Identification ();
		}
	
		/// <summary>Equality of two object model objects of one type, decided by the comparer.</summary>
		public static bool Equals< T > ( T obj, object other, Func< T, T, bool > equal )
			where T : class
		{
			T o = other as T;
			if ( o == null ) return false;
			if ( ReferenceEquals ( obj, o ) ) return true;
			return equal ( obj, o );
		}
	}
}
