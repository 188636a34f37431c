/*
 * Supplies the SSO object tree with its item and collection instances. Each method of
 * ClassFactorySSO calls the matching constructor with the caller's parent and read-only flag and
 * returns the new object. Item types are built under a DataCollectionBase parent and collection
 * types under a DataObjectBase parent, so an item hangs off a collection and a collection hangs
 * off an object. Every method is virtual, so a subclass can override single methods to return
 * derived types. None of the classes keeps any state, so the factory methods can be called in any
 * order.
 */
using System.Runtime.Remoting;
using System.Runtime.Remoting.Activation;
using AlnoLix.Tools;
using AlnoLix.SSOAuthentication;

namespace AlnoLix_ComTree60
{
	/// <summary>
	/// Has nothing but a constructor. The class is internal, so only code in this assembly can
	/// create it or derive from it.
	/// </summary>
	internal class ClassFactoryVisualFramework
	{
		protected internal ClassFactoryVisualFramework(){}
	}
	#region Comments
	// This file contains class factories for simple object collections
	#endregion

	/// <summary>
	/// ClassFactory for all variable classes
	/// </summary>
	internal class ClassFactoryVariable
	{
		protected internal ClassFactoryVariable(){}
	}

	/// <summary>
	/// ClassFactory for all list classes
	/// </summary>
	internal class ClassFactoryList
	{
		protected internal ClassFactoryList(){}
	}

	/// <summary>
	/// ClassFactory for all distributed application classes
	/// </summary>
	internal class ClassFactoryApplicationData
	{
		protected internal ClassFactoryApplicationData(){}
	}

	/// <summary>
	/// Like the other plain factory classes here, it has no fields or methods, so creating one has
	/// no side effects.
	/// </summary>
	internal class ClassFactory
	{
		protected internal ClassFactory(){}
	}

