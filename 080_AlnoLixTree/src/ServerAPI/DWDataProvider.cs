using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using AlnoLix.ServerAPI.Database;
using MySqlConnector;

namespace AlnoLix.ServerAPI.Data
{
	/// <summary>
	/// Data access of the object tree (Root.Data) against the repository database (MariaDB).
	/// Every object type has one table named like the type, holding its data members and the
	/// columns StampStatus, StampVersion, StampTime and StampActor; its history is kept in the
	/// table "type + History" with one row per checked-in version.
	/// </summary>
	public partial class DWDataProvider : IDWCoreSQL, IDWCoreDataObject
	{
		internal const string STAMP_STATUS = "StampStatus";
		internal const string STAMP_VERSION = "StampVersion";
		internal const string STAMP_TIME = "StampTime";
		internal const string STAMP_ACTOR = "StampActor";

		private readonly string m_ConnectionString;
		private string m_Actor;
		private MySqlConnection m_Connection;
		private MySqlTransaction m_Transaction;

		public DWDataProvider(string connectionString, string actor)
		{
			m_ConnectionString = connectionString;
			m_Actor = actor ?? Environment.UserName;
		}

		public string ConnectionString
		{
			get { return m_ConnectionString; }
		}

		/// <summary>The provider of the repository database (reached through ADO.NET).</summary>
		public AlnoLix.Tools.Configuration.DatabaseProviderType DatabaseType
		{
			get { return AlnoLix.Tools.Configuration.DatabaseProviderType.OleDB; }
		}

		public string Actor
		{
			get { return m_Actor; }
		}

		#region connection and transactions
		private MySqlConnection Connection
		{
			get
			{
				if (m_Connection == null)
				{
					m_Connection = new MySqlConnection(m_ConnectionString);
					m_Connection.Open();
				}
				return m_Connection;
			}
		}

		public void Close()
		{
			if (m_Connection != null)
			{
				m_Connection.Dispose();
				m_Connection = null;
			}
		}

		public void BeginTransaction()
		{
			m_Transaction = Connection.BeginTransaction();
		}

		public void CommitTransaction()
		{
			if (m_Transaction != null)
				m_Transaction.Commit();
			m_Transaction = null;
		}

		public void RollbackTransaction()
		{
			if (m_Transaction != null)
				m_Transaction.Rollback();
			m_Transaction = null;
		}

		public bool InTransaction
		{
			get { return m_Transaction != null; }
		}

		bool IDWCoreDataObject.InTransaction()
		{
			return InTransaction;
		}

		/// <summary>Transactions are not nested here, so no inner one can have been rolled back.</summary>
		bool IDWCoreDataObject.InnerTransactionRollbacked()
		{
			return false;
		}

		private MySqlCommand Command(string sql, IList<object> values)
		{
			MySqlCommand cmd = new MySqlCommand(sql, Connection, m_Transaction);
			if (values != null)
			{
				for (int i = 0; i < values.Count; i++)
					cmd.Parameters.AddWithValue("@p" + i, ToDb(values[i]));
			}
			return cmd;
		}

		private static object ToDb(object value)
		{
			if (value == null)
				return DBNull.Value;
			if (value is Guid)
				return ((Guid)value).ToString().ToUpper();
			if (value.GetType().IsEnum)
				return Convert.ToInt32(value);
			return value;
		}

		private DataTable Fill(string sql, IList<object> values)
		{
			using (MySqlCommand cmd = Command(sql, values))
			using (MySqlDataAdapter da = new MySqlDataAdapter(cmd))
			{
				DataTable dt = new DataTable();
				da.Fill(dt);
				return dt;
			}
		}

		public int ExecuteNonQuery(string sql)
		{
			using (MySqlCommand cmd = Command(sql, null))
				return cmd.ExecuteNonQuery();
		}

		private int Execute(string sql, IList<object> values)
		{
			using (MySqlCommand cmd = Command(sql, values))
				return cmd.ExecuteNonQuery();
		}
		#endregion

