using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo{
	/// <summary>
	/// This objct will keep all property methods of the different type objects collection within the object tree.
	/// </summary>
	[Description("This objct will keep all property methods of the different type objects collection within the object tree.")]
	[Guid("5158D954-2558-44bd-9BD5-C73BF01D6FB9"), 
	ClassInterface(ClassInterfaceType.AutoDual),
	ComVisible(true)]
	public sealed class TypeInfo
	{
		/// <summary>
		/// Each type collection is created on first access and cached for the lifetime of this
		/// object; nothing here refreshes them.
		/// </summary>
		Root m_Root;
		PermissionTypes m_PermissionTypes;
        AuthorizationObjectTypes m_AuthorizationObjectTypes;
        SsoPropertyDataTypes m_SsoPropertyDataTypes = null;

		#region Construction
		internal TypeInfo(Root root)
		{
			m_Root = root;
		}
		#endregion
		
		#region properties
		/// <summary>
		/// Returns the main PermissionTypes collection. It's containing all permissiontypes defined in the repository.
		/// </summary>
		[DispId(107100)]
		[Description("Returns the main PermissionTypes collection. It's containing all permissiontypes defined in the repository.")]
		public PermissionTypes PermissionTypes
		{
			get
			{
				try
				{
					if(m_PermissionTypes == null)
					{
						// The collections are created without a parent, editable, and with an
						// empty filter, which loads every type in the repository.
						m_PermissionTypes = m_Root.Factory.CreatePermissionTypes(null, false);
						m_PermissionTypes.Init(string.Empty);
					}
					return m_PermissionTypes;
				}
				catch(Exception exGetPermissionTypes)
				{
					throw new COMTreeException(exGetPermissionTypes);
				}
			}
		}

        /// <summary>
        /// Returns the main AuthorizationObjectTypes collection. It's containing all authorizationobjecttypes defined in the repository.
        /// </summary>
        [DispId(100800)]
        [Description("Returns the main AuthorizationObjectTypes collection. It's containing all authorizationobjecttypes defined in the repository.")]
        public AuthorizationObjectTypes AuthorizationObjectTypes
        {
            get
            {
                try
                {
                    // A failure in Init leaves the field already set, so the next access returns
                    // that partly initialised collection instead of trying again.
                    if (m_AuthorizationObjectTypes == null)
                    {
                        m_AuthorizationObjectTypes = m_Root.Factory.CreateAuthorizationObjectTypes(null, false);
                        m_AuthorizationObjectTypes.Init(string.Empty);
                    }
                    return m_AuthorizationObjectTypes;
                }
                catch (Exception exc) { throw new COMTreeException(exc); }
            }
        }

        /// <summary>
        /// Returns the main SsoPropertyDataTypes collection. It's containing all ssopropertydatatypes defined in the repository.
        /// </summary>
        [DispId(113700)]
        [Description("Returns the main SsoPropertyDataTypes collection. It's containing all ssopropertydatatypes defined in the repository.")]
        public SsoPropertyDataTypes SsoPropertyDataTypes
        {
            get
            {
                try
                {
                    if (m_SsoPropertyDataTypes == null)
                    {
                        // Follows the same lazy pattern and carries the same caching caveat as
                        // AuthorizationObjectTypes.
                        m_SsoPropertyDataTypes = m_Root.Factory.CreateSsoPropertyDataTypes(null, false);
                        m_SsoPropertyDataTypes.Init(string.Empty);
                    }
                    return m_SsoPropertyDataTypes;
                }
                catch(Exception exc) { throw new COMTreeException(exc); }
            }
        }
        #endregion
	}

}
