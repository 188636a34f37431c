using System;
using System.Data;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using CosTreeGate_NetServerAPI;
using AlnoLix.ServerAPI.Database;

namespace FendeZo
{
    /// <summary>
    /// Reference to the Model/Authorization Object mapping Objectgroup defines a parent-child relation
    /// </summary>
    [ComVisible(true)]
    [Guid("99656239-8fb8-48b2-be11-8af2456cfc65")]
    [Description("Map of application/model and authorization object")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class ProjectRoleAuthorizationObject : DataObjectBase
    {
        /// <summary>
        /// Must equal the ObjectType string of the owning collection.
        /// </summary>
        internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDROLE = "IDRole";
        internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
        
		
        /// <summary>
        /// Guid.Empty means unset. The ProjectRole and AuthorizationObject getters throw
        /// EmptyMemberPropertyException for it.
        /// </summary>
        private System.Guid m_ID = System.Guid.Empty;
        private System.Guid m_IDRole = System.Guid.Empty;
        private System.Guid m_IDAuthorizationObject = System.Guid.Empty;
        

        #region Implicit Tool Interface/ Constructor

        protected internal ProjectRoleAuthorizationObject(DataCollectionBase Parent, Boolean ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        #endregion Implicit Tool Interface/ Constructor

        #region DATAOBJECTBASE_ABSTRACT

        /// <summary>
        /// Returns the ID of the object. This is the unique key over all objects of the clasifier when edited with Access Control Editor. Another id might be taken from the "Name" property, which is unique within your parent-container (ObjectClass)
        /// </summary>
        [System.Runtime.InteropServices.ComVisible(false)]
		public override System.Guid Identification() {
            return m_ID;
        }

        internal override void Identification(System.Guid ID)
        {
            m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override bool IsSsoMember() { return OBJECTGROUP_SSO; }

        internal override bool MultipleParentType() { return true; }

        /// <summary>
        /// provides the name of the object. This might not be unique. For example, it might be unique in your parent-container (ObjectClass)
        /// </summary>
        /// <returns></returns>
        [System.Runtime.InteropServices.ComVisible(false)]
		public override String IdentificationName() {
            return String.Empty;
        }

        /// <summary>
        /// The object type of this object, defined by the DataObject specification
        /// </summary>
        /// <returns></returns>
        [System.Runtime.InteropServices.ComVisible(false)]
		public override String ObjectType()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// Returns the object type string name of this object 
        /// </summary>
        [System.Runtime.InteropServices.ComVisible(false)]
        public static new string ObjectName()
        {
            return OBJECT_TYPE;
        }

        #endregion DATAOBJECTBASE_ABSTRACT

        #region DATAOBJECTBASE_VIRTUAL

        /// <summary>
        /// Should refresh all collections contained in this DataObject. 
        /// Registration has to be done in the constructor of inherited classes
        /// </summary>
        protected override void RefreshCollections()
        {
        }

        /// <summary>
        /// This method allows to make the object name unique, if you
        /// don't want to allow identical names in the ObjectClass.
        /// 
        /// Be sure not to change the name in the MakeNameUnique method without having requested the write lock!
        /// This would cause a program abort.
        /// </summary>
        /// <returns>return true for unique names</returns>
        protected override Boolean MakeNameUnique() { return false; }

        /// <summary>
        /// This method has to clear the local memory of contained
        /// informationen and has to initialize again with default objects
        /// </summary>
        protected internal override void Clear()
        {
            // Resets the two references but not m_ID, so the object keeps its identity after
            // clearing.
            base.Clear();
            m_IDRole = System.Guid.Empty;
            m_IDAuthorizationObject = System.Guid.Empty;
        }

        /// <summary>
        /// Refresh has to be implemented and sets all properties
        /// to the information contained in the data row.
        /// Don't forget to call base.Refresh after calling your core
        /// refresh functionality to eventually refresh all contained
        /// collections. (e.g. in the method refresh all properties if the object)
        /// </summary>
        /// <param name="dr">keeps new values for the properties</param>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // The row must supply all three columns. Values are parsed through DWConvertion.ToGuid
            // from their string form.
            m_ID = DWConvertion.ToGuid(dr[ProjectRoleAuthorizationObject.MEMBER_ID].ToString());
            m_IDRole = DWConvertion.ToGuid(dr[ProjectRoleAuthorizationObject.MEMBER_IDROLE].ToString());
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr[ProjectRoleAuthorizationObject.MEMBER_IDAUTHORIZATIONOBJECT].ToString());
        }

        /// <summary>
        /// This method is called each time before updating the database. Let dt be the data table
        /// containing all properties of this data object. You have to retrieve the index
        /// of the datacolumns from that datatable and insert the appropriate values to the arr
        /// array which will be used to update the datatable. Please make sure inserting the values
        /// according to their datatype, otherwise you will see datatype exceptions.
        /// </summary>
        /// <param name="arr">array of values which is a representation of the DataObject object</param>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy properties are loaded before writing, so the row is built from complete state.
            if (!LazyLoaded()) LoadLazyProperties(true);

            // Column positions are looked up by name, so the column order of the table does not
            // matter.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
        }

        protected override void LoadLazy(DataRow dr, Boolean refresh)
        {
            Boolean l_isValid = IsValid;
        }

        /// <summary>
        /// This method is called in case of a checkin upfon all member which should be
        /// checked-in as well. If your member has a type specific collection
        /// (e.g. Services as of type Company). In such a case you our properties referencing
        /// a DataObject (e.g. MotherCompany of a subsidiary), you have to
        /// override this call properly insert code at this position, that if the required dataobject
        /// has been checked-out, that you update this data object beforen updating
        /// this one.
        /// </summary>
        /// <param name="recursive">transitive update and checkin of all subordinated objects</param>
        /// <param name="throwException">setting if an exception is thrown</param>
        /// <returns></returns>
        internal override Boolean UpdateWithChildCollections(Boolean recursive, Boolean throwException)
        {
            // Writes only a valid object that is new or checked out. Otherwise it reports success
            // without touching the database. The recursive flag has no effect here.
            if (IsValid) if (IsCheckedout || IsNew) if (!this.Update(throwException)) return false;
            return true;
        }

        #endregion DATAOBJECTBASE_VIRTUAL

        #region INTERFACE_PROPERTIES

        /// <summary>
        /// read-only ID of the data object
        /// </summary>
        [System.ComponentModel.Description("read-only ID of the data object"), System.Runtime.InteropServices.DispId(50000)]
        public string ID {
            get {
                return m_ID.ToString();
            }
        }

        /// <summary>
        /// Returns the parent object.
        /// </summary>
        [System.ComponentModel.Description("Returns the parent object."),
        System.Runtime.InteropServices.DispId(50001)]
		public ProjectRoleAuthorizationObjects Parent
        {
            get
            {
                OnAccess();
                return (ProjectRoleAuthorizationObjects)m_Parent;
            }
        }

        /// <summary>
        /// return the ProjectRoleAuthorizationObjectHistories collection
        /// </summary>
        [System.ComponentModel.Description("return the ProjectRoleAuthorizationObjectHistories collection"), System.Runtime.InteropServices.DispId(50002)]
		public ProjectRoleAuthorizationObjectHistories History
        {
            get
            {
                try
                {
                    // Builds a new history collection on each access; the result is not cached.
                    ProjectRoleAuthorizationObjectHistories histories = new ProjectRoleAuthorizationObjectHistories(Root);
                    histories.Init(this);
                    return histories;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// Referenced ID of the project or model role
        /// </summary>
        [System.ComponentModel.Description("Referenced ID of the project or model role"), System.Runtime.InteropServices.DispId(110)]
		public ProjectRole ProjectRole
        {
            get
            {
                try
                {
                    // The lookup builds a filtered ProjectRoles collection on each read.
                    // Guid.ToString is lower case, so it is upper-cased for the filter.
                    if (m_IDRole != System.Guid.Empty)
                    {
                        ProjectRoles list = Root.Factory.CreateProjectRoles(null, this.IsReadOnly);
                        list.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                        return list.ItemByGuid(m_IDRole);
                    }
                    else
                    {
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectRole");
                    }
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
            set
            {
                try
                {
                    // When CanChange refuses, the value is silently ignored and nothing is marked
                    // changed.
                    if (CanChange(true))
                    {
                        if (value != null)
                        {
                            // The referenced role must belong to the same root. A role from
                            // another root throws, naming both CosIDs.
                            if (Root == value.Root)
                            {
                                m_IDRole = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                            }
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("ProjectRole");
                        }
                        // Marks the object dirty only after the reference has been accepted.
                        SetChanged();
                    }
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// Referenced ID of the authorization object
        /// </summary>
        [System.ComponentModel.Description("Referenced ID of the authorization object"), System.Runtime.InteropServices.DispId(120)]
		public AuthorizationObject AuthorizationObject
        {
            get
            {
                try
                {
                    // Same lookup rule as ProjectRole: a filtered, upper-cased query on each read,
                    // and an exception when unset.
                    if (m_IDAuthorizationObject != System.Guid.Empty)
                    {
                        AuthorizationObjects list = Root.Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
                        list.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
                        return list.ItemByGuid(m_IDAuthorizationObject);
                    }
                    else
                    {
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
                    }
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
            set
            {
                try
                {
                    if (CanChange(true))
                    {
                        if (value != null)
                        {
                            // As with ProjectRole: null or foreign-root values throw, and a
                            // refused CanChange ignores the set.
                            if (Root == value.Root)
                            {
                                m_IDAuthorizationObject = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                            }
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("AuthorizationObject");
                        }
                        SetChanged();
                    }
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        #endregion INTERFACE_PROPERTIES
    }
}
