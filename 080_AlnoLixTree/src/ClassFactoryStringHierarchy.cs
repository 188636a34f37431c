/*
 * Creates the project string hierarchy objects and their collections and histories. Each factory
 * method is virtual, so a derived factory can return its own subclasses without changing the
 * callers. Every method simply constructs the named type, passing through whatever parent and
 * read-only flag it receives.
 */
using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ClassFactoryStringHierarchy.
	/// </summary>
	public class ClassFactoryStringHierarchy
	{
		/// <summary>
		/// The constructor is protected internal, so instances come only from this assembly or from
		/// derived factories.
		/// </summary>
		protected internal ClassFactoryStringHierarchy()
		{
		}

		#region Project Construction String Hierarchy

		#region Project construction string hierarchy - Project String Hierarchy

		/// <summary>
		/// Members take their owning collection as parent, while collections take the owning data
		/// object.
		/// </summary>
		protected internal virtual ProjectStringHierarchy CreateProjectStringHierarchy(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ProjectStringHierarchy(Parent, ReadOnly);
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchys

		protected internal virtual ProjectStringHierarchys CreateProjectStringHierarchys(DataObjectBase Parent, bool ReadOnly)
		{
			return new ProjectStringHierarchys(Parent, ReadOnly);
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchy History

		/// <summary>
		/// A history object receives only its parent object; it has no read-only flag.
		/// </summary>
		protected internal virtual ProjectStringHierarchyHistory CreateProjectStringHierarchyHistory(DataObjectBase Parent)
		{
			return new ProjectStringHierarchyHistory(Parent);
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchy Histories

		/// <summary>
		/// History collections are built without arguments, unlike the other types created here.
		/// </summary>
		protected internal virtual ProjectStringHierarchyHistories CreateProjectStringHierarchyHistories()
		{
			return new ProjectStringHierarchyHistories();
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchy Member

		protected internal virtual ProjectStringHierarchyMember CreateProjectStringHierarchyMember(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ProjectStringHierarchyMember(Parent, ReadOnly);
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchy Members

		protected internal virtual ProjectStringHierarchyMembers CreateProjectStringHierarchyMembers(DataObjectBase Parent, bool ReadOnly)
		{
			return new ProjectStringHierarchyMembers(Parent, ReadOnly);
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchy Member History

		protected internal virtual ProjectStringHierarchyMemberHistory CreateProjectStringHierarchyMemberHistory(DataObjectBase Parent)
		{
			return new ProjectStringHierarchyMemberHistory(Parent);
		}

		#endregion

		#region Project construction string hierarchy - Project String Hierarchy Member Histories

		protected internal virtual ProjectStringHierarchyMemberHistories CreateProjectStringHierarchyMemberHistories()
		{
			return new ProjectStringHierarchyMemberHistories();
		}

		#endregion

		#endregion
	}
}
