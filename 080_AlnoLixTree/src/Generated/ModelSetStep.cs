// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelSetStep</c> represents a ModelSetStep.
	/// </summary>
	public partial class ModelSetStep : DataObjectBase
	{
		/// <summary>
		/// Only two columns exist, ID and IDModelSet. RefreshMember spells them as literals that
		/// must match these constants.
		/// </summary>
		internal const string CLASSNAME = "ModelSetStep";
		internal const string OBJECT_TYPE = "ModelSetStep";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELSET = "IDModelSet";

		/// <summary>
		/// m_ID is the identity and survives Clear; only m_IDModelSet is reset there.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDModelSet;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelSet
		{
			get { return MEMBER_IDMODELSET; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELSET};
		}

		protected internal ModelSetStep(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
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

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// With no name column, the ID in Guid's default lower-case hyphenated text serves as the
		/// name, after an OnAccess call.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_ID.ToString();
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// After base.Clear only the link to the ModelSet returns to Guid.Empty, so the step keeps
		/// its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelSet = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelSet = DWConvertion.ToGuid(dr["IDModelSet"]);
		}

		/// <summary>
		/// Both values go to their column's index in dt; if dt lacks either column, IndexOf gives
		/// -1 and the assignment throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELSET)] = m_IDModelSet;
		}

		/// <summary>
		/// Writes only a valid step that is checked out or new. It returns false just when that
		/// Update fails, and true in every other case.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// The cast requires m_Parent to be a ModelSetSteps; another type there throws
		/// InvalidCastException.
		/// </summary>
		public ModelSetSteps Parent
		{
			get
			{
				OnAccess();
				return (ModelSetSteps)(m_Parent);
			}
		}

		/// <summary>
		/// Each read asks the factory for a new history collection, so callers should keep the
		/// result if they use it more than once.
		/// </summary>
		public ModelSetStepHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelSetStepHistories(this.Root(), this);
			}
		}

		public Guid IDModelSet
		{
			get
			{
				OnAccess();
				return m_IDModelSet;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelSet = value;
					SetChanged();
				}
			}
		}

		public ModelSet ModelSet
		{
			// This is the reverse of ModelSet.ModelSetSteps. Guid.Empty gives null. A cached
			// object is used only if it is a ModelSet; otherwise a parentless ModelSets collection
			// is filtered on the upper-cased ID and indexed by it, without OnAccess.
			get
			{
				if (m_IDModelSet != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelSet);
					if (ic is ModelSet)
					{
						return (ModelSet)ic;
					}
					ModelSets parent = this.Root().Factory.CreateModelSets(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelSet.ToString().ToUpper() + @"'");
					return parent[m_IDModelSet];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Null clears the link to Guid.Empty. A ModelSet from another Root throws
				// InconsistentMemberPropertyException, checked only once CanChange has allowed the
				// change.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelSet = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelSet = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
