using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Threading;

using Ixritra.PM.Diagnostics;
using Ixritra.PM.Database.Generic;
using PM.Db.AbstractConnection;
using PM.Component.Common;

using Microsoft.AnalysisServices;


namespace Ixritra.PM.Olap
{
	#region Description
	/// <summary>
	///
	/// This class is used to create, modify, delete and process OLAP Server models.
	/// Currently only Analysis Services 2000, 2005 and Alea is supported.
	///
	/// </summary>
	#endregion
	public partial class OlapServer : IDisposable
	{
		#region Methods

		#region Misc Methods
		/// <summary>
		/// Update all of the commands associated with a single AS cube.
		/// The commands are read from the database table, then restored in the AS cube
		/// </summary>
		private void RestoreCubeComandsFromTable( string cubeName )
		{
			IDataReader theReader = null;
			string sql;
			// Single quotes are doubled so the name can sit inside SQL string literals; for
			// example O'Neil becomes O''Neil. A null name is treated as empty.
			string sqlCubeName = (cubeName ?? string.Empty).Replace("'", "''");
			try
			{
				// This query only tests whether the cube has a row in the cube table. With no row,
				// the method returns before touching any commands on the server.
				string sqlGetCubeType = "SELECT {0}, {1} FROM [DBO].[{2}] WHERE CUBE_NAME='{3}'";
				sql = String.Format( sqlGetCubeType, "CUBE_ID", "CUBE_TYPE", _cubeDefinitionTableNames["Cubes"], sqlCubeName );
				GenericCommand queryCommand = new GenericCommand( sql, _cubeDefinitionDatabase.GenericConnection );
				theReader = queryCommand.ExecuteReader();

				// There is no =existing= record
				// We do not -need- to save the commands
				if ( !theReader.Read() )
				{
					theReader.Close();
					return;
				}
				theReader.Close();

				List<CalculationInfo> calcs = _olapTools.GetCalculationInfo( cubeName );

				// precondition: No save is when there are no calcs
				// -The cube might not have had any
				// -The cube might have had these cleared by the console start-up process
				if ( calcs == null || calcs.Count == 0 )
				{
					TraceFormat.Verbose( string.Format("There is not commands in cube '{0}'.", cubeName), "OlapServer" );
					return;
				}

				// precondition: must store the pre-existent commands
				Hashtable calcsHash = new Hashtable();
				// Only texts longer than 7000 characters are kept, keyed by calculation name, and
				// passed to CreateCommands with the stored rows. Null texts are skipped.
				// Hashtable.Add throws on a duplicate name, and that aborts the whole restore
				// through the outer catch.
				foreach ( CalculationInfo calc in calcs )
				{
					// 1) DSO limits the length of statement to 7000 characters, mdx length might exceed 7000
					// 2) Besides DSO, for very complicated cube definition, even AMO has a limitation for mdx length
					// 3) whatever the limits are, we avoid that by skipping if length is less that 7000 for both DSO/AMO
					if ( calc.CalculationText != null && calc.CalculationText.Length > 7000 )
					{
						calcsHash.Add( calc.Name, calc.CalculationText );
						TraceFormat.Verbose("", "OlapServer");
					}
				}

				// The join on CUBE_ID and the ORDER BY on cmd_order return the stored commands in
				// their saved order, which is the order they are recreated in.
				sql = String.Format( "Select m.* from [DBO].[{0}] m, [DBO].[{1}] C WHERE M.{2}=C.{3} AND C.{4}='{5}'  order by cmd_order",
					_cubeDefinitionTableNames["MdxCubeCommand"],
					_cubeDefinitionTableNames["Cubes"],
					"CUBE_ID", "CUBE_ID", "CUBE_NAME", sqlCubeName );

				queryCommand = new GenericCommand( sql, _cubeDefinitionDatabase.GenericConnection );

				//precondition: the cube retrieved is NOT null, so there exist stored commands definition
				//              we just need these stored commands to do the process
				//              so we *Remove the existing commands*
				//			  Save current commands in memory (we might want to use in case the save does not
				//            match the current cube definition)
				_olapTools.RemoveCommands(cubeName);

				// The cube's commands were removed just above, before these rows are read. An
				// exception from here on propagates with the previous commands already gone, and
				// only the texts over 7000 characters are still held, in calcsHash.
				theReader = queryCommand.ExecuteReader();

				List<CalculationInfo> storedCalcs = new List<CalculationInfo>();
				while ( theReader.Read() )
				{
					CalculationInfo newCalc = new CalculationInfo();

					// DBNull.ToString() yields an empty string, so a NULL MDX column is caught by
					// the length check below. Whitespace-only text passes this check, unlike the
					// trimmed check in RestoreCubeComandsFromCubeDef.
					newCalc.Name = theReader["CMD_NAME"].ToString();
					newCalc.Order = Ixritra.PM.Convert.ToInt32( theReader["CMD_ORDER"] );
					newCalc.StringType = theReader["CMD_TYPE"].ToString();
					newCalc.Description = theReader["CMD_DESC"].ToString();
					newCalc.CalculationText = theReader["MDX"].ToString();

					if ( newCalc.CalculationText.Length == 0)
					{
						TraceFormat.Error( String.Format( "Can not create MDX Calc '{0}' with empty statement.", newCalc.Name ) );
						continue;
					}

					storedCalcs.Add(newCalc);
				}

				try
				{
				    // The cast must match the version. AS2005 needs an OlapToolsAmo and every
				    // other version an OlapToolsDso; otherwise the cast throws
				    // InvalidCastException.
				    if (this.OlapServerVersion == OlapServerVersion.AS2005)
				    {
				        ((OlapToolsAmo) _olapTools).CreateCommands( cubeName, storedCalcs, calcsHash );
				    }
				    else
				    {
				        ((OlapToolsDso)_olapTools).CreateCommands(cubeName, storedCalcs, calcsHash);
				    }
				}
				catch ( Exception err )
				{
					TraceFormat.Error( "Could not add MDX calcs to the cube" );
					// .. give up trying to restore the calcs at this point
					throw;
				}

				// The cube is updated once, after all stored commands have been created.
				_olapTools.UpdateCube( cubeName );
			}
			catch ( Exception e )
			{
				TraceFormat.Exception( String.Format( "Error restoring commands for cube '{0}'.", cubeName ), e );
				throw;
			}
			finally
			{
				// The early-return paths close the reader themselves; this covers an exception
				// thrown while a reader is still open.
				if ( theReader != null && theReader.IsClosed == false )
				{
					theReader.Close();
				}
			}

			// mark the cube that there is no need to save its calc set
			string sqlDisable = "UPDATE DBO.{0} SET {1}='N' WHERE {2} ='{3}'";
			// This is reached only when the restore succeeded. The early returns for a missing
			// cube row or an empty calculation list leave IgnoreCmdSave unchanged. The statement
			// also runs outside the try, so a failure here is not traced by the catch above.
			sql = String.Format( sqlDisable, _cubeDefinitionTableNames["Cubes"],  "IgnoreCmdSave", "CUBE_NAME", sqlCubeName );
			GenericCommand updateCommand = new GenericCommand( sql, _cubeDefinitionDatabase.GenericConnection );
			updateCommand.ExecuteNonQuery();
		}

