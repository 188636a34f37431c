namespace Ixritra.PM.Olap
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.Text;
    using System.Text.RegularExpressions;
    using Ixritra.PM.Database.Generic;
    using Ixritra.PM.Database.SqlServer;
    using Ixritra.PM.Diagnostics;
    using MetaData=Ixritra.PM.Metadata;
    
    /// <summary>
    /// Represents a server running Analysis Services and provides methods 
    /// for processing, recreating and updating cubes, dimensions and partitions.
    /// </summary>
    public partial class OlapServer: IDisposable
    {
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void SetSysParamsValue(string parameterName, string parameterValue)
        {
            // Validate the arguments.
            if (string.IsNullOrEmpty(parameterName))
            {
                throw new ArgumentNullException("parameterName", "You must specify the parameter name.");
            }
            CubeDefModelData modelData = this.GetCachedCubeDefModelData();
            string sysParamsTableName = this._cubeDefinitionTableNames["SysParams"];
            
            // Attempt to save the parameter to the database.
            string sqlCommand = null;
            // An existing value decides between UPDATE and INSERT. A null return means the
            // parameter is absent, so a new row is inserted.
            string existingSysParamValue = this.GetSysParamsValue(parameterName);
            string escapedParameterName = parameterName.Replace("'", "''");
            // Quotes are doubled so the values can sit inside SQL string literals. A null
            // parameterValue throws here, because it is dereferenced.
            string escapedParameterValue = parameterValue.ToString().Replace("'", "''");
            if (existingSysParamValue == null)
            {
                // The INSERT lists no columns, so it depends on the table having exactly these two
                // columns, with the name first and the value second.
                sqlCommand = "INSERT INTO [" + sysParamsTableName + "] VALUES('" + escapedParameterName + "', '" + escapedParameterValue + "')";
            }
            else
            {
                sqlCommand = "UPDATE [" + sysParamsTableName + "] SET PARAM_VALUE='" + escapedParameterValue + "' WHERE PARAM_NAME='" + escapedParameterName + "'";
            }
            this._cubeDefinitionDatabase.ExecuteNonQuery(sqlCommand);
            
            // Update the cached value.
            modelData.SystemParameters[parameterName] = parameterValue;
        }
        
        /// <summary>
        /// Merges the writeback table for the fact table associated with the cube into the
        /// underlying fact table.
        /// </summary>
        /// <param name="cubeName">The name of the cube.</param>
        /// <remarks>
        /// The cube must have previously undergone a Process Full operation and must not have active writeback.
        /// </remarks>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void MergeWritebackTable(string cubeName)
        {
            // Validate the arguments.
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentNullException("cubeName", "You must specify the cube name.");
            }
            
            // Merging while writeback is active could miss rows written during the merge, so
            // callers must disable writeback first. MergeWriteback does this when it is asked to.
            if (this._olapTools.GetWritebackState(cubeName))
            {
                throw new InvalidOperationException("Writeback must be disabled before attempting to merge the writeback table.");
            }
            // Each model type has its own merge routine. Any other value throws rather than
            // silently skipping the merge.
            switch (this._modelType)
            {
                case ModelType.Monitoring:
                    this.MergeMpcWritebackTable(cubeName);
                    break;
                case ModelType.Planning:
                    this.MergePlanningWritebackTable(cubeName);
                    break;
                case ModelType.Strategy:
                    this.MergeStrategyWritebackTable(cubeName);
                    break;
                default:
                    throw new InvalidEnumValueException("_modelType", this._modelType.ToString(), typeof(ModelType));
            }
        }
        
        /// <summary>
        /// Creates a SQL string that can be used to drop a table with the specified name.
        /// </summary>
        /// <param name="tableName">The name of the table to drop.</param>
        /// <returns>The SQL string that represents a command to drop the specified table.</returns>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private string CreateDropTableSql(string tableName)
        {
            // The name needs two escapings: quotes are doubled for the string literal in the
            // existence check, and closing brackets are doubled for the bracketed identifier. A
            // null name becomes an empty one.
            string quotedTableName = (tableName ?? string.Empty).Replace("'", "''");
            string bracketedTableName = (tableName ?? string.Empty).Replace("]", "]]");
            StringBuilder dropTableSqlBuilder = new StringBuilder();
            // The existence check means dropping an absent table is not an error.
            dropTableSqlBuilder.Append("IF EXISTS (SELECT * FROM sysobjects WHERE Name='" + quotedTableName + "')" + Environment.NewLine);
            dropTableSqlBuilder.Append("BEGIN" + Environment.NewLine);
            dropTableSqlBuilder.Append("\tDROP TABLE [" + bracketedTableName + "]" + Environment.NewLine);
            dropTableSqlBuilder.Append("END" + Environment.NewLine);
            return dropTableSqlBuilder.ToString();
        }

        /// <summary>
        /// Merges and Recreates the writeback table for a set of cubes.
        /// </summary>
        /// <param name="databaseName">The name of the database to merge the tables on.</param>
        /// <param name="cubeNameList">The list of cube names to merge for, or null to merge all cubes.</param>
        /// <param name="cubeProcessOptionList">The ValueMember is the type of processing that was performed for the cube.</param>
        /// <param name="cubeWriteBackSetting">The key contains a cube name and the value contains a boolean value that indicates whether the existence of a writeback table requires a restore.</param>
        /// <param name="enableDisableWriteback">Whether or not to disbale and re enable wriete back.</param>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void MergeAndRecreateWritebackTables(string databaseName, List<string> cubeNameList, Dictionary<string, OlapProcessOption> cubeProcessOptionList, Dictionary<string, bool> cubeWriteBackSetting, bool enableDisableWriteback)
        {
            CubeDefModelData modelData = this.GetCachedCubeDefModelData();
            CubeDefList<CubeDefCubeData> cubeList = null;
            // A null or empty list means every cube in the model. A name that is not found adds
            // whatever FindByName returns.
            if (cubeNameList == null || cubeNameList.Count == 0)
            {
                cubeList = modelData.Cubes;
            }
            else
            {
                cubeList = new CubeDefList<CubeDefCubeData>();
                foreach (string cubeName in cubeNameList)
                {
                    CubeDefCubeData cube = modelData.Cubes.FindByName(cubeName);
                    cubeList.Add(cube);
                }
            }
            TraceFormat.Verbose("Attempting to merge writeback tables for database [" + databaseName + "].", "OlapServer");
            foreach (CubeDefCubeData cube in cubeList)
            {
                String cubeName = cube.Name;

                bool updatedCube = false;

                if (cubeWriteBackSetting.ContainsKey(cubeName) && cubeWriteBackSetting[cubeName])
                {
                    updatedCube = true;
                }

                // Monitoring models always merge. Other models merge only cubes that the caller
                // has flagged in cubeWriteBackSetting.
                if (updatedCube || this._modelType == ModelType.Monitoring)
                {
                    this.MergeWriteback(databaseName, cubeName, enableDisableWriteback);
                }
                // A cube that is not write-enabled keeps its writeback table. The updatedCube flag
                // tells RecreateWritebackTable whether failures must be raised.
                if (cube.WriteEnabled)
                {
                    this.RecreateWritebackTable(databaseName, cubeName, enableDisableWriteback, updatedCube); 
                }
                
                // Every cube handled here is recorded for at least ProcessUpdate, so the merged
                // fact data gets picked up. An existing stronger option is kept.
                if (!cubeProcessOptionList.ContainsKey(cubeName) || cubeProcessOptionList[cubeName] == OlapProcessOption.None)
                {
                    cubeProcessOptionList[cubeName] = OlapProcessOption.ProcessUpdate;
                }
            }
            TraceFormat.Verbose("Successfully merged writeback tables for database [" + databaseName + "].", "OlapServer");
        }
        
        /// <summary>
        /// Merges the writeback table for a cube in the specified database into the
        /// underlying fact table.
        /// </summary>
        /// <param name="databaseName">The name of the database.</param>
        /// <param name="cubeName">The name of the cube.</param>
        /// <param name="enableDisableWriteback">Whether to disable Writeback and re enable it.</param>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void MergeWriteback(string databaseName, string cubeName, bool enableDisableWriteback)
        {
            // Validate the arguments.
            if (string.IsNullOrEmpty(databaseName))
            {
                throw new ArgumentNullException("databaseName", "You must specify the database name.");
            }
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentNullException("cubeName", "You must specify the cube name.");
            }
            bool success = false;
            CubeInfo cube = this.CreateCubeInfo(cubeName);
            string status = null;
            string statusMergeWritebackTable = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusMergingWritebackTableTemplate, cube.FactTableName, cube.Name);
            try
            {
                // Disable writeback if writeback is enabled.
                if (enableDisableWriteback)
                {
                    status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusDisablingCubeWritebackTemplate, cube.Name);
                    this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                    // Writeback is disabled first because MergeWritebackTable throws while it is
                    // still enabled.
                    this._olapTools.DisableWriteback(cubeName, OlapServer.DefaultWritebackPartitionName);
                }
                
                // Merge the Writeback table to the fact table.
                this.MergeWritebackTable(cubeName);
                success = true;
            }
            finally
            {
                // Re-enable writeback.
                if (enableDisableWriteback && cube.WriteEnabled)
                {
                    status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusEnablingWritebackTemplate, cube.Name);
                    this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                    this._olapTools.EnableWriteback(cubeName, OlapServer.DefaultWritebackPartitionName);
                }
                StatusStepSeverity statusStepSeverity = StatusStepSeverity.NoError;
                if (!success)
                {
                    statusStepSeverity = StatusStepSeverity.Error;
                }
                status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusMergingWritebackTableTemplate, cube.FactTableName, cube.Name);
                StatusEventArgs statusStepCompleteEventArgs = new StatusEventArgs(status, null, statusStepSeverity, StatusStepState.Complete);
                this.OnStatus(statusStepCompleteEventArgs);
                // A cancel requested by a status handler is raised from finally. If the step had
                // already failed, this replaces its exception.
                if (statusStepCompleteEventArgs.Cancel)
                {
                    throw new UserCancelException();
                }
            }
        }
        
        /// <summary>
        /// Merges and Recreates the Writeback table for the specified database
        /// to the underlying fact table.
        /// </summary>
        /// <param name="databaseName">The name of the database.</param>
        /// <param name="cubeName">The name of the cube.</param>
        /// <param name="enableDisableWriteback">Whether to disable and re enable writeback after recreating the schema.</param>
        /// <param name="writebackEnabled">Whether or not writeback was enabled.</param>
        /// <remarks>
        /// This is to be used after the structure of a dimension has changed.
        /// i.e. If a multi level dimension has had a new level added and then
        /// the task was performed to reprocess the fact table, any data re-entered
        /// for those dimension slices will be entered into the previously existing
        /// writeback table which will have a different number of dimension columns than
        /// the recreated Fact Table.
        /// </remarks>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void RecreateWritebackTable(string databaseName, string cubeName, bool enableDisableWriteback, bool writebackEnabled)
        {
            // Validate the arguments.
            if (string.IsNullOrEmpty(databaseName))
            {
                throw new ArgumentNullException("databaseName", "You must specify the database name.");
            }
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentNullException("cubeName", "You must specify the cube name.");
            }
            bool success = false;
            CubeInfo cube = this.CreateCubeInfo(cubeName);
            string status = null;
            string statusMergeWritebackTable = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusMergingWritebackTableTemplate, cube.FactTableName, cube.Name); 
            try
            {
                List<DimensionInfo> dimensionList = this.CreateDimensionInfoList(cubeName);
                
                // Disable writeback if it was enabled.
                if (enableDisableWriteback)
                {
                    if (writebackEnabled)
                    {
                        status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusDisablingCubeWritebackTemplate, cube.Name);
                        this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                        this._olapTools.DisableWriteback(cubeName, OlapServer.DefaultWritebackPartitionName);
                    }
                }
                
                // Delete the existing writeback partition.
                try
                {
                    status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusDeletingWritebackPartitionTemplate, cube.Name);
                    this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                    this._olapTools.DeletePartition(cubeName, OlapServer.DefaultWritebackPartitionName);
                }
                catch (Exception ex)
                {
                    // Ignore exceptions if we know writeback isn't enabled.
                    if (writebackEnabled)
                    {
                        // Rethrowing with "throw ex" resets the stack trace, unlike the bare
                        // rethrow used below.
                        throw ex;
                    }
                }
                
                // Recreate the writeback table.  If the table doesn't exist (because someone has manually deleted it and not 
                // told us) then just create one on the fly.
                string releaseDateTableName = this._cubeDefinitionTableNames[OlapServer.DefaultWritebackPartitionName];
                // The writeback table name is the base fact table name followed by the configured
                // suffix, so it tracks the fact table as dimension columns change.
                string writebackTableName = cube.BaseFactTableName + releaseDateTableName;
                try
                {
                    status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusDroppingWritebackTableTemplate, writebackTableName);
                    this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                    this.DropTable(writebackTableName);
                }
                catch (Exception)
                {
                    // Ignore exceptions if we know write back isn't enabled.
                    if (writebackEnabled)
                    {
                        throw;
                    }
                }
                status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusCreatingWritebackTableTemplate, writebackTableName);
                this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                // A fresh table is created from the current dimension list, so its columns match
                // the rebuilt fact table.
                this.CreateWritebackTable(cube, dimensionList);
                OlapPartitionType olapPartitionType = OlapPartitionType.Relational;
                // AMO-backed servers get a MOLAP partition type; otherwise the partition is
                // relational. Both use MOLAP storage.
                if (this._olapTools is OlapToolsAmo)
                {
                    olapPartitionType = OlapPartitionType.MOLAP;
                }
                status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusCreatingWritebackPartitionTemplate, writebackTableName);
                this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                this._olapTools.CreatePartition(cubeName, OlapServer.DefaultWritebackPartitionName, writebackTableName, cube.MeasureList, OlapStorageMode.Molap, olapPartitionType, dimensionList);
                success = true;
            }
            finally
            {
                // Re-Enable Writeback
                if (enableDisableWriteback && cube.WriteEnabled)
                {
                    status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusEnablingWritebackTemplate, cube.Name);
                    this.OnStatus(new StatusEventArgs(statusMergeWritebackTable, status));
                    this._olapTools.EnableWriteback(cubeName, OlapServer.DefaultWritebackPartitionName);
                }
                StatusStepSeverity statusStepSeverity = StatusStepSeverity.NoError;
                if (!success)
                {
                    statusStepSeverity = StatusStepSeverity.Error;
                }
                status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusMergingWritebackTableTemplate, cube.FactTableName, cube.Name);
                StatusEventArgs statusStepCompleteEventArgs = new StatusEventArgs(status, null, statusStepSeverity, StatusStepState.Complete);
                this.OnStatus(statusStepCompleteEventArgs);
                if (statusStepCompleteEventArgs.Cancel)
                {
                    throw new UserCancelException();
                }
            }
        }
        
        /// <summary>
        /// For each dimension with changes, the dimension is rebuilt and fact table data is updated, as is each cube that the dimension is associated with.
        /// </summary>
        /// <param name="processAllDimensions">When true, all dimensions are fully processed.</param>
        /// <returns>Returns a Dictionary containing the cubes that were processed and the process method that was used.</returns>
        private Dictionary<string, OlapProcessOption> ProcessMpcDimensions(bool processAllDimensions)
        {
            // Validate state.
            if (this._modelType == ModelType.Planning)
            {
                throw new InvalidOperationException("Dimension processing is not currently supported for Planning.");
            }
            
            // Determine the cubes and dimensions that are to be processed.
            CubeDefList<CubeDefDimensionData> dimensionList = this.DetermineDimensionsRequiringProcessing(processAllDimensions);
            Dictionary<string, OlapProcessOption> cubeProcessOptionList = this.DetermineCubesRequiringProcessing(processAllDimensions);
            
            // Determine whether we'll need to reprocess any cube definitions.
            bool reprocessCubes = false;
            // Forcing all dimensions means every dimension is rebuilt in full, so cubes must be
            // saved and restored without checking each dimension's state.
            if (processAllDimensions)
            {
                reprocessCubes = true;
            }
            else
            {
                // One dimension needing ProcessFull is enough for the cubes to be saved and
                // rebuilt, because deleting a dimension would otherwise invalidate the cubes that
                // use it.
                foreach (CubeDefDimensionData mpcDimension in dimensionList)
                {
                    ASCubeDefDimensionData asDimension = mpcDimension as ASCubeDefDimensionData;
                    if (asDimension == null)
                    {
                        throw new InvalidOperationException("Expected a dimension definition to be an ASCubeDefDimensionData but it wasn't.");
                    }
                    DimensionState dimensionState = (DimensionState)asDimension.DimensionChanges;
                    OlapProcessOption dimensionProcessingOption = this.DetermineDimensionProcessingOption(dimensionState, asDimension.Shape);
                    if (dimensionProcessingOption == OlapProcessOption.ProcessFull)
                    {
                        reprocessCubes = true;
                        break;
                    }
                }
            }
            
            // Save all the cubes so we can recreate the cube after deleting and recreating any dimensions that are used in the cube.
            string status = CubeBuilder_Localization.StatusSavingCubesBeforeProcessDimensions;
            List<VirtualCubeInfo> virtualCubes = null;
            Dictionary<String, List<object>> cubePerspectives = new Dictionary<string, List<object>>();
            List<PartitionInfo> partitions = new List<PartitionInfo>();
            Dictionary<string, string> serverDimPermissions = new Dictionary<string, string>();
            Dictionary<string, Dictionary<string, string>> cubeDimPermissions = new Dictionary<string, Dictionary<string, string>>();
            // Everything the rebuild removes is captured before any dimension is touched:
            // partitions, AS2005 perspectives and dimension permissions, and AS2000 virtual cubes.
            // The restore block further down depends on these collections being filled.
            if (reprocessCubes)
            {
                if (this.OlapServerVersion == OlapServerVersion.AS2000)
                {
                    virtualCubes = ((OlapToolsDso)this._olapTools).GetVirtualCubes();
                }
                
                List<CubeInfo> cubes = this._olapTools.GetCubes(); 
                
                if (this.OlapServerVersion == OlapServerVersion.AS2005)
                {
                    // Enumerate through the server dimension permissions.
                    List<RoleInfo> roles = this._olapTools.GetRolesInformation(null, false);
                    foreach(RoleInfo role in roles)
                    {
                        string roleName = role.Name;
                        string dimPermissionString = this._olapTools.CreateDimPermissionString(null, roleName);
                        serverDimPermissions[roleName] = dimPermissionString;
                    }
                    
                    // Enumerate through the cubes dimension permissions.
                    foreach (string cubeName in cubeProcessOptionList.Keys)
                    {
                        roles = this._olapTools.GetRolesInformation(cubeName, false);
                        if (roles == null)
                        {
                            throw new InvalidOperationException("Unable to locate Roles for cube [" + cubeName + "]");
                        }                        
                        Dictionary<string, string> dimPermissions = new Dictionary<string, string>();
                        cubeDimPermissions[cubeName] = dimPermissions;
                        foreach(RoleInfo role in roles)
                        {
                            string roleName = role.Name;
                            string dimPermissionString = this._olapTools.CreateDimPermissionString(cubeName, roleName);
                            dimPermissions[roleName] = dimPermissionString;
                        }
                    }
                }
                
                foreach (String cubeName in cubeProcessOptionList.Keys)
                {
                    CubeInfo thisCube = cubes.Find(new CubeInfoSearcher(cubeName).FindCubeName);
                    if (thisCube == null)
                    {
                        throw new InvalidOperationException("The cube [" + cubeName + "] needs to be processed but does not exist in the AS database.");
                    }
                    
                    string statusCubeName = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusSavingCubePartitionsTemplate, cubeName);
                    this.OnStatus(new StatusEventArgs(status, statusCubeName));
                    List<PartitionInfo> cubePartitions = this._olapTools.GetPartitions(thisCube.Name);
                    // Partitions from every cube go into one shared list. SetPartitions later
                    // receives that whole list for each cube.
                    partitions.AddRange(cubePartitions);
                    if (this.OlapServerVersion == OlapServerVersion.AS2005)
                    {
                        List<Object> thisCubePerspectives = ((OlapToolsAmo)this._olapTools).GetPerspectives(thisCube.Name);
                        cubePerspectives[cubeName] = thisCubePerspectives;
                    }
                    
                    statusCubeName = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusRecreatingCubeTemplate, cubeName);
                    this.OnStatus(new StatusEventArgs(status, statusCubeName));
                    // The cube is recreated before the dimensions are processed. That is why its
                    // partitions and perspectives have to be saved first.
                    this._olapTools.RecreateCube(thisCube.Name);
                }
            }
            this.OnStatus(new StatusEventArgs(status, null, StatusStepSeverity.NoError, StatusStepState.Complete));
            // Dimensions are processed only after the cubes have been saved and recreated. Moving
            // this loop earlier would delete dimensions that still have cube references attached.
            foreach (CubeDefDimensionData mpcDimension in dimensionList)
            {
                ASCubeDefDimensionData asDimension = mpcDimension as ASCubeDefDimensionData;
                if (asDimension == null)
                {
                    throw new InvalidOperationException("Expected a dimension definition to be an ASCubeDefDimensionData but it wasn't.");
                }
                this.ProcessMpcDimension(asDimension, processAllDimensions);
            }
            
            // Restore any cubes
            status = CubeBuilder_Localization.StatusRestoringCubesAfterProcessDimensions;
            if (reprocessCubes)
            {
                // Restore the virtual dimensions on the virtual cubes.
                List<CubeInfo> cubes = this.CreateCubeInfoList();
                foreach (String cubeName in cubeProcessOptionList.Keys)
                {
                    string statusCubeName = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusUpdatingDimensionsInCubeTemplate, cubeName);
                    this.OnStatus(new StatusEventArgs(status, statusCubeName));
                    CubeInfo cubeInfo = cubes.Find(new CubeInfoSearcher(cubeName).FindCubeName);
                    if (cubeInfo == null)
                    {
                        throw new InvalidOperationException("The cube [" + cubeName + "] needs to be processed but does not exist in the cube definition tables.");
                    }
                    
                    List<DimensionInfo> virtualDimensions = null;
                    if (this.OlapServerVersion == OlapServerVersion.AS2000)
                    {
                        virtualDimensions = ((OlapToolsDso)this._olapTools).GetVirtualDimensions(cubeInfo.Name);
                    }
                    
                    // Remove the actual dimensions from the cubes that relate to dimensions that we have changed.
                    List<DimensionInfo> actualDimensions = this._olapTools.GetDimensions(cubeInfo.Name); 
                    // All dimensions are stripped from the cube, not only the changed ones, and
                    // then re-added from the cube definition tables. This way the cube matches the
                    // rebuilt dimensions.
                    foreach (DimensionInfo actualDimension in actualDimensions)
                    {
                        this._olapTools.RemoveDimension(cubeInfo.Name, actualDimension.Name, actualDimension, false);
                    }
                    
                    // Add the actual dimensions back to the cubes
                    actualDimensions = this.CreateDimensionInfoList(cubeInfo.Name);
                    List<CubeDimInfo> cubeDimensions = this.CreateCubeDimInfoList(cubeInfo.Name);
                    foreach (CubeDimInfo cubeDim in cubeDimensions)
                    {
                        DimensionInfo dimensionInfo = actualDimensions.Find(new DimensionInfoSearcher(cubeDim.DimensionName).FindDimensionName);
                        // Each re-added dimension is bound to this cube's fact table. The
                        // DimensionInfo objects are rebuilt for every cube, so this assignment
                        // never leaks from one cube to another.
                        dimensionInfo.FactTableName = cubeInfo.FactTableName;
                        this._olapTools.AddDimension(cubeInfo.Name, dimensionInfo.Name, dimensionInfo);
                    }
                    
                    if (this.OlapServerVersion == OlapServerVersion.AS2000)
                    {
                        // Restore Virtual Dimensions
                        ((OlapToolsDso)this._olapTools).RemoveAndReAddVirtualDimensions(cubeInfo.Name, virtualDimensions);
                    }
                    
                    if (this.OlapServerVersion == OlapServerVersion.AS2005)
                    {
                        // This indexer throws if a cube gained a process option after the
                        // permissions were captured. Both loops iterate over the same dictionary,
                        // so the keys match.
                        Dictionary<string, string> dimPermissions = cubeDimPermissions[cubeName];
                        foreach(string roleName in dimPermissions.Keys)
                        {
                            string dimPermissionString = dimPermissions[roleName];
                            this.RestoreDimPermission(cubeName, roleName, dimPermissionString);
                        }
                    }     
                    
                    // Restore the partitions to the cubes.
                    statusCubeName = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusRestoringCubePartitionsTemplate, cubeName);
                    this.OnStatus(new StatusEventArgs(status, statusCubeName));

                    // On AS2005 the measure group, the writeback partition and the perspectives
                    // are rebuilt in that order before the saved partitions are set back.
                    if (this.OlapServerVersion == OlapServerVersion.AS2005)
                    {
                        ((OlapToolsAmo)this._olapTools).RecreateMeasureGroup(cubeInfo.Name, cubeInfo);
                        this.CreateWritebackPartition(cubeInfo);
                        ((OlapToolsAmo)this._olapTools).RecreatePerspectives(cubeName, cubePerspectives[cubeName]);     
                    }
                    
                    this._olapTools.SetPartitions(cubeName, partitions);
                }
                
                // Restore the server and cube security roles for AS2005
                if (this.OlapServerVersion == OlapServerVersion.AS2005)
                {
                    // Server-level role permissions are restored after every cube has been
                    // handled, using the values captured before the rebuild.
                    foreach(string roleName in serverDimPermissions.Keys)
                    {
                        string dimPermissionString = serverDimPermissions[roleName];
                        this.RestoreDimPermission(null, roleName, dimPermissionString);
                    }
                }                    
                
                // Restore the virtual cubes on AS2000
                if (this.OlapServerVersion == OlapServerVersion.AS2000)
                {
                    ((OlapToolsDso)this._olapTools).RestoreVirtualCubes(virtualCubes);            
                }
            }
            
            // Finished!
            StatusEventArgs statusCompleteEventArgs = new StatusEventArgs(status, null, StatusStepSeverity.NoError, StatusStepState.Complete);
            this.OnStatus(statusCompleteEventArgs);
            if (statusCompleteEventArgs.Cancel)
            {
                throw new UserCancelException();
            }
            
            // All done, return the list of processed cubes.
            return cubeProcessOptionList;
        }
        
        /// <summary>
        /// Process a particular MPC cube dimension.
        /// </summary>
        /// <param name="mpcDimensionData">Defines the dimension that is to be processed.</param>
        /// <param name="forceFullProcess">When true, the dimension is fully processed.</param>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope", 
            Justification = "The Dimension Definition's shape is being compared to " +
                            "another value, which is an enum, not a reference type.")]
        private void ProcessMpcDimension(ASCubeDefDimensionData mpcDimensionData, bool forceFullProcess)
        {
            // MPC only.
            if (this._modelType == ModelType.Planning)
            {
                throw new InvalidOperationException("Dimension processing is not currently supported for Planning.");
            }
            
            // Validate arguments.
            if (mpcDimensionData == null)
            {
                throw new ArgumentNullException("mpcDimensionData", "You must provide the dimension definition.");
            }
            
            bool success = false;
            try
            {               
                int dimensionState = (int)mpcDimensionData.DimensionChanges;
                string modelName = this.GetCachedModelName();
                TraceFormat.Verbose("Attempting to process dimension [" + mpcDimensionData.Name + "] for model [" + modelName + "].", "OlapServer");
                
                // Forwards status events from the tools layer while this dimension is processed.
                // The matching unsubscribe is in the outer finally block, so handlers do not pile
                // up across calls.
                this._olapTools.Status += this.olapTools_CreateDimensionStatus;
                
                if (forceFullProcess)
                { 
                    dimensionState = (int)DimensionState.RebuildEntireDimension;
                }
                DimensionState dimState = (DimensionState)dimensionState;
                OlapProcessOption processingOption = this.DetermineDimensionProcessingOption(dimState, mpcDimensionData.Shape);
                DimensionInfo dimensionInfo = this.CreateDimensionInfo(mpcDimensionData, modelName);
                List<string> cubesUsingDimension = null;
                CubeDimInfo cubeDimInfo = this.CreateCubeDimInfo(mpcDimensionData, modelName);
                // On AS2005 a full rebuild must first detach the dimension from every cube using
                // it. Otherwise the delete inside DoDimensionProcessing would fail or cascade.
                if (this.OlapServerVersion == OlapServerVersion.AS2005 && processingOption == OlapProcessOption.ProcessFull)
                {
                    // Find the cubes to remove this dimension from before its removed and added back on.
                    cubesUsingDimension = this._olapTools.GetCubesUsingDimension(mpcDimensionData.Name, cubeDimInfo);
                    foreach (string cubeName in cubesUsingDimension)
                    {
                        this._olapTools.RemoveDimension(cubeName, mpcDimensionData.Name, dimensionInfo, true);   
                    }
                }
                
                string status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusProcessingDimensionTemplate, mpcDimensionData.Name);
                string statusRebuildDimension = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusRebuildingDimensionTemplate, mpcDimensionData.Name);
                this.OnStatus(new StatusEventArgs(status, statusRebuildDimension));
                
                bool rebuildFailed = false;
                try
                {
                    this.DoDimensionProcessing(mpcDimensionData, processingOption, dimState, dimensionInfo);
                }
                catch (Exception ex)
                {
                    rebuildFailed = true;
                    TraceFormat.Exception("Unable to remove and recreate the dimension " + mpcDimensionData.Name, ex);
                    throw;
                }
                finally
                {
                    // Cubes are re-attached even when the rebuild failed. A failure here is
                    // rethrown only if the rebuild itself succeeded, so it never hides the
                    // original exception.
                    try
                    {
                        if (this.OlapServerVersion == OlapServerVersion.AS2005 && cubesUsingDimension != null)
                        {
                            // Add the cubes back to the dimension if we need to.
                            foreach (string cubeName in cubesUsingDimension)
                            {
                                // Restore the Dimension
                                CubeInfo cubeInfo = this.CreateCubeInfo(cubeName);
                                dimensionInfo.FactTableName = cubeInfo.FactTableName;
                                ((OlapToolsAmo)this._olapTools).AddDimension(cubeName, mpcDimensionData.Name, dimensionInfo);
                            }
                        }
                    }
                    catch (Exception exOuter)
                    {
                        if (!rebuildFailed)
                        {
                            throw;
                        }
                        else
                        {
                            TraceFormat.Exception("Failed to restore dimensions on the cubes attempting to recover from exception while tryiing to delete and restore a dimension.", exOuter);
                        }
                    }
                }
                
                // Now that the dimension structure is in place we can process the records in the fact table and associate them
                // with the appropriate dimension cube/fact table cells.
                if (processingOption != OlapProcessOption.None)
                {
                    statusRebuildDimension = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusProcessingRebuiltDimensionTemplate, mpcDimensionData.Name);
                    this.OnStatus(new StatusEventArgs(status, statusRebuildDimension));
                    this._olapTools.ProcessDimension(mpcDimensionData.Name, cubeDimInfo, processingOption);
                }
                
                // Finished
                TraceFormat.Verbose("Successfully performed a [" + processingOption.ToString() + "] process of dimension [" + mpcDimensionData.Name + "] for model [" + modelName + "].", "OlapServer");
                success = true;
            }
            finally
            {
                this._olapTools.Status -= this.olapTools_CreateDimensionStatus;
                StatusStepSeverity statusStepSeverity = StatusStepSeverity.NoError;
                if (!success)
                {
                    statusStepSeverity = StatusStepSeverity.Error;
                }                
                string status = string.Format(CultureInfo.CurrentCulture, CubeBuilder_Localization.StatusProcessingDimensionTemplate, mpcDimensionData.Name);
                this.OnStatus(new StatusEventArgs(status, null, statusStepSeverity, StatusStepState.Complete));
            }
        }
        
        /// <summary>
        /// Processes a dimension for the specified database, cube and dimension.
        /// </summary>
        /// <param name="databaseName">The name of the database.</param>
        /// <param name="cubeName">The name of the cube.</param>
        /// <param name="dimensionName">The name of the dimension.</param>
        /// <param name="olapProcessOption">The processing to be performed.</param>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void ProcessDimension(string databaseName, string cubeName, string dimensionName, OlapProcessOption olapProcessOption)
        {
            // Validate the arguments.
            if (string.IsNullOrEmpty(databaseName))
            {
                throw new ArgumentNullException("databaseName", "You must specify the database name.");
            }
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentNullException("cubeName", "You must specify the cube name.");
            }
            if (string.IsNullOrEmpty(dimensionName))
            {
                throw new ArgumentNullException("dimensionName", "You must specify the dimension name.");
            }
                        
            this.ValidateConnected(true, false, true);
            this._olapTools.DatabaseName = databaseName;
            CubeDimInfo cubeDimInfo = this.CreateCubeDimInfo(cubeName, dimensionName);
            this._olapTools.ProcessDimension(dimensionName, cubeDimInfo, olapProcessOption);
        }
        
        /// <summary>
        /// Determines the processing option to use for an Olap Dimension.
        /// </summary>
        /// <param name="dimensionState">The Dimension State.</param>
        /// <param name="olapDimensionShape">The dimension shape.</param>
        /// <returns>The Olap Processing Option.</returns>
        /// <exception cref="InvalidEnumValueException">Thrown when an unknown dimension shape was provided.</exception>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private OlapProcessOption DetermineDimensionProcessingOption(DimensionState dimensionState, OlapDimensionShape olapDimensionShape)
        {
            // With no change flags set, neither the dimension nor, through
            // DetermineCubeProcessOption, the cube needs any processing.
            if (dimensionState == DimensionState.None)
            {
                return OlapProcessOption.None;
            }
            
            OlapProcessOption processingOption = OlapProcessOption.ProcessUpdate;
            switch (olapDimensionShape)
            {
                case OlapDimensionShape.Skinny:
					// Skinny dimensions need a full rebuild only for structural changes. Level,
					// parent, shared-member and name changes are absent from this mask, so they
					// stay at ProcessUpdate. For example, a state of DeleteMember gives
					// ProcessFull, while AddLevel alone gives ProcessUpdate.
					if ((dimensionState & (DimensionState.ChangeType | DimensionState.ChangeAllLevel | DimensionState.DeleteMember | DimensionState.ChangeUnaryOperator | DimensionState.ChangeCustomRollup | DimensionState.ChangeLevelNamingTemplate | DimensionState.RebuildEntireDimension)) != 0) 
                    {
                        processingOption = OlapProcessOption.ProcessFull;
                    }
                    break;
                case OlapDimensionShape.Fat:
                case OlapDimensionShape.MultiLevel:
					// Fat and multi-level dimensions use the skinny mask plus the level, parent,
					// shared-member and member-name flags. Any one of these set bits forces
					// ProcessFull.
					if ((dimensionState & (DimensionState.ChangeType | DimensionState.ChangeAllLevel | DimensionState.DeleteMember | DimensionState.ChangeUnaryOperator | DimensionState.ChangeCustomRollup | DimensionState.ChangeLevelNamingTemplate | DimensionState.AddLevel | DimensionState.ChangeMemberParent | DimensionState.AddSharedMember | DimensionState.ChangeMemberName | DimensionState.RebuildEntireDimension)) != 0)
                    {
                        processingOption = OlapProcessOption.ProcessFull;
                    }
                    break;
                default:
                    throw new InvalidEnumValueException("dimensionShape", olapDimensionShape.ToString(), typeof(OlapDimensionShape));
            }
            return processingOption;
        }
        
        /// <summary>
        /// Performs the dimension processing for MPC.
        /// </summary>
        /// <param name="dimensionData">The Dimension Definition.</param>
        /// <param name="dimensionProcessOption">The process to perform for the dimension.</param>
        /// <param name="dimensionState">Bitwise flags dictating the changes just made to the dimension.</param>
        /// <param name="dimensionInfo">The OLAP Dimension Element used to build the OLAP data structures.</param>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void DoDimensionProcessing(CubeDefDimensionData dimensionData, OlapProcessOption dimensionProcessOption, DimensionState dimensionState, DimensionInfo dimensionInfo)
        {
            string dimensionName = dimensionData.Name;
            OlapDimensionShape dimensionShape = dimensionData.Shape;
            string dimensionTableName = dimensionData.TableName;
            
            // Only remove orphaned rows for multi level dimensions.
            // We don't have to rebuild skinny dimensions when a level is deleted from a skinny dimension
            // because the level name remains constant.
            if (dimensionShape == OlapDimensionShape.MultiLevel)
            {
                string modelName = this.GetCachedModelName();
                TraceFormat.Verbose("Removing rows from fact table that were orphanded if any levels were removed from the multi-level dimension [" + dimensionName + "] in model [" + modelName  + "].", "OlapServer");
                string connectionString = this._cubeDefinitionDatabase.GenericConnection.ConnectionStringWithOleDBProvider;
                // Rewrites a "user=" key in the connection string to "uid=" before it is handed to
                // the COM component. The match ignores case and runs up to the next semicolon.
                connectionString = Regex.Replace(connectionString, @"(?i:user\s*=)(?<userName>.*?)(;)", "uid=${userName};");
                MPCASMLLib.PC2MLClass class_pc2 = new MPCASMLLib.PC2MLClass();
                class_pc2.OpenFromInitString(connectionString);
                class_pc2.DelOrphanedRows(dimensionTableName);
            }
            
            switch (dimensionProcessOption)
            {
                case OlapProcessOption.ProcessFull:
                    // Remove the dimension from the OLAP database and then create it again.
                    this.RemoveAndRecreateDimension(dimensionData);
                    
                    // Restore the dimension info / default member.
                    if (this.OlapServerVersion == OlapServerVersion.AS2000)
                    {
                        ((OlapToolsDso)this._olapTools).SetDimensionInfo(dimensionName, dimensionInfo);
                    }
                    else if (this.OlapServerVersion == OlapServerVersion.AS2005)
                    {
                        this.CreateCubeInfoList();
                        this.SetDefaultMemberForDimensionOnCubesAS2005(dimensionInfo);
                    }
                    else
                    {
                        throw new InvalidOperationException("Unable to process dimensions for an unknown server type of " + this.OlapServerVersion.ToString());
                    }
                    break;
                // ProcessUpdate needs no structural work here. The caller processes the dimension
                // afterwards whenever the option is not None.
                case OlapProcessOption.None:
                case OlapProcessOption.ProcessUpdate:
                    // Do nothing.
                    break;
                default:
                    throw new InvalidEnumValueException("dimensionProcessOption", dimensionProcessOption.ToString(), typeof(OlapProcessOption));
            }
        }
        
        /// <summary>
        /// Removes and recreates a dimension for an MPC dimension.
        /// </summary>
        /// <remarks>
        /// Dimensions are removed and recreated when they need to be changed
        /// for the definition in the database to match the definition within the OLAP database.
        /// </remarks>
        /// <param name="dimensionData">The dimension data that is to be put into the OLAP.</param>
        [SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", MessageId = "cubeNameList")]
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private void RemoveAndRecreateDimension(CubeDefDimensionData dimensionData)
        {
            if (dimensionData == null)
            {
                throw new ArgumentNullException("dimensionData", "You must specify the dimension cube definition.");
            }
            
            // This path deletes and recreates a shared dimension, so it is refused when private
            // dimensions are in use.
            if (this._usePrivateDimensions)
            {
                throw new InvalidOperationException("This method does not work with private dimensions.");
            }
            CubeDimInfo cubeDimInfo = new CubeDimInfo();
            cubeDimInfo.IsPrivate = false;
            DimensionInfo dimensionInfo = this.CreateDimensionInfo(dimensionData, null);
            this._olapTools.DeleteDimension(dimensionData.Name, cubeDimInfo);
            this._olapTools.CreateDimension(dimensionData.Name, dimensionInfo);
        }
        
        /// <summary>
        /// Determines the cubes that require processing and the processing option to use.
        /// </summary>
        /// <param name="processAllDimensions">When true, all dimensions are processed.</param>
        /// <returns>
        /// Returns a Dictionary where the ValueMember is the process option to apply.  The Key
        /// is the name of the cube that is to be processed.
        /// </returns>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private Dictionary<string, OlapProcessOption> DetermineCubesRequiringProcessing(bool processAllDimensions)
        {
            CubeDefModelData modelData = this.GetCachedCubeDefModelData();
            Dictionary<string, OlapProcessOption> cubeProcessOptionList = new Dictionary<string, OlapProcessOption>();
            foreach (CubeDefCubeData cube in modelData.Cubes)
            {
                // Iterate through the dimensions in the cube that have changed.
                foreach (CubeDefDimensionData dimension in cube.Dimensions)
                {
                    OlapProcessOption cubeProcessOption = OlapProcessOption.ProcessFull;
                    if (!processAllDimensions)
                    {
                        ASCubeDefDimensionData asDimension = dimension as ASCubeDefDimensionData;
                        if (asDimension == null)
                        {
                            throw new InvalidOperationException("Expected a dimension definition to be an ASCubeDefDimensionData but it wasn't.");
                        }
                        cubeProcessOption = this.DetermineCubeProcessOption((DimensionState)asDimension.DimensionChanges, dimension.Shape);
                    }
                    if (cubeProcessOption != OlapProcessOption.None)
                    {
                        // Ensure we have the most aggressive update option for the cube.
                        if (!cubeProcessOptionList.ContainsKey(cube.Name) || (int)cubeProcessOptionList[cube.Name] < (int)cubeProcessOption)
                        {
                            cubeProcessOptionList[cube.Name] = cubeProcessOption;
                        }
                    }
                    // Once any dimension in the cube needs ProcessFull, nothing else can raise the
                    // cube's option, so the remaining dimensions are skipped. When
                    // processAllDimensions is true this happens on the first dimension.
                    if (cubeProcessOption == OlapProcessOption.ProcessFull)
                    {
                        // We've found a dimension that requires complete cube reprocessing
                        // so there's no point checking any other dimensions.
                        break;
                    }
                }
            }
            return cubeProcessOptionList;
        }

        /// <summary>
        /// Determine the cube process option.
        /// </summary>
        /// <param name="dimensionState">The dimension state that dictates how the dimension should be processed.</param>
        /// <param name="olapDimensionShape">The shape of the dimension.</param>
        /// <returns>The Olap process option to use for the cube that the specified dimension belongs to.</returns>
        [DebuggerStepThrough()]
        [DebuggerHidden()]
        private OlapProcessOption DetermineCubeProcessOption(DimensionState dimensionState, OlapDimensionShape olapDimensionShape)
        {
            // A dimension that needs a full rebuild always forces a full cube rebuild. Only
            // otherwise do the shape-specific additions below decide between ProcessUpdate and
            // None.
            OlapProcessOption dimensionProcessOption = this.DetermineDimensionProcessingOption(dimensionState, olapDimensionShape);
            if (dimensionProcessOption == OlapProcessOption.ProcessFull)
            {
                return OlapProcessOption.ProcessFull;
            }
            OlapProcessOption cubeProcessOption = OlapProcessOption.None;
            // Skinny dimensions need a cube update only for an added shared member, while fat and
            // multi-level dimensions need one only for an added multi-level member. Any other
            // remaining change leaves the cube alone.
            switch (olapDimensionShape)
            {
                case OlapDimensionShape.Skinny:
                    if ((dimensionState & DimensionState.AddSharedMember) != 0)
                    {
						cubeProcessOption = OlapProcessOption.ProcessUpdate;
					}
                    break;
                case OlapDimensionShape.Fat:
                case OlapDimensionShape.MultiLevel:
                    if ((dimensionState & DimensionState.AddMultiLevelMember) != 0) 
                    {
                        cubeProcessOption = OlapProcessOption.ProcessUpdate;
                    }
                    break;
                default:
                    throw new InvalidEnumValueException("olapDimensionShape", olapDimensionShape.ToString(), typeof(OlapDimensionShape));
            }
            return cubeProcessOption;
        }
    }
}