		/// <summary>The unique id of the repository, made on first use (table CosInfo).</summary>
		public Guid CosID()
		{
			DataTable dt = Fill("SELECT ID FROM CosInfo", null);
			if (dt.Rows.Count > 0)
				return new Guid(dt.Rows[0][0].ToString());
			Guid id = Guid.NewGuid();
			Execute("INSERT INTO CosInfo (ID) VALUES (@p0)", new object[] { id });
			return id;
		}

		#region selecting
		/// <summary>Marks a column in the where clauses of the tree (DataObjectBase.WC_PREFIX).</summary>
		internal const string COLUMN_MARK = "@@";
		/// <summary>Place of a lock hint in the tree's sub-selects; MariaDB reads without one.</summary>
		internal const string NOLOCK_HINT = "#NOLOCKHINT#";

		private static string Where(string where)
		{
			if (where == null || where.Trim().Length == 0)
				return string.Empty;
			return " AND (" + where.Replace(COLUMN_MARK, string.Empty).Replace(NOLOCK_HINT, string.Empty) + ")";
		}

		/// <summary>
		/// Rows of an object type that are not deleted (confirmed, new or checked out).
		/// </summary>
		public DataTable SelectObjects(string objectType, string where, string orderBy, bool withDeleted)
		{
			string sql = "SELECT * FROM `" + objectType + "` WHERE 1=1"
				+ (withDeleted ? string.Empty : " AND (StampStatus & " + (int)EObjectStatus.Deleted + ") = 0")
				+ Where(where);
			if (orderBy != null && orderBy.Length > 0)
				sql += " ORDER BY " + orderBy;
			return Fill(sql, null);
		}

		/// <summary>
		/// Checked out rows of an object type; with eCOT_Check_Deleted only those deleted and not
		/// yet checked in (the trashcan).
		/// </summary>
		public DataTable SelectCheckedOutObjects(string objectType, ECheckoutType type, string where, bool all)
		{
			int flag = type == ECheckoutType.eCOT_Check_Deleted ? (int)EObjectStatus.Deleted : (int)EObjectStatus.CheckedOut;
			string sql = "SELECT * FROM `" + objectType + "` WHERE (StampStatus & " + flag + ") <> 0" + Where(where);
			return Fill(sql, null);
		}

		/// <summary>Empty table with the columns of the object type's table.</summary>
		public DataTable SelectSchema(string objectType)
		{
			return Fill("SELECT * FROM `" + objectType + "` WHERE 1=0", null);
		}

		/// <summary>One row of an object type by its identification (also deleted ones).</summary>
		public DataTable SelectObject(string objectType, string idColumn, Guid id)
		{
			return Fill("SELECT * FROM `" + objectType + "` WHERE `" + idColumn + "`=@p0", new object[] { id });
		}

		/// <summary>The versions in the history of an object: StampVersion, StampTime, StampActor, StampStatus.</summary>
		public DataTable SelectHistoryIDs(string objectType, string id)
		{
			return Fill("SELECT StampVersion, StampTime, StampActor, StampStatus FROM `" + objectType
				+ "History` WHERE HistoryID=@p0 ORDER BY StampVersion", new object[] { id });
		}

		/// <summary>One version of an object from its history.</summary>
		public DataTable SelectObjectHistory(string objectType, string id, int version)
		{
			return Fill("SELECT * FROM `" + objectType + "History` WHERE HistoryID=@p0 AND StampVersion=@p1",
				new object[] { id, version });
		}

		/// <summary>
		/// The extended properties of one version of an object (one column per property).
		/// </summary>
		public DataTable SelectExtendedPropertyHistory(string objectType, string id, int version)
		{
			DataTable dt = Fill("SELECT Name, Value FROM `PropertyHistory` WHERE ObjectType=@p0 AND IDObject=@p1 AND StampVersion=@p2",
				new object[] { objectType, id, version });
			DataTable ret = new DataTable();
			if (dt.Rows.Count == 0)
				return ret;
			DataRow row;
			foreach (DataRow dr in dt.Rows)
			{
				string name = dr["Name"].ToString();
				if (!ret.Columns.Contains(name))
					ret.Columns.Add(name, typeof(string));
			}
			row = ret.NewRow();
			foreach (DataRow dr in dt.Rows)
				row[dr["Name"].ToString()] = dr["Value"];
			ret.Rows.Add(row);
			return ret;
		}
		#endregion

