using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Text;
using System.Security.Principal;

using Ixritra.PM.Utility;
using Ixritra.PM.Formatters;

using Ixritra.PM;
using Ixritra.PM.Diagnostics;
using Ixritra.PM.Olap.Operations;
using Ixritra.PM.Database;
using Ixritra.PM.Database.Generic;
using Ixritra.PM.Database.SQL;
using Ixritra.PM.CubeBuilderConfig;

using Ixritra.PM.Olap.MultiDim;

namespace Ixritra.PM.Olap
{
	/// <summary>
	/// An OlapServer does all the work of connecting to an underlying MPC database for a given
	/// MPC model name.  Once connected, you can call any number of methods to maintain the MPC
	/// database.  You can also connect to more than one model at the same time by having
	/// multiple OlapServer instances.
	/// 
	/// Typically, the basic steps to performing any provisioning operation on a production OLAP server are
	/// to connect, create a month file or CubeDefWriter (with external transaction, and if any exceptions thrown,
	/// rollback and re-throw), lock the database (non-prime only), and then to do the required work.
	/// 
	/// To create and process an entire MPC model, you can do the following:
	///   - Call UpdateMpcDatabase
	///   - Call ProcessMpcModel
	///   
	/// To process writeable measures:
	///   - Call ProcessMpcModel
	///   
	/// To create and process a directly specified OLAP datasource cube:
	///   - Call ProcessDatasourceCube
	///     - This includes creating the SQL database and AS model or perhaps a methodology
	///       to do this at a higher level via the CubeDef API.
	/// </summary>
	public partial class OlapServer : IDisposable
	{
		#region Invocation Methods

		/// <summary>
		/// Create or update an MPC database with many settings.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeDefinitionSyncOptions">Options used when updating the cube definitions.<seealso cref="CubeDefinitionSyncOption"/></param>
		/// <param name="cubeDefinitionSyncOperation">Operation for cube definitions for MultiLevel (MTD) databases.<seealso cref="CubeDefinitionSyncOperation"/></param>
		public void UpdateMpcDatabase(
			string databaseName, 
			CubeDefinitionSyncOption cubeDefinitionSyncOptions,
			CubeDefinitionSyncOperation cubeDefinitionSyncOperation)
		{
			// This overload always reports failures (doSilently false).
			UpdateMpcDatabase(databaseName, cubeDefinitionSyncOptions, cubeDefinitionSyncOperation, false);
		}

		/// <summary>
		/// Create or update an MPC database with many settings.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeDefinitionSyncOptions">Options used when updating the cube definitions.<seealso cref="CubeDefinitionSyncOption"/></param>
		/// <param name="cubeDefinitionSyncOperation">Operation for cube definitions for MultiLevel (MTD) databases.<seealso cref="CubeDefinitionSyncOperation"/></param>
		/// <param name="doSilently">Set to true to suppress any exceptions during model construction</param>
		public void UpdateMpcDatabase(
			string databaseName, 
			CubeDefinitionSyncOption cubeDefinitionSyncOptions,
			CubeDefinitionSyncOperation cubeDefinitionSyncOperation,
			bool doSilently)
		{
			// Failures of the connection check are also logged and rethrown here. doSilently is
			// passed only to UpdateMpcModel.
			this.InitializeMethodCache(databaseName, databaseName);

			try
			{
				this.ValidateConnected(true, false, true);
				// _olapTools is shared by every call on this instance, so each public method
				// points it at its own database before using it.
				this._olapTools.DatabaseName = databaseName;

				this.UpdateMpcModel(cubeDefinitionSyncOptions, cubeDefinitionSyncOperation, doSilently);
			}
			catch (Exception ex)
			{
				TraceFormat.Exception(@"Unable to update the database '" + databaseName + @"'.", ex);
				throw;
			}
		}

		/// <summary>
		/// Completely tears down the OLAP database and its relational backing store.
		/// </summary>
		/// <remarks>This will closed the connection if you have a relational connection.</remarks>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="deleteSQLDatabase">Supply true to drop the underlying relational database (you must do it anyway if doSilently is true), false to not drop anything</param>
		public void DeleteMpcDatabase(string databaseName, bool deleteSQLDatabase)
		{
			DeleteMpcDatabase(databaseName, deleteSQLDatabase, false);
		}

		/// <summary>
		/// Completely tears down the OLAP database and its relational backing store.
		/// </summary>
		/// <remarks>This will closed the connection if you have a relational connection.</remarks>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="deleteSQLDatabase">Supply true to drop the underlying relational database (you must do it anyway if doSilently is true), false to not drop anything</param>
		/// <param name="doSilently">Set to true to suppress any exceptions during model drop</param>
		public void DeleteMpcDatabase(string databaseName, bool deleteSQLDatabase, bool doSilently)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			// The last flag is raised only when the relational drop below will run over
			// _cubeDefinitionDatabase's connection.
			if (deleteSQLDatabase)
			{
				ValidateConnected(true, false, true);
			}
			else
			{
				ValidateConnected(true, false, false);
			}

			this._olapTools.DatabaseName = databaseName;

			TraceFormat.Verbose("Deleting the Olap database [" + databaseName + "].", "OlapServer");

