using System;
using System.Runtime.CompilerServices;
using Agora.Gateway;
using System.Collections;

namespace Agora.Setup
{
	/// <summary>
	/// Maintains the allocation of users to products, modules and applications.
	/// </summary>
	public class UserAllocation
	{
		/// <summary>
		/// Backing delegate for allocationListChanged; fireUpdateEvent invokes it.
		/// </summary>
		private AllocationListEventHandler h;
		private Agora.Gateway.csAgora oAgora;
		private Utilities oUtilities;
		public Agora.Gateway.csCulture oCulture;

		private ArrayList productList;			// list of product items
		private string[] userList;				// list of users

		private ArrayList userListAllocated;		// maintaining an allocated user list
		private ArrayList userListUnallocated;	// maintaining an unallocated user list
		private Agora.Engine.csDtoProductItem currentProduct;
		private Agora.Engine.csDtoProductModuleItem currentModule;	// current product module
		private Agora.Engine.csEngineConstants.LS_APPLICATION currentApp;
		private int currentMaxUsers;
		private int currentAllocatedUsers;
		private bool isConcurrent;
		public System.Drawing.Icon icon; 

		/// <summary>
		/// Occurs when the allocation list changes.
		/// </summary>
		public event AllocationListEventHandler allocationListChanged
		{
			// Synchronized accessors lock the instance, so add and remove of handlers from
			// different threads do not lose subscribers.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				h += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				h -= value;
			}
		}

		/// <summary>
		/// Initialises a new instance of the <see cref="UserAllocation"/> class.
		/// </summary>
		/// <param name="oAgora">The gateway object.</param>
		/// <param name="oUtilities">The utilities object.</param>
		/// <param name="err">The err.</param>
		internal UserAllocation(Agora.Gateway.csAgora oAgora, Utilities oUtilities, ref string err)
		{
			err = "";

			try
			{
				this.oAgora = oAgora;
				this.oCulture = oAgora.Culture;
				this.oUtilities = oUtilities;

				productList = new ArrayList();
				userList = new string[0];

				userListAllocated = new ArrayList();
				userListUnallocated = new ArrayList();

				// The product list is loaded once here; later product lookups in setCurrentApp
				// read the gateway again instead of this cache.
				refreshProductList(ref err);
			}
			catch(Exception e)
			{	err = e.Message;	}
		}

		#region Class Properties
		/// <summary>
		/// Determines whether this instance is concurrent.
		/// </summary>
		/// <returns>
		/// 	<c>true</c> if this instance is concurrent; otherwise, <c>false</c>.
		/// </returns>
		public bool getIsConcurrent()
		{
			return isConcurrent;
		}

		/// <summary>
		/// Gets the product list.
		/// </summary>
		/// <param name="err">The err.</param>
		/// <returns></returns>
		public Agora.Engine.csDtoProductItem[] getProductList(ref string err)
		{
			err = "";
			try
			{
				if (productList == null)
				{
					err = oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", "");
					return null;
				}
				// A typed array is needed because ArrayList.ToArray without a type returns
				// object[], which cannot be cast to the DTO array.
				return (Agora.Engine.csDtoProductItem[]) productList.ToArray(typeof(Agora.Engine.csDtoProductItem));
			}
			catch(Exception e)
			{
				err = e.Message; 
				return null;
			}
		}
		
		/// <summary>
		/// Gets the allocated user list.
		/// </summary>
		/// <param name="err">The err.</param>
		/// <returns></returns>
		public string[] getAllocatedUserList(ref string err)
		{
			err = "";
			try
			{
				if (userListAllocated == null)
				{
					err = oCulture.TransMes("@DRE_T_TARGERR", "@USER_ALLOC", "", "", "");
					return null;
				}
				return (string[]) userListAllocated.ToArray(System.Type.GetType("System.String"));
			}
			catch(Exception e)
			{
				err = e.Message; 
				return null;
			}
		}

		/// <summary>
		/// Gets the unallocated user list.
		/// </summary>
		/// <param name="err">The err.</param>
		/// <returns></returns>
		public string[] getUnallocatedUserList(ref string err)
		{
			err = "";
			try
			{
				if (userListUnallocated == null)
				{
					err = oCulture.TransMes("@DRE_T_TARGERR", "@USER_ALLOC", "", "", "");
					return null;
				}
				return (string[]) userListUnallocated.ToArray(System.Type.GetType("System.String"));
			}
			catch(Exception e)
			{
				err = e.Message;
				return null;
			}
		}

		/// <summary>
		/// Gets the maximum users.
		/// </summary>
		/// <returns></returns>
		public int getMaximumUsers()
		{
			return currentMaxUsers;
		}

