/*
 * Imports the users of one product into the engine's user administration. The constructor loads
 * the product list. loadImportedUsers then queries the product's user table, builds one
 * UserImportItem per row in userList and gathers their profiles into profileList. A caller may
 * swap userList through setSelectedImportedUsers. doImportUsers walks the selected items and
 * creates any missing profile, remote-security entry and admin user. Errors come back through ref
 * string parameters rather than as exceptions, and userList is the state shared by the load,
 * selection and create steps.
 */
using System;
using Agora.Gateway;
using Agora.Engine;
using System.Drawing;
using System.Collections.Specialized;

namespace Agora.Setup
{
	public class UserImport
	{
		private Agora.Gateway.csAgora oAgora				= null;
		private Utilities oUtilities						= null;
		private frmUserImportWizard xForm					= null;
		public Agora.Gateway.csCulture  oCulture			= null;

		/// <summary>
		/// Filled once by the constructor; getProductList returns a typed array copy of its current
		/// contents.
		/// </summary>
		private System.Collections.ArrayList productList	 = null;
		/// <summary>
		/// Holds profile codes from oUtilities.getProfiles, plus entries of the form
		/// code{{description for imported profiles. Only loadImportedUsers rebuilds it.
		/// </summary>
		private System.Collections.Specialized.StringCollection profileList = null;
		private System.Collections.ArrayList userList		= null;

		public 	string		 currentProduct					= "";

		/// <summary>
		/// Read by createUsersFromImportedList: each switch turns one of the three create steps on
		/// or off for every selected user.
		/// </summary>
		public 	bool		 getUsers						= true;
		public 	bool		 getProfiles					= true;
		public 	bool		 getRemote						= true;

		/// <summary>
		/// Code of the profile used as a template when an imported user's profile does not exist
		/// yet.
		/// </summary>
		public	string		 defaultProfile					= "Guest";
		public	string		 defaultRemotePassword			= "";
		public	string		 defaultRemotePasswordConfirm	= "";
		public	string		 defaultRemoteGroup				= "";