			// drop the analysis server database
			try
			{
				TraceFormat.Verbose("Attempting to delete an Olap database called [" + databaseName + "].", "OlapServer");
				this._olapTools.DeleteDatabase();
				TraceFormat.Verbose("Olap database [" + databaseName + "] deleted.", "OlapServer");
			}
			catch (Exception ex)
			{
				// In silent mode, a failed OLAP delete is only logged, and the relational drop
				// still runs.
				if (doSilently == false)
				{
					throw;
				}
				TraceFormat.Verbose("Attempt to delete the Olap database [" + databaseName + "] failed due to error [" + ex.Message + "].  Silent option requested so ignoring the error.", "OlapServer");
			}

			// drop the sql server database (if it exists)
			if (deleteSQLDatabase)
			{
				GenericCommand cmd = null;
				try
				{
					try
					{
						TraceFormat.Verbose("Attempting to delete the relational database [" + databaseName + "] for the Olap database [" + databaseName + "].", "OlapServer");
						// Doubles every closing bracket so the name stays inside the [ ]
						// delimiters of the T-SQL below. For example, a]b becomes [a]]b]. An
						// opening bracket needs no escaping inside a bracketed identifier.
						string quotedDatabaseName = databaseName.Replace("]", "]]");
						StringBuilder sb = new StringBuilder();
						// Switching to master first keeps this connection from itself being a user
						// of the database it is about to drop.
						sb.AppendFormat("USE Master{0}", Environment.NewLine);
						// can't drop a database if another's connected to it
						sb.AppendFormat("ALTER DATABASE [{0}]{1}", quotedDatabaseName, Environment.NewLine);
						// WITH ROLLBACK IMMEDIATE also rolls back the other sessions' open
						// transactions instead of waiting for them, so the drop can run straight
						// after.
						sb.AppendFormat("   SET SINGLE_USER{0}", Environment.NewLine);
						sb.AppendFormat("   WITH ROLLBACK IMMEDIATE{0}", Environment.NewLine);
						// perform the drop
						sb.AppendFormat("DROP Database [{0}]{1}", quotedDatabaseName, Environment.NewLine);
						cmd = new GenericCommand(sb.ToString(), this._cubeDefinitionDatabase.GenericConnection);
						try
						{
							TraceFormat.Verbose("Deleting the relational store for the Olap database [" + databaseName + "].  SQL=\r\n" + sb.ToString(), "OlapServer");
							cmd.ExecuteNonQuery();
							TraceFormat.Verbose("Successfully deleted the relational database [" + databaseName + "] for the Olap database [" + databaseName + "].", "OlapServer");
						}
						catch (Exception ex)
						{
							// Silent mode covers only executing the drop. A failure while building
							// the command still reaches the outer catch and is rethrown.
							if (doSilently == false)
							{
								throw;
							}
							TraceFormat.Verbose("Attempt to delete the relational database [" + databaseName + "] failed due to error [" + ex.Message + "].  Silent option requested so ignoring the error.", "OlapServer");
						}
					}
					catch (Exception ex)
					{
						TraceFormat.Exception("Unable to delete the relation database for the OLAP database [" + databaseName + "].", ex);
						throw;
					}
				}
				finally
				{
					// cmd stays null when the GenericCommand constructor throws.
					if (cmd != null)
					{
						cmd.Dispose();
					}
				}
			}
			TraceFormat.Verbose("Successfully deleted the Olap database called [" + databaseName + "].", "OlapServer");
		}

		/// <summary>
		/// Removes all cube, dimension, partition, and datasourceview definitions
		/// and all data.  For SQL-based databases (VARCHAR), all SQL DSVs will be hit also.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="deleteSQLTables">Set to true to delete all backing tables for cube definitions</param>
		public void DeleteMpcCubes(string databaseName, bool deleteSQLTables)
		{
			DeleteMpcCubes(databaseName, deleteSQLTables, false);
		}

		/// <summary>
		/// Removes all cube, dimension, partition, and datasourceview definitions
		/// and all data.  For SQL-based databases (VARCHAR), all SQL DSVs will be hit also.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="deleteSQLTables">Set to true to delete all backing tables for cube definitions</param>
		/// <param name="doSilently">Set to true to suppress any exceptions during model drop</param>
		public void DeleteMpcCubes(string databaseName, bool deleteSQLTables, bool doSilently)
		{
			// The database name is also used as the model name.
			DeleteMpcCubes(databaseName, databaseName, deleteSQLTables, doSilently);
		}

