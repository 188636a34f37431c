/*
 * Holds the ProjectVariable members of one project, stored in the base class dictionary keyed by
 * Guid. Members can be read by Guid, by position or by case-insensitive name, and each path calls
 * CheckTimeStamp and OnAccess before reading. CreateMember turns database rows into members
 * through the root factory and sets their status from StampStatus. Add creates a new member, sets
 * its status to New and its project ID from the parent, and puts it in the dictionary.
 * RummageTrashcan returns deleted members as a separate read-only collection.
 */
using AlnoLix.ServerAPI.Serialize;
using AlnoLix.Tools;
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml.Serialization;

namespace AlnoLix.Tree
{
    public class ProjectVariables : DataCollectionBase
    {
    	#region Constructor
    	
    	protected internal ProjectVariables(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
    	{
    	}
    
    	#endregion
    
    	//... Public Properties ...
    	
        /// <summary>
        /// Returns a reference to the DataObject identified by a global unique identifier or null.
        /// </summary>
        /// <seealso cref="IndexerThrowsException"/>
        /// <seealso cref="ProjectVariable"/>
        public ProjectVariable this[Guid key]
        {
            // A missing key returns null, unless the root's IndexerThrowsException flag makes it
            // throw MemberDoesNotExistOrIsNotAccessibleException.
            get
            {
                CheckTimeStamp();
                OnAccess();                    
                object temp = m_diction[key];
                if (temp == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                else
                {
		            return (ProjectVariable)temp;
                }
            }
        }
        
        /// <summary>
        /// Returns a reference to a DataObject on a specific position or null.
        /// </summary>
        /// <seealso cref="ProjectVariable"/>
        public ProjectVariable this[int Index]
        {
            // Without an order list, the position follows dictionary enumeration order. With one,
            // an index past its end first appends the IDs of members not yet listed, in dictionary
            // order. For example, with two listed IDs and three members, index 2 appends the third
            // member's ID at position 2 and returns that member. The lookup then goes through the
            // Guid indexer and its throw rule.
            get
            {
                int i = -1;
                ProjectVariable obj = null;

                if (m_orderlist == null)
                {
	                ProjectVariablesEnumerator myEnumerator = this.GetEnumerator();
	                while (myEnumerator.MoveNext())
	                {
                        i++;
                        obj = myEnumerator.Current;
                        if (i == Index)
                        {
                            return obj;
                        }
                    }
                }
                else
                {
                	if (Index >= m_orderlist.Count)
                	{
                		foreach (System.Collections.DictionaryEntry kvp in m_diction)
                		{
                			DataObjectBase member = (DataObjectBase)kvp.Value;
                			Guid ID = member.Identification();
                			if (!m_orderlist.ContainsValue(ID))
                			{
                				m_orderlist.Add(m_orderlist.Count, member.Identification());
                			}
                		}
                	}
                	if (Index < m_orderlist.Count)
                	{
                		Guid ID = m_orderlist[Index];
                		return this[ID];
                	}
                }
                return null;
            }
        }

        /// <summary>
        /// Returns a database typed enumerable instance.
        /// </summary>
        /// <seealso cref="ProjectVariablesEnumerator"/>
        public new ProjectVariablesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            
            return new ProjectVariablesEnumerator(base.GetEnumerator());
    	}

        /// <value>
        /// The collection of ProjectVariables that were deleted after the last refresh.
        /// </value>
        public ProjectVariables RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            
		    ProjectVariables ReturnValue = new ProjectVariables(null, true);
            ReturnValue.m_isTrash = true;
            ReturnValue.Root(Root());
            ReturnValue.m_WhereClause = m_WhereClause;

            foreach (System.Collections.DictionaryEntry entry in m_trashcan)
            {
                ProjectVariable member = (ProjectVariable)entry.Value;
                if (member != null)
                {
                    ReturnValue.m_diction.Add(member.Identification(), member);
                }
            }
            
            if (ReturnValue.Count == 0)
            {
                try
                {
                    ReturnValue.Refresh(true);
                    foreach (DataObjectBase member in ReturnValue)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch(Exception ex)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            if (ReturnValue.Count == 0)
            {
                return null;
            }
            return ReturnValue;
        }
        
    	/// <summary>
        /// Returns the DataObject with the specified member name or null.
        /// </summary>
        /// <seealso cref="IndexerThrowsException"/>
        /// <seealso cref="ProjectVariable"/>
        public ProjectVariable this[string memberName]
        {
            // Resolves the name through the private Name lookup; a miss follows the same
            // IndexerThrowsException rule as the Guid indexer.
            get
            {            
                CheckTimeStamp();
                OnAccess();                    
                ProjectVariable ReturnValue = Name(memberName);
                if (ReturnValue == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                else
                {
		            return ReturnValue;
                }
            }
        }
//... Public Methods ...
        /// <summary>
        /// Returns true if a DataObject exists with 
        /// the specified member name, false otherwise
        /// </summary>
        /// <seealso cref="ProjectVariable"/>
        public bool ContainsName(string name)
        {
            return !(this.Name(name) == null);
        }

//... Private Methods ...
		private ProjectVariable Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }

            ProjectVariable retval = null;

            ProjectVariablesEnumerator myEnumerator = GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                retval = myEnumerator.Current;
                if (retval != null && retval.Name != null && retval.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return retval;
                }
            }
            return null;
        }
        #region //... Overrides ...
        public override string ObjectType()
        {
            return "ProjectVariable";
        }
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        internal override bool IsSsoMember()
        {
            return false;
        }
        internal override bool MultipleParentType()
        {
            return true;
        }
        internal override bool CheckoutEnabled()
        {
            return true;
        }
        /// <summary>
        /// Casts m_Parent to Project without calling OnAccess; Add relies on this parent for the
        /// new member's IDProject.
        /// </summary>
        internal Project Parent
        {
            get
            {
                return (Project)m_Parent;
            }
        }
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold text that new Guid can parse, otherwise a FormatException
            // stops the member from being created.
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            ProjectVariable ReturnValue = Root().Factory.CreateProjectVariable(ID, this, IsReadOnly);
            // The row is applied only when the member is neither valid nor checked out, so a
            // checked-out member keeps its pending edits.
            if (ReturnValue != null && !ReturnValue.IsValid && !ReturnValue.IsCheckedout)
            {
                ReturnValue.Refresh(dr);
            }
            // Any error while reading StampStatus or initialising the status is swallowed, and the
            // member is returned without that step.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                ReturnValue.InitStatus(status, false);
                ReturnValue.PostInitialize();
            }