		/// <summary>
		/// Assigned unchanged as the password of every admin user the import creates.
		/// </summary>
		public  Agora.Engine.csDtoUserAdminPassword defaultPassword = null;
		public	System.Drawing.Icon icon							 = null;

		
		/// <summary>
		/// Any failure, including one that refreshProductList reports through err, is caught and
		/// left in err, so the caller must check err instead of expecting an exception.
		/// </summary>
		internal UserImport(Agora.Gateway.csAgora oAgora, Utilities oUtilities, ref string err)
		{
			try 
			{
				this.oAgora				= oAgora;
				this.oCulture			= oAgora.Culture;
				this.oUtilities			= oUtilities;
				productList				= new System.Collections.ArrayList();
				userList				= new System.Collections.ArrayList();
				profileList				= new System.Collections.Specialized.StringCollection();

				refreshProductList(productList, ref err);
				if (err != "")
				{
					throw new Exception(err);
				}
			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}

		public Agora.Engine.csDtoProductItem[] getProductList()
		{
			return (Agora.Engine.csDtoProductItem[])productList.ToArray(typeof(Agora.Engine.csDtoProductItem));
		}

		public Agora.Engine.csDtoUserProfileItem[] getUserProfileList()
		{
			return oUtilities.loadProfileListSynch();
		}

		public System.Collections.Specialized.StringCollection getUserProfileStringCollection()
		{
			return profileList;
		}


		/// <summary>
		/// Treats both a null result and a profile with an empty Code as not found. In that case it
		/// replaces err with a translated not-found message and returns null.
		/// </summary>
		public Agora.Engine.csDtoUserProfileItem getProfileItem(string code, ref string err)
		{
			Agora.Engine.csDtoUserProfileItem profile = oUtilities.getProfile(code, ref err);

			if (profile == null || profile.Code == "")
			{
				err = oCulture.TransMes("@NOT_FOUND%", "@PROFILE", code, "","","");
				return null;
			}

			return profile;
		}

		/// <summary>
		/// err must be empty on entry, because any non-empty value after loading counts as failure
		/// and yields null.
		/// </summary>
		public Agora.Engine.csDtoUserRemoteSecGroupItem[] getRemoteGroupList(ref string err)
		{
			Agora.Engine.csDtoUserRemoteSecGroupItem[] remote = oUtilities.loadRemoteGroups(ref err);

			if (err != "")
			{
				return null;
			}

			return remote;
		}

		public void loadImportedUsers(string product, ref string err)
		{
			try 
			{
				getUsersFromProduct(product, ref err);
			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}

		public UserImportItem[] getUserList(ref string err)
		{
			try 
			{
				return (UserImportItem[])this.userList.ToArray(typeof(UserImportItem));
			}
			catch (Exception e)
			{
				err = e.Message;
				return null;
			}
		}

		/// <summary>
		/// Returns only the items whose IsSelected is set, in list order; for example, three loaded
		/// users with two selected give an array of two.
		/// </summary>
		public UserImportItem[] getSelectedImportedUsers(ref string err)
		{
			try 
			{
				System.Collections.ArrayList sUsers = new System.Collections.ArrayList();
				for (int i=0; i < this.userList.Count; i++)
				{
					if (((UserImportItem)this.userList[i]).IsSelected)
					{
						sUsers.Add(this.userList[i]);
					}
				}
				return (UserImportItem[])sUsers.ToArray(typeof(UserImportItem));
			}
			catch (Exception e)
			{
				err = e.Message;
				return null;
			}
		}
 
		public void setIcon(Icon i)
		{
			this.icon = i;
		}


		/// <summary>
		/// Replaces the whole userList with the given items, whatever their IsSelected state; a
		/// null array throws on users.Length.
		/// </summary>
		public void	setSelectedImportedUsers(UserImportItem[] users)
		{
			this.userList.Clear();
			for (int i=0; i < users.Length; i++)
			{
				this.userList.Add(users[i]);
			}
		}

		/// <summary>
		/// The cursor is always reset, because createUsersFromImportedList catches its own
		/// exceptions and reports them through err.
		/// </summary>
		public void doImportUsers(ref string err)
		{
			System.Windows.Forms.Cursor.Current	= System.Windows.Forms.Cursors.WaitCursor; 
			this.createUsersFromImportedList(ref err);
			System.Windows.Forms.Cursor.Current	= System.Windows.Forms.Cursors.Default; 
		}
		
		private void refreshProductList(System.Collections.ArrayList list, ref string err)
		{
			try 
			{
				list.Clear();
				Agora.Engine.csDtoProductItem[] products = oAgora.Fenteno.Product.ListGet(false, false, true, false).Item;
				for (int i=0; i < products.Length; i++)
				{
					list.Add(products[i]);
				}
			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}

		private void refreshProfileList(System.Collections.Specialized.StringCollection list, ref string err)
		{
			try 
			{
				list.Clear();
				Agora.Engine.csDtoUserProfileItem[] profiles = oUtilities.getProfiles();
				for (int i=0; i < profiles.Length; i++)
				{
					list.Add(profiles[i].Code);
				}
			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}

		/// <summary>
		/// userList is cleared and profiles are reloaded before the product is validated. An
		/// unknown product therefore leaves userList empty, profileList holding only registered
		/// profile codes, and a translated not-found message in err.
		/// </summary>
		private void getUsersFromProduct(string product, ref string err)
		{
			err = "";
			try 
			{

				this.userList.Clear();
				this.profileList.Clear();
				refreshProfileList(profileList, ref err);

				if (!oAgora.Fenteno.Product.IsValid(product))
				{
					err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", product, "", "");
					return;
				} 

				System.Text.StringBuilder sql = new System.Text.StringBuilder();
				sql.Append("SELECT * FROM [VISION.SYSUSERS] WHERE [/SYSUSERS/Product]='"+(product ?? "").Replace("'", "''")+"'");
				Agora.Engine.csDtoRecordSet recordSet = new Agora.Engine.csDtoRecordSet();
				Agora.Engine.csDtoQueryFeedBackList info = null;
				info = oAgora.Fenteno.Query.ExecuteSQL(sql.ToString(), ref recordSet);
				// A feedback list that has items means the query failed; its first message becomes
				// the thrown error.
				if (info != null && info.Item != null)
				{
					throw new Exception(info.Item[0].UserMessage);
				}

				if (recordSet != null && recordSet.Item != null)
				{
					for (int j=0; j < recordSet.Item.Length; j++)
					{
						// Columns are read by position: 0 user code, 1 description, 2 profile
						// code, 3 profile description.
						string pUserCode			= (string)recordSet.Item[j].Value[0];
						string pUserDesc			= (string)recordSet.Item[j].Value[1];
						string pUserProfile			= (string)recordSet.Item[j].Value[2]; 
						string pUserProfileDesc		= (string)recordSet.Item[j].Value[3];
						string pUserRemoteGroup		= (string)recordSet.Item[j].Value[0];
												
						UserImportItem iv = new UserImportItem();
						iv.UserCode					= pUserCode;
						iv.UserDesc					= pUserDesc;
						iv.UserProfile				= pUserProfile; 
						iv.UserProfileDesc			= pUserProfileDesc;
						iv.RemoteGroup				= pUserRemoteGroup;

						// A user that already exists as an admin (non-null with a non-empty Code)
						// is shown disabled and unselected, so it is not created again. A null
						// result or an empty Code leaves the row enabled and selected.
						Agora.Engine.csDtoUserAdminItem userAdmin = this.oAgora.Users.FindAdmin(pUserCode);
						if (userAdmin != null) 
						{
							if (userAdmin.Code != "") 
							{
								iv.IsEnabled			= false;
								iv.IsSelected			= false;
							}
							else 
							{
								iv.IsEnabled			= true;
								iv.IsSelected			= true;
							}
						}
						else 
						{
							iv.IsEnabled			= true;
							iv.IsSelected			= true;
						}

						this.userList.Add(iv);

						// Appends code{{description only when no entry equals the bare profile
						// code, so profiles already registered by refreshProfileList are not
						// listed twice.
						bool pExists				= false;
						for (int y=0; y < profileList.Count; y++)
						{
							if (profileList[y] == pUserProfile)
							{
								pExists				= true;
								break;
							}
						}

						if (!pExists)
						{
							profileList.Add(pUserProfile + "{{" + pUserProfileDesc);
						}
					}
				}
			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}
 
		/// <summary>
		/// For each selected user, in this order, creates the profile, the remote-security entry
		/// and the admin user when missing; the profile comes first because the admin user refers
		/// to it by code. The first error stops the loop with its message in err, and users already
		/// processed stay created.
		/// </summary>
		private void createUsersFromImportedList(ref string err)
		{
			try 
			{
				err = "";
				for (int i=0; i < this.userList.Count; i++)
				{
					UserImportItem user = (UserImportItem)this.userList[i];
					if (user.IsSelected)
					{
						if (getProfiles)
						{
							Agora.Engine.csDtoUserProfileItem profile = getProfileItem(user.UserProfile, ref err);
							// A not-found profile becomes an empty item and its error is cleared,
							// so the empty Code check below triggers creation.
							if (profile == null) { err = ""; profile = new csDtoUserProfileItem(); }
							if (profile.Code == "")
							{
								// The new profile copies the settings of defaultProfile, then
								// takes the imported user's profile code and description.
								profile = getProfileItem(this.defaultProfile, ref err);
								if (err != "")
								{
									throw new Exception(err);
								}
								profile.Code = user.UserProfile;
								profile.Description = user.UserProfileDesc;
							
								oAgora.UserProfile.Create(ref profile, ref err);
								if (err != "")
								{
									throw new Exception(err);
								}

							}
						}
							
						if (getRemote)
						{
							Agora.Engine.csDtoUserRemoteSecItem remoteUser = oAgora.RemoteSecurity.Find(user.UserCode);
							if (remoteUser == null) { remoteUser = new csDtoUserRemoteSecItem(); }
							
							// Creates an entry only when none exists; existing remote users keep
							// their group and password.
							if (remoteUser.Code == "")
							{
								remoteUser.Code =  user.UserCode;
								remoteUser.GroupCode = this.defaultRemoteGroup;
							
								remoteUser.Password = this.defaultRemotePassword;
							
								oAgora.RemoteSecurity.Create(ref remoteUser, ref err);
								if (err != "")
								{
									throw new Exception(err);
								}
							}
						}
						if (getUsers)
						{
							Agora.Engine.csDtoUserAdminItem adminUser = oAgora.Users.FindAdmin(user.UserCode);
							if (adminUser == null) { adminUser = new csDtoUserAdminItem(); }
						
							if (adminUser.Code == "")
							{	
								adminUser.Code					= user.UserCode;
								adminUser.Description			= user.UserDesc;
								// A new admin user starts with an empty integrated-security list
								// and the imported user's profile code.
								adminUser.IntegratedSecurity	= new csDtoUserAdminIntegratedSecurity();
								adminUser.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];

								adminUser.Password				= this.defaultPassword;
								adminUser.Profile				= new Agora.Engine.csDtoUserAdminProfile();
								adminUser.Profile.Code			= user.UserProfile;


								oAgora.Users.Create(ref adminUser, ref err);
								if (err != "")
								{
									throw new Exception(err);
								}
						
							}
						}
						
					}
				}
			}
			catch (Exception e)
			{
				err = e.Message;
			}
		}
		


	}

	
	/// <summary>
	/// One imported user row. IsEnabled is false when the user already exists as an admin user, and
	/// doImportUsers creates only the rows whose IsSelected is set.
	/// </summary>
	public class UserImportItem
	{
		public UserImportItem()
		{
		}

		private string code			= "";
		public  string UserCode
		{
			get { return this.code;   }
			set { this.code  = value; }
		}

		private string desc			= "";
		public  string UserDesc
		{
			get { return this.desc;   }
			set { this.desc  = value; }
		}

		private string profile		= "";
		public  string UserProfile
		{
			get { return this.profile;   }
			set { this.profile  = value; }
		}

		private string profileDesc	= "";
		public  string UserProfileDesc
		{
			get { return this.profileDesc;   }
			set { this.profileDesc  = value; }
		}

		private string remoteGroup	= "";
		public  string RemoteGroup
		{
			get { return this.remoteGroup;  }
			set { this.remoteGroup  = value; }
		}

		private bool enabled		= false;
		public  bool IsEnabled
		{
			get { return this.enabled;  }
			set { this.enabled  = value; }
		}

		private bool selected		= false;
		public  bool IsSelected
		{
			get { return this.selected; }
			set { this.selected = value; }
		}
	}
}
