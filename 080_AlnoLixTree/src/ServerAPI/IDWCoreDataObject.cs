/*
 * Declares the data-object interface of a repository session: login and session identity, row
 * selection returning DataTables, object writes and status changes, permission checks,
 * transactions and password handling. Object-level calls name the table's id column and pass a
 * Guid. The history and extended-property calls take the id as a string, and the callers in this
 * document pass the upper-cased Guid text.
 */
using System;
using System.Data;

namespace AlnoLix.ServerAPI.Database
{
	/// <summary>
	/// The data object of a repository session as the COM tree (FendeZo) uses it.
	/// </summary>
	public interface IDWCoreDataObject
	{
		bool Login(string repositoryName, string ticket, string culture);
		Guid UserID();
		void Culture(string culture);
		Guid CosID();
		void Close();

		/// <summary>
		/// The where and orderBy arguments are SQL text, such as the output of
		/// SelectionFilters.ToString.
		/// </summary>
		DataTable SelectObjects(string objectType, string where, string orderBy, bool withDeleted);
		DataTable SelectCheckedOutObjects(string objectType, ECheckoutType type, string where, bool all);
		DataTable SelectObject(string objectType, string idColumn, Guid id);
		DataTable SelectSchema(string objectType);
		DataTable SelectHistoryIDs(string objectType, string id);
		DataTable SelectObjectHistory(string objectType, string id, int version);
		DataTable SelectExtendedProperties(string objectType, string id);
		DataTable SelectExtendedPropertyHistory(string objectType, string id, int version);
		void UpdateProperty(string objectType, string id, string name, string value);

		void WriteObject(string objectType, DataTable schema, object[] values, string idColumn, Guid id);
		/// <summary>
		/// EObjectStatus is a flags enum, so a status such as New combined with CheckedOut can be
		/// passed as one value.
		/// </summary>
		void SetStatus(string objectType, string idColumn, Guid id, EObjectStatus status);
		int Checkin(string objectType, string idColumn, Guid id);
		void DeleteObject(string objectType, string idColumn, Guid id);

		bool HasPermission(string idPermission);
		bool HasModelPermission(string idModel, string idPermission);
		DataTable GetModelRoles(string idModel, string idUser);
		DataTable GetModelPermissions(string idModel, string idPermissionType, string idUser, bool whatIf);

		/// <summary>
		/// The transaction calls form a group, and InTransaction and InnerTransactionRollbacked
		/// report the state the group leaves.
		/// </summary>
		void BeginTransaction();
		void CommitTransaction();
		void RollbackTransaction();
		bool InTransaction();
		bool InnerTransactionRollbacked();

		bool ChangePassword(string oldPassword, string newPassword);
		string CasProxyTicket(string service);
	}
}
