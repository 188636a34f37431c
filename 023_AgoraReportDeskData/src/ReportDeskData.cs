using System;
using System.IO;
using System.Data;
using System.Security.Cryptography;
using System.Collections.Generic;
using System.Resources;
using System.Text;
using Agora.Portal.Tokenizer;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Common.Debugging;

namespace Agora.ReportDesk.Data
{
	/// <summary>
	/// This class contains methods for manipulating the ReportDesk API.
	/// </summary>
	public sealed class ReportDeskData
	{
		private static bool _debugSQLMode = false;


		#region Public Properties
		/// <summary>
		/// Gets or Sets boolean value indicating where or not to show a debug screen before
		/// excuting any SQL statement.
		/// </summary>
		public static bool DebugSQLMode
		{
            get
            {
                return ReportDeskData._debugSQLMode;
            }
            set
            {
                ReportDeskData._debugSQLMode = value;
            }
		}
		#endregion

        #region Private Methods
        /// <summary>
        /// Processes debug SQL mode
        /// </summary>
        private static void HandleDebugSQLMode(IDbCommand command, string message)
        {
            HandleDebugSQLMode(command, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), message);
        }


        /// <summary>
        /// Processes debug SQL mode
        /// </summary>
        private static void HandleDebugSQLMode(IDbCommand command, string title, string message)
        {
            if (_debugSQLMode == false)
                return;
            command.CommandText = ReportDeskSQLDebugger.ShowDialog(command.CommandText, title, message);

        }
        #endregion

		#region Tree Management
		#region Adding/Removing/Updating/Moving Nodes

        /// <summary>
        /// Adds a node. Also adds default security.
        /// </summary>
        public static void AddNode(ReportDeskNode node, ReportDeskUser user)
        {
            AddNode(node, user, true);
        }


