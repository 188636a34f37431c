using System;
using System.ComponentModel;

using AlnoLix.Tree;
using Torvodex.Reporting.Common;

namespace AlnoLix.ObjectModel
{
    /// <summary>
    /// Repository project tied to the COSConnection it was loaded through. Setters check the
    /// project out before changing it, and reading Version may upgrade and save it.
    /// </summary>
    internal sealed class ProjectEx : Project, IProject
    {
        private COSConnection _cos;
        private SubSystems _subSystems;

        //------------------------------------------------------------------------
        /// <summary>
        /// Creates a new project using the given data collection as its parent.
        /// </summary>
        /// <param name="parent">The data collection this project belongs to.</param>
        /// <param name="cos">The COSConnection that this project belongs to.</param>
        public ProjectEx(DataCollectionBase parent, COSConnection cos) : base(parent, false)
        {
            _cos = cos;
        }

        //------------------------------------------------------------------------
        /// <summary>
        /// Gets or sets the display name of this project.
        /// </summary>
        public string UniqueName
        {
            get
            {
                return this.Name;
            }

            // The check-out comes first so the rename is made on a checked-out object. If CheckOut
            // throws, Name keeps its old value.
            set
            {
                CheckOut();
                this.Name = value;
            }
        }

        //------------------------------------------------------------------------
        /// <summary>
        /// Gets or sets the description of this project.
        /// </summary>
        public string Description
        {
            get
            {
                return base.Description;
            }
            // Same order as UniqueName: check out first, then change the base description.
            set
            {
                CheckOut();
                base.Description = value;
            }
        }

        //------------------------------------------------------------------------
        /// <summary>
        /// Returns the compatibility level of this project.
        /// </summary>
        /// <remarks>If the <code>ProjectVersion</code> is older than the supported level and the project can be upgraded
        /// to the supported level, a <i>value added</i> action will be performed to store the upgraded version in the repository.</remarks>
        public ReportingVersion Version
        {
            // Reading this property can write to the repository. When the stored version is older
            // and CanAutoUpgrade allows it, Upgrade checks the project out, raises the version and
            // saves it, which also raises Updated.
            get
            {
                IVersionService vs = _cos.Parent.Parent.VersionService;

                if (this.UpgradeVersion < vs.SupportedProjectVersion)
                {
                    // CanAutoUpgrade is evaluated first, so Upgrade runs only when it agrees.
                    // Upgrade returns false for callers without Administer, so those callers see
                    // Older.
                    if (vs.CanAutoUpgrade(this) && this.Upgrade())
                    {
                        // we don't know if there were any problems with the
                        // upgrade, so we just return supported
                        return ReportingVersion.Supported;
                    }
                    else
                    {
                        // upgrade failed or old project could not be upgraded
                        // this will signal an error to the user
                        return ReportingVersion.Older;
                    }
                }
                else if (this.UpgradeVersion > vs.SupportedProjectVersion)
                {
                    return ReportingVersion.Newer;
                }

                return ReportingVersion.Supported;
            }
        }

		public ObjectPermissionAccess Permission
		{
			get
			{
				// Read is always granted, and each inherited permission adds one flag. Example:
				// Edit and Delete granted but not Administer gives Read | Modify | Delete.
				ObjectPermissionAccess access = ObjectPermissionAccess.Read;
                if(GetInheritedPermission(PermissionID.ObjectPermission.Edit))
                {
                    access |= ObjectPermissionAccess.Modify;
                }

                if(GetInheritedPermission(PermissionID.ObjectPermission.Delete))
                {
                    access |= ObjectPermissionAccess.Delete;
                }

                if (GetInheritedPermission(PermissionID.ObjectPermission.Administer))
                {
                    access |= ObjectPermissionAccess.Administer;
                }

				return access;
			}
		}

        /// <summary>
        /// Provides information about the status of the project's check out/in process.
        /// </summary>
        public CheckStatus CheckStatus
        {
            get
            {
                return DWCoreObjectUpdater.GetCheckStatus(this);
            }
        }
        
        /// <summary>
        /// If the project is in <code>CheckOutStatus</code> state, returns information about who did the checkout.
        /// </summary>
        public string CheckedOutBy
        {
            get
            {
                return DWCoreObjectUpdater.GetCheckOutBy(this);
            }
        }


        /// <summary>
        /// Indicates that the project has a new parent that wasn't saved yet
        /// </summary>
        public bool HasNewParent
        {
            get
            {
                //The projects haven't a parent
                return false;
            }
        }

        /// <summary>
        /// Indicates if the project is deleted in the repository.
        /// </summary>
        public bool IsDeleted
        {
            get
            {
                return DWCoreObjectUpdater.IsDeleted(this);
            }
        }

        /// <summary>
        /// Indicates if the project is a new project.
        /// </summary>
        public bool IsNew
        {
            get
            {
                return DWCoreObjectUpdater.IsNew(this, false);
            }
        }

        //------------------------------------------------------------------------
        /// <summary>
        /// Gets the parent object this project belongs to.
        /// </summary>
        public ICOSConnection Parent
        {
            get
            {
                return _cos;
            }
        }
        //------------------------------------------------------------------------
        /// <summary>
        /// Gets the collection of SubSystems available for a project.
        /// </summary>
        public ISubSystems SubSystems
        {
            get
            {
                // Created on first access and reused for the lifetime of this object.
                if(_subSystems == null)
                {
                    _subSystems = new SubSystems(this);
                }
                return _subSystems;
            }
        }