		#region extended properties
		/// <summary>The extended properties of an object as one row, one column per property.</summary>
		public DataTable SelectExtendedProperties(string objectType, string id)
		{
			DataTable dt = Fill("SELECT Name, Value FROM Property WHERE ObjectType=@p0 AND IDObject=@p1", new object[] { objectType, id });
			DataTable ret = new DataTable();
			if (dt.Rows.Count == 0)
				return ret;
			foreach (DataRow dr in dt.Rows)
				ret.Columns.Add(dr["Name"].ToString(), typeof(string));
			DataRow row = ret.NewRow();
			foreach (DataRow dr in dt.Rows)
				row[dr["Name"].ToString()] = dr["Value"];
			ret.Rows.Add(row);
			return ret;
		}

		public void UpdateProperty(string objectType, string id, string name, string value)
		{
			if (Execute("UPDATE Property SET Value=@p0 WHERE ObjectType=@p1 AND IDObject=@p2 AND Name=@p3", new object[] { value, objectType, id, name }) == 0)
				Execute("INSERT INTO Property (ObjectType, IDObject, Name, Value) VALUES (@p0, @p1, @p2, @p3)", new object[] { objectType, id, name, value });
		}
		#endregion

		#region session
		private string m_Culture = string.Empty;

		/// <summary>
		/// Opens the session for the user of a ticket that the sign-in service issued (table
		/// SsoTicket) and that has not expired; the session then acts for that user.
		/// </summary>
		public bool Login(string repositoryName, string ticket, string culture)
		{
			m_Culture = culture ?? string.Empty;
			DataTable dt = Fill("SELECT UserName FROM SsoTicket WHERE Ticket=@p0 AND Expires > @p1", new object[] { ticket ?? string.Empty, DateTime.Now });
			if (dt.Rows.Count == 0)
				return false;
			m_Actor = dt.Rows[0][0].ToString();
			return true;
		}

		/// <summary>The id of the session's user (the actor's authorization object).</summary>
		public Guid UserID()
		{
			return ActorID();
		}

		void IDWCoreDataObject.Culture(string culture)
		{
			m_Culture = culture ?? string.Empty;
		}

		/// <summary>Whether the actor holds a repository permission, directly or through a repository role.</summary>
		public bool HasPermission(string idPermission)
		{
			string user = ActorID().ToString().ToUpper();
			DataTable dt = Fill("SELECT rp.IDPermission FROM RepositoryRolePermission rp JOIN AuthorizationObjectRepositoryRole ar ON ar.IDRepositoryRole=rp.IDRepositoryRole"
				+ " WHERE rp.IDPermission=@p0 AND ar.IDAuthorizationObject=@p1", new object[] { idPermission, user });
			return dt.Rows.Count > 0;
		}
		#endregion

		#region lookups of the object model
		/// <summary>The id of the actor's authorization object (Guid.Empty when there is none).</summary>
		public Guid ActorID()
		{
			DataTable dt = Fill("SELECT ID FROM AuthorizationObject WHERE Name=@p0", new object[] { m_Actor });
			return dt.Rows.Count == 0 ? Guid.Empty : new Guid(dt.Rows[0][0].ToString());
		}

		private const string ROLES_OF_USER = "SELECT r.ID FROM ProjectOrModelRole r JOIN ModelRoleAuthorizationObject ra ON ra.IDRole=r.ID WHERE r.IDProjectOrModel=@p0 AND ra.IDAuthorizationObject=@p1";

		/// <summary>The roles (column ID) of a model that a user or group holds.</summary>
		public DataTable GetModelRoles(string idModel, string idUser)
		{
			return Fill(ROLES_OF_USER, new object[] { idModel, idUser });
		}

		/// <summary>
		/// The permissions (column ID) of a type that a user or group has on a model, given to it
		/// directly or through its roles.
		/// </summary>
		public DataTable GetModelPermissions(string idModel, string idPermissionType, string idUser, bool whatIf)
		{
			return Fill("SELECT p.ID FROM Permission p WHERE p.Type=@p2 AND (p.ID IN (SELECT IDPermission FROM ProjectOrModelUserPermission WHERE IDProjectOrModel=@p0 AND IDAuthorizationObject=@p1)"
				+ " OR p.ID IN (SELECT rp.IDPermission FROM ProjectOrModelRolePermission rp WHERE rp.IDRole IN (" + ROLES_OF_USER + ")))",
				new object[] { idModel, idUser, idPermissionType });
		}