        /// <summary>
        /// Adds a node. Also adds security as specified.
        /// </summary>
        /// <param name="readSec">Security that specifies who can read this node</param>
        /// <param name="deleteSec">Security that specifies who can delete this node</param>
        /// <param name="modifySec">Security that specifies who can modify this node</param>
        /// <param name="createSec">Security that specifies who can create a node as a child of this node</param>
        public static void AddNode(ReportDeskNode node, ReportDeskUser user, int[] readSec, int[] deleteSec, int[] modifySec, int[] createSec)
        {
            // add the node now...
            AddNode(node, user, false);

            // add the security now...
            InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.Read, readSec);
            InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.CanModify, modifySec);
            InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.CanDelete, deleteSec);
            InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.CanCreate, createSec);
        }


		/// <summary>
		/// Updates or Adds a node to the ReportDesk hierarchy. On a node addtion, if the NodeID is -1
		/// then the node will automatically be assigned a NodeID. The ParentID is expected to be set already.
		/// A ParentID of 0 indicates a top-level node. Nodes are by default
        /// not sorted on retrival. For sorting make sure to sort the returned data-sets.
		/// </summary>
        /// <param name="applyDefaultSecurity">Applies the default security</param>
		public static void AddNode( ReportDeskNode node, ReportDeskUser user, bool applyDefaultSecurity)
		{			
            IDbConnection conn = null;
			try
			{                
                ReportDeskAccess.CheckAccess();

                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                // if the node id is not negative one
                // let's treat it as an update...
                if (node.NodeID != -1)
                {
                    UpdateNode(node, user);
                    return;
                }

                int newID = -1;

                // check to make sure we can create a child in parent...
                if (node.ParentID > 0 && !HasSecurityAccess(GetNode(node.ParentID, -1, user, ReportDeskSecurity.SecurityModes.Read), user, ReportDeskSecurity.SecurityModes.CanCreate))
                    throw new Exception("Invalid Secutiry Access To Create New Node");

                conn = ReportDeskAccess.GetConnection();

                // get the new id, for easy reference...
                newID = ReportDeskAccess.GetPreUpdateID(ReportDeskAccess.GetReportDeskTableHTreeSeq(), conn);

                // if new id is valid, set it...
                if (newID != -1)
                    node.NodeID = newID;

                // get an insert statement...
                IDbCommand command = conn.CreateCommand();
                command.CommandType = CommandType.Text;
                command.CommandText = "INSERT INTO " + ReportDeskAccess.REPORTDESK_TABLE_HTREE;
                command.CommandText += " " + node.GenerateInsertSQL(ReportDeskAccess.Hint, user.UserName);

                HandleDebugSQLMode(command, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_AddingNode"));

                command.ExecuteNonQuery();
                command.Dispose();

                // get the new id, for easy reference...
                newID = newID != -1 ? newID : ReportDeskAccess.GetPostUpdateID("NodeID", conn);

                node.NodeID = newID;

                // now we have a node, time to attach the attribute...
                InternalAddAttribute(node, new ReportDeskAttribute(node, "Created By", "Name Of User Who Created This Node", "", user.UserName), user);

                // if we should apply the default security...
                if (applyDefaultSecurity)
                {
                    int[] secRead = user.SecurityMask;
                    int[] secModify = user.SecurityMask;
                    int[] secDelete = user.SecurityMask;
                    int[] secCreate = user.SecurityMask;

                    // if our parent has security, duplicate it...
                    if (node.ParentID > 0)
                    {
                        List<ReportDeskSecurity> security = InternalGetSecurity(InternalGetNode(node.ParentID, -1));

                        // for every security that we have, set it...
                        for (int i = 0; i < security.Count; i++)
                        {
                            switch (security[i].SecurityMode)
                            {
                                case ReportDeskSecurity.SecurityModes.CanCreate:
                                    if (security[i].EveryoneAccess)
                                        secCreate = new int[ReportDeskSecurity.SEC_MASK_LENGTH];
                                    else
                                        for (int j = 0; j < secCreate.Length; j++)
                                            secCreate[j] = secCreate[j] | security[i][j];
                                    break;

                                case ReportDeskSecurity.SecurityModes.CanDelete:
                                    if (security[i].EveryoneAccess)
                                        secDelete = new int[ReportDeskSecurity.SEC_MASK_LENGTH];
                                    else
                                        for (int j = 0; j < secDelete.Length; j++)
                                            secDelete[j] = secDelete[j] | security[i][j];
                                    break;

                                case ReportDeskSecurity.SecurityModes.CanModify:
                                    if (security[i].EveryoneAccess)
                                        secModify = new int[ReportDeskSecurity.SEC_MASK_LENGTH];
                                    else
                                        for (int j = 0; j < secModify.Length; j++)
                                            secModify[j] = secModify[j] | security[i][j];
                                    break;

                                case ReportDeskSecurity.SecurityModes.Read:
                                    if (security[i].EveryoneAccess)
                                        secRead = new int[ReportDeskSecurity.SEC_MASK_LENGTH];
                                    else
                                        for (int j = 0; j < secRead.Length; j++)
                                            secRead[j] = secRead[j] | security[i][j];

                                    break;
                            }
                        }
                    }

                    InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.Read, secRead);
                    InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.CanModify, secModify);
                    InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.CanDelete, secDelete);
                    InternalApplySecurity(node, user, ReportDeskSecurity.SecurityModes.CanCreate, secCreate);
                }
			} 
			finally
			{
				// close the connection...
				if (conn != null)
					conn.Close();
			}
		}



        /// <summary>
        /// Changes the category of a node. Also changes node's category.
        /// </summary>
        public static void ChangeCategory(ReportDeskNode node, int newCategory, ReportDeskUser user)
        {
            int oldCategory = node.Category;

            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (node.NodeID == -1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_NodeNotAdded"));

                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecModNode"));

                // get security...
                List<ReportDeskSecurity> oldSecurity = InternalGetSecurity(node);

                // remove all security...
                RemoveSecurity(node, user);

                // set new category..
                node.Category = newCategory;

                // generate the update statement...
                string sqlUpdate;
				try
				{
					sqlUpdate= node.GenerateUpdateSQL(ReportDeskAccess.Hint, user.UserName);
				}
				catch (Exception ex)
				{
					// revert category...
					node.Category = oldCategory;
					throw ex;
				}

                // let's get a connection...
                conn = ReportDeskAccess.GetConnection();

                // let's create the command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;

                // let's put the SQL in the command...
                comm.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_HTREE;
                comm.CommandText += " " + sqlUpdate;
                comm.CommandText += " WHERE NodeID=" + node.NodeID + " AND Category=" + oldCategory + "";

				try
				{
					// let's HandleDebugSQLMode...
					HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterprise SQL Debugger"), ReportDeskAccess.ResourceManager.GetString("Debug_UpdatingNode"));
				}
				catch (Exception ex)
				{
					// revert category...
					node.Category = oldCategory;
					throw ex;
				}

                // let's execute the command...
                comm.ExecuteNonQuery();
                comm.Dispose();

                // let's fix the security...
                int[] mask = new int[ReportDeskSecurity.SEC_MASK_LENGTH];
                for (int i = 0; i < oldSecurity.Count; i++)
                {
                    oldSecurity[i].Category = newCategory;
                    for (int j = 0; j < mask.Length; j++)
                        mask[j] = oldSecurity[i][j];

                    ApplySecurity(node, user, oldSecurity[i].SecurityMode, mask);
                }
            }
            catch (Exception e)
            {
                // assume something bad has happened...
                node.Category = oldCategory;
                throw e;
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
        }

        /// <summary>
        /// Updates a node in the ReportDesk hierarchy. doesn't change any bindings.
        /// </summary>
        public static void UpdateNode( ReportDeskNode node, ReportDeskUser user)
        {
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();

                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                if (node.NodeID == -1)
                {
                    AddNode(node, user); 
                    return;
                }

                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecModNode"));

                conn = ReportDeskAccess.GetConnection();

                // get the data...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_HTREE;
                comm.CommandText += " " + node.GenerateUpdateSQL(ReportDeskAccess.Hint, user.UserName);
                comm.CommandText += " WHERE NodeID=" + node.NodeID + " AND Category=" + node.Category + "";

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterprise SQL Debugger"), ReportDeskAccess.ResourceManager.GetString("Debug_UpdatingNode"));

                comm.ExecuteNonQuery();
                comm.Dispose();
            } 
            finally
            {
                // close the connection...
                if (conn != null)
                    conn.Close();
            }
        }
		

		/// <summary>
		/// Removes a node from the ReportDesk. This action also removes all security, blobs, and attributes.
		/// This action does not remove any of the children of the node being removed.
		/// </summary>
		public static void RemoveNode(int nodeID, int category, ReportDeskUser user)
		{
			RemoveNode(
				GetNode(
					nodeID,
					category,
					user,
					ReportDeskSecurity.SecurityModes.CanDelete
				),
				user
			);
		}


		/// <summary>
		/// Removes a node from the ReportDesk.
		/// </summary>
		public static void RemoveNode( ReportDeskNode node, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                if (node.NodeID == -1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_NodeIDNegOne"));

                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanDelete))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvaliidSecDelNode"));

                int curBlobID = node.BlobID;

                conn = ReportDeskAccess.GetConnection();

                // get the data...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " WHERE NodeID=" + node.NodeID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_RemovingNode"));

                comm.ExecuteNonQuery();

                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    comm.CommandText = "commit";
                    comm.ExecuteNonQuery();
                }

                comm.Dispose();

                // remove blob...
                if (curBlobID != 0)
                    RemoveBlob(curBlobID, user);

                // remove security...
                RemoveSecurity(node, user);

                // remove attributes...
                RemoveAllAttributes(node, user);
            }
            finally
            {
                // close the connection...
                if (conn != null)
                    conn.Close();
            }
		}
		#endregion

		#region Path
		/// <summary>
		/// Returns a path to the root query. This will take the following syntax "Title1\Title2\Title3\..."
		/// </summary>
		/// <returns></returns>
		public static string GetPathToRoot(ReportDeskNode node, ReportDeskUser user)
		{
			return GetPathToRoot(node, user, "\\", true);
		}


		/// <summary>
		/// Returns a path to the root query. This will take the following syntax "Title1\Title2\Title3\..."
		/// </summary>
		public static string GetPathToRoot(ReportDeskNode node, ReportDeskUser user, string delimiter, bool includeNode)
		{
			// get title...
			string path = includeNode?node.Title:"";
			int i = 0;

			// for as long as parent is not zero, go on...
			while (node.ParentID != 0)
			{
				// get the next node up
				node = InternalGetNode(node.ParentID, -1);

				// attach the next title plus a slash
				path = node.Title + delimiter + path;
				i++;

				// check to make sure we don't have more than 1000 iterations...
                if (i > 1000)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_DepthOver1000"));
			}

			// return the path...
			return path;
		}
		#endregion

		#region Get Nodes
		/// <summary>
		/// Returns the set of valid nodes in the current category where sqlWhere applies. Reads not permitted nodes will not be returned.
		/// </summary>
		public static List<ReportDeskNode> GetAllValidNodes(int category, string sqlWhere, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
			IDbConnection conn = null;
			try
			{
                if (category < ReportDeskNode.CategoryMin || category > ReportDeskNode.CategoryMax)
                    throw new Exception("Invalid Category Value");

                ReportDeskNode node = null;
                List<ReportDeskNode> alValidNodes = new List<ReportDeskNode>();

                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                conn = ReportDeskAccess.GetConnection();
				
				IDbCommand command = conn.CreateCommand();

                if (user.isAdmin)
                {
                    command.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " WHERE Category=" + category + " AND (" + sqlWhere + ")";
                    command.CommandType = CommandType.Text;

                    HandleDebugSQLMode(command, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GettingValidNodesAdmin"));

                    IDataReader reader = command.ExecuteReader();
                    while (reader.Read())
                    {
                        node = ReportDeskNode.FromDataReader(reader);
                        alValidNodes.Add(node);
                    }
                }
                else
                {
                    string sql = "";
                    string where = "";

                    sql += "SELECT Nodes.*";
                    sql += ",Sec.Category AS SecCategory";
                    sql += ",Sec.NodeID AS SecNodeID";
                    sql += ",Sec.SecMode";

                    for (int i = 1; i <= ReportDeskSecurity.SEC_MASK_LENGTH; i++)
                        sql += ",Sec.SecMask" + i;

                    sql += ",Sec.CRC AS SecCRC";

                    if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                    {
                        sql += " FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " Nodes," + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC + " Sec";
                        where += " Nodes.NodeID=Sec.NodeID AND ";
                    }
                    else
                    {
                        sql += " FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " AS Nodes LEFT OUTER JOIN " + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC + " As Sec ON Nodes.NodeID=Sec.NodeID";
                    }

                    where += " (Nodes.Category=" + category + " AND " + sqlWhere + ")";
                    where += " AND (Sec.SecMode=" + (int)securityMode + ")";
                    where += " AND (";

                    int k = 0;
                    for (int i = 0; i < ReportDeskSecurity.SEC_MASK_LENGTH; i++)
                        if (user.SecurityMask[i] != 0)
                        {
                            if (k == 0)
                                where += "(";

                            if (k != 0)
                                where += " AND ";

                            if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                                where += "(bitand(Sec.SecMask" + (i + 1) + "," + user.SecurityMask[i] + ")<>0)";
                            else
                                where += "(Sec.SecMask" + (i + 1) + " & " + user.SecurityMask[i] + "<>0)";

                            k++;
                        }

                    if (k > 0)
                        where += ") OR ";

                    where += "(Sec.SecMode IS NULL)";
                    where += " OR (";

                    for (int i = 0; i < 8; i++)
                        where += "(Sec.SecMask" + (i + 1) + "=0) AND";

                    where += "(Sec.SecMask9=0)";
                    where += ")";
                    where += ")";

                    command.CommandText = sql + " WHERE " + where;
                    command.CommandType = CommandType.Text;

                    HandleDebugSQLMode(command, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GettingValidNodesNonAdmin"));

                    IDataReader reader = command.ExecuteReader();
                    ReportDeskSecurity security = null;

                    while (reader.Read())
                    {
                        node = ReportDeskNode.FromDataReader(reader);
                        if (!node.CheckCRC())
                        {
                            if (!reader.IsDBNull(reader.GetOrdinal("SecCategory")))
                            {
                                security = ReportDeskSecurity.FromDataReader(reader, true);
                                if (!security.CheckCRC())
                                    alValidNodes.Add(node);
                            }
                            else if (securityMode == ReportDeskSecurity.SecurityModes.Read || securityMode == ReportDeskSecurity.SecurityModes.CanCreate)
                                alValidNodes.Add(node);
                        }
                    }
                }

                if (command != null)
                    command.Dispose();
                return alValidNodes;
			}				
			catch (Exception e)
			{
				// rethrow
				throw e;
			}
			finally
			{
				// close connection
				if (conn != null)
					conn.Close();
			}
		}


        /// <summary>
        /// Returns an array of valid child nodes. Reads not permitted nodes will not be returned.
        /// </summary>
        public static List<ReportDeskNode> GetChildNodes(int nodeID, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
        {
            IDbConnection conn = null;

            try
            {
                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                List<ReportDeskNode> alValidNodes = new List<ReportDeskNode>();
                ReportDeskNode node = null;

                conn = ReportDeskAccess.GetConnection();
                IDbCommand comm = conn.CreateCommand();
                if (!user.isAdmin)
                {
                    string sql = "";
                    string where = "";

                    sql += "SELECT Nodes.*";
                    sql += ",Sec.Category AS SecCategory";
                    sql += ",Sec.NodeID AS SecNodeID";
                    sql += ",Sec.SecMode";

                    for (int i = 1; i <= ReportDeskSecurity.SEC_MASK_LENGTH; i++)
                        sql += ",Sec.SecMask" + i;

                    sql += ",Sec.CRC AS SecCRC";

                    if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                    {
                        sql += " FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " Nodes," + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC + " Sec";
                        where += " Nodes.NodeID=Sec.NodeID AND ";
                    }
                    else
                    {
                        sql += " FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " AS Nodes LEFT OUTER JOIN " + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC + " As Sec ON Nodes.NodeID=Sec.NodeID";
                    }

                    where += " (Nodes.Category>=100000 AND Nodes.Category<=200000)";
                    where += " AND (Nodes.ParentID=" + nodeID + ")";
                    where += " AND (Sec.SecMode=" + (int)securityMode + ")";
                    where += " AND (";

                    int k = 0;
                    for (int i = 0; i < ReportDeskSecurity.SEC_MASK_LENGTH; i++)
                        if (user.SecurityMask[i] != 0)
                        {
                            if (k == 0)
                                where += "(";

                            if (k != 0)
                                where += " AND ";

                            if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                                where += "(bitand(Sec.SecMask" + (i + 1) + "," + user.SecurityMask[i] + ")<>0)";
                            else
                                where += "(Sec.SecMask" + (i + 1) + " & " + user.SecurityMask[i] + "<>0)";

                            k++;
                        }

                    if (k > 0)
                        where += ") OR ";

                    where += "(Sec.SecMode IS NULL)";
                    where += " OR (";

                    for (int i = 0; i < 8; i++)
                        where += "(Sec.SecMask" + (i + 1) + "=0) AND";

                    where += "(Sec.SecMask9=0)";
                    where += ")";
                    where += ")";

                    comm.CommandText = sql + " WHERE " + where + " ORDER BY Nodes.Title";
                    comm.CommandType = CommandType.Text;

                    HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GettingNodesNonAdmin"));

                    IDataReader reader = comm.ExecuteReader();
                    ReportDeskSecurity security = null;

                    while (reader.Read())
                    {
                        node = ReportDeskNode.FromDataReader(reader);
                        if (!node.CheckCRC())
                        {
                            if (!reader.IsDBNull(reader.GetOrdinal("SecCategory")))
                            {
                                security = ReportDeskSecurity.FromDataReader(reader, true);
                                if (!security.CheckCRC())
                                    alValidNodes.Add(node);
                            }
                            else if (securityMode == ReportDeskSecurity.SecurityModes.Read || securityMode == ReportDeskSecurity.SecurityModes.CanCreate)
                                alValidNodes.Add(node);
                        }
                    }
                }
                else
                {
                    comm.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " WHERE ParentID=" + nodeID + " AND (Category>=100000 AND Category<=200000) ORDER BY Title";
                    comm.CommandType = CommandType.Text;

                    HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GettingNodesAsAdmin"));

                    IDataReader reader = comm.ExecuteReader();
                    while (reader.Read())
                    {
                        node = ReportDeskNode.FromDataReader(reader);
                        alValidNodes.Add(node);
                    }
                }

                if (comm != null)
                    comm.Dispose();

                return alValidNodes;
            }
            finally
            {
                // close connection
                if (conn != null)
                    conn.Close();
            }

        }


		/// <summary>
		/// Finds a node in the ReportDesk heirarchy given the column names as well as comparators and values.
		/// <param name="columnNames">Names of columns to search on</param>
		/// <param name="comparators">Comparator for every search argument</param>
		/// <param name="values">The search-key values. These need to be NULL in specific cases.</param>
		/// </summary>
		public static ReportDeskNode FindNode(int category, string[] columnNames, string[] comparators, string[] values, ReportDeskUser user, ReportDeskSecurity.SecurityModes secMode)
		{
			IDbConnection conn = null;
			try
			{
				// some general check...
                ReportDeskAccess.CheckAccess();
				if (columnNames.Length != comparators.Length || comparators.Length != values.Length)
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_ParamerLengthsNoMatch"));

				// let's build the search string...
				string searchString = "Category=" + category;
				for (int i=0;i<columnNames.Length;i++)
					searchString += " AND " + columnNames[i] + comparators[i] + values[i];

				// get a connection...
				conn = ReportDeskAccess.GetConnection();

				// build the query...
				IDbCommand comm = conn.CreateCommand();
				comm.CommandType = CommandType.Text;
				comm.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE;
				comm.CommandText += " WHERE " + searchString;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_FindingNode"));

				// execute the reader...
				IDataReader reader = comm.ExecuteReader(CommandBehavior.SingleRow);
				if (!reader.Read())
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("FailedToFindNode"));

                ReportDeskNode node = ReportDeskNode.FromDataReader(reader);
                comm.Dispose();

                if (HasSecurityAccess(node, user, secMode))
                    return node;
                else
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecAccessNode"));
			}
			finally
			{
				if (conn != null)
					conn.Close();
			}
		}

		/// <summary>
		/// Returns true if this node has children, false otherwise.
		/// </summary>
		/// <param name="nodeID"></param>
		/// <returns></returns>
		public static bool NodeHasChildren(int nodeID, ReportDeskUser user)
		{
			try
			{
				return GetChildNodes(nodeID, user, ReportDeskSecurity.SecurityModes.Read).Count > 0;
			}
			catch (Exception) {}
			return false;
		}


		/// <summary>
		/// Returns true if this node has children, false otherwise.
		/// </summary>
		/// <param name="nodeID"></param>
		/// <returns></returns>
		public static bool NodeHasChildren(int nodeID)
		{
            IDbConnection conn = null;
            conn = ReportDeskAccess.GetConnection();

            IDbCommand comm = conn.CreateCommand();
            comm.CommandType = CommandType.Text;
            comm.CommandText = "SELECT NodeID FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE;
            comm.CommandText += " WHERE ParentID=" + nodeID + "";

            HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_CheckingForChildren"));

            bool ret = comm.ExecuteScalar() != null;
            comm.Dispose();

            if (conn != null)
                conn.Close();

            return ret;
		}



		/// <summary>
		/// Returns true if this node exists in the API and user can see the node. In the case of an blank returned value, it will return false;
		/// </summary>
		public static bool Exists(int nodeID, int category, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
			try
			{
				return HasSecurityAccess(InternalGetNode(nodeID, category), user, securityMode);
			}
			catch (Exception) 
			{
				return false;
			}
		}


		/// <summary>
		/// Returns true if this node exists in the API and user can see the node. In the case of an blank returned value, it will return false;
		/// </summary>
		public static bool Exists(ReportDeskNode node, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
			return Exists(node.NodeID, node.Category, user, securityMode);
		}


        /// <summary>
        /// Returns a node given its primary key. If the value is not found, an exception is thrown. 
        /// </summary>
        /// <param name="nodeID"></param>
        /// <returns></returns>
        public static ReportDeskNode GetNode(int nodeID, int category, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
        {
            ReportDeskNode retNode = InternalGetNode(nodeID, category);

            // security...
            if (!HasSecurityAccess(retNode, user, securityMode))
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecAccessNode"));

            return retNode;
        }


        private static ReportDeskNode InternalGetNode(int nodeID, int category)
        {
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                conn = ReportDeskAccess.GetConnection();

                // create a command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE;

                if (category == -1)
                    comm.CommandText += " WHERE NodeID=" + nodeID;
                else
                    comm.CommandText += " WHERE Category=" + category + " AND NodeID=" + nodeID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GettingNode").Replace("%%1", "" + nodeID));

                // go ahead and open the reader...
                IDataReader reader = comm.ExecuteReader(CommandBehavior.SingleRow);

                // if we didn't read anything
                // throw...
                if (!reader.Read())
                {
                    comm.Dispose();
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("FailedToFindNode"));
                }

                // read the data...
                ReportDeskNode returnNode = ReportDeskNode.FromDataReader(reader);
                comm.Dispose();

                // return node...
                return returnNode;
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
        }
		#endregion
		#endregion

		#region Blob Management
		/// <summary>
		/// Adds a file to the ReportDesk. This creates both a node and a blob. Returns the newly created node.
		/// </summary>
		/// <param name="category">A user-defined category.</param>
		/// <param name="parentID">The parent node ID.</param>
		/// <param name="nodeType">The new node's type identifier.</param>
		/// <param name="filename">The file name that the blob contents will come from.</param>
		/// <param name="mediaType">The type of media being uploaded.</param>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful or the file cannot be found.</exception>
		public static ReportDeskNode AddFile(int category, int parentID, short nodeType, short nodeSubType, string filename, ReportDeskBlob.MediaTypes mediaType, ReportDeskUser user)
		{
			// get the file...
			if (!File.Exists(filename))
				throw new Exception(ReportDeskAccess.ResourceManager.GetString("CannotFindFile").Replace("%%1", filename));
			FileStream fs = File.OpenRead(filename);
			byte[] contents = new byte[fs.Length];
			fs.Read(contents, 0, contents.Length);
			fs.Close();

			// create blob...
			ReportDeskBlob blob = new ReportDeskBlob(category, mediaType, contents, 0);

			// create node...
			ReportDeskNode node = new ReportDeskNode(category, parentID, nodeType, nodeSubType);

			// add node & blob...
			AddNodeAndBlob(node, blob, user);

			// we have now bound the new node to a blob...
			return node;
		}


		/// <summary>
		/// this function saves the contents of a blob to a filename.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful or the file already exists and overwrite is set to false.</exception>
		public static void SaveFile(ReportDeskBlob blob, string filename, bool overwrite)
		{
			// is the file being overwritten...
			if (File.Exists(filename) && !overwrite)
				throw new Exception(ReportDeskAccess.ResourceManager.GetString("FileExistsNoOverwrite").Replace("%%1", filename));

			// delete the file if it exists...
			if (File.Exists(filename))
				File.Delete(filename);

			// open the file for writing...
			FileStream fs = File.OpenWrite(filename);

			// write the data to it...
            byte[] arrData = blob.GetBinaryData("YOUR_BLOB_ENCRYPTION_KEY");
			fs.Write(arrData, 0, arrData.Length);
			fs.Close();
		}


		/// <summary>
		/// Adds a node and a blob. If adding the node fails the blob is removed again.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void AddNodeAndBlob( ReportDeskNode node, ReportDeskBlob blob, ReportDeskUser user )
		{
			ReportDeskAccess.CheckAccess();

			// add the blob first 
			// so that when we add the node
			// it can be saved...
			AddBlob(blob, user);
			node.BlobID = blob.BlobID;

			// add the node...
			try
			{
				AddNode(node, user);
			}
			catch (Exception e)
			{
				// remove the blob
				RemoveBlob(blob, user);
				throw e;
			} 
		}


		/// <summary>
		/// Adds a blob. If the BlobID is negative 1, this function will create a new blob ID, otherwise it will update the blob
		/// with the BlobID specified. If successful ReportDeskBlob.BlobID will be set to the newly created ID.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void AddBlob( ReportDeskBlob blob, ReportDeskUser user )
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();

                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                // if the blob id is not negative one
                // let's treat it as an update...
                if (blob.BlobID != -1)
                {
                    UpdateBlob(blob, user);
                    return;
                }

                int newid = -1;

                //get connection...
                conn = ReportDeskAccess.GetConnection();

                // get a data adapter...
                IDbDataAdapter adap = ReportDeskAccess.GetAdapter(ReportDeskAccess.REPORTDESK_TABLE_BLOB, conn);
                DataSet ds = new DataSet();

                // get the new ID to hold...
                newid = ReportDeskAccess.GetPreUpdateID(ReportDeskAccess.GetReportDeskTableBlobSeq(), conn);

                // populate the request with new data...
                adap.FillSchema(ds, SchemaType.Source);

                DataRow newrow = ds.Tables["Table"].NewRow();
                blob.PopulateTo(newrow);

                if (newid != -1)
                    newrow["BlobID"] = newid;

                ds.Tables["Table"].Rows.Add(newrow);

                adap.Update(ds);

                ReportDeskAccess.CleanUpCommand(adap);

                //  get the new ID.
                newid = newid != -1 ? newid : ReportDeskAccess.GetPostUpdateID("BlobID", conn);

                blob.BlobID = newid;
            }
            finally
            {
                // close connection...
                if (conn != null)
                    conn.Close();
            }
		}
		

		/// <summary>
		/// Adds a blob by giving a filename. Uses all parameters given BUT ReportDeskBlob.BlobID.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static ReportDeskBlob AddBlob(int category, string filename, int other, ReportDeskBlob.MediaTypes mediaType, ReportDeskUser user)
		{
            // get the file...
            if (!File.Exists(filename))
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("CannotFindFile").Replace("%%1", filename));
            FileStream fs = File.OpenRead(filename);
            byte[] contents = new byte[fs.Length];
            fs.Read(contents, 0, contents.Length);
            fs.Close();

            // create blob...
            ReportDeskBlob blob = new ReportDeskBlob(category, mediaType, contents, other);
            AddBlob(blob, user);
            return blob;
		}


		/// <summary>
		/// Removes a blob from the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void RemoveBlob( ReportDeskBlob blob, ReportDeskUser user)
		{
			RemoveBlob(blob.BlobID, user);
		}


		/// <summary>
		/// Removes a blob from the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void RemoveBlob( int blobID, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                if (blobID == -1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("BlobNotFound"));

                conn = ReportDeskAccess.GetConnection();

                // get the data...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_BLOB + " WHERE BlobID=" + blobID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_RemovingBlob").Replace("%%1", "" + blobID));

                comm.ExecuteNonQuery();

                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    comm.CommandText = "commit";
                    comm.ExecuteNonQuery();
                }

                comm.Dispose();
            }
            finally
            {
                // close the connection...
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// Updates an existing blob into the ReportDesk. If ReportDeskBlob.BlobID is -1, calls AddBlob(blob).
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void UpdateBlob( ReportDeskBlob blob, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                // do an insert if nothing is there...
                if (blob.BlobID == -1)
                {
                    AddBlob(blob, user);
                    return;
                }

                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // get an adapter...
                IDbDataAdapter adap = ReportDeskAccess.GetAdapter(ReportDeskAccess.REPORTDESK_TABLE_BLOB, "BlobID=" + blob.BlobID, conn);
                DataSet set = new DataSet();

                // update...
                adap.Fill(set);

                if (set.Tables["Table"].Rows.Count != 1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("BlobNotUnique"));

                blob.PopulateTo(set.Tables["Table"].Rows[0]);

                adap.Update(set);

                ReportDeskAccess.CleanUpCommand(adap);
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }

		}


		/// <summary>
		/// Gets a blob following guidelines specified in category.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static ReportDeskBlob GetBlob( int blobID, int category, ReportDeskUser user)
		{

            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                conn = ReportDeskAccess.GetConnection();

                // create a command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_BLOB;

                if (category == -1)
                    comm.CommandText += " WHERE BlobID=" + blobID;
                else
                    comm.CommandText += " WHERE Category=" + category + " AND BlobID=" + blobID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GettingBlob").Replace("%%1", "" + blobID));

                // go ahead and open the reader...
                IDataReader reader = comm.ExecuteReader(CommandBehavior.SingleRow);

                // if we didn't read anything
                // throw...
                if (!reader.Read())
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("FailedToFindBlob"));

                // read the blob...
                ReportDeskBlob returnBlob = ReportDeskBlob.FromDataReader(reader);
                comm.Dispose();

                // return blob...
                return returnBlob;
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}
		#endregion

		#region Security Management
		/// <summary>
		/// Returns all of the security enties for a node. Use HasAccess to check for a specific access, by levels of permission.
		/// </summary>
		public static List<ReportDeskSecurity> GetSecurity(ReportDeskNode node, ReportDeskUser user)
		{
            ReportDeskAccess.CheckAccess();

            if (!user.isValidUser)
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

            if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.Read))
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecurityAccess"));

			return InternalGetSecurity(node);
		}


		/// <summary>
		/// Applies the specific user's security mask to this node and security mode.
		/// </summary>
		/// <param name="securityMode"></param>
		public static void ApplySecurity(ReportDeskNode node, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
			ApplySecurity(node, user, securityMode, user.SecurityMask);
		}


		/// <summary>
		/// Applies another node's security to this node.
		/// </summary>
		public static void ApplySecurity(ReportDeskNode node, ReportDeskUser user, ReportDeskNode secNode)
		{
			int[] secMask = new int[ReportDeskSecurity.SEC_MASK_LENGTH];

			List<ReportDeskSecurity> security = GetSecurity(secNode, user);
			for (int i=0;i<security.Count;i++)
			{
				// copy the bits for the mask...
				for (int j=0;j<secMask.Length;j++)
					secMask[j] = security[i][j];

				ApplySecurity(node, user, security[i].SecurityMode, secMask);
			}
		}

		/// <summary>
		/// Applies a security mask to a node.
		/// <param name="securityMode">This can be one of the following flags: ReportDeskSecurity.SecurityModes.Read, ReportDeskSecurity.SecurityModes.CanModify, ReportDeskSecurity.SecurityModes.CanDelete, or
		/// ReportDeskSecurity.SecurityModes.CanCreate.</param>
		/// <param name="secMask">This is an array of integers that represents one's for on and zero's for off.</param>
		/// </summary>
		public static void ApplySecurity(ReportDeskNode node, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode, int[] secMask)
		{
            ReportDeskAccess.CheckAccess();

            if (!user.isValidUser)
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

            if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify))
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecurityAccess"));

			InternalApplySecurity(node, user, securityMode, secMask);
		}
		#endregion
		
		#region Internal Security Management
		/// <summary>
		/// Adds security to the ReportDesk. In the case of an error, an exception will be thrown.
		/// </summary>
		private static void InternalApplySecurity(ReportDeskNode node, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode, int[] secMask)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskSecurity security = new ReportDeskSecurity(node.Category, node.NodeID, securityMode, secMask);
                try
                {
                    // remove the security first...
                    RemoveSecurity(node, user, securityMode);
                }
                catch (Exception) { }

                // get the connection...
                conn = ReportDeskAccess.GetConnection();

                // get a command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "INSERT INTO " + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC;
                comm.CommandText += " " + security.GenerateInsertSQL(ReportDeskAccess.Hint == ReportDeskDBHints.Oracle);

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_AddingSecurity"));

                int rowsAffected = comm.ExecuteNonQuery();
                comm.Dispose();

                if (rowsAffected == 0)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedToAddSecurity"));
            }
            finally
            {
                // close connection...
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// Removes security from the ReportDesk. In the case of an error, an exception will be thrown.
		/// </summary>
		public static void RemoveSecurity(ReportDeskNode node, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify) && !HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanDelete))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecurityAccess"));



                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // get the command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC;
                comm.CommandText += " WHERE Category=" + node.Category;
                comm.CommandText += " AND NodeID=" + node.NodeID;
                comm.CommandText += " AND SecMode=" + (int)securityMode + "";

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_RemovingSecurity").Replace("%%1", "" + node.NodeID));

                comm.ExecuteNonQuery();
                comm.Dispose();
            }
            finally
            {
                // close connection...
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// Removes security from the ReportDesk. In the case of an error, an exception will be thrown.
		/// </summary>
		public static void RemoveSecurity(ReportDeskNode node, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();

                if (!user.isValidUser)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser"));

                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify) && !HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanDelete))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidSecurityAccess"));

                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // get the command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC + " WHERE Category=" + node.Category + " AND NodeID=" + node.NodeID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_RemovingAllSecurity").Replace("%%1", "" + node.NodeID));

                comm.ExecuteNonQuery();

                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    comm.CommandText = "commit";
                    comm.ExecuteNonQuery();
                }

                comm.Dispose();
            }
            finally
            {
                // close connection...
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// This function is used to quickly ascertain whether or not a user has access to a certain nodeID or not. Should be used for lookuops
		/// when attempting to check quickly without throwing an exception whether or not there is security access.
		/// </summary>
		public static bool HasSecurityAccess(int nodeID, int category, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
			try
			{
				return HasSecurityAccess(InternalGetNode(nodeID, category), user, securityMode);
			}
			catch (Exception) {}
			return false;
		}


		/// <summary>
		/// Used to determine if there is security allowance, given a security mask.
		/// </summary>
		public static bool HasSecurityAccess(ReportDeskNode node, ReportDeskUser user, ReportDeskSecurity.SecurityModes securityMode)
		{
			try
			{
				if (!user.isValidUser)
					return false;

				if (user.isAdmin)
					return true;


				List<ReportDeskSecurity> security = InternalGetSecurity(node);

				// special case if there is no security, let's fake it so
				// that everyone gets access...
				if (security.Count == 0)
				{
					if (securityMode == ReportDeskSecurity.SecurityModes.Read)
						return true;
					else if (securityMode == ReportDeskSecurity.SecurityModes.CanCreate)
						return true;
					else if (securityMode == ReportDeskSecurity.SecurityModes.CanModify)
						return true;
					else
						return false;
				}

				for (int i=0;i<security.Count;i++)
					if (security[i].HasAccess(user.SecurityMask) && security[i].Can(securityMode))
						return true;

				return false;
			}
			catch (Exception) {}
			return false;
		}


		/// <summary>
		/// Gets all security.
		/// </summary>
		private static List<ReportDeskSecurity> InternalGetSecurity(ReportDeskNode node)
		{
			return InternalGetSecurity(node.Category, node.NodeID);
		}


		/// <summary>
		/// Gets all security.
		/// </summary>
		private static List<ReportDeskSecurity> InternalGetSecurity(int category, int nodeID)
		{

            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();

                // let's get a connection
                conn = ReportDeskAccess.GetConnection();

                // let's get a command...
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREESEC;
                comm.CommandText += " WHERE Category=" + category + " AND NodeID=" + nodeID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_FindingSecurity").Replace("%%1", "" + nodeID));

                // let's get a set...
                IDataReader dr = comm.ExecuteReader();

                // create a list...
                List<ReportDeskSecurity> al = new List<ReportDeskSecurity>();
                while (dr.Read())
                    al.Add(ReportDeskSecurity.FromDataReader(dr));

                comm.Dispose();

                // return...
                return al;
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}
		#endregion

		#region Attribute Management
		/// <summary>
		/// Adds an attribute to the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void AddAttribute(ReportDeskNode node, ReportDeskAttribute attribute, ReportDeskUser user)
		{
			ReportDeskAccess.CheckAccess();

			// if we have a valid id, make sure we are doing an update...
			if (attribute.AttrID != -1)
			{
				UpdateAttribute(node, attribute, user);
				return;
			}

			// check for security...
			if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify))
				throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_InvalidAccessToAddAtt"));

			InternalAddAttribute(node, attribute, user);
		}


		/// <summary>
		/// Adds an attribute to the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		private static void InternalAddAttribute(ReportDeskNode node, ReportDeskAttribute attribute, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // get the next attrid value...
                attribute.AttrID = ReportDeskAccess.GetPreUpdateID(ReportDeskAccess.GetReportDeskTableTreeAttributeSeq(), conn);

                // get an adapter...
                IDbDataAdapter adap = ReportDeskAccess.GetAdapter(ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR, conn);
                DataSet set = new DataSet();

                // fill the schema...
                adap.FillSchema(set, SchemaType.Source);

                // add it...
                DataRow row = set.Tables["Table"].NewRow();
                attribute.PopulateTo(row, ReportDeskAccess.Hint);
                if (attribute.AttrID != -1)
                    row["AttrID"] = attribute.AttrID;

                set.Tables["Table"].Rows.Add(row);

                // update...
                adap.Update(set);
                ReportDeskAccess.CleanUpCommand(adap);

                // get the attid...
                attribute.AttrID = ReportDeskAccess.GetPostUpdateID(ReportDeskAccess.GetReportDeskTableTreeAttributeSeq(), conn);

                // release the adapter...
                adap = null;

                // get an adapter...
                adap = ReportDeskAccess.GetAdapter(ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE, conn);
                set = new DataSet();

                // fill the schema...
                adap.FillSchema(set, SchemaType.Source);

                // add it...
                row = set.Tables["Table"].NewRow();
                attribute.PopulateTo(row,true, ReportDeskAccess.Hint);
                set.Tables["Table"].Rows.Add(row);

                // update...
                adap.Update(set);

                // clean...
                ReportDeskAccess.CleanUpCommand(adap);
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// Updates an attribute from the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void UpdateAttribute(ReportDeskNode node, ReportDeskAttribute attribute, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();

                // add if needed...
                if (attribute.AttrID == -1)
                {
                    AddAttribute(node, attribute, user);
                    return;
                }

                // security...
                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidAccessUpdateAtt"));

                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // get an adapter...
                IDbDataAdapter adapA = ReportDeskAccess.GetAdapter(ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR, "Category=" + attribute.Category + " AND AttrID=" + attribute.AttrID, conn);
                IDbDataAdapter adapAV = ReportDeskAccess.GetAdapter(ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE, "NodeID=" + attribute.NodeID + " AND AttrID=" + attribute.AttrID, conn);
                DataSet setA = new DataSet();
                DataSet setAV = new DataSet();

                // update...
                adapA.Fill(setA);
                adapAV.Fill(setAV);

                if (setA.Tables["Table"].Rows.Count != 1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedToUniqueFindAtt"));

                if (setAV.Tables["Table"].Rows.Count != 1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedToUniqueFindAttValue"));

                attribute.PopulateTo(setA.Tables["Table"].Rows[0], ReportDeskAccess.Hint);
                adapA.Update(setA);

                attribute.PopulateTo(setAV.Tables["Table"].Rows[0], true, ReportDeskAccess.Hint);
                adapAV.Update(setAV);
                // clean...
                ReportDeskAccess.CleanUpCommand(adapA);
                ReportDeskAccess.CleanUpCommand(adapAV);
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// Removes an attribute from the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void RemoveAttribute(ReportDeskAttribute attribute, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                // checks...
                ReportDeskAccess.CheckAccess();
                if (attribute.AttrID == -1)
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_AttributeNotAdded"));

                // security...
                if (!HasSecurityAccess(GetNode(attribute.NodeID, attribute.Category, user, ReportDeskSecurity.SecurityModes.CanModify), user, ReportDeskSecurity.SecurityModes.CanModify) && !HasSecurityAccess(GetNode(attribute.NodeID, attribute.Category, user, ReportDeskSecurity.SecurityModes.CanModify), user, ReportDeskSecurity.SecurityModes.CanDelete))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_InvalidAccessToAtt"));

                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // create command object...
                IDbCommand comm = null;
                comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + " WHERE Category=" + attribute.Category + " AND AttrID=" + attribute.AttrID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_DeletingAttribute"));

                comm.ExecuteNonQuery();

                comm.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " WHERE NodeID=" + attribute.NodeID + " AND AttrID=" + attribute.AttrID;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_DeletingAttValue"));

                comm.ExecuteNonQuery();

                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    comm.CommandText = "commit";
                    comm.ExecuteNonQuery();
                }

                comm.Dispose();
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }

		}


		/// <summary>
		/// Removes all attributes from the ReportDesk.
		/// </summary>
		/// <exception cref="Exception">Thrown when the underlying operation was not successful.</exception>
		public static void RemoveAllAttributes(ReportDeskNode node, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();
                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanDelete) && !HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanModify))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_InvalidAccessRemoveAllAtt"));

                conn = ReportDeskAccess.GetConnection();

                // this is really ugly.
                // The easy way is what oracle does.
                string sql = "";
                IDbCommand comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    sql = "DELETE " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR;
                    sql += " WHERE EXISTS (SELECT 1 FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " J2 WHERE ";
                    sql += ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + ".AttrID=J2.AttrID AND J2.NodeID=" + node.NodeID + ")";
                    sql += " AND "+ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR+".Category=" + node.Category + "";
                }
                else // SQL Server and others - this code is like soooo ugly.
                {
                    // delete top level first...
                    sql = "DELETE J1";
                    sql += " FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + " J1 ";
                    sql += "INNER JOIN " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " J2 ON J1.AttrID = J2.AttrID AND J2.NodeID=" + node.NodeID + "";
                    sql += " WHERE J1.Category=" + node.Category + "";
                }

                comm.CommandText = sql;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_DeleteAllAtts"));

                comm.ExecuteNonQuery();

                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    comm.CommandText = "commit";
                    comm.ExecuteNonQuery();
                }

                comm.Dispose();

                // delete all values...
                sql = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " WHERE NodeID=" + node.NodeID;

                comm = conn.CreateCommand();
                comm.CommandType = CommandType.Text;
                comm.CommandText = sql;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_DeleteAllAttValues"));

                comm.ExecuteNonQuery();

                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    comm.CommandText = "commit";
                    comm.ExecuteNonQuery();
                }

                comm.Dispose();
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}


		/// <summary>
		/// Gets the attribute from a given node...
		/// </summary>
		public static ReportDeskAttribute GetAttribute(ReportDeskNode node, string code, ReportDeskUser user)
		{
            ReportDeskAccess.CheckAccess();

            if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.Read))
                throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_InvalidAccessToAtts"));

            return InternalGetAttribute(node, code, user);
       }


		/// <summary>
		/// Gets the attribute from a given node...
		/// </summary>
		private static ReportDeskAttribute InternalGetAttribute(ReportDeskNode node, string code, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                // escape quotes in the code value...
                string safeCode = code == null ? code : code.Replace("'", "''");

                // get a connection...
                conn = ReportDeskAccess.GetConnection();

                // create command object...
                string sql = "";

                // oracle is a sane DBMS so this is easier...
                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    sql = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + " J1," + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " J2";
                    sql += " WHERE J1.AttrID=J2.AttrID";
                    sql += " AND J2.NodeID=" + node.NodeID + "";
                    sql += " AND J1.Category=" + node.Category + "";
                    sql += " AND J1.Code='" + safeCode + "'";
                }
                else // SQL Server and others - this code is like soooo ugly.
                {
                    sql = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + " J1 ";
                    sql += "INNER JOIN " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " J2 ON J1.AttrID = J2.AttrID AND J2.NodeID=" + node.NodeID + "";
                    sql += " WHERE J1.Category=" + node.Category + " AND J1.Code='" + safeCode + "'";
                }

                IDbCommand comm = conn.CreateCommand();
                comm.CommandText = sql;
                comm.CommandType = CommandType.Text;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GetAttribute"));

                IDataReader reader = comm.ExecuteReader(CommandBehavior.SequentialAccess);
                if (!reader.Read())
                {
                    comm.Dispose();
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_AttNotFound").Replace("%%1", code));
                }

                ReportDeskAttribute retAtt = ReportDeskAttribute.FromReader(reader);
                comm.Dispose();

                return retAtt;
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}
			

		/// <summary>
		/// Gets the attributes from a given node...
		/// </summary>
		public static List<ReportDeskAttribute> GetAttributes(ReportDeskNode node, ReportDeskUser user)
		{
            IDbConnection conn = null;
            try
            {
                ReportDeskAccess.CheckAccess();

                if (!HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.Read))
                    throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_InvalidAccessToAtts"));

                conn = ReportDeskAccess.GetConnection();

                // create command object...
                string sql = "";

                // oracle is a sane DBMS so this is easier...
                if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
                {
                    sql = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + " J1," + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " J2";
                    sql += " WHERE J1.AttrID=J2.AttrID";
                    sql += " AND J2.NodeID=" + node.NodeID + "";
                    sql += " AND J1.Category=" + node.Category + "";
                }
                else // SQL Server and others - this code is like soooo ugly.
                {
                    sql = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTR + " J1 ";
                    sql += "INNER JOIN " + ReportDeskAccess.REPORTDESK_TABLE_HTREEATTRVALUE + " J2 ON J1.AttrID = J2.AttrID AND J2.NodeID=" + node.NodeID + "";
                    sql += " WHERE J1.Category=" + node.Category + "";
                }

                IDbCommand comm = conn.CreateCommand();
                comm.CommandText = sql;
                comm.CommandType = CommandType.Text;

                HandleDebugSQLMode(comm, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), ReportDeskAccess.ResourceManager.GetString("Debug_GetAllAtts"));

                IDataReader reader = comm.ExecuteReader(CommandBehavior.SequentialAccess);
                List<ReportDeskAttribute> al = new List<ReportDeskAttribute>();
                while (reader.Read())				
                    al.Add(ReportDeskAttribute.FromReader(reader));

                comm.Dispose();

                return al;
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
		}
		#endregion	
	}
}
