/*
 * Supplies one virtual Create method per data type of the project area. Each method passes its
 * parent and read-only flag to the matching constructor and returns the new instance. Single
 * objects are created under a collection parent (DataCollectionBase), and collections are created
 * under an object parent (DataObjectBase), so objects and collections alternate in the tree.
 * Because every method is virtual, a derived factory can return a subclass without callers
 * changing. The other two factory classes declared here hold nothing but an empty constructor.
 */
using System.ComponentModel;




namespace FendeZo
{
	/// <summary>
	/// Has no members; its protected internal constructor lets it be created only inside the
	/// assembly or by a derived class.
	/// </summary>
	internal class ClassFactorySharedString
	{
		protected internal ClassFactorySharedString()
		{
		}
	}

	/// <summary>
	/// The constructor is protected internal, so the factory is made inside the assembly or through
	/// a derived factory that overrides some of the Create methods.
	/// </summary>
	internal class ClassFactoryProject
	{
		protected internal ClassFactoryProject()
		{
		}

        /// <summary>
        /// Item factory: Parent is the collection that will hold the new XMLType, and ReadOnly is
        /// passed through unchanged.
        /// </summary>
        protected internal virtual XMLType CreateXMLType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new XMLType(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory: the parent here is the owning object, the reverse of the parent type
        /// that CreateXMLType takes.
        /// </summary>
        protected internal virtual XMLTypes CreateXMLTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new XMLTypes(Parent, ReadOnly);
        }

        protected internal virtual Project CreateProject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Project(Parent, ReadOnly);
        }

        protected internal virtual Projects CreateProjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new Projects(Parent, ReadOnly);
        }

        /// <summary>
        /// Role, permission and authorization-object types come in Project and Alea pairs, and each
        /// has its own item factory and collection factory following the same pattern.
        /// </summary>
        protected internal virtual ProjectRole CreateProjectRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRole(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoles CreateProjectRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRoles(Parent, ReadOnly);
        }

        protected internal virtual AleaRole CreateAleaRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRole(Parent, ReadOnly);
        }

        protected internal virtual AleaRoles CreateAleaRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaRoles(Parent, ReadOnly);
        }

        protected internal virtual ProjectRolePermission CreateProjectRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ProjectRolePermissions CreateProjectRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRolePermissions(Parent, ReadOnly);
        }

        protected internal virtual AleaRolePermission CreateAleaRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRolePermission(Parent, ReadOnly);
        }

        protected internal virtual AleaRolePermissions CreateAleaRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaRolePermissions(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoleAuthorizationObject CreateProjectRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoleAuthorizationObjects CreateProjectRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual AleaRoleAuthorizationObject CreateAleaRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual AleaRoleAuthorizationObjects CreateAleaRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaRoleAuthorizationObjects(Parent, ReadOnly);
        }

        /// <summary>
        /// The same pairing applies to authorization setting values: the item factory takes the
        /// collection, and the collection factory takes the owning object.
        /// </summary>
        protected internal virtual AuthorizationSettingValue CreateAuthorizationSettingValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AuthorizationSettingValue(Parent, ReadOnly);
        }

        protected internal virtual AuthorizationSettingValues CreateAuthorizationSettingValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new AuthorizationSettingValues(Parent, ReadOnly);
        }

	}

	/// <summary>
	/// Like ClassFactorySharedString, it declares only an empty protected internal constructor.
	/// </summary>
	internal class ClassFactoryInternal
	{
		protected internal ClassFactoryInternal()
		{
		}
	}
}