	/// <summary>
	/// Its methods come in pairs: one for an item type and one for the plural collection type,
	/// differing only in the type constructed. Overriding only one method of a pair leaves the
	/// other returning the base type.
	/// </summary>
	internal class ClassFactorySSO
	{
		/// <summary>
		/// There are no fields, so one instance can be reused for every creation, and the read-only
		/// flag is chosen per call rather than per factory.
		/// </summary>
		protected internal ClassFactorySSO(){}
		/// <summary>
		/// Item factory: the new object is bound to the collection passed as Parent. Neither Parent
		/// nor ReadOnly is checked or changed here, so a null Parent reaches the constructor as it
		/// is.
		/// </summary>
		protected internal virtual SsoCustomUserManualGroup CreateSsoCustomUserManualGroup(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomUserManualGroup(Parent, ReadOnly);
		}
		/// <summary>
		/// Collection factory: it takes the owning DataObjectBase instead of a collection. Every
		/// pair below splits item and collection parents the same way.
		/// </summary>
		protected internal virtual SsoCustomUserManualGroups CreateSsoCustomUserManualGroups(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomUserManualGroups(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroupManualGroup CreateSsoCustomGroupManualGroup(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroupManualGroup(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroupManualGroups CreateSsoCustomGroupManualGroups(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroupManualGroups(Parent, ReadOnly);
		}
		protected internal virtual SsoManualGroup CreateSsoManualGroup(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualGroup(Parent, ReadOnly);
		}
		protected internal virtual SsoManualGroups CreateSsoManualGroups(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualGroups(Parent, ReadOnly);
		}
		protected internal virtual SsoPropertyDataType CreateSsoPropertyDataType(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoPropertyDataType(Parent, ReadOnly);
		}
		protected internal virtual SsoPropertyDataTypes CreateSsoPropertyDataTypes(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoPropertyDataTypes(Parent, ReadOnly);
		}
		protected internal virtual SsoPropertyDefinition CreateSsoPropertyDefinition(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoPropertyDefinition(Parent, ReadOnly);
		}
		protected internal virtual SsoPropertyDefinitions CreateSsoPropertyDefinitions(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoPropertyDefinitions(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroup CreateSsoCustomGroup(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroup(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroups CreateSsoCustomGroups(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroups(Parent, ReadOnly);
		}
		protected internal virtual SsoPropertyDefinitionSet CreateSsoPropertyDefinitionSet(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoPropertyDefinitionSet(Parent, ReadOnly);
		}
		protected internal virtual SsoPropertyDefinitionSets CreateSsoPropertyDefinitionSets(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoPropertyDefinitionSets(Parent, ReadOnly);
		}
		protected internal virtual SsoManualGroupPropertyValue CreateSsoManualGroupPropertyValue(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualGroupPropertyValue(Parent, ReadOnly);
		}
		protected internal virtual SsoManualGroupPropertyValues CreateSsoManualGroupPropertyValues(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualGroupPropertyValues(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroupPropertyValue CreateSsoCustomGroupPropertyValue(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroupPropertyValue(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroupPropertyValues CreateSsoCustomGroupPropertyValues(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroupPropertyValues(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUserPropertyValue CreateSsoManualUserPropertyValue(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualUserPropertyValue(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUserPropertyValues CreateSsoManualUserPropertyValues(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualUserPropertyValues(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomUserPropertyValue CreateSsoCustomUserPropertyValue(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomUserPropertyValue(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomUserPropertyValues CreateSsoCustomUserPropertyValues(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomUserPropertyValues(Parent, ReadOnly);
		}
		/// <summary>
		/// User items and collections follow the same scheme. Whatever rules apply to a ReadOnly
		/// instance are set by the constructed type, not by this factory.
		/// </summary>
		protected internal virtual SsoManualUser CreateSsoManualUser(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualUser(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUsers CreateSsoManualUsers(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualUsers(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUserManualGroup CreateSsoManualUserManualGroup(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualUserManualGroup(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUserManualGroups CreateSsoManualUserManualGroups(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualUserManualGroups(Parent, ReadOnly);
		}
		/// <summary>
		/// Provider objects are built like every other pair. An override may return any subclass of
		/// SsoProvider, because the return type is the base class.
		/// </summary>
		protected internal virtual SsoProvider CreateSsoProvider(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoProvider(Parent, ReadOnly);
		}
		protected internal virtual SsoProviders CreateSsoProviders(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoProviders(Parent, ReadOnly);
		}
		protected internal virtual SsoGlobalPropertyValue CreateSsoGlobalPropertyValue(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoGlobalPropertyValue(Parent, ReadOnly);
		}
		protected internal virtual SsoGlobalPropertyValues CreateSsoGlobalPropertyValues(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoGlobalPropertyValues(Parent, ReadOnly);
		}
		protected internal virtual SsoManualGroupRole CreateSsoManualGroupRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualGroupRole(Parent, ReadOnly);
		}
		protected internal virtual SsoManualGroupRoles CreateSsoManualGroupRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualGroupRoles(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroupRole CreateSsoCustomGroupRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroupRole(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomGroupRoles CreateSsoCustomGroupRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomGroupRoles(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUserRole CreateSsoManualUserRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoManualUserRole(Parent, ReadOnly);
		}
		protected internal virtual SsoManualUserRoles CreateSsoManualUserRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoManualUserRoles(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomUserRole CreateSsoCustomUserRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomUserRole(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomUserRoles CreateSsoCustomUserRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomUserRoles(Parent, ReadOnly);
		}
		/// <summary>
		/// Role-permission pair. As with the others, a derived factory that overrides both methods
		/// controls which concrete types callers get for this item and its collection.
		/// </summary>
		protected internal virtual SsoRolePermission CreateSsoRolePermission(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoRolePermission(Parent, ReadOnly);
		}
		protected internal virtual SsoRolePermissions CreateSsoRolePermissions(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoRolePermissions(Parent, ReadOnly);
		}
		protected internal virtual SsoRole CreateSsoRole(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoRole(Parent, ReadOnly);
		}
		protected internal virtual SsoRoles CreateSsoRoles(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoRoles(Parent, ReadOnly);
		}
		protected internal virtual SsoPermission CreateSsoPermission(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoPermission(Parent, ReadOnly);
		}
		protected internal virtual SsoPermissions CreateSsoPermissions(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoPermissions(Parent, ReadOnly);
		}
		protected internal virtual SsoCustomUser CreateSsoCustomUser(DataCollectionBase Parent, bool ReadOnly)
		{
			return new SsoCustomUser(Parent, ReadOnly);
		}
		/// <summary>
		/// Last pair. A new SSO type added in the same shape (virtual, item under a collection,
		/// collection under an object) stays overridable like the rest.
		/// </summary>
		protected internal virtual SsoCustomUsers CreateSsoCustomUsers(DataObjectBase Parent, bool ReadOnly)
		{
			return new SsoCustomUsers(Parent, ReadOnly);
		}
	}
}