		/// <summary>The permissions (column ID) of a type that a role gives.</summary>
		public DataTable GetModelRolePermissions(string idRole, string idPermissionType, bool whatIf)
		{
			return Fill("SELECT p.ID FROM Permission p JOIN ProjectOrModelRolePermission rp ON rp.IDPermission=p.ID WHERE rp.IDRole=@p0 AND p.Type=@p1",
				new object[] { idRole, idPermissionType });
		}

		/// <summary>Whether the actor has a permission on a model.</summary>
		public bool HasModelPermission(string idModel, string idPermission)
		{
			string user = ActorID().ToString().ToUpper();
			DataTable dt = Fill("SELECT IDPermission FROM ProjectOrModelUserPermission WHERE IDProjectOrModel=@p0 AND IDAuthorizationObject=@p1 AND IDPermission=@p2"
				+ " UNION SELECT rp.IDPermission FROM ProjectOrModelRolePermission rp WHERE rp.IDPermission=@p2 AND rp.IDRole IN (" + ROLES_OF_USER + ")",
				new object[] { idModel, user, idPermission });
			return dt.Rows.Count > 0;
		}

		/// <summary>The actor's value of a setting on a model: his own, else one of his roles'.</summary>
		public string GetModelSetting(string idModel, string idSetting)
		{
			string user = ActorID().ToString().ToUpper();
			DataTable dt = Fill("SELECT Value FROM ProjectOrModelUserSetting WHERE IDProjectOrModel=@p0 AND IDAuthorizationObject=@p1 AND IDSetting=@p2",
				new object[] { idModel, user, idSetting });
			if (dt.Rows.Count == 0)
				dt = Fill("SELECT rs.Value FROM ProjectOrModelRoleSetting rs WHERE rs.IDSetting=@p2 AND rs.IDRole IN (" + ROLES_OF_USER + ")",
					new object[] { idModel, user, idSetting });
			return dt.Rows.Count == 0 || dt.Rows[0][0] is DBNull ? null : dt.Rows[0][0].ToString();
		}

		/// <summary>The groups (column ID) an authorization object is member of.</summary>
		public DataTable GetAuthorizationGroups(string idAuthorizationObject)
		{
			return Fill("SELECT IDManualGroup AS ID FROM SsoManualUserManualGroup WHERE IDManualUser=@p0", new object[] { idAuthorizationObject });
		}

		/// <summary>The text of a shared string in a culture (null when there is none).</summary>
		public string GetStringValue(string idString, string culture)
		{
			DataTable dt = Fill("SELECT v.Content FROM ProjectSharedStringValue v JOIN ProjectLanguage l ON l.ID=v.IDProjectLanguage WHERE v.IDProjectSharedString=@p0 AND l.Culture=@p1",
				new object[] { idString, culture });
			return dt.Rows.Count == 0 || dt.Rows[0][0] is DBNull ? null : dt.Rows[0][0].ToString();
		}

		/// <summary>The actor's value of a project variable (null when there is none).</summary>
		public string GetProjectVariable(string idVariable)
		{
			DataTable dt = Fill("SELECT Content FROM ProjectVariableValue WHERE IDProjectVariable=@p0 AND IDUser=@p1",
				new object[] { idVariable, ActorID() });
			return dt.Rows.Count == 0 || dt.Rows[0][0] is DBNull ? null : dt.Rows[0][0].ToString();
		}
		#endregion