		/// <summary>
		/// Removes all cube, dimension, partition, and datasourceview definitions
		/// and all data.  For SQL-based databases (VARCHAR), all SQL DSVs will be hit also.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="modelName">The MPC Model whose resources should be deleted</param>
		/// <param name="deleteSQLTables">Set to true to delete all backing tables for cube definitions</param>
		/// <param name="doSilently">Set to true to suppress any exceptions during model drop</param>
		public void DeleteMpcCubes(string databaseName, string modelName, bool deleteSQLTables, bool doSilently)
		{
			this.InitializeMethodCache(databaseName, modelName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			if (string.IsNullOrEmpty(modelName))
			{
				throw new ArgumentNullException("modelName", "You must specify the model name.");
			}
			
			TraceFormat.Verbose("Attempting to delete all resources associated with model [" + modelName + "] in database [" + databaseName + "].", "OlapServer");
			
			// AS2000 and AS2005 raise the last connection flag, and Alea does not. Any other
			// version throws before anything is deleted.
			switch (this.OlapServerVersion)
			{
				case OlapServerVersion.AS2000:
				case OlapServerVersion.AS2005:
					this.ValidateConnected(true, false, true);
					break;
				case OlapServerVersion.Alea:
					this.ValidateConnected(true, false, false);
					break;
				default:
					throw new InvalidEnumValueException("OlapServerVersion", this.OlapServerVersion.ToString(), typeof(OlapServerVersion));
			}

			this._olapTools.DatabaseName = databaseName;

			// Read once, before anything is deleted. The dimension cleanup below works from this
			// list of cubes as they existed before CleanupCubes ran.
			List<CubeInfo> cubeInfoList = this.CreateCubeInfoList();

			// Holds only the first failure. Every cleanup step below still runs after an earlier
			// step fails, and this exception is thrown at the end unless doSilently is set.
			Exception exception = null;

			// clean out all cubes.  This will destroy all data.
			try
			{
				this.CleanupCubes(cubeInfoList, false);
			}
			catch (Exception exCubeCleanup)
			{
				TraceFormat.Verbose("Failed to delete all cubes due to error [" + exCubeCleanup.Message + "].", "OlapServer");
				if (exception == null)
				{
					exception = exCubeCleanup;
				}
			}

			// clear out dimensions
			try
			{
				// Dimensions are skipped only for AS2000 with private dimensions; every other
				// combination cleans them.
				if ((this.UsePrivateDimensions == false) || (this.OlapServerVersion != OlapServerVersion.AS2000))
				{
					this.CleanupDimensions(cubeInfoList, false);
				}
			}
			catch (Exception exDimCleanup)
			{
				TraceFormat.Verbose("Failed to delete all dimensions due to error [" + exDimCleanup.Message + "].", "OlapServer");
				if (exception == null)
				{
					exception = exDimCleanup;
				}
			}

			// clear out datasource cube if necessary
			try
			{
				// Only VARCHAR models have a datasource cube to remove.
				if (this._modelType == ModelType.VARCHAR)
				{
					this.DeleteDatasourceCube(modelName);
				}
			}
			catch (Exception exDsVwCleanup)
			{
				TraceFormat.Verbose("Failed to delete the datasource cube due to error [" + exDsVwCleanup.Message + "].", "OlapServer");
				if (exception == null)
				{
					exception = exDsVwCleanup;
				}
			}
			
			//  delete datasourceViews
			try
			{
				this.CleanupDatasourceView(false);
			}
			catch (Exception exDsVwCleanup)
			{
				TraceFormat.Verbose("Failed to delete all datasource views due to error [" + exDsVwCleanup.Message + "].", "OlapServer");
				if (exception == null)
				{
					exception = exDsVwCleanup;
				}
			}
		
			// the user wants all possible traces of the AS database deleted, hence removing all OriginalDatabaseName values in _cubedef
			if (deleteSQLTables == true)
			{
				// Runs before the collected exception is thrown, so cube definitions are deleted
				// even when an earlier cleanup step failed.
				ICubeDefStorage cubeDefStorage = this.GetCachedCubeDefStorage();
				cubeDefStorage.DeleteCubeDefinition(modelName, doSilently);
			}

			// since we are in silent mode, we want to raise the exception once for this method
			if ((doSilently == false) && (exception != null))
			{
				throw exception;
			}

			TraceFormat.Verbose("Successfully deleted all resources associated with model [" + modelName + "] in database [" + databaseName + "].", "OlapServer");
		}

		
		/// <summary>
		/// Performs an immediate processing operation of the MPC database.
		/// It processes cubes and dimensions immediately or offline depending upon
		/// the value of cubeProcessingOptions </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="mpcProcessOptions">The options for this process method.</param>
		/// <param name="olapProcessOptions">The options for processing cubes.</param>
		[SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity", Justification = "Complex method - leave be for now...")]
		public void ProcessMpcModel(string databaseName, MpcProcessOption mpcProcessOptions, OlapProcessOption olapProcessOptions)
		{
			// Runs before any argument check, so an AS2005 connection is reset even when the call
			// then fails on an empty database name.
			if (this.OlapServerVersion == OlapServerVersion.AS2005)
			{
				// HACK - Workaround for 2005 for connection reset - providing olapProcessOptions hangs
				this.OlapDisconnect();
				this.OlapConnect(this._olapConnectString);
			}

			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, true);
			this._olapTools.DatabaseName = databaseName;

			List<string> statusMessageList = new List<string>();
			bool processAllDimensions = false;
			bool dimensionProccessDone = false;

			CubeDefList<CubeDefDimensionData> dims;

			#region Dimension processing

			// This region only plans the dimension steps; the processing itself happens after the
			// lock. dimensionProccessDone becomes true only when at least one dimension was
			// returned.
			if ((mpcProcessOptions & MpcProcessOption.ChangedDimensions) != 0 ||
				(mpcProcessOptions & MpcProcessOption.AllDimensions) != 0)
			{
				if ((mpcProcessOptions & MpcProcessOption.AllDimensions) != 0)
				{
					processAllDimensions = true;
				}

				dims = DetermineDimensionsRequiringProcessing(processAllDimensions);
				if (dims.Count > 0)
				{
					statusMessageList.Add(CubeBuilder_Localization.StatusSavingCubesBeforeProcessDimensions);
				}
				foreach (CubeDefDimensionData dim in dims)
				{
					string statusMessage = string.Format(CubeBuilder_Localization.StatusProcessingDimensionTemplate, dim.Name);
					statusMessageList.Add(statusMessage);
					
					dimensionProccessDone = true;
				}
				if (dims.Count > 0)
				{
					statusMessageList.Add(CubeBuilder_Localization.StatusRestoringCubesAfterProcessDimensions);
				}
			}

			#endregion

			#region Writeback backup and restore

			bool recreateWriteback = false;
			Dictionary<string, OlapProcessOption> cubesToProcess = null;

			if ((mpcProcessOptions & MpcProcessOption.MergeWriteback) != 0 ||
				dimensionProccessDone)
			{
				// this will analyze all the dimensions to see if we are dumping 
				// the writeback table for certain
				bool processWritebackChanges = false;

				if ((mpcProcessOptions & MpcProcessOption.MergeWriteback) != 0)
				{
					processWritebackChanges = true;
				}

				cubesToProcess = this.DetermineCubesRequiringProcessing(processAllDimensions || processWritebackChanges);
				List<CubeInfo> cubeInfoList = this.CreateCubeInfoList();
				if (cubesToProcess.Keys.Count > 0)
				{
					recreateWriteback = true;
					statusMessageList.Add(CubeBuilder_Localization.StatusDisablingWriteback);
				}

				foreach (string cubeName in cubesToProcess.Keys)
				{
					// This check runs before the database is locked, so a cube missing from the AS
					// database fails the call while nothing is locked.
					CubeInfo cubeInfo = cubeInfoList.Find(new CubeInfoSearcher(cubeName).FindCubeName);
					if (cubeInfo == null)
					{
						throw new InvalidOperationException("The cube [" + cubeName + "] needs to be processed but does not exist in the AS database.");
					}
					string statusMessage = string.Format(CubeBuilder_Localization.StatusMergingWritebackTableTemplate, cubeInfo.FactTableName, cubeInfo.Name);
					statusMessageList.Add(statusMessage);
				}
			}

			#endregion

			#region Cube processing

			bool doOlapCubeProcess = false;
			bool hasCubesToProcess = false;

			// NeverDoOlapProcess wins over OlapProcess; with both set, no cube is listed or
			// processed.
			if ((mpcProcessOptions & MpcProcessOption.NeverDoOlapProcess) == 0)
			{
				// cubesToProcess is non-null only when the writeback region above ran. An empty
				// dictionary still enters here but lists no cube, so hasCubesToProcess stays
				// false.
				if ((mpcProcessOptions & MpcProcessOption.OlapProcess) != 0 ||
					cubesToProcess != null)
				{
					// With OlapProcess, every cube in the database is listed, not only the cubes
					// found to need processing.
					if ((mpcProcessOptions & MpcProcessOption.OlapProcess) != 0)
					{
						doOlapCubeProcess = true;
						List<CubeInfo> cubeInfoList = this._olapTools.GetCubes();

						//First list all cubes that need processing
						foreach (CubeInfo cubeInfo in cubeInfoList)
						{
							string statusMessage = string.Format(CubeBuilder_Localization.StatusProcessingCubeTemplate, cubeInfo.Name);
							statusMessageList.Add(statusMessage);
							hasCubesToProcess = true;
						}
					}
					else if (cubesToProcess != null)
					{
						// they just want to process cubes where the _MPCProcessOlap table value is 1
						//First list all cubes that need processing
						foreach (string cubeName in cubesToProcess.Keys)
						{
							string statusMessage = string.Format(CubeBuilder_Localization.StatusProcessingCubeTemplate, cubeName);
							statusMessageList.Add(statusMessage);
							hasCubesToProcess = true;
						}
					}
				}
			}

			if (recreateWriteback)
			{
				statusMessageList.Add(CubeBuilder_Localization.StatusEnablingWriteback);
			}

			bool noChanges = false;

			// as a debugging tool, its nice to see this message so you know no operations took place vice just not appearing.
			if (statusMessageList.Count == 0)
			{
				statusMessageList.Add(CubeBuilder_Localization.StatusNoPendingUpdates);
				noChanges = true;
			}

			// since we now know all operations that will be performed, let the caller track progress using status messages and events (see OnStatus and OnProcessStatus)
			this.OnStatusSteps(new StatusStepsEventArgs(statusMessageList));

			if (noChanges == true)
			{
				// raise Status to 'complete' lastStatus so all statuses are denoted complete
				this.OnStatus(new StatusEventArgs(CubeBuilder_Localization.StatusNoPendingUpdates, "", StatusStepSeverity.Normal, StatusStepState.Completed));
				return;
			}

			// Locked only after the plan is announced and the no-op case has returned. The lock is
			// taken outside the try, so a failed lock never reaches the unlock in the finally.
			this._olapTools.LockDatabase(LockType.LockProcessing);

			try
			{
				Dictionary<string, OlapProcessOption> processedDims = new Dictionary<string, OlapProcessOption>();

				// backup writeback state for restoration
				Dictionary<string, bool> writebackEnabledState = new Dictionary<string, bool>();
				// Captured before any writeback is disabled below, so the merge receives each
				// cube's setting as it was at the start.
				this.GetCubeWriteBackSetting(writebackEnabledState);

				#region Process dimensions

				if (dimensionProccessDone)
				{
					TraceFormat.Verbose("Attempting to process all changed dimensions for database [" + databaseName + "].", "OlapServer");

					if (this.OlapServerVersion != OlapServerVersion.Alea)
					{
						// Only the changed multi-level tables are recreated unless all dimensions
						// were requested. The method cache is rebuilt afterwards because the
						// tables have changed.
						ASCubeDefStorage cubeDefStorage = this.GetCachedCubeDefStorage() as ASCubeDefStorage;
						cubeDefStorage.CreateAllMultiLevelTables(processAllDimensions == false);
						this.InitializeMethodCache(databaseName, databaseName);
					}

					#region Create/Update the MPC Datasource views for Olap 2005
					// The data source views are rebuilt only for AS2005, and before any dimension
					// is processed.
					if (this.OlapServerVersion == OlapServerVersion.AS2005)
					{
						Dictionary<string, DataSet> dsvSchemaList = this.CreateDataSourceViewSchemas();
						foreach (DataSet olapSchema in dsvSchemaList.Values)
						{
							this._olapTools.UpdateDatasourceView(databaseName, olapSchema.DataSetName, olapSchema);
						}
					}
					#endregion

					processedDims = this.ProcessMpcDimensions(processAllDimensions);
					
					TraceFormat.Verbose("Successfully processed all changed dimensions for database [" + databaseName + "].", "OlapServer");
				}

				#endregion

				#region Merge and re-create Writeback tables
				bool restoreAfter = false;

				// processedDims is empty when no dimension was processed, so in that case only
				// MergeWriteback leads here.
				if ((mpcProcessOptions & MpcProcessOption.MergeWriteback) != 0 ||
					processedDims.Count > 0)
				{
					restoreAfter = true;
					this.DisableWritebackOnMPCWriteableCubes(databaseName);

					// Just merge
					List<string> cubeList = new List<string>();
					// With MergeWriteback set, the list stays empty. Otherwise it holds only the
					// cubes named in processedDims.
					if ((mpcProcessOptions & MpcProcessOption.MergeWriteback) == 0)
					{
						foreach (string cubeName in processedDims.Keys)
						{
							cubeList.Add(cubeName);
						}
					}

					this.MergeAndRecreateWritebackTables(databaseName, cubeList, processedDims, writebackEnabledState, false);
				}
				#endregion

				if (hasCubesToProcess)
				{
					this.StartListeningToEvents();

					Dictionary<string, OlapProcessOption> cubeProcessList = new Dictionary<string, OlapProcessOption>();

					if (doOlapCubeProcess)
					{
						List<CubeInfo> cubeInfoList = this._olapTools.GetCubes();
						foreach (CubeInfo cubeInfo in cubeInfoList)
						{
							// OlapProcessOption values are compared by numeric order, so the
							// larger of the requested option and the one recorded for the cube
							// wins. Reordering the enum members changes which one is used.
							// processedDims is keyed by cube name.
							if (((processedDims.ContainsKey(cubeInfo.Name) == false) ||
									(processedDims[cubeInfo.Name] < olapProcessOptions)))
							{
								cubeProcessList[cubeInfo.Name] = olapProcessOptions;
							}
							else
							{
								cubeProcessList[cubeInfo.Name] = processedDims[cubeInfo.Name];
							}
						}
					}
					else
					{
						// Without OlapProcess, only the cubes present in processedDims are
						// processed, each with the option recorded for it.
						foreach (string cubeName in processedDims.Keys)
						{
							// pass option value...
							cubeProcessList[cubeName] = processedDims[cubeName];
						}
					}
				
					// Cleared before the loop and raised per cube only for AMO, whose processing
					// is asynchronous.
					this._waitForProcessingEventsToFinish = false;
					foreach (string cubeName in cubeProcessList.Keys)
					{
						// This text must match the planning loops above exactly. It names the step
						// announced through OnStatusSteps that OnStatus completes below.
						string statusMessage = string.Format(CubeBuilder_Localization.StatusProcessingCubeTemplate, cubeName);
						// The keys are per cube, so a cube's final counts from one run become the
						// progress estimate for its next run. For example, cube Sales uses
						// FactTableRows:Sales and FileSegments:Sales. A key with no stored value
						// (null) gives an estimate of 0.
						string rowCountSysSettingKey = "FactTableRows:" + cubeName;
						string segmentCountSysSettingKey = "FileSegments:" + cubeName;

						try
						{
							if (this._olapTools is OlapToolsAmo)
							{
								// AMO provides asynch processing so we will need to wait
								this._waitForProcessingEventsToFinish = true;
							}

							#region Init id tracking
							// init the id tracking info
							this._mpcCubeProcessFactTableRowCountEstimate = Convert.ToInt32(this.GetSysParamsValue(rowCountSysSettingKey));
							//Fix Bug : 17828, Status for cube processing is not shown properly.
							this._mpcCubeProcessFileSegmentCountEstimate = Convert.ToInt32(this.GetSysParamsValue(segmentCountSysSettingKey));

							this._mpcCubeProcessLastFactTableRowCount = 0;
							this._mpcCubeProcessLastFileSegmentCount = 0;
							this._mpcCubeProcessStatusMessageID = statusMessage;

							this._olapTools.ProcessProgress += new ProcessProgressEventHandler(olapTools_MPCCubeProcessProgress);
							this._olapTools.ProcessError += new ProcessErrorEventHandler(olapTools_MPCCubeProcessError);
							this._olapTools.ProcessAfter += new ProcessAfterEventHandler(olapTools_MPCCubeProcessAfter);
							this._olapTools.ProcessBefore += new ProcessBeforeEventHandler(olapTools_MPCCubeProcessBefore);
							#endregion

							OlapProcessOption processType = cubeProcessList[cubeName];

							TraceFormat.Verbose("Attempting to do a [" + processType + "] process of cube [" + cubeName + "] in database [" + databaseName + "].", "OlapServer");
							this._olapTools.ProcessCube(cubeName, processType);
							TraceFormat.Verbose("Successfully processed cube [" + cubeName + "] in database [" + databaseName + "].", "OlapServer");
						}
						finally
						{
							//Wait for Id progress events to finish.  This can happen because we are using an asynch call
							//we call ProcessCube.
							WaitForProgressEventsToStop();
							// The handlers are detached only after the wait above, so late
							// asynchronous progress events are still handled. Removing with a new
							// delegate works because delegates compare equal by target and method.
							// The counts saved below are stored even when processing failed, and
							// they become the next run's estimate.
							this._olapTools.ProcessProgress -= new ProcessProgressEventHandler(olapTools_MPCCubeProcessProgress);
							this._olapTools.ProcessError -= new ProcessErrorEventHandler(olapTools_MPCCubeProcessError);
							this._olapTools.ProcessAfter -= new ProcessAfterEventHandler(olapTools_MPCCubeProcessAfter);
							this._olapTools.ProcessBefore -= new ProcessBeforeEventHandler(olapTools_MPCCubeProcessBefore);
							this._mpcCubeProcessStatusMessageID = null;

							// save progress info
							this.SetSysParamsValue(rowCountSysSettingKey, this._mpcCubeProcessLastFactTableRowCount.ToString());
							this.SetSysParamsValue(segmentCountSysSettingKey, this._mpcCubeProcessLastFileSegmentCount.ToString());
						}

						StatusEventArgs args = new StatusEventArgs(
							statusMessage,
							null,
							StatusStepSeverity.Normal,
							StatusStepState.Completed);

						this.OnStatus(args);

						// Cancellation is checked only between cubes, after the current cube has
						// finished. The exception is logged and rethrown by the catch below, and
						// the finally still unlocks the database.
						if (args.Cancel)
						{
							throw new UserCancelException();
						}
					}

					// Carryout state
					if (restoreAfter)
					{
						this.EnableWritebackOnMPCWriteableCubes(databaseName);
					}
				}
				
				// Clean Up
				if (dimensionProccessDone)
				{
					// Reached only when nothing above threw, so a failed or cancelled run never
					// marks the dimensions as processed.
					this.MarkAllDimensionsAsProcessed();
				}
			}
			catch (Exception ex)
			{
				TraceFormat.Exception("Unable to process the database " + databaseName, ex);
				throw;
			}
			finally
			{
				// Also runs after a failure and when StartListeningToEvents was never called, as
				// when there are no cubes to process.
				this.StopListeningToEvents();
				this._olapTools.UnlockDatabase();
			}
			#endregion
		}

		/// <summary>
		/// Processes one mpc cube in the MPC database.
		/// It processes the cube immediately or offline depending upon
		/// the value of mpcProcessOptions.</summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		/// <param name="mpcProcessOptions">The options for this process method.<seealso cref="MpcProcessOption"/></param>
		/// <param name="olapProcessOptions">The options for the AS cube process.<seealso cref="OlapProcessOption"/></param>
		public void ProcessMpcCube(string databaseName, string cubeName, MpcProcessOption mpcProcessOptions, OlapProcessOption olapProcessOptions)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			if (string.IsNullOrEmpty(cubeName))
			{
				throw new ArgumentNullException("cubeName", "You must specify the cube name.");
			}

			// For a single cube, only MultiLevel models may request ChangedDimensions. Other
			// models fail here, before the lock is taken.
			if ((this._modelType != ModelType.MultiLevel) && 
				((mpcProcessOptions & MpcProcessOption.ChangedDimensions) != 0))
			{
				throw new ArgumentException("You cannot process changed dimensions when processing a specific cube because dimension processing may require processing more than one cube.", "mpcProcessOptions");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			// Locked outside the try, so the finally unlocks only a lock that was actually taken.
			this._olapTools.LockDatabase(LockType.LockProcessing);

			try
			{
				//Merge writeback
				if ((mpcProcessOptions & MpcProcessOption.MergeWriteback) != 0) 
				{
					// The last flag is checked only when a merge is requested, since the check
					// above leaves it false.
					this.ValidateConnected(false, false, true);

					Dictionary<string, bool> writebackEnabledState = new Dictionary<string, bool>();
					this.GetCubeWriteBackSetting(writebackEnabledState);
					this.MergeWriteback(databaseName, cubeName, true);
					bool restoreAfter = false;
					// The state is read before MergeWriteback runs, so restoreAfter reflects the
					// cube's setting before the merge. A cube absent from the state gets false.
					if (writebackEnabledState.ContainsKey(cubeName))
					{
						restoreAfter = writebackEnabledState[cubeName];
					}
					this.RecreateWritebackTable(databaseName, cubeName, true, restoreAfter);
				}

				/*
				 * Ideally this should only update the dimension that has the processOlap flag set, for now all dimensions that may be involved are updated
				 */
				if ((this._modelType == ModelType.MultiLevel) &&
					(((mpcProcessOptions & MpcProcessOption.ChangedDimensions) != 0) ||
					((mpcProcessOptions & MpcProcessOption.AllDimensions) != 0)))
				{
					// Dimensions are processed here only for MultiLevel models and never on
					// AS2000. For other models, AllDimensions has no effect in this method.
					if (this.OlapServerVersion != OlapServerVersion.AS2000)
					{
						List<CubeDimInfo> cubeDimInfoList = this.CreateCubeDimInfoList(cubeName);
						foreach (CubeDimInfo cubeDimInfo in cubeDimInfoList)
						{
							this._olapTools.ProcessDimension(cubeDimInfo.DimensionName, cubeDimInfo, olapProcessOptions);
						}
					}
				}

				//Cube process.
				if ((mpcProcessOptions & MpcProcessOption.OlapProcess) != 0)
				{
					this._olapTools.ProcessCube(cubeName, olapProcessOptions);
				}
			}
			finally
			{
				this._olapTools.UnlockDatabase();
			}
		}

		/// <summary>
		/// Processes a partition directly from a datasource
		/// file specified in the partition's source object.  It
		/// processes the partition immediately using an incremental option.
		/// </summary>
		/// <param name="databaseName">The database name</param>
		/// <param name="cubeName">The cube name</param>
		/// <param name="partitionName">The partition name</param>
		/// <param name="filter">The datasource view filter to append to the query</param>
		public void ProcessMpcPartitionIncremental(
			string databaseName, 
			string cubeName, 
			string partitionName, 
			string filter)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			if (string.IsNullOrEmpty(cubeName))
			{
				throw new ArgumentNullException("cubeName", "You must specify the cube name.");
			}

			if (string.IsNullOrEmpty(partitionName))
			{
				throw new ArgumentNullException("partitionName", "You must specify the partition name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			// Only the three names are validated; filter is passed through as given.
			this._olapTools.ProcessPartitionIncremental(cubeName, partitionName, filter);
		}

		/// <summary>
		/// Merges the writeback table down into the main fact table and re-creates
		/// the writeback table.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		/// <param name="enableDisableWriteback">Set to true to drop and re-create the writeback table, false to merge the writeback table to the fact table only</param>
		[SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords", MessageId="Writeback", Justification="Keyword is only being used as a proper noun")]
		public void MergeWritebackTable(string databaseName, string cubeName, bool enableDisableWriteback)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			if (string.IsNullOrEmpty(cubeName))
			{
				throw new ArgumentNullException("cubeName", "You must specify the cube name.");
			}

			this.ValidateConnected(true, false, true);
			this._olapTools.DatabaseName = databaseName;

			this.MergeWriteback(databaseName, cubeName, enableDisableWriteback);
			// Here the state is read after MergeWriteback has run. restoreAfter is true only for a
			// cube that is present in it with writeback enabled.
			Dictionary<string, bool> writebackEnabledState = new Dictionary<string, bool>();
			this.GetCubeWriteBackSetting(writebackEnabledState);
			bool restoreAfter = false;
			if (writebackEnabledState.ContainsKey(cubeName) && writebackEnabledState[cubeName])
			{
				restoreAfter = true;
			}

			this.RecreateWritebackTable(databaseName, cubeName, enableDisableWriteback, restoreAfter);
		}

		/// <summary>
		/// Locks this database
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="lockType">The type of lock to perform<seealso cref="LockType"/></param>
		public void LockDatabase(string databaseName, LockType lockType)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			// Nothing here releases the lock; the caller must pair this with UnlockDatabase.
			this._olapTools.LockDatabase(lockType);
		}

		/// <summary>
		/// Unlocks the database so reports can run again.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		public void UnlockDatabase(string databaseName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			this._olapTools.UnlockDatabase();
		}