        //------------------------------------------------------------------------
        /// <summary>
        /// Refreshes this object in the object model.
        /// </summary>
        /// <returns>True if the operation succeeded.</returns>
        public bool Refresh()
        {
            // The base refresh runs before Refreshed fires, so handlers see the reloaded state.
            base.Refresh(true);

            if(Refreshed != null)
            {
                Refreshed(this, EventArgs.Empty);
            }
            return true;
        }

        /// <summary>
        /// Saves this project.
        /// </summary>
        /// <returns>True if the operation succeeded. In the present implementation, an exception
        /// is passed onward if the operation failed, so the function will never return false.</returns>
        public bool Update()
        {
            // Updated is raised only after the save returns. If the save throws, no event fires.
            DWCoreObjectUpdater.Update(this);
            if (Updated != null)
            {
                Updated(this, EventArgs.Empty);
            }
            return true;
        }

        /// <summary>
        /// Deletes this object from the object model.
        /// </summary>
        public bool Delete()
        {
            // Deleted is raised only after the repository delete returns.
            DWCoreObjectUpdater.Delete(this, new string[]{Project.ObjectName()});
            if(Deleted != null)
            {
                Deleted(this, EventArgs.Empty);
            }
            return true;
        }

        /// <summary>
        /// Returns an indication whether this project can be checked-out
        /// (taking into account the state of other objects in the tree and the permission settings).
        /// </summary>
        /// <param name="flag">A CheckOutFlag that indicates whether to check out
        /// parents together with this object or not.</param>
        /// <returns>True if the operation can be performed on this object, false otherwise.</returns>
        public bool CanCheckOut(CheckOutFlag flag)
        {
            // A project has no parent, so any flag that includes the parent yields false. Any
            // other flag depends only on whether another user holds the check-out.
            switch(flag)
            {
                case CheckOutFlag.Parent:
                case CheckOutFlag.SelfAndParent:
                    return false;
            }
            return !IsCheckedOutByOtherPerson;
        }

        /// <summary>
        /// Checks this project out.
        /// </summary>
        /// <returns>True if the operation succeeded, false otherwise
        /// (in the present implementation, an error is thrown if the check-out fails
        /// so that this function will never return false.</returns>
        public bool CheckOut()
        {
            DWCoreObjectUpdater.CheckOut(this);
            return true;
        }

        /// <summary>
        /// Checks in this project.
        /// </summary>
        /// <returns>True if the operation succeeded, false otherwise (see <code>CheckOut</code> above.</returns>
        public bool CheckIn()
        {
            // Checks in with a null version comment.
            return CheckIn(null);
        }

        /// <summary>
        /// Checks in this project, supplying a comment for checking
        /// </summary>
        /// <param name="comment">The version comment for checking in the object</param>
        /// <returns>True if the operation succeeded, false otherwise (see <code>CheckOut</code> above.</returns>
        public bool CheckIn(string comment)
        {
            DWCoreObjectUpdater.CheckIn(this, comment);
            return true;
        }

        /// <summary>
        /// Cancels the checkout status of this project.
        /// </summary>
        /// <returns>True if the operation succeeded, false otherwise (see <code>CheckOut</code> above.</returns>
        public bool UndoCheckOut()
        {
            DWCoreObjectUpdater.UndoCheckOut(this);
            return true;
        }


        //-------------------------------------------------------------------------
        /// <summary>
        /// Upgrades the version number of the project to the supported version.
        /// </summary>
        public bool Upgrade()
        {
            // The order of the checks matters. An equal version returns true without a check-out,
            // a newer one is refused, and the permission test comes before any repository change.
            IVersionService vs = _cos.Parent.Parent.VersionService;

            // check for already being at the latest supported version
            if (this.UpgradeVersion == vs.SupportedProjectVersion)
            {
                // no upgrade necessary, return
                return true;
            }
            else if (this.UpgradeVersion > vs.SupportedProjectVersion)
            {
                // project is newer than supported version
                return false;
            }

            // Without Administer the upgrade is refused before the check-out, so the repository is
            // left untouched.
            if ((this.Permission & ObjectPermissionAccess.Administer) != ObjectPermissionAccess.Administer)
            {
                return false;
            }

            // If we did get here, we need to upgrade.
            this.Checkout();

            // The version is raised only after the check-out. Update then saves it and raises
            // Updated.
            this.UpgradeVersion = vs.SupportedProjectVersion;
            this.Update();
            return true;
        }

		public T Service<T>()
			where T : class
		{
			// Services are resolved for the Project type, not ProjectEx.
			return DWCoreObjectUpdater.StandardServices<T>(this, typeof(Project));
		}

		#region event handling
		public event EventHandler<EventArgs> Refreshed;
		public event EventHandler<EventArgs> Updated;
		public event EventHandler<EventArgs> Deleted;
		#endregion

		#region System.Object overrides
		/// <summary>
		/// The hash uses only ID, so DWCoreObjectUpdater.Equals must treat objects with different
		/// IDs as unequal for dictionaries and hash sets to work.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}

		public override bool Equals(object obj)
		{
			return DWCoreObjectUpdater.Equals(this, obj);
		}

		public override string ToString()
		{
			return this.Name;
		}
		#endregion

        #region IRepositoryObject verlagern
        /// <summary>
        /// The explicit implementation exposes the base ID through IRepositoryObject.
        /// </summary>
        Guid IRepositoryObject.ID
        {
            get { return base.ID; }
        }
        #endregion
    }
}
