/*
 * Maps one reporting folder print row to an object whose column names are held in MEMBER_
 * constants and listed by DataMembers. RefreshMember fills the plain fields from a DataRow, while
 * the two XML layout strings are lazy: LoadLazy reads them, each carrying a loaded flag and a
 * changed flag, and FreeUnchangedLazyProperties drops only the unchanged ones. UpdateMember writes
 * all fields into a row array after forcing the lazy ones in. Setters go through CanChange and
 * SetChanged, references to the folder and the two layout definitions are stored as Guids resolved
 * through the root cache or a filtered collection, and the child ReportingReportPrints collection
 * is created on first use.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.IO.Compression;
	using System.Collections.Specialized;
	using System.Runtime.InteropServices;

	using AlnoLix.ServerLibrary;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.Tools.Data.Encryption;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Log;
	using AlnoLix.Tools.Security;
	using AlnoLix.Tools.Data;
	using AlnoLix.Resource;

	/* mapping to DB */

	/// <summary>
	/// </summary>
	public class ReportingFolderPrint :
		AlnoLix.Tree.DataObjectBase
	{
		/// <summary>
		/// CLASSNAME serves both as the object type and as the value returned by ObjectName.
		/// </summary>
		internal const string CLASSNAME = "ReportingFolderPrint";

		/// <summary></summary>
		public static new string Property_ID
		{
			get
			{
				return MEMBER_ID;
			} // get
		} //  Property_ID


		/// <summary></summary>
		public static string Property_IDReportingFolder
		{
			get
			{
				return MEMBER_IDREPORTINGFOLDER;
			} // get
		} //  Property_IDReportingFolder


		/// <summary></summary>
		public static string Property_Name
		{
			get
			{
				return MEMBER_NAME;
			} // get
		} //  Property_Name


		/// <summary></summary>
		public static string Property_Description
		{
			get
			{
				return MEMBER_DESCRIPTION;
			} // get
		} //  Property_Description


		/// <summary></summary>
		public static string Property_XMLPrintLayout
		{
			get
			{
				return MEMBER_XMLPRINTLAYOUT;
			} // get
		} //  Property_XMLPrintLayout


		/// <summary></summary>
		public static string Property_IDXMLPrintLayoutDefinition
		{
			get
			{
				return MEMBER_IDXMLPRINTLAYOUTDEFINITION;
			} // get
		} //  Property_IDXMLPrintLayoutDefinition


		/// <summary></summary>
		public static string Property_XMLPageLayout
		{
			get
			{
				return MEMBER_XMLPAGELAYOUT;
			} // get
		} //  Property_XMLPageLayout


		/// <summary></summary>
		public static string Property_IDXMLPageLayoutDefinition
		{
			get
			{
				return MEMBER_IDXMLPAGELAYOUTDEFINITION;
			} // get
		} //  Property_IDXMLPageLayoutDefinition


		/// <summary></summary>
		internal new const string OBJECT_TYPE = CLASSNAME;
		internal new const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These strings index DataRow and DataTable columns directly, so each must equal a column
		/// name: a missing name makes a row indexer throw and makes Columns.IndexOf return -1.
		/// </summary>
		internal new const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGFOLDER = "IDReportingFolder";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_XMLPRINTLAYOUT = "XMLPrintLayout";
		internal const string MEMBER_IDXMLPRINTLAYOUTDEFINITION = "IDXMLPrintLayoutDefinition";
		internal const string MEMBER_XMLPAGELAYOUT = "XMLPageLayout";
		internal const string MEMBER_IDXMLPAGELAYOUTDEFINITION = "IDXMLPageLayoutDefinition";

		/* member vars */
		private Guid m_ID;
		private Guid m_IDReportingFolder;
		private string m_Description;
		private string m_XMLPrintLayout;
		/// <summary>
		/// For each layout, the Lazy flag means the string is loaded or was set locally, and the
		/// Changed flag means it was edited since the last load or save. Both flags steer LoadLazy,
		/// FreeUnchangedLazyProperties and UpdateMemberFinished.
		/// </summary>
		private bool m_Lazy_XMLPrintLayout = false;
		private bool m_Changed_XMLPrintLayout = false;
		private Guid m_IDXMLPrintLayoutDefinition;
		private string m_XMLPageLayout;
		private bool m_Lazy_XMLPageLayout = false;
		private bool m_Changed_XMLPageLayout = false;
		private Guid m_IDXMLPageLayoutDefinition;

		/* references to primary owned collections */
		private ReportingReportPrints m_ReportingReportPrints = null;

		/// <summary>
		/// Lists every mapped column, including the lazy XML columns that RefreshMember skips.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			StringCollection sc = new StringCollection();
			sc.Add(MEMBER_ID);
			sc.Add(MEMBER_IDREPORTINGFOLDER);
			sc.Add(MEMBER_NAME);
			sc.Add(MEMBER_DESCRIPTION);
			sc.Add(MEMBER_XMLPRINTLAYOUT);
			sc.Add(MEMBER_IDXMLPRINTLAYOUTDEFINITION);
			sc.Add(MEMBER_XMLPAGELAYOUT);
			sc.Add(MEMBER_IDXMLPAGELAYOUTDEFINITION);
			return sc;
		} // DataMembers


		/// <summary>
		/// m_Name starts empty rather than null, and Clear resets it the same way.
		/// </summary>
		private string m_Name = String.Empty;

		/* constructor */
		/// <summary></summary>
		protected internal ReportingFolderPrint(DataCollectionBase Parent, bool ReadOnly) :
			base(Parent, ReadOnly)
		{
		}  //  ReportingFolderPrint

		public override Guid Identification()
		{
			return m_ID;
		} //  Identification

		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		} //  Identification

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		} //  IdentificationColumn

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		} //  IsSSOMember

		internal override bool MultipleParentType()
		{
			return true;
		}  //  MultipleParentType 


		/// <summary></summary>
		public override string IdentificationName()
		{
			this.OnAccess();
			return m_Name;
		} //  IdentificationName


		/// <summary></summary>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		} //  ObjectType

		/// <summary></summary>
		public static string ObjectName()
		{
			return CLASSNAME;
		} //  ObjectName()

		/* methods */

		/// <summary></summary>
		protected override void RefreshCollections()
		{
			// A member without an id has no children to reload, and a child collection that was
			// never created is left alone so that it loads fresh on first access.
			if ((ID == Guid.Empty))
			{
				return;
			} // if
			if ((m_ReportingReportPrints != null))
			{
				m_ReportingReportPrints.ForceRefresh();
			} // if
		} //  RefreshCollections


		/// <summary></summary>
		protected override bool MakeNameUnique()
		{
			return false;
		} //  MakeNameUnique (base class)


		/// <summary></summary>
		protected internal override void Clear()
		{
			// Resets the mapped fields after the base reset; the private lazy and changed flags
			// keep their values.
			base.Clear();
			m_IDReportingFolder = Guid.Empty;
			m_Name = String.Empty;
			m_Description = null;
			m_XMLPrintLayout = null;
			m_IDXMLPrintLayoutDefinition = Guid.Empty;
			m_XMLPageLayout = null;
			m_IDXMLPageLayoutDefinition = Guid.Empty;
			m_ReportingReportPrints = null;
		} //  Clear


		internal override bool SupportLazyLoading()
		{
			return true;
		} //  SupportLazyLoading


		/// <summary></summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Fills only the non-lazy fields, because the XML layout columns are read by LoadLazy.
			// Name is cast without a DBNull check, so the row must hold a string there, while the
			// nullable columns map DBNull to null or Guid.Empty.
			m_ID = DWConvertion.ToGuid((dr[MEMBER_ID].ToString()));
			m_IDReportingFolder = DWConvertion.ToGuid((dr[MEMBER_IDREPORTINGFOLDER].ToString()));
			m_Name = (string)dr[MEMBER_NAME];
			if ((!(dr[MEMBER_DESCRIPTION] is DBNull)))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			} // if			
			if ((!(dr[MEMBER_IDXMLPRINTLAYOUTDEFINITION] is DBNull)))
			{
				m_IDXMLPrintLayoutDefinition = DWConvertion.ToGuid((dr[MEMBER_IDXMLPRINTLAYOUTDEFINITION].ToString()));
			}
			else
			{
				m_IDXMLPrintLayoutDefinition = Guid.Empty;
			} // if			
			if ((!(dr[MEMBER_IDXMLPAGELAYOUTDEFINITION] is DBNull)))
			{
				m_IDXMLPageLayoutDefinition = DWConvertion.ToGuid((dr[MEMBER_IDXMLPAGELAYOUTDEFINITION].ToString()));
			}
			else
			{
				m_IDXMLPageLayoutDefinition = Guid.Empty;
			} // if			
		}  //  RefreshMember (internal)


		/// <summary></summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{

			// Lazy strings are loaded before copying, because an unloaded one holds null and would
			// be written into the row as null.
			if ((!this.LazyLoaded()))
			{
				LoadLazyProperties(true);
			} // if

			/* insert or update master information */
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGFOLDER)] = m_IDReportingFolder;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_XMLPRINTLAYOUT)] = m_XMLPrintLayout;
			// Guid.Empty is stored as DBNull for the two definition references, which reverses the
			// mapping in RefreshMember; IDReportingFolder is written as it stands even when empty.
			if ((m_IDXMLPrintLayoutDefinition == Guid.Empty))
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLPRINTLAYOUTDEFINITION)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLPRINTLAYOUTDEFINITION)] = m_IDXMLPrintLayoutDefinition;
			} // if
			arr[dt.Columns.IndexOf(MEMBER_XMLPAGELAYOUT)] = m_XMLPageLayout;
			if ((m_IDXMLPageLayoutDefinition == Guid.Empty))
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLPAGELAYOUTDEFINITION)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLPAGELAYOUTDEFINITION)] = m_IDXMLPageLayoutDefinition;
			} // if

		}  //  UpdateMember (internal)


		/// <summary></summary>
		protected override void UpdateMemberFinished()
		{
			// After a save both layouts count as unchanged, so FreeUnchangedLazyProperties may
			// drop them again.
			m_Changed_XMLPrintLayout = false;
			m_Changed_XMLPageLayout = false;
		}  //  UpdateMemberFinished


		/// <summary></summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// Nothing is loaded for an invalid object.
			if (this.IsValid)
			{
				// Loads a layout that is not loaded yet, or reloads it when refresh is true. A
				// reload replaces even a locally changed value and clears its changed flag, and
				// DBNull becomes null.
				if (m_Lazy_XMLPrintLayout == false || m_Lazy_XMLPrintLayout == true && refresh != false)
				{
					if ((!(dr[MEMBER_XMLPRINTLAYOUT] is DBNull)))
					{
						m_XMLPrintLayout = (string)dr[MEMBER_XMLPRINTLAYOUT];
					}
					else
					{
						m_XMLPrintLayout = null;
					} // if					
					m_Lazy_XMLPrintLayout = true;
					m_Changed_XMLPrintLayout = false;
				} // if
				if (m_Lazy_XMLPageLayout == false || m_Lazy_XMLPageLayout == true && refresh != false)
				{
					if ((!(dr[MEMBER_XMLPAGELAYOUT] is DBNull)))
					{
						m_XMLPageLayout = (string)dr[MEMBER_XMLPAGELAYOUT];
					}
					else
					{
						m_XMLPageLayout = null;
					} // if					
					m_Lazy_XMLPageLayout = true;
					m_Changed_XMLPageLayout = false;
				} // if
			} // if
		}  //  LoadLazy


		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Only loaded, unchanged layouts are released, so edited text that is not yet saved
			// stays in memory. With recursive set, the child prints are unloaded too if that
			// collection exists.
			if (m_Lazy_XMLPrintLayout == true && !m_Changed_XMLPrintLayout)
			{
				m_Lazy_XMLPrintLayout = false;
				m_XMLPrintLayout = null;
			} // if
			if (m_Lazy_XMLPageLayout == true && !m_Changed_XMLPageLayout)
			{
				m_Lazy_XMLPageLayout = false;
				m_XMLPageLayout = null;
			} // if
			if (recursive && m_ReportingReportPrints != null)
			{
				m_ReportingReportPrints.UnloadLazyProperties(true);
			} // if
		}  //  FreeUnchangedLazyProperties


		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object is skipped and reports success.
			if ((this.IsValid))
			{
				// update object itself, if dirty
				if ((IsCheckedout || IsNew))
				{
					// Only checked-out or new objects are saved, and a failed save returns before
					// any child is touched.
					if ((!Update(throwException)))
					{
						return false;
					} // if
				} // if

				//  update childs
				if ((recursive && m_ReportingReportPrints != null && m_ReportingReportPrints.UpdateChilds(recursive, throwException) == false))
				{
					// Children are saved only when recursive is set and the collection was
					// created. A child failure returns false after this object may already have
					// been saved.
					return false;
				} // if

			} // if 

			return true;
		}  //  UpdateWithChildCollections


		/// <summary></summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			} // get
		} //  ID


		/// <summary></summary>
		public ReportingFolderPrints Parent
		{
			get
			{
				this.OnAccess();
				return (ReportingFolderPrints)m_Parent;
			} // get
		} //  Parent


		/// <summary></summary>
		public ReportingFolderPrintHistories History
		{
			get
			{
				// Each read asks the factory for a history collection tied to this object and its
				// root.
				return this.Root().Factory.CreateReportingFolderPrintHistories(this.Root(), this);
			} //  get
		} //  History


		/// <summary></summary>
		public Guid IDReportingFolder
		{
			get
			{
				this.OnAccess();
				return m_IDReportingFolder;
			} // get
			set
			{
				// When the root allows it, OnAccess runs before the change check; CanChange(true)
				// decides whether the value is stored, and SetChanged marks the object dirty. The
				// other setters follow the same steps.
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					m_IDReportingFolder = value;
					this.SetChanged();
				} // if
			} // set
		} //  IDReportingFolder


		/// <summary></summary>
		public ReportingFolder ReportingFolder
		{
			get
			{
				// Guid.Empty returns null without a lookup. Otherwise the root cache is tried
				// first, then a ReportingFolders collection filtered on the upper-cased id, whose
				// indexer returns null or throws according to the root setting.
				if ((m_IDReportingFolder != Guid.Empty))
				{
					ITreeBase t = this.Root().Cache.GetObject(m_IDReportingFolder);
					if ((t is AlnoLix.Tree.ReportingFolder))
					{
						return (ReportingFolder)t;
					} // if
					else
					{
						ReportingFolders col = this.Root().Factory.CreateReportingFolders(null, this.IsReadOnly);
						col.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDReportingFolder.ToString().ToUpper() + "'");
						return col[m_IDReportingFolder];
					} // if
				}
				else
				{
					return null;
				} // if
			} // get
		} //  ReportingFolder


		/// <summary></summary>
		public string Name
		{
			get
			{
				this.OnAccess();
				return m_Name;
			} // get
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					m_Name = value;
					this.SetChanged();
				} // if
			} // set
		} //  Name


		/// <summary></summary>
		public string Description
		{
			get
			{
				this.OnAccess();
				return m_Description;
			} // get
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					m_Description = value;
					this.SetChanged();
				} // if
			} // set
		} //  Description


		/// <summary></summary>
		public string XMLPrintLayout
		{
			get
			{
				this.OnAccess();
				// The lazy properties are loaded only when this layout is not loaded and the
				// object as a whole is not lazy-loaded yet.
				if ((!m_Lazy_XMLPrintLayout && !this.LazyLoaded()))
				{
					LoadLazyProperties(true);
				} // if
				return m_XMLPrintLayout;
			} // get
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					m_XMLPrintLayout = value;
					// Setting marks the value both loaded and changed, so a later LoadLazy without
					// refresh keeps it and FreeUnchangedLazyProperties does not drop it.
					m_Lazy_XMLPrintLayout = true;
					m_Changed_XMLPrintLayout = true;
					this.SetChanged();
				} // if
			} // set
		} //  XMLPrintLayout


		/// <summary></summary>
		public Guid XMLPrintLayoutDefinitionID
		{
			get
			{
				return m_IDXMLPrintLayoutDefinition;
			} // get
			// The internal setter stores the id directly and skips CanChange and SetChanged, so it
			// does not mark the object dirty.
			internal set
			{
				m_IDXMLPrintLayoutDefinition = value;
			} // set
		} //  XMLPrintLayoutDefinitionID


		/// <summary></summary>
		public XMLType XMLPrintLayoutDefinition
		{
			get
			{
				this.OnAccess();
				if ((m_IDXMLPrintLayoutDefinition != Guid.Empty))
				{
					// Resolved the same way as ReportingFolder: cache first, then a filtered
					// XMLTypes collection.
					ITreeBase t = this.Root().Cache.GetObject(m_IDXMLPrintLayoutDefinition);
					if ((t is AlnoLix.Tree.XMLType))
					{
						return (XMLType)t;
					} // if
					else
					{
						XMLTypes col = this.Root().Factory.CreateXMLTypes(null, this.IsReadOnly);
						col.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDXMLPrintLayoutDefinition.ToString().ToUpper() + "'");
						return col[m_IDXMLPrintLayoutDefinition];
					} // if
				}
				else
				{
					return null;
				} // if
			} // get
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					if ((value != null))
					{
						// A definition from another root is not linked; it clears the reference
						// just as null does.
						if (this.Root() == value.Root())
						{
							m_IDXMLPrintLayoutDefinition = value.Identification();
						}
						else
						{
							m_IDXMLPrintLayoutDefinition = Guid.Empty;
						} // if
					}
					else
					{
						m_IDXMLPrintLayoutDefinition = Guid.Empty;
					} // if
					this.SetChanged();
				} // if
			} // set
		} //  XMLPrintLayoutDefinition


		/// <summary></summary>
		public string XMLPageLayout
		{
			get
			{
				this.OnAccess();
				// Same lazy-load rule as XMLPrintLayout.
				if ((!m_Lazy_XMLPageLayout && !this.LazyLoaded()))
				{
					LoadLazyProperties(true);
				} // if
				return m_XMLPageLayout;
			} // get
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					m_XMLPageLayout = value;
					// As with the print layout, the value becomes both loaded and changed.
					m_Lazy_XMLPageLayout = true;
					m_Changed_XMLPageLayout = true;
					this.SetChanged();
				} // if
			} // set
		} //  XMLPageLayout


		/// <summary></summary>
		public Guid XMLPageLayoutDefinitionID
		{
			get
			{
				return m_IDXMLPageLayoutDefinition;
			} // get
			internal set
			{
				// Stores the id without CanChange or SetChanged.
				m_IDXMLPageLayoutDefinition = value;
			} // set
		} //  XMLPageLayoutDefinitionID


		/// <summary></summary>
		public XMLType XMLPageLayoutDefinition
		{
			get
			{
				this.OnAccess();
				if ((m_IDXMLPageLayoutDefinition != Guid.Empty))
				{
					ITreeBase t = this.Root().Cache.GetObject(m_IDXMLPageLayoutDefinition);
					if ((t is AlnoLix.Tree.XMLType))
					{
						return (XMLType)t;
					} // if
					else
					{
						XMLTypes col = this.Root().Factory.CreateXMLTypes(null, this.IsReadOnly);
						col.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDXMLPageLayoutDefinition.ToString().ToUpper() + "'");
						return col[m_IDXMLPageLayoutDefinition];
					} // if
				}
				else
				{
					return null;
				} // if
			} // get
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				} // if
				if ((this.CanChange(true)))
				{
					if ((value != null))
					{
						// A definition from a different root clears the reference instead of
						// linking it.
						if (this.Root() == value.Root())
						{
							m_IDXMLPageLayoutDefinition = value.Identification();
						}
						else
						{
							m_IDXMLPageLayoutDefinition = Guid.Empty;
						} // if
					}
					else
					{
						m_IDXMLPageLayoutDefinition = Guid.Empty;
					} // if
					this.SetChanged();
				} // if
			} // set
		} //  XMLPageLayoutDefinition


		/// <summary></summary>
		public ReportingReportPrints ReportingReportPrints
		{
			get
			{
				// Created once, and only after the object has an id. The collection is filtered on
				// the child's folder print column with the upper-cased id, and later reads return
				// the same instance until Clear resets it.
				if ((m_ReportingReportPrints == null && this.Identification() != Guid.Empty))
				{
					m_ReportingReportPrints = this.Root().Factory.CreateReportingReportPrints(this, this.IsReadOnly);
					m_ReportingReportPrints.Init(WC_PREFIX + ReportingReportPrint.MEMBER_IDREPORTINGFOLDERPRINT + "='" + this.Identification().ToString().ToUpper() + "'", (!this.IsNew));
				} // if
				return m_ReportingReportPrints;
			} // get
		} // ReportingReportPrints

	} // ReportingFolderPrint
} // AlnoLix.Tree