		/// <summary>
		/// Lock down a cube.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		/// <param name="lockType">
		/// The type of lock to perform.  If partitions are included in the lock down,
		/// a lock down by processing on a cube may stop all data driven reports from
		/// running because the whole cube will be locked.  You generally do not want
		/// to use lockTypes with partitions unless you are performing maintenance against
		/// a specific partition.
		/// <seealso cref="LockType"/>
		/// </param>
		public void LockCube(string databaseName, string cubeName, LockType lockType)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			this._olapTools.LockCube(cubeName, lockType);
		}

		/// <summary>
		/// Unlocks the cube.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		public void UnlockCube(string databaseName, string cubeName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			this._olapTools.UnlockCube(cubeName);
		}

		/// <summary>
		/// Lock down a partition. 
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		/// <param name="partitionName">The name of the partition in the cube</param>
		/// <param name="lockType">The type of lock to perform<seealso cref="LockType"/></param>
		public void LockPartition(string databaseName, string cubeName, string partitionName, LockType lockType)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			this._olapTools.LockPartition(cubeName, partitionName, lockType);
		}

		/// <summary>
		/// Unlocks the partition.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		/// <param name="partitionName">The name of the partition in the cube</param>
		public void UnlockPartition(string databaseName, string cubeName, string partitionName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			this._olapTools.UnlockPartition(cubeName, partitionName);
		}

		/// <summary>
		/// Lock down a dimension. 
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="dimensionName">The name of the dimension in the MPC database.</param>
		/// <param name="lockType">
		/// The type of lock to perform<seealso cref="LockType"/>.  The exception being
		/// for Olap 2000, because you cannot specify a private dimension without the cube name
		/// due to the ability to supply the same dimension name in many cube definitions.  If 
		/// you find yourself using this method then you should consider intending to use private
		/// dimensions with the UsePrivateDimensions property.
		/// </param>
		public void LockDimension(string databaseName, string dimensionName, LockType lockType)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			if (this._usePrivateDimensions)
			{
				throw new InvalidOperationException("This version of LockDimension cannot be used with private dimensions because the cube name is required.");
			}
			
			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;
			CubeDimInfo cubeDimInfo = new CubeDimInfo();
			// Always false here, because the check above throws whenever private dimensions are in
			// use.
			cubeDimInfo.IsPrivate = this._usePrivateDimensions;

			//The dimension must not be private.
			this._olapTools.LockDimension(dimensionName, cubeDimInfo, lockType);
		}

		/// <summary>
		/// Lock down a dimension. 
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube that contains the dimension</param>
		/// <param name="dimensionName">The name of the dimension</param>
		/// <param name="lockType">
		/// The type of lock to perform<seealso cref="LockType"/>
		/// </param>
		public void LockDimension(string databaseName, string cubeName, string dimensionName, LockType lockType)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;
			CubeDimInfo cubeDimInfo = new CubeDimInfo();
			cubeDimInfo.IsPrivate = this._usePrivateDimensions;
			cubeDimInfo.CubeName = cubeName;

			this._olapTools.LockDimension(dimensionName, cubeDimInfo, lockType);
		}
		/// <summary>
		/// Unlocks the dimension.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="dimensionName">The name of the dimension in the MPC database.</param>
		/// <remarks>
		/// The exception being
		/// for Olap 2000, because you cannot specify a private dimension without the cube name
		/// due to the ability to supply the same dimension name in many cube definitions.  If 
		/// you find yourself using this method then you should consider intending to use private
		/// dimensions with the UsePrivateDimensions property.
		/// </remarks>
		public void UnlockDimension(string databaseName, string dimensionName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			if (this._usePrivateDimensions)
			{
				throw new InvalidOperationException("This version of UnlockDimension cannot be used with private dimensions because the cube name is required.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			CubeDimInfo cubeDimInfo = new CubeDimInfo();
			// Always false here, because the check above throws whenever private dimensions are in
			// use.
			cubeDimInfo.IsPrivate = this._usePrivateDimensions;
			this._olapTools.UnlockDimension(dimensionName, cubeDimInfo);
		}
		/// <summary>
		/// Unlocks the dimension.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube that contains the dimension</param>
		/// <param name="dimensionName">The name of the dimension in the MPC database.</param>
		public void UnlockDimension(string databaseName, string cubeName, string dimensionName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			CubeDimInfo cubeDimInfo = new CubeDimInfo();
			cubeDimInfo.IsPrivate = this._usePrivateDimensions;
			cubeDimInfo.CubeName = cubeName;
			this._olapTools.UnlockDimension(dimensionName, cubeDimInfo);
		}
		/// <summary>
		/// Enables writeback on the cube's writeSettings object.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		public void EnableWriteback(string databaseName, string cubeName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			// Enable and disable both use DefaultWritebackPartitionName, so they always switch
			// writeback on the same partition.
			this._olapTools.EnableWriteback(cubeName, DefaultWritebackPartitionName);
		}

		/// <summary>
		/// Disables writeback on the cube's writeSettings object.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		public void DisableWriteback(string databaseName, string cubeName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			this._olapTools.DisableWriteback(cubeName, DefaultWritebackPartitionName);
		}

		/// <summary>
		/// Determines whether writeback is enabled on the cube's writeSettings object.
		/// </summary>
		/// <param name="databaseName">The database name in the OLAP server.</param>
		/// <param name="cubeName">The name of the cube in the MPC database.</param>
		/// <returns>True if writeback is enabled.  False otherwise.</returns>
		public bool IsWritebackEnabled(string databaseName, string cubeName)
		{
			this.InitializeMethodCache(databaseName, databaseName);

			if (string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName", "You must specify the database name.");
			}

			this.ValidateConnected(true, false, false);
			this._olapTools.DatabaseName = databaseName;

			return this._olapTools.GetWritebackState(cubeName);
		}
		#endregion
	}
}
