/*
 * Collects pending edits to database provider types made in a dialog and applies them in one
 * batch. Stored types are tracked by their ID and dialog-created rows by a tree node ID, each as a
 * ChangedDatabaseType entry in one shared change list. AddUniqueName, AddCaption, AddDescription,
 * Add and ToDelete only record changes. UpdateDataBasesTypes then deletes, updates and creates
 * types through the OLAP subsystem, in that order, and empties the list. The uniqueness checks
 * count names across both the pending entries and the stored provider types.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseObjectModel;
using AlnoLix.ObjectModel;
using Torvodex.Olap.ObjectModel;
using Torvodex.ListControls;
using Torvodex.Reporting.Forms.Resources;

namespace Torvodex.Reporting.Forms
{
	public class DatabaseTypeDialogSupport
	{
		private readonly IApplicationConnection _appConnection;

		/// <summary>
		/// Pending edits: an entry with DataBaseType set stands for a stored type, and one with a
		/// null DataBaseType stands for a row created in the dialog.
		/// </summary>
		private readonly List<ChangedDatabaseType> _changeList = new List<ChangedDatabaseType>();

		public DatabaseTypeDialogSupport(IApplicationConnection connection)
		{
            _appConnection = connection;
		}

		/// <summary>
		/// Returns the entry for a stored type, matched by ID, and creates it on first use; nodeId
		/// is recorded only when the entry is created.
		/// </summary>
		private ChangedDatabaseType GetDatabaseType(IDatabaseProviderType databaseProviderType, int nodeId)
		{
			ChangedDatabaseType changedDataBaseType = _changeList.Where(o => o.DataBaseType != null && o.DataBaseType.ID == databaseProviderType.ID).FirstOrDefault();
			if (changedDataBaseType != null)
			{
				return changedDataBaseType;
			}
			changedDataBaseType = new ChangedDatabaseType(databaseProviderType, nodeId);
			_changeList.Add(changedDataBaseType);
			return changedDataBaseType;
		}

		/// <summary>
		/// Returns the first created entry for the node, or appends a new one with the default
		/// resource name, so editing a row that Add never registered still yields a pending
		/// creation.
		/// </summary>
		private ChangedDatabaseType GetDatabaseType(int nodeId)
		{
			ChangedDatabaseType changedDataBaseType = _changeList.Where(o => o.DataBaseType == null && o.NodeId == nodeId).FirstOrDefault();
			if (changedDataBaseType != null)
			{
				return changedDataBaseType;
			}
			changedDataBaseType = new ChangedDatabaseType(Strings.DbType_NewUniqueName, nodeId);
			_changeList.Add(changedDataBaseType);
			return changedDataBaseType;
		}

		private bool DeleteProviderType(IDatabaseProviderType databaseProviderType, int nodeId)
		{
			ChangedDatabaseType dataBaseType = (databaseProviderType == null) ? GetDatabaseType(nodeId) : GetDatabaseType(databaseProviderType, nodeId);
            if (dataBaseType != null)
			{
				// A row that exists only in the dialog has nothing stored, so its entry is simply
				// dropped from the list.
				if (databaseProviderType == null)
				{
                    _changeList.Remove(dataBaseType);
				}
				else
				{
					// A stored type that a relational alias still references needs the user's
					// confirmation; on Yes, those aliases are reset when the batch is applied.
					if (!CanDeleteDataBaseType(databaseProviderType))
					{
                        if (_appConnection.Parent.Messages.Question(string.Format(Strings.Question_DeleteType, databaseProviderType.UniqueName)) != Torvodex.Common.Controls.QuestionResult.Yes)
						{
							// If the user declines, the entry stays in the list without Delete
							// set, and the caller gets false.
							return false;
						}
						dataBaseType.SetToDefault = true;
					}
					dataBaseType.Delete = true;
				}
			}
			return true;
		}

		private void ClearData()
		{
            if (_changeList != null)
			{
                _changeList.Clear();
			}
		}

		private void SetAliasesToDefault(IDatabaseProviderType dataBaseType)
		{
			if (dataBaseType == null)
			{
				return;
			}
            // Update is called on every relational alias visited, whether or not its provider type
            // was cleared.
            foreach (IRelationalDatabaseAlias alias in _appConnection.OlapSubSystem.DatabaseAliases.Where(o => o.Type == DatabaseAliasType.Relational))
			{
				IRelationalSettings settings = alias.Settings as IRelationalSettings;
				// Aliases are matched to the type by UniqueName, not by ID.
				if (settings != null && settings.ProviderType != null && dataBaseType.UniqueName == settings.ProviderType.UniqueName)
				{
					settings.ProviderType = null;
				}
				alias.Update();
			}
		}

		private bool CanDeleteDataBaseType(IDatabaseProviderType dataBaseType)
		{
			if (dataBaseType == null)
			{
				return true;
			}
			// When called from DeleteProviderType, the entry has just been looked up or created,
			// so this lookup finds it.
			ChangedDatabaseType dataBaseTypeChange = _changeList.Where(o => o.DataBaseType != null && o.DataBaseType.ID == dataBaseType.ID).FirstOrDefault();
			if (dataBaseTypeChange == null)
			{
				return false;
			}
            // True only if no relational alias names this type, compared by the stored type's
            // current UniqueName; aliases without a provider type are ignored.
            return _appConnection.OlapSubSystem.DatabaseAliases.Where(o => o.Type == DatabaseAliasType.Relational).Select(o => o.Settings).Cast<IRelationalSettings>().All(setting => setting.ProviderType == null || dataBaseTypeChange.DataBaseType.UniqueName != setting.ProviderType.UniqueName);
		}

		public void UpdateDataBasesTypes()
		{
            // Without a relational provider nothing is applied, but the list is still cleared at
            // the end.
            IDatabaseProvider provider = _appConnection.OlapSubSystem.Providers.Where
                (o => o.Type == DatabaseAliasType.Relational).FirstOrDefault();
			if (provider != null)
			{
				foreach (ChangedDatabaseType item in _changeList.Where(o => o.Delete && o.DataBaseType != null))
				{
                    if (item.SetToDefault)
					{
						SetAliasesToDefault(item.DataBaseType);
					}
                    item.DataBaseType.Delete();
				}
                // Stored types are written only when both Caption and UniqueName are non-empty;
                // entries start with both empty, and the Add* methods fill in the missing one from
                // the stored type.
                foreach (ChangedDatabaseType dataBaseType in _changeList.Where(o => !o.Delete && !o.Created && o.DataBaseType != null).Where(a => !string.IsNullOrEmpty(a.Caption) && !string.IsNullOrEmpty(a.UniqueName)))
				{
					dataBaseType.DataBaseType.UniqueName = dataBaseType.UniqueName;
					dataBaseType.DataBaseType.Caption = dataBaseType.Caption;
					dataBaseType.DataBaseType.Description = dataBaseType.Description;
                    dataBaseType.DataBaseType.Update();
				}
                // New rows with an empty caption or name are not created and are discarded when
                // the list is cleared.
                foreach (ChangedDatabaseType item2 in _changeList.Where(o => !o.Delete && o.Created && o.DataBaseType == null).Where(c => !string.IsNullOrEmpty(c.Caption) && !string.IsNullOrEmpty(c.UniqueName)))
				{
					_appConnection.OlapSubSystem.ProviderTypes.Add(provider, item2.UniqueName, item2.Caption, item2.Description);
				}
			}
            ClearData();
		}

		/// <summary>
		/// Tells whether renaming from uniqueName to newValue would clash. Names are counted among
		/// non-deleted pending entries, plus stored types that have no entry of their own. Except
		/// removes every stored type that has an entry, including ones marked for deletion, so a
		/// deleted type's name counts as free.
		/// </summary>
		public bool UniqueNameIsNotUnique(string uniqueName, string newValue)
		{
			int filetedRecordCount = _changeList.Count(o => !o.Delete && o.UniqueName == uniqueName);
			int filteredRecordCount = _changeList.Count(o => !o.Delete && o.UniqueName == newValue) + (from o in _appConnection.OlapSubSystem.ProviderTypes.Except(_changeList.Where
                                                                                                                                                                        (o => !o.Created).Select(o => o.DataBaseType)) where o.UniqueName == newValue select o).Count();
			// An unchanged value clashes only if there are other holders. One entry named A gives
			// counts of 1 and 1 and returns false; two such entries give 2 and 2 and return true.
			// With no pending entry holding the name, the result is false.
			if (string.Compare(uniqueName, newValue) == 0)
			{
				if ((filetedRecordCount == filteredRecordCount && filteredRecordCount <= 1) || filetedRecordCount == 0)
				{
					return false;
				}
                return true;
			}
			// A changed value clashes as soon as any holder exists.
			if (filteredRecordCount > 0)
			{
				return true;
			}
            return false;
		}

		/// <summary>
		/// Returns the number of holders of the name, counted as in UniqueNameIsNotUnique; 0 means
		/// the name is free.
		/// </summary>
		public int UniqueNameExist(string uniqueName)
		{
            int filteredRecordCount = _changeList.Count(o => !o.Delete && o.UniqueName == uniqueName) + (from o in _appConnection.OlapSubSystem.ProviderTypes.Except(_changeList.Where
                                                                                                                                                                (o => !o.Created).Select(o => o.DataBaseType)) where o.UniqueName == uniqueName select o).Count();
            return filteredRecordCount;
		}

		public bool ToDelete(int nodeId)
		{
			return DeleteProviderType(null, nodeId);
		}

		public bool ToDelete(IDatabaseProviderType databaseProviderType, int nodeId)
		{
			return DeleteProviderType(databaseProviderType, nodeId);
		}

		/// <summary>
		/// Appends without checking for an existing entry on the same node; lookups by node use the
		/// first match.
		/// </summary>
		public void Add(int nodeId)
		{
            _changeList.Add(new ChangedDatabaseType(Strings.DbType_NewUniqueName, nodeId));
		}

		public void AddUniqueName(IDatabaseProviderType databaseProviderType, string newValue, int nodeId)
		{
			ChangedDatabaseType dataBaseType = (databaseProviderType == null) ? GetDatabaseType(nodeId) : GetDatabaseType(databaseProviderType, nodeId);
			if (dataBaseType != null)
			{
				dataBaseType.UniqueName = newValue;
				// Filling Caption from the stored type lets the row pass the non-empty check in
				// UpdateDataBasesTypes.
				if (databaseProviderType != null && string.IsNullOrEmpty(dataBaseType.Caption))
				{
					dataBaseType.Caption = databaseProviderType.Caption;
				}
			}
		}

		public void AddCaption(IDatabaseProviderType databaseProviderType, string value, int nodeId)
		{
			ChangedDatabaseType dataBaseType = (databaseProviderType == null) ? GetDatabaseType(nodeId) : GetDatabaseType(databaseProviderType, nodeId);
            if (dataBaseType != null)
			{
				dataBaseType.Caption = value;
				// Filling UniqueName from the stored type serves the same non-empty check.
				if (databaseProviderType != null && string.IsNullOrEmpty(dataBaseType.UniqueName))
				{
					dataBaseType.UniqueName = databaseProviderType.UniqueName;
				}
			}
		}

		public void AddDescription(IDatabaseProviderType databaseProviderType, string value, int nodeId)
		{
			ChangedDatabaseType dataBaseType = (databaseProviderType == null) ? GetDatabaseType(nodeId) : GetDatabaseType(databaseProviderType, nodeId);
			if (dataBaseType != null)
			{
				dataBaseType.Description = value;
				// A description-only edit still needs both name and caption to be written back.
				if (databaseProviderType != null)
				{
					if (string.IsNullOrEmpty(dataBaseType.UniqueName))
					{
						dataBaseType.UniqueName = databaseProviderType.UniqueName;
					}
					if (string.IsNullOrEmpty(dataBaseType.Caption))
					{
						dataBaseType.Caption = databaseProviderType.Caption;
					}
				}
			}
		}

		private class ChangedDatabaseType
		{
			public string UniqueName { get; set; }

			public int NodeId { get; private set; }

			public string Caption { get; set; }

			public string Description { get; set; }

			public bool Delete { get; set; }
			
			public bool SetToDefault { get; set; }

			public bool Created { get; private set; }

			public IDatabaseProviderType DataBaseType { get; private set; }

			public ChangedDatabaseType(IDatabaseProviderType dataBaseType, int nodeId)
			{
				DataBaseType = dataBaseType;
				// An empty name and caption mark fields that have not been edited yet.
				UniqueName = string.Empty;
				Caption = string.Empty;
				Description = dataBaseType.Description;
				NodeId = nodeId;
			}

			public ChangedDatabaseType(string uniqueName, int nodeId)
			{
				DataBaseType = null;
				UniqueName = uniqueName;
				Caption = Strings.DbType_NewCaption;
				Description = null;
				// Created is set only here, which sends this entry to the creation pass.
				Created = true;
				NodeId = nodeId;
			}
		}
	}
}