		/// <summary>
		/// Save all of the commands associated with a single AS database
		/// The commands comes from cube definition passed in amo structure.
		/// Here they are stored to the tables.
		/// </summary>
		private void RestoreCubeComandsFromCubeDef( CubeDefCubeData cubeDef )
		{
			// cubeDef must not be null. It is read before the try, so a null fails without the
			// error trace below.
			string cubeName = cubeDef.Name;
			try
			{
				// Get calcs list from AS
				//
				List<CalculationInfo> calcs = _olapTools.GetCalculationInfo( cubeName );

				// precondition: No save is when there are no calcs
				// -The cube might not have had any
				// -The cube might have had these cleared by the console start-up process
				if ( calcs == null || calcs.Count == 0)
				{
					TraceFormat.Verbose( string.Format( "There are no commands in cube '{0}'.", cubeName), "OlapServer" ) ;
					return;
				}

				// precondition: must save the pre-existent commands, in case we fail for other use
				Hashtable calcsHash = new Hashtable();
				// This applies the same 7000-character rule, but every CalculationText must be
				// non-null here. A null text throws on Length before any command is removed.
				foreach ( CalculationInfo calc in calcs )
				{
					// limit mdx length to 7000
					// it exceeds .. don't save it
					if ( calc.CalculationText.Length > 7000 )
					{
						calcsHash.Add( calc.Name, calc.CalculationText );
					}
				}

				// precondition: the cube retrieved is NOT null, so there exist stored commands definition
				//              we just need these stored commands to do the process
				//              so we *Remove the existing commands*
				_olapTools.RemoveCommands( cubeName );

				// add new calcs
				//
				CalculationInfo newCalc;
				foreach ( CubeDefCalculationData calcDef in cubeDef.Calculations )
				{
					newCalc = new CalculationInfo();

					newCalc.Name = calcDef.Name;
					newCalc.Order = calcDef.Order;
					newCalc.StringType = OlapTypeConvert.ConvertToCalculationType( calcDef.Type );
					newCalc.Description = calcDef.Description;
					newCalc.CalculationText = calcDef.CalculationText;

					if ( newCalc.CalculationText.Trim().Length == 0 )
					{
						TraceFormat.Error( String.Format( "Can not create MDX Calc '{0}' with empty MDX statement", newCalc.Name ));
						continue;
					}

					// this might fail
					try
					{
						// For a command that can not be recreated by metadata it may report error
						// but the database should keep the calc in the sync with metadata and can process successfully
						_olapTools.CreateCommand( cubeName, newCalc, calcsHash );
						// Each command is created and committed with its own UpdateCube call. A
						// failing calculation is therefore logged and skipped, while the ones
						// created before it stay on the cube.
						_olapTools.UpdateCube( cubeName );
					}
					catch ( Exception createCommandE )
					{
						// The exception is not rethrown, so the loop goes on with the next
						// calculation. The IgnoreCmdSave flag is still cleared afterwards.
						TraceFormat.Error( String.Format( "Can not create MDX Calc '{0}' with the statement '{1}'.",
							calcDef.Name, calcDef.CalculationText ) );
					}
				}

			}
			catch ( Exception exp )
			{
				TraceFormat.Exception( String.Format( "Error restoring commands for cube '{0}'.", cubeName ), exp );
				throw;
			}

			// mark the cube that there is no need to save its calc set
			if ( OlapServerVersion == OlapServerVersion.AS2000 || OlapServerVersion == OlapServerVersion.AS2005 )
			{
				// Only AS2000 and AS2005 write the flag back to the relational tables; for Alea
				// nothing is written. An early return because the cube has no calculations also
				// skips this.
				string sqlCubeName = (cubeName ?? string.Empty).Replace("'", "''");
				string sqlDisable = "UPDATE DBO.{0} SET {1}='N' WHERE {2} ='{3}'";
				string sql = String.Format( sqlDisable, _cubeDefinitionTableNames["Cubes"],  "IgnoreCmdSave", "CUBE_NAME", sqlCubeName );
				GenericCommand updateCommand = new GenericCommand( sql, _cubeDefinitionDatabase.GenericConnection );
				updateCommand.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Generates a CubeDefList of dimensions which have changes.
		///
		/// This method must be called AFTER updating the cube definition from AS.
		/// </summary>
		/// <param name="processAllDimensions">True to return all dimensions of the model.</param>
		/// <returns>See description.</returns>
		private CubeDefList<CubeDefDimensionData> DetermineDimensionsRequiringProcessing(bool processAllDimensions)
		{
			// Get the cube definition for the database.
			CubeDefModelData cubeDefinition = GetCachedCubeDefModelData();

			CubeDefList<CubeDefDimensionData> dimensionsList = null;

			if (processAllDimensions)
			{
				// This returns the cached model's own list, not a copy, so a caller that changes
				// it changes the cached cube definition.
				dimensionsList = cubeDefinition.Dimensions;
			}
			else
			{
				// Create the list of dimensions to return.
				dimensionsList = new CubeDefList<CubeDefDimensionData>();

				foreach(CubeDefDimensionData dim in cubeDefinition.Dimensions)
				{
					// Every dimension must be an ASCubeDefDimensionData. One of any other type
					// throws, even when other dimensions would have been returned.
					var aseDim = dim as ASCubeDefDimensionData;
					if(aseDim == null)
					{
						throw new InvalidOperationException("Expected a dimension definition to be an ASCubeDefDimensionData but it wasn't.");
					}

					if(aseDim.DimensionChanges != DimensionChangeType.NoChange)
					{
						dimensionsList.Add(aseDim);
					}
				}
			}

			return dimensionsList;
		}

		/// <summary>
		/// Disables writeback on all cubes except the BPA Datasource cube, Currency cube (disable
		/// partition only), and Job cube.
		///
		/// A cube's partition used for writeback is called 'Writeback'.
		/// </summary>
		private void DisableWritebackOnMPCWriteableCubes(string databaseName)
		{
			var asCubes = this._olapTools.GetCubes();
			var mpcUpdateableCubeNames = this.CreateCubeInfoList();

			foreach(var mpcUpdateableCube in mpcUpdateableCubeNames)
			{
				// Cubes in the definition that are absent from the server are skipped. Writeback
				// is disabled only where the server reports it enabled.
				var asCube = asCubes.Find(new CubeInfoSearcher(mpcUpdateableCube.Name).FindCubeName);
				if(asCube == null)
				{
					// This cube doesn't exist in the database.
					continue;
				}

				// As of MPC 5.5,
				// Currency Partition is no longer special, a partition must be created manually
				// Datasource cube has --NO-- writeback

				if (_olapTools.GetWritebackState(mpcUpdateableCube.Name))
				{
					// this will also disable the Process Permissions so don't need to do it anymore
					this._olapTools.DisableWriteback(mpcUpdateableCube.Name, DefaultWritebackPartitionName);
					var status = string.Format(CubeBuilder_Localization.StatusDisablingCubeWritebackTemplate, mpcUpdateableCube.Name);
					this.OnStatus(new StatusEventArgs(CubeBuilder_Localization.StatusDisablingWriteback,
													  status,
													  StatusStepSeverity.Information));
				}
			}

			var args = new StatusEventArgs(
				CubeBuilder_Localization.StatusDisablingWriteback,
				null,
				StatusStepSeverity.Information,
				StatusStepState.Finished);
			this.OnStatus(args);
			// Cancel is checked only after every cube has been handled, so a cancel leaves the
			// earlier writeback changes in place.
			if(args.Cancel)
			{
				throw new UserCancelException();
			}
		}

		/// <summary>
		/// Enables writeback on all cubes except the BPA Datasource cube, Currency cube (disable
		/// partition only), and Job cube.
		///
		/// A cube's partition used for writeback is called 'Writeback'.
		/// </summary>
		private void EnableWritebackOnMPCWriteableCubes(string databaseName)
		{
			// Unlike the disable pass, there is no check that each cube exists on the server
			// before writeback is enabled.
			var mpcUpdateableCubeNames = this.CreateCubeInfoList();

			foreach(var mpcUpdateableCube in mpcUpdateableCubeNames)
			{
				// As of MPC 5.5,
				// Currency Partition is no longer special, a partition must be created manually
				// Datasource cube has --NO-- writeback

				if(mpcUpdateableCube.WriteEnabled)
				{
					// this will also enable Process Permissions so don't need to do it anymore
					this._olapTools.EnableWriteback(mpcUpdateableCube.Name, DefaultWritebackPartitionName);
					var status = string.Format(CubeBuilder_Localization.StatusEnablingWritebackTemplate, mpcUpdateableCube.Name);
					this.OnStatus(new StatusEventArgs(CubeBuilder_Localization.StatusEnablingWriteback,
													  status,
													  StatusStepSeverity.Information));
				}
				else
				{
					// If there is no writeback partition due to the cube having no WRITTEN input measures,
					// attempt to delete the writeback partition anyway.  We use a try-catch so
					// that if the partition doesn't exist the code will continue to the next cube.
					try
					{
						// Every exception from DeletePartition is swallowed, not only the one for
						// a missing partition.
						this._olapTools.DeletePartition(mpcUpdateableCube.Name, DefaultWritebackPartitionName);
					}
					catch
					{
					}
				}
			}

			var args = new StatusEventArgs(
				CubeBuilder_Localization.StatusEnablingWriteback,
				null,
				StatusStepSeverity.Information,
				StatusStepState.Finished);
			this.OnStatus(args);
			if(args.Cancel)
			{
				throw new UserCancelException();
			}
		}

		/// <summary>
		/// Wait for all events fired to stop being received.  This only works for
		/// AMO processing events that correspond to a Process database command.
		///
		/// It appears that AMO fires each event about 3 times during a processing event
		/// and eventually continues to fire events for a few seconds after the
		/// processing event has completed.
		/// </summary>
		private void WaitForProgressEventsToStop()
		{
			// This only application to AMO processing events
			if(this._olapTools is OlapToolsAmo)
			{
				// Only OlapToolsAmo waits; other tool types return at once.
				if(this._waitForProcessingEventsToFinish == false)
				{
					// Don't have to wait for processed events to finish so return.
					TraceFormat.Verbose("Don't have to wait for processing events to finish.", "OlapServer");
					return;
				}
				else if(this._lastProcessingEventReceived == true)
				{
					// Processing have completed, so no point in waiting.
					TraceFormat.Verbose("Processing events are done.  No need to wait.", "OlapServer");
					return;
				}
				else
				{
					TraceFormat.Verbose("Waiting for AMO events to stop...", "OlapServer");
					// wait for last process "finished" event
					// Wait for the events to stop firing on the OlapTools object.  AMO fires its events
					// as it processes dimensions, so unless we wait until they stop
					// we may get LostConnectionExceptions.
					// The _lastProcessEventTime variable must be set.
					// AMO seems to have a bug setting CurrentRows as 0 for the cube
					// so we can't rely on this information to know, when processing is done
					this._lastProcessEventTime = DateTime.Now;
					// The timestamp is reset to now, so the elapsed time starts near zero. The
					// loop ends once _lastProcessEventTime is at least
					// WaitForProgressEventsToFinishTime_ms old, or once
					// _lastProcessingEventReceived becomes true. For example, with a 3000 ms
					// limit, a 500 ms poll and a timestamp that never moves, about six sleeps
					// occur.
					TimeSpan ts = System.DateTime.Now.Subtract(this._lastProcessEventTime);
					int elapsedTime_ms = Ixritra.PM.Convert.ToInt32(ts.TotalMilliseconds);

					// Wait for an event to stop.
					while(elapsedTime_ms < WaitForProgressEventsToFinishTime_ms)
					{
						// No event received.
						System.Threading.Thread.Sleep(PollProgressEventsFinishedTime_ms);
						// The check follows the sleep, so once the loop is entered the wait always
						// lasts at least one PollProgressEventsFinishedTime_ms.
						if(this._lastProcessingEventReceived == true)
						{
							TraceFormat.Verbose("Processing events are done.", "OlapServer");
							break;
						}
						ts = System.DateTime.Now.Subtract(this._lastProcessEventTime);
						elapsedTime_ms = Ixritra.PM.Convert.ToInt32(ts.TotalMilliseconds);
						TraceFormat.Verbose("...still waiting for AMO events to stop.  Last event received " + elapsedTime_ms + "ms ago.", "OlapServer");
					}

					TraceFormat.Verbose("Done waiting for AMO events to stop after " + elapsedTime_ms + "ms.", "OlapServer");
				}
			}
		}

		/// <summary>
		/// Start listening to any user events.  This only applies
		/// to Analysis Services 2005.
		/// </summary>
		private void StartListeningToEvents()
		{
			var olapToolsAmo = this._olapTools as OlapToolsAmo;

			if(olapToolsAmo != null)
			{
				TraceFormat.Verbose("Starting to listen for AMO events.", "OlapServer");
				olapToolsAmo.StartListeningToEvents();
			}
		}

		/// <summary>
		/// Stop listening to any user events.  This only applies
		/// to Analysis Services 2005.
		/// </summary>
		private void StopListeningToEvents()
		{
			var olapToolsAmo = this._olapTools as OlapToolsAmo;

			if(olapToolsAmo != null)
			{
				TraceFormat.Verbose("Done listening for AMO events.", "OlapServer");

				olapToolsAmo.StopListeningToEvents();
			}
		}

		/// <summary>
		/// Deletes the BPA datasource cube if it exists on the AS server.  Its ok to call
		/// this method even when the cube doesn't exist.
		///
		/// Also removes the PRIVATE datasource dimension from the BPA cube.
		/// </summary>
		/// <param name="modelName">The name of the model.</param>
		private void DeleteDatasourceCube(string modelName)
		{
			if(string.IsNullOrEmpty(modelName))
			{
				throw new ArgumentNullException("modelName", "You must specify the model name.");
			}
			if(_modelType != ModelType.BigPictureAnalytics)
			{
				throw new InvalidOperationException("Datasource cubes only exist in BPA/AS models.");
			}

			TraceFormat.Verbose("Deleting the datasource cube for the database [" + modelName + "].", "OlapServer");

			// Both lookups use the fixed name "Datasource". A missing cube or dimension is not an
			// error, so the method can be called repeatedly.
			List<CubeInfo> cubes = _olapTools.GetCubes();
			// The datasource cube is the only cube that has no private dimensions.
			// The datasource cube name is always "Datasource"
			CubeInfo datasourceCube = cubes.Find(new CubeInfoSearcher("Datasource").FindCubeName);
			if(datasourceCube != null)
			{
				this._olapTools.DeleteCube("Datasource");
			}

			// See if the datasource dimension exists in the database.  If it does exist then
			// delete it.  The datasource dimension is always the only shared dimension and
			// its name is always "Datasource".
			List<DimensionInfo> databaseDims = _olapTools.GetDatabaseDimensions();
			DimensionInfo dim = databaseDims.Find(new DimensionInfoSearcher("Datasource").FindDimensionName);
			if(dim != null)
			{
				CubeDimInfo datasourceDim = new CubeDimInfo();
				datasourceDim.IsPrivate = false; // always shared
				_olapTools.DeleteDimension("Datasource", datasourceDim);
			}
		}

		/// <summary>
		/// Initializes the method cache.
		/// </summary>
		/// <param name="databaseName">The name of the database.</param>
		/// <param name="modelName">The name of the model.</param>
		/// <remarks>
		/// This method is needed because we can't have multiple consturctors in
		/// this class.
		/// </remarks>
		private void InitializeMethodCache(string databaseName, string modelName)
		{
			if(string.IsNullOrEmpty(databaseName))
			{
				throw new ArgumentNullException("databaseName");
			}
			if(string.IsNullOrEmpty(modelName))
			{
				throw new ArgumentNullException("modelName");
			}

			// The cached names and model data belong to the previous database. They are cleared
			// here and rebuilt lazily by the GetCached methods.
			_methodCache.DatabaseName = databaseName;
			_methodCache.ModelName = modelName;
			// Clear the rest of the cache values.
			_methodCache.DatasourceName = null;
			_methodCache.DatasourceViewName = null;
			_methodCache.CubeDefModelData = null;

			// The old storage is disposed before its reference is dropped.
			if(_methodCache.CubeDefStorage != null)
			{
				_methodCache.CubeDefStorage.Dispose();
			}
			_methodCache.CubeDefStorage = null;
		}

		/// <summary>
		/// Initializes the method cache.
		/// </summary>
		/// <param name="cubeDefModelData">The name of the database.</param>
		/// <remarks>
		/// This method is needed because we can't have multiple consturctors in
		/// this class.
		/// </remarks>
		private void InitializeMethodCache(CubeDefModelData cubeDefModelData)
		{
			if(cubeDefModelData == null)
			{
				throw new ArgumentNullException("cubeDefModelData");
			}
			if(string.IsNullOrEmpty(cubeDefModelData.DatabaseName))
			{
				throw new ArgumentNullException("cubeDefModelData.Name");
			}

			_methodCache.DatabaseName = cubeDefModelData.DatabaseName;
			_methodCache.ModelName = cubeDefModelData.ModelName;
			// We don't need to clear the database name.
			_methodCache.DatasourceName = null;
			_methodCache.DatasourceViewName = null;
			// The given model data is cached directly, so GetCachedCubeDefModelData returns it
			// without reading the definition tables.
			_methodCache.CubeDefModelData = cubeDefModelData;
			_methodCache.CubeDefStorage = null;
		}

		/// <summary>
		/// Returns the cached database name.
		/// </summary>
		/// <returns>See description.</returns>
		private string GetCachedDatabaseName()
		{
			if(string.IsNullOrEmpty(_methodCache.DatabaseName))
			{
				throw new InvalidOperationException("The method cache database name has not been initialized.");
			}

			return _methodCache.DatabaseName;
		}

		/// <summary>
		/// Returns the cached model name.
		/// </summary>
		/// <returns>See description.</returns>
		private string GetCachedModelName()
		{
			if(string.IsNullOrEmpty(_methodCache.ModelName))
			{
				throw new InvalidOperationException("The method cache model name has not been initialized.");
			}

			return _methodCache.ModelName;
		}

		/// <summary>
		/// Returns the cached datasource name.  The datasource name is created
		/// inside the cache.
		/// </summary>
		/// <returns>See description.</returns>
		private string GetCachedDatasourceName()
		{
			if(string.IsNullOrEmpty(_methodCache.DatabaseName))
			{
				throw new InvalidOperationException("The method cache has not been initialized.");
			}

			if(!string.IsNullOrEmpty(_methodCache.DatasourceName))
			{
				return _methodCache.DatasourceName;
			}

			// The datasource name is always the database name.
			_methodCache.DatasourceName = _methodCache.DatabaseName;

			return _methodCache.DatasourceName;
		}

		/// <summary>
		/// Returns the cached datasource view name.  The datasource view name is
		/// created inside the cache.
		/// </summary>
		/// <returns>See description.</returns>
		private string GetCachedDatasourceViewName()
		{
			if(string.IsNullOrEmpty(_methodCache.DatabaseName))
			{
				throw new InvalidOperationException("The method cache has not been initialized.");
			}

			if(!string.IsNullOrEmpty(_methodCache.DatasourceViewName))
			{
				return _methodCache.DatasourceViewName;
			}

			// The name is computed once. An empty result is not cached and is recomputed on the
			// next call.
			_methodCache.DatasourceViewName = this.CreateDataSourceViewName();

			return _methodCache.DatasourceViewName;
		}

		/// <summary>
		/// Returns the cached cube definition.  If the cube definition hasn't been cached
		/// then its loaded from the meta data tables.
		/// </summary>
		/// <returns>See description.</returns>
		private CubeDefModelData GetCachedCubeDefModelData()
		{
			if(string.IsNullOrEmpty(_methodCache.DatabaseName))
			{
				throw new InvalidOperationException("The method cache has not been initialized.");
			}

			if(_methodCache.CubeDefModelData != null)
			{
				return _methodCache.CubeDefModelData;
			}

			var storage = this.GetCachedCubeDefStorage();
			// A null result is not cached, so the next call reads the tables again.
			_methodCache.CubeDefModelData = storage.Read(_methodCache.ModelName);

			return _methodCache.CubeDefModelData;
		}

		/// <summary>
		/// Returns the cached ICubeDefStorage object that was read from the cube
		/// definition tables.  If the ICubeDefStorage has not been read, its read
		/// from the cube definition tables.
		/// </summary>
		/// <returns>See description.</returns>
		private ICubeDefStorage GetCachedCubeDefStorage()
		{
			if(string.IsNullOrEmpty(_methodCache.DatabaseName))
			{
				throw new InvalidOperationException("The method cache has not been initialized.");
			}

			if(_methodCache.CubeDefStorage != null)
			{
				return _methodCache.CubeDefStorage;
			}

		    // The storage type follows the server version, and an unknown version throws.
		    switch (OlapServerVersion)
		    {
		        case OlapServerVersion.AS2000:
		        case OlapServerVersion.AS2005:
		            //For MPC
		            _methodCache.CubeDefStorage = new ASCubeDefStorage(_methodCache.DatabaseName,
		                                                               _cubeDefinitionDatabase,
		                                                               _cubeDefinitionTableNames,
		                                                               this.OlapServerVersion,
		                                                               _modelType);
		            break;


		        //For Alea
		        case OlapServerVersion.Alea:
		            _methodCache.CubeDefStorage = this.GetAleaICubeDefStorageObject(_olapConnectString);
		            break;
		        default:
		            throw new InvalidEnumValueException("OlapServerVersion", OlapServerVersion.ToString(), typeof(OlapServerVersion));
		    }

		    return _methodCache.CubeDefStorage;
		}

		/// <summary>
		/// Performs the necessary update logic on an MPC version 3.0, 4.0 or 5.0 model.
		/// </summary>
		private void UpdateMpcModel(
			CubeDefinitionSyncOption cubeDefinitionSyncOptions,
			CubeDefinitionSyncOperation cubeDefinitionSyncOperation,
			bool doSilently)
		{
			string databaseName = this.GetCachedDatabaseName();

			try
			{
				// The two options are tested independently. Any other value leaves both the server
				// and the tables untouched.
				if (cubeDefinitionSyncOptions == CubeDefinitionSyncOption.FromCubeDefinition)
				{
					// Sync the cube definition with the Analysis Services database.
					TraceFormat.Verbose("Update AS cube from relational cube definition.", "OlapServer");
					this.RelationDatabaseUpdateToAS(databaseName, cubeDefinitionSyncOperation, doSilently);
				}

				if (cubeDefinitionSyncOptions == CubeDefinitionSyncOption.ToCubeDefinition)
				{
					// Sync the Analysis Services database with the cube definition.
					TraceFormat.Verbose("Update relational cube definition from AS cube.", "OlapServer");
					this.ASUpdateToRelationDatabase(cubeDefinitionSyncOperation, doSilently);
				}
			}
			catch (Exception e)
			{
				TraceFormat.Exception("Unable to update the database '" + databaseName + "'.", e);
				throw;
			}
		}

		/// <summary>
		/// Performs the necessary update logic on an BPA (ALEA) 5.0 or MPC model.
		/// </summary>
		private void UpdateMpcModel(
			CubeDefinitionSyncOption cubeDefinitionSyncOptions,
			CubeDefinitionSyncOperation cubeDefinitionSyncOperation,
			CubeDefModelData modelDefinition,
			bool doSilently)
		{
			string databaseName = this.GetCachedDatabaseName();

			try
			{
				if (cubeDefinitionSyncOptions == CubeDefinitionSyncOption.FromCubeDefinition)
				{
					// Sync the cube definition with the Analysis Services database.
					TraceFormat.Verbose("Update cube from cube definition.", "OlapServer");
					this.UpdateDatabaseFromModelDef(databaseName, cubeDefinitionSyncOperation, modelDefinition, doSilently);
				}

				if (cubeDefinitionSyncOptions == CubeDefinitionSyncOption.ToCubeDefinition)
				{
					// Sync the Analysis Services database with the cube definition.
					TraceFormat.Verbose("Update cube definition from AS cube.", "OlapServer");
					this.UpdateModelDefFromDatabase(cubeDefinitionSyncOperation, modelDefinition, doSilently);
				}
			}
			catch(Exception e)
			{
				TraceFormat.Exception("Unable to update the database '" + databaseName + "'.", e);
				throw;
			}
		}

		/// <summary>
		/// Marks the DIM_CHANGES column as processed for all dimensions.
		/// </summary>
		private void MarkAllDimensionsAsProcessed()
		{
			string dimensionsTableName = _cubeDefinitionTableNames["Dimensions"];
			// There is no WHERE clause, so every dimension row is reset to 0.
			string sql = "UPDATE [" + dimensionsTableName + "] SET [DIM_CHANGES]=0";

			GenericCommand command = null;

			try
			{
				TraceFormat.Verbose("Updating the [DIM_CHANGES.DIM_CHANGES] with SQL=\r\n" + sql, "OlapServer");
				command = new GenericCommand(sql, _cubeDefinitionDatabase.GenericConnection);
				command.ExecuteNonQuery();

				TraceFormat.Verbose("Column [DIM_CHANGES] updated for all dimensions.", "OlapServer");
			}
			catch(Exception e)
			{
				TraceFormat.Exception("Unable to update the [DIM_CHANGES] column for all dimensions.", e);
				throw;
			}
			finally
			{
				if(command != null)
				{
					command.Dispose();
				}
			}
		}

		/// <summary>
		/// Create a BPA or MPC model.
		/// </summary>
		/// <remarks>
		/// When an existing AS database is used it is locked
		/// until this method is exited.
		/// </remarks>
		public void CreateMpcModelInternal(
			CubeDefModelData cubeDefModelData,
			string datasourceConnectString,
			bool useExistingDatabase,
			bool doSilently)
		{
			if(cubeDefModelData == null)
			{
				throw new ArgumentNullException("cubeDefModelData");
			}
			if(string.IsNullOrEmpty(cubeDefModelData.DatabaseName))
			{
				throw new ArgumentNullException("DatabaseName", "You must specify the database name.");
			}
			if(string.IsNullOrEmpty(cubeDefModelData.ModelName))
			{
				throw new ArgumentNullException("ModelName", "You must specify the model name.");
			}

			string databaseName = cubeDefModelData.DatabaseName;
			string databaseDescription = cubeDefModelData.DatabaseDescription;
			string modelName = cubeDefModelData.ModelName;

			string batchConnection;
			bool asDatabaseLocked = false;
			bool asDatabaseCreated = false;
			bool dimensionsCreated = false;
			bool cubesCreated = false;
			bool dimensionViewsCreated = false;
			bool cubeDefinitionCreated = false;
			List<CubeInfo> allMpcCubes = null;

			if(this._modelType != cubeDefModelData.Type)
			{
				throw new ArgumentException("This OlapServer is setup for models of type " +
					this._modelType.ToString() + " and a cube definition of type " +
					cubeDefModelData.Type.ToString() + " was passed in.");
			}

			try
			{
				// Don't want to log the datasource connect string with the password since the password may
				// be a part of the datasource connect string.
				batchConnection = Ixritra.PM.CommunicationException.RemoveConnectionStringPassword(datasourceConnectString);
				// batchConnection has the password removed and is used only in traces. The
				// original string still goes to CreateDatasource.
				TraceFormat.Verbose("Attempting to create a BPA model called [" + modelName + "] in database [" + databaseName + "].", "OlapServer");

				// Check given olap server version, if it is Alea, old algorithm is used
				// Else (2000, 2005) new ASMDLib is used
			    if(this.OlapServerVersion != OlapServerVersion.Alea)
				{
					#region Create the model

					try
					{
						// The multi-level tables are deleted again if the creation fails.
						cubeDefinitionCreated = true;

						// Create methods assume that all multi-level tables have already been created.
						ASCubeDefStorage storage = this.GetCachedCubeDefStorage() as ASCubeDefStorage;
						// cubeDefinitionCreated is already set, so a failure part way through
						// creating these tables still deletes them.
						storage.CreateAllMultiLevelTables(false);

						// If this isn't a Forecast model then we already have the cube definition and
						// don't need to update the method cache.
						if (this._modelType != ModelType.EnterpriseForecasting)
						{
							// For other model types the cache is reset and the definition is
							// re-read from the tables just created, replacing the cubeDefModelData
							// that was passed in.
							this.InitializeMethodCache(cubeDefModelData.DatabaseName, cubeDefModelData.ModelName);
							cubeDefModelData = this.GetCachedCubeDefModelData();
							storage = this.GetCachedCubeDefStorage() as ASCubeDefStorage;
						}

						// Useful since none of the rest of the methods use the names of the
						// individual cubes instead of the CubeInfo objects.
						allMpcCubes = this.CreateCubeInfoList();

						// Delete any existing writeback tables.
						storage.DeleteWritebackTables(true, true);

						// If any writeback tables still exist then fail.
						bool writebackTablesExist = storage.DatabaseHasWritebackTables();
						// Deletion comes first, then this check. Any writeback tables left behind
						// stop the creation.
						if(writebackTablesExist)
						{
							throw new InvalidOperationException("Cannot create a model using cube definition tables that already contain writeback tables.");
						}

						if(this.UsePrivateDimensions && allMpcCubes.Count > 1)
						{
							throw new InvalidOperationException("Currently only a single cube can be created when using private dimensions.");
						}

						List<DatabaseInfo> asDatabases = this._olapTools.GetDatabases();

						DatabaseInfo asDatabase = asDatabases.Find(new DatabaseInfoSearcher(databaseName).FindDatabaseName);

						// With useExistingDatabase the database may or may not exist; a missing
						// one is still created below.
						if(!useExistingDatabase)
						{
							// Since we always create the database it BETTER not already exist.
							if (asDatabase != null)
							{
								throw new InvalidOperationException("The database [" + databaseName + "] already exists on the server.");
							}
						}

						if(asDatabase == null)
						{
							// A connection string is required only when this call creates the
							// database.
							if(string.IsNullOrEmpty(datasourceConnectString))
							{
								throw new ArgumentNullException("datasourceConnectString", "You must specify the datasource connection string.");
							}

							// Create the database.
							this._olapTools.CreateDatabase(databaseName, databaseDescription);
							asDatabaseCreated = true;

							// If we're creating a BPA/AS database then create the datasource object.
							string datasourceName = this.GetCachedDatasourceName();

							TraceFormat.Verbose("Attempting to create a datasource called [" + datasourceName + "] with a connection string of [" + batchConnection + "].", "OlapServer");

							this._olapTools.CreateDatasource(datasourceName, datasourceConnectString);
						}
						else
						{
							try
							{
								// An existing database stays locked for the rest of the creation.
								// asDatabaseLocked records that the lock was taken, so the finally
								// block releases it.
								this._olapTools.LockDatabase(LockType.ProcessLocked);
								asDatabaseLocked = true;
							}
							catch(Exception lockException)
							{
								TraceFormat.Verbose("Unable to lock the AS database '" + databaseName + "' to create a new cube.  Exception message = " + lockException.Message, "OlapServer");
								throw;
							}
						}

						if(allMpcCubes.Count > 0)
						{
							List<DimensionInfo> allMpcDims = null;
							string privateDimCubeName =  null;

							if(this.UsePrivateDimensions && allMpcCubes.Count > 0)
							{
								// This is only used if we're dealing with private dimensions (AS2000).
								privateDimCubeName = allMpcCubes[0].Name;
							}

							allMpcDims = this.CreateDimensionInfoList(privateDimCubeName);

							if(allMpcDims.Count > 0)
							{
								if(this._modelType == ModelType.BigPictureAnalytics)
								{
									// Additionally, a BPA/AS cube always has an extra datasource cube and
									// an extra datasource shared dimension.  These are not part of the MPC
									// cube definition, but are really a part of the underlying BPA/AS
									// cube definition.  Since they are always static and don't rely on the
									// model's cube definition they are not stored in the cube definition tables.
									// So we add them to the list of cubes that will be created.
									CubeInfo relationalBpaCube = allMpcCubes.Find(new CubeInfoSearcher(modelName).FindCubeName);
									// A BPA model needs a cube named after the model. The
									// Datasource dimension and cube are built from that cube's
									// datasource and view names and appended to the lists, so
									// later steps and the cleanup handle them like the rest.
									if(relationalBpaCube == null)
									{
										throw new InvalidOperationException("No BPA/AS cube found with the same name as the database.");
									}
									DimensionInfo asBpaDatasourceDimension = this.CreateMpcDatasourceDimensionInfo(
										"Datasource",
										"Datasource",
										relationalBpaCube.DatasourceName,
										relationalBpaCube.DatasourceViewName);
									allMpcDims.Add(asBpaDatasourceDimension);
									CubeInfo asBpaDatasourceCube = this.CreateMpcDatasourceCubeInfo(
										"Datasource",
										relationalBpaCube.DatasourceName,
										relationalBpaCube.DatasourceViewName);
									allMpcCubes.Add(asBpaDatasourceCube);
								}

								// For AS2005 only create dimension views after the database is locked.
								if (this.OlapServerVersion == OlapServerVersion.AS2005)
								{
									Dictionary<string, DataSet> dataSourceViews = this.CreateDataSourceViewSchemas();
									foreach (DataSet schema in dataSourceViews.Values)
									{
										this._olapTools.CreateDatasourceView(databaseName, schema.DataSetName, schema);
									}
									dimensionViewsCreated = true;
								}

								// From here on the dimensions are cleaned up if the creation fails.
								dimensionsCreated = true;

								// Create the new dimensions.
								this.CreateDimensions(modelName, allMpcDims);
								// Each flag is set just before its step, so a failure inside that
								// step still triggers its cleanup. cubesCreated is set only after
								// CreateDimensions has returned, and before CreateCubes runs.
								cubesCreated = true;

								// Create the new cubes.
								this.CreateCubes(modelName, allMpcCubes);

								// Since the default member field was initialized at create
								// we need to update this info in the meta.
								this.SetDefaultMembers(modelName, allMpcCubes, allMpcDims);

								List<CalculationInfo> calcList = this.CreateCalculationInfoList();
								this.CreateCalculations(calcList);

								this.CreateWritebackTables(allMpcCubes, allMpcDims);
								this.CreateWritebackPartitions(allMpcCubes);

								if(this._modelType == ModelType.BigPictureAnalytics)
								{
									// Currency partition work -- Check multi-currency switch
									// If the switch is ON
									//     Create a currency partition for the old (BPA) cube
									//		 and move data
									//   Else
									//     Default partition used for BPA
									string multipleCurrencies = this.GetSysParamsValue("Multiple_Currencies");

									// This is an exact, case-sensitive match with "Y". Any other
									// value, including null, creates no currency partition.
									if(multipleCurrencies == "Y")
									{
										CubeInfo mpcBpaCube = allMpcCubes.Find(new CubeInfoSearcher(modelName).FindCubeName);

										if(mpcBpaCube == null)
										{
											throw new InvalidOperationException("No BPA/AS cube found with the same name as the database.");
										}

										// Currency enabled
										this._olapTools.CreatePartition(mpcBpaCube.Name,
											// Partition Name
											DefaultCurrencyPartitionName,
											// We're letting the view be automatically generated.
											DefaultMpcASCurrencyViewName,
											// All measures
											mpcBpaCube.MeasureList,
											OlapStorageMode.MOLAP,
											OlapPartitionType.USER_PARTITION,
											allMpcDims);
									}
								}
							}

							// Save new 'def' to database in the updated state
							// We do this because we just saved data to the definition structures during create
							this.UpdateMpcModel(
								CubeDefinitionSyncOption.FromCubeDefinition,
								CubeDefinitionSyncOperation.Role,
								doSilently);
						} // End create cubes & dimensions.
					}
					catch(Exception e)
					{
						// This is reached for a failure in any step above, including the final
						// UpdateMpcModel.
						TraceFormat.Exception("Failed to create the BPA model called [" + modelName + "].", e);
						ASCubeDefStorage storage = this.GetCachedCubeDefStorage() as ASCubeDefStorage;
						// Cleanup follows the flags. The tables are handled first, then either the
						// whole created database or only the parts this call added.
						if(cubeDefinitionCreated)
						{
							// We might use these again so it doesn't hurt to delete them.
							storage.DeleteMultiLevelTables(true);
						}

						if(allMpcCubes != null)
						{
							// We only types these if they got created.
							storage.DeleteWritebackTables(false, true);
						}

						// A database created by this call is removed entirely, which covers its
						// dimensions, cubes and views.
						if (asDatabaseCreated)
						{
							// This will clean up EVERYTHING !!
							this.CleanupDatabase(true);
						}
						else
						{
							if (cubesCreated)
							{
								// Remove the cubes since the creation failed.
								this.CleanupCubes(allMpcCubes, true);
							}
							if (dimensionsCreated)
							{
								// Remove the dimensions since the creation failed.
								// We only remove the non-private dimensions for Forecast or 2005 since
								// only the second cube will fail and the first dimension's should be left
								// alone.
								if (!this.UsePrivateDimensions || this.OlapServerVersion != OlapServerVersion.AS2000)
								{
									// With private dimensions on AS2000 the dimensions are left in
									// place.
									this.CleanupDimensions(allMpcCubes, true);
								}
							}
							if (dimensionViewsCreated)
							{
								// Remove the dimension views.
								this.CleanupDatasourceView(true);
							}
						}

						// The exception is rethrown after cleanup, and the outer catch traces it a
						// second time.
						throw;
					}
					finally
					{
						// This runs on success and failure alike, but only when this call took the
						// lock.
						if(asDatabaseLocked)
						{
							// Always unlock the database.
							this._olapTools.UnlockDatabase();
						}
					}

					#endregion
				}
			}
			catch(Exception e)
			{
				TraceFormat.Exception("Unable to create the model '" + modelName + "'", e);
				throw;
			}
			// This is also reached for Alea, where the whole creation block is skipped.
			TraceFormat.Verbose("Successfully created a BPA model called [" + modelName + "].", "OlapServer");
		}

		/// <summary>
		/// Get the current cube writeback setting (Enabled/Disabled) for all cubes.
		/// </summary>
		/// <param name="cubeWriteBackSetting">A dictionary of cube names and their writeback setting.</param>
		private void GetCubeWriteBackSetting(Dictionary<string, bool> cubeWriteBackSetting)
		{
		        // Read cubes data from db
			string tableName = _cubeDefinitionTableNames["Cubes"];
			string sql = "SELECT * FROM [" + tableName + "]";
			DataTable cubeTable = _cubeDefinitionDatabase.GetTable( sql );
			int tableRowCount = cubeTable.Rows.Count;
			int tableRowIndex = 0;

			while ( tableRowIndex < tableRowCount )
			{
				DataRow row = cubeTable.Rows[tableRowIndex];
				string cubeName = cubeTable.Rows[tableRowIndex]["CUBE_NAME"].ToString();
				bool writebackEnabled = _olapTools.GetWritebackState(cubeName);
				// Dictionary.Add throws on a duplicate cube name, including a name already present
				// in the passed dictionary. The dictionary must therefore not already hold any of
				// these names.
				cubeWriteBackSetting.Add(cubeName, writebackEnabled);
				++ tableRowIndex;
			}
		}

		#endregion // Misc Methods

		#endregion // Methods
	}
}