            catch (Exception) { }


            return ReturnValue;
        }
        #endregion
    #region //... New Methods ...
    public ProjectVariable Add()
    {
        return Add(Guid.NewGuid());
    }
    /// <summary>
    /// A read-only collection throws CollectionIsReadOnlyException. Otherwise the new member is
    /// marked New, given the parent project's ID, initialised and added to the dictionary. Nothing
    /// is written to the database here.
    /// </summary>
    public ProjectVariable Add(Guid id)
    {
        OnAccess();
        ProjectVariable ReturnValue = null;
        if (!IsReadOnly)
        {
        ProjectVariable obj = Root().Factory.CreateProjectVariable(id, this, IsReadOnly);

        if (obj != null)
        {
            obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
            obj.IDProject = m_Parent.Identification();
            obj.PostInitialize();
			AddMemberToCollection(obj);
            ReturnValue = obj;
        }
        }
        else
        {
            throw new CollectionIsReadOnlyException(ObjectType());
        }
        return ReturnValue;
    }
    #endregion	
    #region //... Enumerator ...
    	/// <summary>
    	/// Unwraps each DictionaryEntry and casts its Value to ProjectVariable for typed iteration.
    	/// </summary>
    	public class ProjectVariablesEnumerator
    	{
    		private System.Collections.IEnumerator baseEnumerator;

    		public ProjectVariablesEnumerator(System.Collections.IEnumerator baseEnum)
    		{
    			this.baseEnumerator = baseEnum;
    		}

    		public bool MoveNext()
    		{
    			return this.baseEnumerator.MoveNext();
    		}

    		public ProjectVariable Current
    		{
    			get
    			{
    				object vDictionaryEntry = this.baseEnumerator.Current;
    				return (ProjectVariable)(((System.Collections.DictionaryEntry)vDictionaryEntry).Value);
    			}
    		}

    		public void Reset()
    		{
    			this.baseEnumerator.Reset();
    		}
    	}
    #endregion
    }
}