		/// <summary>
		/// Gets the users left.
		/// </summary>
		/// <returns></returns>
		public int getUsersLeft()
		{
			if (currentProduct == null)
				return 0;
			// 999 stands in for "unlimited" for concurrent modules, so allocation is never blocked
			// by the seat check.
			if (this.isConcurrent)
				return 999;
			else
				return currentMaxUsers - currentAllocatedUsers;	
		}

		/// <summary>
		/// Sets the icon.
		/// </summary>
		/// <param name="icon">The icon.</param>
		public void setIcon(System.Drawing.Icon icon)
		{
			this.icon=icon;
		}
		#endregion

		#region Event Sending (triggered by default)
		/// <summary>
		/// Fires the update event.
		/// </summary>
		public void fireUpdateEvent()
		{
			// Handlers run on the caller's thread. Nothing in this class calls this method after
			// an allocation change.
			if (h != null)
				h(this);
		}
		#endregion

		#region Product user allocation
		/// <summary>
		/// Sets the current app.
		/// </summary>
		/// <param name="productID">The product ID.</param>
		/// <param name="moduleID">The module ID.</param>
		/// <param name="appID">The app ID.</param>
		/// <param name="err">The err.</param>
		public void setCurrentApp (string productID, short moduleID, Agora.Engine.csEngineConstants.LS_APPLICATION appID, ref string err)
		{
			err = "";
			try
			{
				// get the Gateway product list
                Agora.Engine.csDtoProductList productList = oAgora.Fenteno.Product.ListGet(false, true, false, true);
				bool found = false;
				bool fmodule = false;

				// The current selection is cleared first, so after a failed lookup getUsersLeft
				// returns 0 and the one-argument setUserAllocation throws on the null product.
				this.currentProduct = null;
				this.currentModule = null;
				this.currentApp = 0;

				if (productList == null)
				{
					userList = null;
					userListAllocated = null;
					userListUnallocated = null;
					throw new Exception(oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", ""));
				}
				
				if (productList.Item == null)
				{
					userList = null;
					userListAllocated = null;
					userListUnallocated = null;
					throw new Exception(oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", ""));
				}

				// look for the product in the product list; throw an exception if we don't find it
				for (int i = 0; i < productList.Item.Length; i++)
				{
					// Product codes match case-insensitively; module ids must match exactly.
					if (productList.Item[i].Code.ToLower() == productID.ToLower())
					{
						found = true;
						this.currentProduct = productList.Item[i];

						// Look for module
						for (int j = 0; j < this.currentProduct.Modules.Item.Length; j++)
						{
							if (this.currentProduct.Modules.Item[j].ModuleId == moduleID)
							{
								fmodule = true;
								this.currentModule = this.currentProduct.Modules.Item[j];

								// is this is a primary product
								if (this.currentProduct.IsPrimary)
								{
									// For primary products, an application of 0 or -1 (the tree's
									// module tag) is replaced by the module's own application.
									if (appID == 0 || (int) appID == -1)
										appID = this.currentProduct.Modules.Item[j].MapsToApplication;
								}


								// is the product concurrent in nature?
								if (this.currentModule.UserConcurrentMode)
								{
									isConcurrent = true;
									// Application slot 18 holds the module-wide limit. When that
									// slot has a positive UserMax, current usage is summed across
									// all applications; otherwise the per-application slot is
									// used.
									currentMaxUsers = this.currentModule.Application[18].UserMax;
								}
								else
								{
									if (this.currentModule.Application[18].UserMax > 0)
									{
										isConcurrent = false;
										currentMaxUsers = this.currentModule.Application[18].UserMax;
										// Usage counted here is overwritten by refreshUserList
										// below with the number of allocated names returned.
										currentAllocatedUsers = 0;
										
										for (int jj = 0; jj < this.currentModule.Application.Length; jj++)
											currentAllocatedUsers = currentAllocatedUsers + this.currentModule.Application[jj].UserCurrent;
									}
									else
									{
										isConcurrent = false;
										currentMaxUsers = this.currentModule.Application[(int)appID].UserMax;
										currentAllocatedUsers = this.currentModule.Application[(int)appID].UserCurrent;
									}
								}
							}
						}
					}
				}
				// On a missing product or module, the user lists are nulled so the getters report
				// an error rather than show stale data.
				if (!found)
				{
					userList = null;
					userListAllocated = null;
					userListUnallocated = null;
					currentMaxUsers = 0;
					throw new Exception(oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", productID, "", ""));
				}
				
				if (!fmodule)
				{
					userList = null;
					userListAllocated = null;
					userListUnallocated = null;
					currentMaxUsers = 0;
					throw new Exception(oCulture.TransMes("@NOT_FOUND%", "@MODULE", Convert.ToString(moduleID), "", ""));
				}

				// Primary products keep one allocation list per module, stored under application
				// 0; others keep one per application.
				if (this.currentProduct.IsPrimary)
					refreshUserList(productID, moduleID, 0, ref err);
				else
					refreshUserList(productID, moduleID, appID, ref err);
			
			}
			catch(Exception e)
			{	err = e.Message; }
		}

		/// <summary>
		/// Sets the user allocation.
		/// </summary>
		/// <param name="productID">The product ID.</param>
		/// <param name="moduleID">The module ID.</param>
		/// <param name="appID">The app ID.</param>
		/// <param name="user">The user.</param>
		/// <param name="allocated">if set to <c>true</c> [allocated].</param>
		/// <param name="err">The err.</param>
		public void setUserAllocation(string productID, short moduleID, Agora.Engine.csEngineConstants.LS_APPLICATION appID, string user, bool allocated, ref string err)
		{
			err = "";
			try
			{
				if (allocated)
					allocateUser(productID, moduleID, appID, user, ref err);
				else
					unallocateUser(productID, moduleID, appID, user, ref err);
			}
			catch(Exception e)
			{	err = e.Message; }
		}

		/// <summary>
		/// Sets the user allocation.
		/// </summary>
		/// <param name="user">The user.</param>
		/// <param name="allocated">if set to <c>true</c> [allocated].</param>
		/// <param name="err">The err.</param>
		public void setUserAllocation(string user, bool allocated, ref string err)
		{
			err = "";
			try
			{
				if (allocated)
				{
					// Allocation is skipped without an error when no seats remain, so callers
					// cannot tell a refused allocation from a successful one.
					if (getUsersLeft() > 0)
						this.allocateUser(currentProduct.Code, currentModule.ModuleId, currentApp, user, ref err);
				}
				else
					this.unallocateUser(currentProduct.Code, currentModule.ModuleId, currentApp, user, ref err);
			}
			catch(Exception e)
			{	err = e.Message; }
		}

		/// <summary>
		/// Refreshes the user list.
		/// </summary>
		/// <param name="err">The err.</param>
		private void refreshUserList(ref string err)
		{
			err = "";
			try
			{

				Agora.Engine.csDtoUserItem[] users = oUtilities.loadUsersSynch();

				/* Checking for members */
				if (users == null)
					throw new Exception(oCulture.TransMes("@DRE_T_TARGERR", "@USERS", "", "", ""));

				userList = new string[users.Length];

				/* Loop through the user objects */
				for (int i = 0; i < users.Length; i++)
				{
					userList[i]= users[i].Code;
				}
			}
			catch(Exception e)
			{	err = e.Message;	}

		}

		/// <summary>
		/// Refreshes the user list.
		/// </summary>
		/// <param name="productID">The product ID.</param>
		/// <param name="moduleID">The module ID.</param>
		/// <param name="appID">The app ID.</param>
		/// <param name="err">The err.</param>
		private void refreshUserList(string productID, short moduleID, Agora.Engine.csEngineConstants.LS_APPLICATION appID, ref string err)
		{
			err = "";
			try
			{
				ArrayList al = new ArrayList();
				ArrayList au = new ArrayList();

				// The full user list is fetched once and reused while it is non-empty, so users
				// added later do not appear until it is emptied.
				if (userList == null || userList.Length == 0)
					refreshUserList(ref err);
				if (err !="")
					throw new Exception(err);

				//Load the Allocated users
				string[] allocated = oUtilities.loadAllocatedUsers(productID, moduleID, appID);
				//If for some reason none has been returned then make all the users available for all products
				if(allocated==null)
				{
					userListAllocated=new ArrayList();
					userListUnallocated=new ArrayList();
					for (int i = 0; i < userList.Length; i++)
					{
						userListUnallocated.Add(userList[i]);
					}
				}
				else //else build the lists
				{	/* Iterate through the user list */
					for (int i = 0; i < userList.Length; i++)
					{
						bool found = false;
						// Names match case-sensitively; allocated names that are not in the user
						// list are dropped from both lists.
						for (int j = 0; j < allocated.Length; j++)
						{
							if (allocated[j] == userList[i])
							{
								found = true;
								break;
							}
						}
						if (found)
							al.Add(userList[i]);
						else
							au.Add(userList[i]);
					}

					userListAllocated = (ArrayList) al.Clone();
					userListUnallocated = (ArrayList) au.Clone();
				}
				// The seat count follows the names that matched, not the raw length of the gateway
				// result.
				currentAllocatedUsers = userListAllocated.Count;
			}
			catch(Exception e)
			{	err = e.Message;	}
		}
		#endregion

		#region Refresh Boss list
		/// <summary>
		/// Refreshes the product list.
		/// </summary>
		/// <param name="err">The err.</param>
		private void refreshProductList(ref string err)
		{
			err = "";

			try
			{
				productList.Clear();
				// versioning status for Boss/DealerBoss
				Agora.Engine.csDtoProductList productlist = oAgora.Fenteno.Product.ListGet(false, true, false, false);

				if (productlist == null)
					throw new Exception(oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", ""));
				if (productlist.Item == null)
					throw new Exception(oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", ""));

				// Iterate through all the products
				for (int i = 0; i < productlist.Item.Length; i++)
				{
					// ignore if invisible (should happen anyway)
					if (productlist.Item[i].IsVisible && !productlist.Item[i].Connection.IsSubConnection)
					{
						this.productList.Add(productlist.Item[i]);
					}
				}
			}
			catch(Exception e)
			{	err = e.Message;	}
		}
		#endregion

		#region Boss Engine & Boss2000

		/// <summary>
		/// Allocates the user.
		/// </summary>
		/// <param name="productID">The product ID.</param>
		/// <param name="moduleID">The module ID.</param>
		/// <param name="appID">The app ID.</param>
		/// <param name="userID">The user ID.</param>
		/// <param name="err">The err.</param>
		private void allocateUser(string productID, short moduleID, Agora.Engine.csEngineConstants.LS_APPLICATION appID, string userID, ref string err)
		{
			err = "";

			try
			{
				// is this different to the current selected product, module & application?
				// if so, load the user lists for the required product, module & application
				if (currentProduct.Code != productID || currentModule.ModuleId != moduleID || currentApp != appID)
				{
					setCurrentApp(productID, moduleID, appID, ref err);
					if (err != "")
						throw new Exception(err);
				}

				// Get the maximum allowed user list, and the current allocated/unallocated list
				if (getUsersLeft() > 0)
				{
					// remove user from unallocated list
					for (int i = 0; i < userListUnallocated.Count; i++)
					{
						if ((string) userListUnallocated[i] == userID)
						{	userListAllocated.Add(userID);
							userListUnallocated.RemoveAt(i);
							break;
						}
					}
					// The count rises even when the user was not found in the unallocated list.
					currentAllocatedUsers++;
					saveAllocatedUsers(productID, moduleID, appID, ref err);
					if (err != "")
						throw new Exception(err);
				}
			}
			catch(Exception e)
			{	err = e.Message; }

		}

		/// <summary>
		/// Unallocates the user.
		/// </summary>
		/// <param name="productID">The product ID.</param>
		/// <param name="moduleID">The module ID.</param>
		/// <param name="appID">The app ID.</param>
		/// <param name="userID">The user ID.</param>
		/// <param name="err">The err.</param>
		private void unallocateUser(string productID, short moduleID, Agora.Engine.csEngineConstants.LS_APPLICATION appID, string userID, ref string err)
		{
			err = "";

			try
			{
				// is this different to the current selected product, module & application?
				// if so, load the user lists for the required product, module & application
				if (currentProduct.Code != productID || currentModule.ModuleId != moduleID || currentApp != appID)
				{
					setCurrentApp(productID, moduleID, appID, ref err);
					if (err != "")
						throw new Exception(err);
				}

				// remove user from allocated list
				for (int i = 0; i < userListAllocated.Count; i++)
				{
					if ((string) userListAllocated[i] == userID)
					{	userListUnallocated.Add(userID);
						userListAllocated.RemoveAt(i);
						break;
					}
				}
				// The count falls even when the user was not allocated.
				currentAllocatedUsers--;
				saveAllocatedUsers(productID, moduleID, appID, ref err);
			}
			catch(Exception e)
			{	err = e.Message; }

		}
		/// <summary>
		/// Saves the allocated users.
		/// </summary>
		/// <param name="productID">The product ID.</param>
		/// <param name="moduleID">The module ID.</param>
		/// <param name="appID">The app ID.</param>
		/// <param name="err">The err.</param>
		private void saveAllocatedUsers(string productID, short moduleID, Agora.Engine.csEngineConstants.LS_APPLICATION appID, ref string err)
		{
			err = "";
			try
			{
				// retrieve the lists
				string[] allocList = getAllocatedUserList(ref err);

				// save the list
				oAgora.Users.AllocationListSet(productID, moduleID, appID, ref allocList);
			}
			catch(Exception e)
			{	err = e.Message; }
		}
		#endregion
	}
}