		#region writing
		/// <summary>
		/// Writes the row of an object: inserted when it is not yet in the table, else updated.
		/// The values are laid out like the columns of <paramref name="schema"/>.
		/// </summary>
		public void WriteObject(string objectType, DataTable schema, object[] values, string idColumn, Guid id)
		{
			bool exists = SelectObject(objectType, idColumn, id).Rows.Count > 0;
			List<object> args = new List<object>();
			StringBuilder sql = new StringBuilder();
			if (exists)
			{
				sql.Append("UPDATE `").Append(objectType).Append("` SET ");
				for (int i = 0; i < schema.Columns.Count; i++)
				{
					if (i > 0) sql.Append(", ");
					sql.Append('`').Append(schema.Columns[i].ColumnName).Append("`=@p").Append(args.Count);
					args.Add(values[i]);
				}
				sql.Append(" WHERE `").Append(idColumn).Append("`=@p").Append(args.Count);
				args.Add(id);
			}
			else
			{
				StringBuilder names = new StringBuilder();
				for (int i = 0; i < schema.Columns.Count; i++)
				{
					if (i > 0) { names.Append(", "); sql.Append(", "); }
					names.Append('`').Append(schema.Columns[i].ColumnName).Append('`');
					sql.Append("@p").Append(args.Count);
					args.Add(values[i]);
				}
				sql.Insert(0, "INSERT INTO `" + objectType + "` (" + names + ") VALUES (");
				sql.Append(")");
			}
			Execute(sql.ToString(), args);
		}

		/// <summary>Sets the status of an object's row.</summary>
		public void SetStatus(string objectType, string idColumn, Guid id, EObjectStatus status)
		{
			Execute("UPDATE `" + objectType + "` SET StampStatus=@p0, StampActor=@p1 WHERE `" + idColumn + "`=@p2",
				new object[] { (int)status, m_Actor, id });
		}

		/// <summary>
		/// Checks an object in: copies its row into the history as the next version and confirms
		/// it; a deleted object leaves the table and keeps its history.
		/// </summary>
		public int Checkin(string objectType, string idColumn, Guid id)
		{
			DataTable dt = SelectObject(objectType, idColumn, id);
			if (dt.Rows.Count == 0)
				return 0;
			DataRow row = dt.Rows[0];
			EObjectStatus status = (EObjectStatus)Convert.ToInt32(row[STAMP_STATUS]);
			int version = (row[STAMP_VERSION] is DBNull ? 0 : Convert.ToInt32(row[STAMP_VERSION])) + 1;
			DateTime now = DateTime.Now;
			row[STAMP_VERSION] = version;
			row[STAMP_TIME] = now;
			row[STAMP_ACTOR] = m_Actor;
			row[STAMP_STATUS] = (status & EObjectStatus.Deleted) != 0 ? (int)EObjectStatus.Deleted : (int)EObjectStatus.Confirmed;

			// history row: HistoryID (the object's id) and the object's columns
			List<object> args = new List<object>();
			StringBuilder names = new StringBuilder("HistoryID");
			StringBuilder vals = new StringBuilder("@p0");
			args.Add(id);
			foreach (DataColumn c in dt.Columns)
			{
				names.Append(", `").Append(c.ColumnName).Append('`');
				vals.Append(", @p").Append(args.Count);
				args.Add(row[c] is DBNull ? null : row[c]);
			}
			Execute("INSERT INTO `" + objectType + "History` (" + names + ") VALUES (" + vals + ")", args);

			Execute("INSERT INTO PropertyHistory (ObjectType, IDObject, StampVersion, Name, Value) SELECT ObjectType, IDObject, @p0, Name, Value FROM Property WHERE ObjectType=@p1 AND IDObject=@p2",
				new object[] { version, objectType, id });

			if ((status & EObjectStatus.Deleted) != 0)
				Execute("DELETE FROM `" + objectType + "` WHERE `" + idColumn + "`=@p0", new object[] { id });
			else
				Execute("UPDATE `" + objectType + "` SET StampStatus=@p0, StampVersion=@p1, StampTime=@p2, StampActor=@p3 WHERE `" + idColumn + "`=@p4",
					new object[] { (int)EObjectStatus.Confirmed, version, now, m_Actor, id });
			return version;
		}

		/// <summary>Removes the row of an object that was never checked in.</summary>
		public void DeleteObject(string objectType, string idColumn, Guid id)
		{
			Execute("DELETE FROM `" + objectType + "` WHERE `" + idColumn + "`=@p0", new object[] { id });
		}
		#endregion
	}
}
