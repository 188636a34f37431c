/*
 * Builds OLAP objects from the cached cube-definition model. Create*InfoList methods read
 * GetCachedCubeDefModelData and turn each cube, dimension or calculation entry into an info object
 * through the matching Create*Info method. The plural Create* methods then walk those lists and
 * hand each item to _olapTools in list order. Other methods run SQL on _cubeDefinitionDatabase:
 * they create writeback tables, load data source view schemas and drop tables. Nearly every step
 * branches on the shared _modelType, _usePrivateDimensions, OlapServerVersion and the
 * logical-to-physical names in _cubeDefinitionTableNames.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using Ixritra.PM.Database.Generic;
using Ixritra.PM.Diagnostics;
namespace Ixritra.PM.Olap
{
    /// <summary>
    /// Represents an OLAP server.
    /// </summary>
    public partial class OlapServer : IDisposable
    {
		#region Public/private methods.
		/// <summary>
		/// Sets the default member of the dimension on ALL cubes in a model.
		/// </summary>
		private void SetDefaultMemberForDimensionOnCubesAS2005(DimensionInfo dimensionInfo)
		{
            // The argument is validated before any lookup or trace, so a null fails without
            // touching _olapTools.
            if (dimensionInfo == null)
            {
                throw new ArgumentNullException("dimensionInfo", "You must provide the dimensionInfo.");
            }
			// The model name feeds only the trace messages in this method.
			string modelName = GetCachedModelName();
			TraceFormat.Verbose("Attempting to set the default member for the dimension on all cubes in model [" + modelName + "].", "OlapServer");

			// If the default member is not set on the dimension there is nothing we need to do here.
			if (string.IsNullOrEmpty(dimensionInfo.DefaultMember))
			{
				TraceFormat.Verbose("There is no default member set for this dimension so there is nothing to do.", "OlapServer");
				return;
			}
            // Only IsPrivate is set on this CubeDimInfo, and it is passed as the lookup
            // descriptor, so the cube search follows the current private-dimension setting.
            CubeDimInfo cubeDimInfo = new CubeDimInfo();
            cubeDimInfo.IsPrivate = _usePrivateDimensions;

			// Get the dimension name for passing on to the olap tools.
			string dimensionName = dimensionInfo.Name;
			// Only cubes that _olapTools reports as using the dimension are touched; an empty list
			// skips the loop and the method still traces success.
			List<string> cubeNameList = _olapTools.GetCubesUsingDimension(dimensionName, cubeDimInfo);
			foreach (string cubeName in cubeNameList)
			{
                TraceFormat.Verbose("Attempting to set the default member for dimension ["
                                + dimensionName + "] in model [" + modelName + "].", "OlapServer");

				// Every returned cube gets the same DefaultMember value from dimensionInfo; the
				// dimension name is passed both on its own and inside the info object.
				_olapTools.SetDefaultMember(cubeName, dimensionInfo.Name, dimensionInfo);
                TraceFormat.Verbose("Successfully created the dimension ["
                        + dimensionName + "] in model [" + modelName + "].", "OlapServer");
			}
            TraceFormat.Verbose("Successfully set the default members for the dimensions in model [" + modelName + "].", "OlapServer");
		}
        /// <summary>
        /// Creates a set of dimensions for the model.
        /// </summary>
        private void CreateDimensions(string modelName, List<DimensionInfo> dimensionInfoList)
        {
            // modelName is used only in trace text here, but an empty or null value is still
            // rejected with ArgumentNullException.
            if (string.IsNullOrEmpty(modelName))
            {
                throw new ArgumentNullException("modelName", "You must specify a model name.");
            }
            if (dimensionInfoList == null)
            {
                throw new ArgumentNullException("dimensionInfoList", "You must provide the list of dimensions to create.");
            }
            TraceFormat.Verbose("Attempting to create the dimensions for model [" + modelName + "].", "OlapServer");

            // Dimensions are created one _olapTools call at a time in list order; an exception
            // from any call stops the loop, so earlier dimensions stay created and later ones are
            // not attempted.
            int dimensionCount = dimensionInfoList.Count;
            for (int i = 0; i < dimensionCount; i++)
            {
                DimensionInfo dimensionInfo = dimensionInfoList[i];
                string dimensionName = dimensionInfo.Name;
                TraceFormat.Verbose("Attempting to create the dimension [" + dimensionName + "] for model [" + modelName + "].", "OlapServer");

                _olapTools.CreateDimension(dimensionName, dimensionInfo);
                TraceFormat.Verbose("Successfully created the dimension [" + dimensionName + "] for model [" + modelName + "].", "OlapServer");
            }
            TraceFormat.Verbose("Successfully created the dimensions for model [" + modelName + "].", "OlapServer");
        }
        /// <summary>
        /// Creates the dimension infos.
        /// </summary>
        private List<DimensionInfo> CreateDimensionInfoList(string cubeName)
        {
            // cubeName is required only in private-dimension mode; otherwise it may be null and is
            // copied unchanged into each DimensionInfo.CubeName.
            if (UsePrivateDimensions)
            {
                // When using private dimensions we need to be able to provide the name of the cube that owns the dimension.
                if (string.IsNullOrEmpty(cubeName))
                {
                    throw new ArgumentNullException("cubeName", "You must specify a cube name.");
                }
            }
            // The source is the model-wide Dimensions collection, not one cube's list, so in
            // private mode every model dimension is labelled with the given cubeName.
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            List<DimensionInfo> dimensionInfoList = new List<DimensionInfo>();

            foreach (CubeDefDimensionData dimensionData in cubeDefModelData.Dimensions)
            {
                // The output keeps the enumeration order of the model's Dimensions, one
                // DimensionInfo per entry.
                DimensionInfo dimensionInfo = CreateDimensionInfo(dimensionData, cubeName);
                dimensionInfoList.Add(dimensionInfo);
            }
            return dimensionInfoList;
        }
        /// <summary>
        /// Creates the dimension info.
        /// </summary>
        private DimensionInfo CreateDimensionInfo(CubeDefDimensionData dimensionData, string cubeName)
        {
            if (dimensionData == null)
            {
                throw new ArgumentNullException("dimensionData", "You must specify the dimension definition.");
            }
            if (UsePrivateDimensions)
            {
                // When using private dimensions we need to be able to provide the name of the cube that owns the dimension.
                if (string.IsNullOrEmpty(cubeName))
                {
                    throw new ArgumentNullException("cubeName", "You must specify a cube name.");
                }
            }
            // Datasource and view names are shared by every dimension and come from the class's
            // cached values.
            string datasourceName = GetCachedDatasourceName();
            string datasourceViewName = GetCachedDatasourceViewName();
            // The All-member name comes from a localized template with the dimension name as
            // argument {0}; if the template were "All {0}", dimension "Account" would give "All
            // Account".
            string allMemberNameTemplate = CubeBuilder_Localization.AllMemberNameTemplate;

            DimensionInfo dimensionInfo = new DimensionInfo();

            dimensionInfo.AllMemberName = string.Format(allMemberNameTemplate, new object[] { dimensionData.Name });
            dimensionInfo.CubeName = cubeName;
            dimensionInfo.DatasourceName = datasourceName;
            dimensionInfo.DatasourceViewName = datasourceViewName;
            dimensionInfo.DefaultMember = dimensionData.DefaultMember;
            dimensionInfo.Name = dimensionData.Name;
            dimensionInfo.Description = dimensionData.Description;
            dimensionInfo.HasAllLevel = dimensionData.HasAllLevel;
            dimensionInfo.IsPrivate = _usePrivateDimensions;
            // Shape is converted from the cube-def code to the string that the "M" test further
            // down compares against.
            dimensionInfo.Shape = OlapTypeConvert.ConvertToDimensionShape(dimensionData.Shape);
            dimensionInfo.TableName = dimensionData.TableName;
            dimensionInfo.Type = dimensionData.Type;
            dimensionInfo.LevelNaming = dimensionData.LevelNames;
            // Not sure where this is used.
            dimensionInfo.ColumnName = dimensionData.FactTableColumnName;
            // CaptionColumnName starts as null and is set to "MEM_DESC" only for MPCDarwin and
            // AnalyticService models.
            dimensionInfo.CaptionColumnName = null;
            dimensionInfo.CustomRollupExpression = dimensionData.CustomRollup;
            if ((_modelType == ModelType.MPCDarwin) || (_modelType == ModelType.AnalyticService))
            {
                dimensionInfo.CaptionColumnName = "MEM_DESC";
            }

            // Setup cube setting to match those in the mpcCubeDef database.
            dimensionInfo.AreMemberNamesUnique = true;
            // The defaults are unique member names and no same-named siblings; MPCDarwin and
            // MPCDotNet reverse both. MPCDarwin therefore gets MEM_DESC captions as well as
            // non-unique names.
            dimensionInfo.AllowSiblingsWithSameName = false;
            if ((_modelType == ModelType.MPCDarwin) || (_modelType == ModelType.MPCDotNet))
            {
                dimensionInfo.AreMemberNamesUnique = false;
                dimensionInfo.AllowSiblingsWithSameName = true;
            }

            // Attributes are read for every shape, so the rollup, unary and member-options columns
            // they set do not depend on the level step that follows.
            PopulatePropertiesFromAttributeDefs(dimensionInfo, dimensionData);

            // Only shape "M" gets LevelInfo entries and a table-name suffix; any other shape keeps
            // dimensionData.TableName as is, and no levels are added here.
            if (dimensionInfo.Shape == "M")
            {
                PopulateDimensionLevelInfo(dimensionInfo, dimensionData);
                // The suffix is appended after the levels are read; with TableName "ACCOUNT" and a
                // MultiLevel suffix of "_ML", the result would be "ACCOUNT_ML".
                // CreateDataSourceViewSchemas applies the same suffix to shape "M" rows.
                dimensionInfo.TableName += _cubeDefinitionTableNames["MultiLevel"];
			}
			return dimensionInfo;
		}
        /// <summary>
        /// Populates the dimension properties for a dimension from the list of cube def attribute data.
        /// </summary>
        private void PopulatePropertiesFromAttributeDefs(DimensionInfo dimensionInfo, CubeDefDimensionData dimensionData)
        {
            if (dimensionInfo == null)
            {
                throw new ArgumentNullException("dimensionInfo", "You must specify a dimensionInfo object.");
            }
            if (dimensionData == null)
            {
                throw new ArgumentNullException("dimensionData", "You must specify the dimension definition.");
            }
            TraceFormat.Verbose("Attempting to load the attributes for dimension [" + dimensionInfo.Name + "].", "OlapServer");

            // Each attribute becomes a MemberPropertyInfo candidate. The two switches decide
            // whether it is added to MemberPropertyInfoList or only routed into a dimension-level
            // column.
            foreach (CubeDefAttributeData attributeData in dimensionData.Attributes)
            {
                string attributeName = attributeData.Name;
                // The switch below tests this converted type string, not the raw cube-def type.
                string attributeType = OlapTypeConvert.ConvertToAttributeType(attributeData.Type);
                string attributeColumnName = attributeData.ColumnName;
                string attributeColumnType = attributeData.ColumnType;

                TraceFormat.Verbose("Reading attribute [" + attributeName + "].", "OlapServer");
                MemberPropertyInfo memberPropertyInfo = new MemberPropertyInfo();
                memberPropertyInfo.Name = attributeName;
                memberPropertyInfo.Type = attributeType;
                memberPropertyInfo.ColumnName = attributeColumnName;
                memberPropertyInfo.ColumnType = attributeColumnType;

                bool addAttribute = true;
                // Formula, RollupOperator and ID types are never added as properties.
                // MemberOptions is dropped only for MPCDarwin, and OriginalMember and Description
                // are renamed for MPCDarwin. Every other type goes on to the name check.
                switch (attributeType)
                {
                case "Formula":
                    // A Formula attribute supplies the dimension's custom rollup column instead of
                    // a member property.
                    dimensionInfo.CustomRollupColumn = attributeColumnName;
                    TraceFormat.Verbose("Dimension attribute [" + attributeName + "] added.", "OlapServer");
                    addAttribute = false;
                    break;
                case "RollupOperator":
                    // With unary rollups off, the column is not recorded, but the attribute is
                    // still kept out of the member properties.
                    if (dimensionData.UseUnaryRollups)
                    {
                        dimensionInfo.UnaryColumn = attributeColumnName;
                        TraceFormat.Verbose("Dimension attribute [" + attributeName + "] added.", "OlapServer");
                    }
                    else
                    {
                        TraceFormat.Verbose("Dimension attribute [" + attributeName + "] ignored because unary rollups are off.", "OlapServer");
                    }
                    addAttribute = false;
                    break;
                // Attributes of type ID never become member properties, whatever their name.
                case "ID":
                    addAttribute = false;
					break;
				case "OriginalMember":
					// Here the type is "OriginalMember", so for MPCDarwin the property is renamed
					// to "OriginalMember" whatever the attribute was called.
					if (_modelType == ModelType.MPCDarwin)
					{
						// MEM_ID is always already defined by AS2000
						memberPropertyInfo.Name = memberPropertyInfo.Type;
					}
					break;
				case "MemberOptions":
					// The member-options column is recorded for every model type; only MPCDarwin
					// also drops the property.
					dimensionInfo.CustomRollupPropertiesColumn = attributeColumnName;
					TraceFormat.Verbose("Dimension attribute [" + attributeName + "] added.", "OlapServer");
					if (_modelType == ModelType.MPCDarwin)
					{
						// MEM_OPTIONS is always already defined by AS2000
						addAttribute = false;
					}
					break;
                case "Description":
                    // For MPCDarwin the description property takes the fixed
                    // MPCASDescriptionAttributeName instead of the attribute's own name.
                    if (_modelType == ModelType.MPCDarwin)
                    {
                        // MEM_NAME is always already defined by AS2000
                        memberPropertyInfo.Name = MPCASDescriptionAttributeName;
                    }
                    break;
                }
                // The name check tests the original attributeName, not a name that the type switch
                // may have just changed.
                if (addAttribute)
                {
                    // Check for attempts to redefine existing attributes.
                    switch (attributeName)
                    {
                    // An attribute named "ID" is renamed to its type; for example, name "ID" with
                    // type "OriginalMember" becomes the property "OriginalMember".
                    case "ID":
                        // Allow the ID attribute name to be changed to the desired ID attribute type.
                        // Theorectically the description name could be changed as well but since it can't be modified
                        // in LC it is always the same as our fixed name of "Description".
                        if (attributeType == "ID")
                        {
                            break;
                        }
                        memberPropertyInfo.Name = attributeType;
                        break;
                    // The C# string switch is case-sensitive, so only the exact name "Name" is
                    // dropped here.
                    case "Name":
                        addAttribute = false;
                        TraceFormat.Verbose("Member attribute [" + attributeName + "] ignored because it is a reserved attribute name.", "OlapServer");
                        break;
                    }
                }
                if (addAttribute)
                {
                    // Properties are appended in attribute order with no duplicate check, so two
                    // attributes that end up with the same name are both added.
                    dimensionInfo.MemberPropertyInfoList.Add(memberPropertyInfo);
                    TraceFormat.Verbose("Attribute [" + attributeName + "] added as a member property.", "OlapServer");
                }
            }
            TraceFormat.Verbose("Successfully loaded the attributes for dimension [" + dimensionInfo.Name + "].", "OlapServer");		
		}
		/// <summary>
		/// Creates the level information for dimensions with a shape of "M".
		/// </summary>
		private void PopulateDimensionLevelInfo(DimensionInfo dimensionInfo, CubeDefDimensionData dimensionData)
		{
            if (dimensionInfo == null)
            {
                throw new ArgumentNullException("dimensionInfo", "You must specify a dimensionInfo object.");
            }
            if (dimensionData == null)
            {
                throw new ArgumentNullException("dimensionData", "You must specify a dimension definition object.");
            }
            // A null Levels collection is reported as an error on dimensionData; an empty one
            // simply adds no levels.
            if (dimensionData.Levels == null)
            {
                throw new ArgumentNullException("dimensionData", "This dimension does not contain level information.");
            }
			// Add level info for all model types
            foreach (CubeDefLevelData levelData in dimensionData.Levels)
			{
				// One LevelInfo is added per cube-def level, in order. GetLastLevel counts these
				// entries.
				LevelInfo ourLevelInfo = new LevelInfo();
				ourLevelInfo.Name = levelData.Name;
				// The level's column-name prefix is stored as its ColumnName unchanged.
				ourLevelInfo.ColumnName = levelData.ColumnNamePrefix;
                ourLevelInfo.CustomRollup = levelData.CustomRollup;

				dimensionInfo.LevelInfoList.Add(ourLevelInfo);
			}
		}
        /// <summary>
        /// Creates the datasource schemas.
        /// </summary>
        private Dictionary<string, DataSet> CreateDataSourceViewSchemas()
        {
            // Physical table names are looked up by logical key from _cubeDefinitionTableNames.
            string dimensionsTableName = _cubeDefinitionTableNames["Dimensions"];
            string cubesTableName = _cubeDefinitionTableNames["Cubes"];
            string cubesXDimsTableName = _cubeDefinitionTableNames["CubesXDims"];
            string multiLevelTableNameSuffix = _cubeDefinitionTableNames["MultiLevel"];

            StringBuilder sqlStatement = new StringBuilder();
            // The join yields one row per cube–dimension pair, giving the dimension table, its
            // shape, the cube's fact table and the fact column that links to the dimension.
            sqlStatement.AppendFormat("SELECT DIMENSIONS.DIM_TABLE, DIMENSIONS.DIM_SHAPE, CUBES.FACT_TABLE, DIMENSIONS.DIM_COL_NAME {0}", Environment.NewLine);
            sqlStatement.AppendFormat("FROM [{0}] CUBES, [{1}] CUBEXDIMS, [{2}] DIMENSIONS {3}", cubesTableName, cubesXDimsTableName, dimensionsTableName, Environment.NewLine);
            sqlStatement.AppendFormat("WHERE CUBEXDIMS.DIM_ID = DIMENSIONS.DIM_ID {0}", Environment.NewLine);
            sqlStatement.AppendFormat("AND CUBEXDIMS.CUBE_ID = CUBES.CUBE_ID {0}", Environment.NewLine);

            // The query runs before the try block, so a failure here leaves no command to dispose.
            DataTable cubeDef = _cubeDefinitionDatabase.GetTable(sqlStatement.ToString());
            GenericCommand cubeDefWrappedCommand = null;
            GenericDataAdapter dataAdapter = null;
            Dictionary<string, DataSet> dataSetDictionary = new Dictionary<string, DataSet>();
            try
            {
                // The command starts with no text; the adapter's SelectCommand text is replaced
                // before each FillSchema below.
                cubeDefWrappedCommand = new GenericCommand(null, _cubeDefinitionDatabase.GenericConnection);
                dataAdapter = new GenericDataAdapter(cubeDefWrappedCommand);

                string datasourceViewName = GetCachedDatasourceViewName();
                foreach (DataRow row in cubeDef.Rows)
                {
                    // GetFactTableName appends the "Base" suffix for every model type except
                    // MPCDarwin.
                    string factTableName = GetFactTableName(row["FACT_TABLE"].ToString());

                    // The key is always the cached view name, so every row goes into one DataSet;
                    // the result has one entry, or none when the query returns no rows.
                    string datasourceName = datasourceViewName;

                    if (!dataSetDictionary.ContainsKey(datasourceName))
                    {
                        dataSetDictionary.Add(datasourceName, new DataSet());
                        dataSetDictionary[datasourceName].DataSetName = datasourceName;
                        // The MPCDarwin "Datasource" dimension is added only once, when the
                        // DataSet is first created.
                        if (_modelType == ModelType.MPCDarwin)
                        {
                            // Add in a pseudo fixed level dimension for the datasource cude.
                            AddDatasourceDimensionToDatasourceView(dataSetDictionary[datasourceName], "Datasource");
                        }
                    }

                    // New fact table for this cube? Add it to the cube's set of existing tables
                    if (!dataSetDictionary[datasourceName].Tables.Contains(factTableName))
                    {
                        // "WHERE 0=1" returns no rows, so FillSchema loads only the table's column
                        // layout and keys under the fact table's name. The Contains check loads
                        // each fact table once, even though it appears on one row per dimension.
                        dataAdapter.SelectCommand.CommandText = string.Format("SELECT * FROM [{0}] WHERE 0=1", factTableName);
                        dataAdapter.FillSchema(dataSetDictionary[datasourceName], SchemaType.Source, factTableName);
                    }

                    // setup relationship link data
                    string factColumnName = row["DIM_COL_NAME"].ToString();
                    string dimensionTableName = row["DIM_TABLE"].ToString();
                    // Shape "M" rows point at the multi-level table, using the same suffix rule as
                    // CreateDimensionInfo.
                    if (row["DIM_SHAPE"].ToString() == "M")
                    {
                        dimensionTableName += multiLevelTableNameSuffix;
                    }

                    // New dimension -- fetch schema and create (1-N) relationship
                    if (!dataSetDictionary[datasourceName].Tables.Contains(dimensionTableName))
                    {
                        dataAdapter.SelectCommand.CommandText = string.Format("SELECT * FROM [{0}] WHERE 0=1", dimensionTableName);
                        dataAdapter.FillSchema(dataSetDictionary[datasourceName], SchemaType.Source, dimensionTableName);
                    }
                    // The relation name joins the fact column and fact table, so "ACCT_ID" on
                    // "FINPER_BASE" gives "ACCT_IDFINPER_BASE"; a pair that has already been seen
                    // is skipped.
                    string relationshipName = factColumnName + factTableName;
                    if (!dataSetDictionary[datasourceName].Relations.Contains(relationshipName))
                    {
                        // The parent is the dimension table's MEM_ID column and the child is the
                        // fact column. If either column is missing, the indexer returns null and
                        // Relations.Add throws. By default, Add also creates a unique constraint
                        // on the parent and a foreign key on the child.
                        DataColumn parentColumn = dataSetDictionary[datasourceName].Tables[dimensionTableName].Columns["MEM_ID"];
                        DataColumn childColumn = dataSetDictionary[datasourceName].Tables[factTableName].Columns[factColumnName];
                        dataSetDictionary[datasourceName].Relations.Add(relationshipName, parentColumn, childColumn);
                    }
                }
            }
            finally
            {
                // Only the command is disposed here; the filled DataSets are returned to the
                // caller.
                if (cubeDefWrappedCommand != null)
                {
                    cubeDefWrappedCommand.Dispose();
                }
            }
            return dataSetDictionary;
        }
        /// <summary>
        /// Creates the cubes from a list of cube infos.
        /// </summary>
        private void CreateCubes(string modelName, List<CubeInfo> cubeInfoList)
        {
            if (string.IsNullOrEmpty(modelName))
            {
                throw new ArgumentNullException("modelName", "You must specify a model name.");
            }
            if (cubeInfoList == null)
            {
                throw new ArgumentNullException("cubeInfoList", "You must provide the list of cubes to create.");
            }
            TraceFormat.Verbose("Attempting to create the cubes for model [" + modelName + "].", "OlapServer");

            // Cubes are created in list order; an exception from _olapTools ends the loop, and
            // earlier cubes remain.
            int cubeCount = cubeInfoList.Count;
            for (int i = 0; i < cubeCount; i++)
            {
                CubeInfo cubeInfo = cubeInfoList[i];
                string cubeName = cubeInfo.Name;
                TraceFormat.Verbose("Attempting to create the cube [" + cubeName + "] for model [" + modelName + "].", "OlapServer");

                _olapTools.CreateCube(cubeName, cubeInfo);
                TraceFormat.Verbose("Successfully created the cube [" + cubeName + "] for model [" + modelName + "].", "OlapServer");
            }
            TraceFormat.Verbose("Successfully created the cubes for model [" + modelName + "].", "OlapServer");
        }
        /// <summary>
        /// Creates the cube infos.
        /// </summary>
        private List<CubeInfo> CreateCubeInfoList()
        {
            // Produces one CubeInfo per model cube, in the model's order.
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            List<CubeInfo> cubeInfoList = new List<CubeInfo>();
            foreach (CubeDefCubeData cubeDefCubeData in cubeDefModelData.Cubes)
            {
                CubeInfo cubeInfo = CreateCubeInfo(cubeDefCubeData);
                cubeInfoList.Add(cubeInfo);
            }
            return cubeInfoList;
		}
		/// <summary>
		/// Creates a cube info from a cube name.
		/// </summary>
		private CubeInfo CreateCubeInfo(string cubeName)
		{
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            // If the name lookup yields null, the overload below throws ArgumentNullException.
            CubeDefCubeData cubeDefCubeData = cubeDefModelData.Cubes.FindByName(cubeName);
            return CreateCubeInfo(cubeDefCubeData);
        }
        /// <summary>
        /// Creates cube info from cube def.
        /// </summary>
        private CubeInfo CreateCubeInfo(CubeDefCubeData cubeDefCubeData)
        {
            if (cubeDefCubeData == null)
            {
                throw new ArgumentNullException("cubeDefCubeData", "You must specify the cube definition.");
            }
			// Create the measures.
            List<MeasureInfo> measureInfoList = CreateMeasureInfoList(cubeDefCubeData.Measures);

			// Create a cube dimension for each dimension on the cube.
			List<CubeDimInfo> cubeDimInfoList = CreateCubeDimInfoList(cubeDefCubeData.Name);
            // These are the same cached names CreateDimensionInfo uses, so cubes and dimensions
            // refer to one datasource and view.
            string datasourceName = GetCachedDatasourceName();
            string datasourceViewName = GetCachedDatasourceViewName();

			// Create the cube.
			CubeInfo cubeInfo = new CubeInfo();
            cubeInfo.Name = cubeDefCubeData.Name;
			cubeInfo.DatasourceName = datasourceName;
            cubeInfo.DatasourceViewName = datasourceViewName;
            cubeInfo.BaseFactTableName = cubeDefCubeData.BaseFactTableName;
            cubeInfo.FactTableName = cubeDefCubeData.FactTableName;
			cubeInfo.MeasureList = measureInfoList;
            // Every cube gets an initial fact-table size of 1 and MOLAP storage; only WriteEnabled
            // comes from the cube definition.
            cubeInfo.InitialFactTableSize = 1;
            cubeInfo.WriteEnabled = cubeDefCubeData.WriteEnabled;
            cubeInfo.StorageMode = OlapStorageMode.MOLAP;
			cubeInfo.DimensionList = cubeDimInfoList;
            return cubeInfo;
		}
        /// <summary>
        /// Creates the cube dimen info list for the dimensions that exists on a particular cube.
        /// </summary>
        private List<CubeDimInfo> CreateCubeDimInfoList(string cubeName)
        {
            // This check throws ArgumentException, where most methods here throw
            // ArgumentNullException.
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentException("You must specify the cube name.", "cubeName");
            }
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            CubeDefCubeData cubeDefCubeData = cubeDefModelData.Cubes.FindByName(cubeName);
            // If no cube matches the name and the lookup yields null, reading Dimensions throws
            // NullReferenceException.
            CubeDefList<CubeDefDimensionData> cubeDefDimensionDataList = cubeDefCubeData.Dimensions;
            List<CubeDimInfo> cubeDimInfoList = new List<CubeDimInfo>();
            foreach (CubeDefDimensionData cubeDefDimensionData in cubeDefDimensionDataList)
            {
                // Each entry is stamped with this cube's name, in private and shared mode alike.
                CubeDimInfo cubeDimInfo = CreateCubeDimInfo(cubeDefDimensionData, cubeName);
                cubeDimInfoList.Add(cubeDimInfo);
            }
            return cubeDimInfoList;
        }
        /// <summary>
        /// Creates the cube dimension info object.
        /// </summary>
        private CubeDimInfo CreateCubeDimInfo(CubeDefDimensionData cubeDefDimensionData, string cubeName)
        {
            if (cubeDefDimensionData == null)
            {
                throw new ArgumentNullException("cubeDefDimensionData", "You must specify the dimension data.");
            }
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentException("You must specify the cube name.", "cubeName");
            }
            CubeDimInfo cubeDimInfo = new CubeDimInfo();
            // IsPrivate follows the class-wide setting; the dimension name and fact column are
            // copied from the definition.
            cubeDimInfo.IsPrivate = _usePrivateDimensions;

            cubeDimInfo.DimensionName = cubeDefDimensionData.Name;
            cubeDimInfo.FactColumn = cubeDefDimensionData.FactTableColumnName;
            cubeDimInfo.CubeName = cubeName;
			
            return cubeDimInfo;
        }
        /// <summary>
        /// Creates the cube dimen info list for a dimension and a cube.
        /// </summary>
        private CubeDimInfo CreateCubeDimInfo(string cubeName, string dimensionName)
        {
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentNullException("cubeName", "You must specify the cube name.");
            }
            if (string.IsNullOrEmpty(dimensionName))
            {
                throw new ArgumentNullException("dimensionName", "You must specify the dimension name.");
            }
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            CubeDefCubeData cubeDefCubeData = cubeDefModelData.Cubes.FindByName(cubeName);
            // Two name lookups run in sequence, cube and then dimension; a null dimension result
            // ends in ArgumentNullException in the overload above.
            CubeDefDimensionData cubeDefDimensionData = cubeDefCubeData.Dimensions.FindByName(dimensionName);
            return CreateCubeDimInfo(cubeDefDimensionData, cubeName);
        }
        /// <summary>
        /// Creates a set of calculations for a cube.
        /// </summary>
        private void CreateCalculations(List<CalculationInfo> calcInfoList)
        {
            if (calcInfoList == null)
            {
                throw new ArgumentNullException("calcInfoList", "You must provide the list of calcs to create.");
            }
            // The model name is used only in trace messages.
            string modelName = GetCachedModelName();
            TraceFormat.Verbose("Attempting to add the calcs for model [" + modelName + "].", "OlapServer");

			// Each CalculationInfo names its own cube, so one list can add calcs to several cubes.
			// They are added in list order.
			int calcCount = calcInfoList.Count;
			for(int i=0; i<calcCount; i++)
			{
				CalculationInfo calcInfo = calcInfoList[i];
				string calcName = calcInfo.Name;
                string cubeName = calcInfo.CubeName;
                TraceFormat.Verbose("Attempting to add the calc [" + calcName + "] to cube [" + cubeName + "] for model [" + modelName + "].", "OlapServer");

                _olapTools.AddCalc(cubeName, calcName, calcInfo);
                TraceFormat.Verbose("Successfully added the calc [" + calcName + "] to cube [" + cubeName + "] for model [" + modelName + "].", "OlapServer");
			}
            TraceFormat.Verbose("Successfully added the calcs for model [" + modelName + "].", "OlapServer");
        }
        /// <summary>
        /// Creates the calculation infos.
        /// </summary>
        private List<CalculationInfo> CreateCalculationInfoList()
        {
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            List<CalculationInfo> calcInfoList = new List<CalculationInfo>();
            // Calculations are flattened cube by cube: all of the first cube's calcs, then the
            // next cube's, and so on.
            foreach (CubeDefCubeData cubeDefCubeData in cubeDefModelData.Cubes)
            {
                foreach (CubeDefCalculationData cubeDefCalculationData in cubeDefCubeData.Calculations)
                {
                    CalculationInfo calcInfo = CreateCalculationInfo(cubeDefCalculationData, cubeDefCubeData.Name);
                    calcInfoList.Add(calcInfo);
                }
            }
            return calcInfoList;
        }
        /// <summary>
        /// Creates the calculation info from the cubedef calc data.
        /// </summary>
        private CalculationInfo CreateCalculationInfo(CubeDefCalculationData calculationData, string cubeName)
        {
            if (calculationData == null)
            {
                throw new ArgumentNullException("calculationData", "You must specify the calculation definition.");
            }
            if (string.IsNullOrEmpty(cubeName))
            {
                throw new ArgumentNullException("cubeName", "You must specify a cube name.");
            }
            CalculationInfo calculationInfo = new CalculationInfo();
            calculationInfo.Name = calculationData.Name;
            calculationInfo.CubeName = cubeName;
            // Order is copied unchanged; nothing here sorts by it.
            calculationInfo.Order = calculationData.Order;
            calculationInfo.Type = calculationData.Type;
            calculationInfo.CalculationText = calculationData.CalculationText;
            return calculationInfo;
        }
        /// <summary>
        /// Creates a writeback table for each cube.
        /// </summary>
        private void CreateWritebackTables(List<CubeInfo> cubeInfoList, List<DimensionInfo> dimensionInfoList)
        {
            if (cubeInfoList == null)
            {
                throw new ArgumentNullException("cubeInfoList", "The cube list cannot be null.");
            }
            if (dimensionInfoList == null)
            {
                throw new ArgumentNullException("dimensionInfoList", "The dimension list cannot be null.");
            }
            // One call per cube; cubes with writeback off return early inside that call.
            foreach (CubeInfo cubeInfo in cubeInfoList)
            {
                CreateWritebackTable(cubeInfo, dimensionInfoList);
            }
        }
        /// <summary>
        /// Creates the writeback table for mpcModelling.
        /// </summary>
        private void CreateWritebackTable(CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList)
        {
            if (cubeInfo == null)
            {
                throw new ArgumentNullException("cubeInfo", "The cubeInfo cannot be null.");
            }
            // An empty dimension list is rejected before WriteEnabled is checked, so it throws
            // even for cubes that need no table.
            if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
            {
                throw new ArgumentNullException("dimensionInfoList", "The dimension list cannot be null or empty.");
            }

            string cubeName = cubeInfo.Name;
            bool writeEnabled = cubeInfo.WriteEnabled;
            if (!writeEnabled)
            {
                TraceFormat.Verbose("Writeback for cube [" + cubeName + "] is off.  No writeback table needs to be created.", "OlapServer");
                return;
			}
			// Create writeback table
			if (OlapServerVersion != OlapServerVersion.Alea)
			{
				// Table SQL is built for every non-Alea version. Trigger SQL is built only for
				// MPCDarwin, and index SQL only for MPCDarwin cubes whose base fact table is
				// FINPER in any case.
				string writebackTableSql = CreateMpcWritebackTableSql(cubeInfo, dimensionInfoList);
				string writebackTableIndexSql = null;
				string writebackTableTriggerSql = null;
				if (_modelType == ModelType.MPCDarwin)
				{
					writebackTableTriggerSql = CreateMpcWritebackTableTriggerSql(cubeInfo, dimensionInfoList);
                    if (string.Compare(cubeInfo.BaseFactTableName, "FINPER", StringComparison.OrdinalIgnoreCase) == 0)
					{
						// GetSysParamsValue returns null when the parameter is absent, and a null
						// or empty value skips the index step below.
						writebackTableIndexSql = GetSysParamsValue("WriteBackTableIndex");
					}
				}

				GenericCommand wrappedCommand = null;
				try
				{
					TraceFormat.Verbose("Creating the writeback table for cube [" + cubeName + "].  SQL=\r\n" + writebackTableSql, "OlapServer");
					// One command runs up to three statements in order: table, index, trigger. If
					// the table statement fails, the other two are not attempted.
					wrappedCommand = new GenericCommand(writebackTableSql, _cubeDefinitionDatabase.GenericConnection);
					wrappedCommand.ExecuteNonQuery();

					// Create writeback table index
					if (!string.IsNullOrEmpty(writebackTableIndexSql))
					{
						wrappedCommand.CommandText = writebackTableIndexSql;
						wrappedCommand.ExecuteNonQuery();
					}

					// Create writeback table trigger
					if (!string.IsNullOrEmpty(writebackTableTriggerSql))
					{
						wrappedCommand.CommandText = writebackTableTriggerSql;
						wrappedCommand.ExecuteNonQuery();
					}

					TraceFormat.Verbose("Writeback table for cube [" + cubeName + "] created.", "OlapServer");
				}
				catch(Exception e)
				{
					TraceFormat.Exception("Unable to create a writeback table for cube cube [" + cubeName + "].", e);
					// The failure is logged and rethrown with its original stack; the finally
					// block still disposes the command.
					throw;
				}
				finally
				{
					if (wrappedCommand != null)
					{
						wrappedCommand.Dispose();
					}
				}
			}
        }
        /// <summary>
        /// Gets the first level for a dimension.
        /// </summary>
        private int GetFirstLevel(DimensionInfo dimensionInfo)
        {
            if (dimensionInfo == null)
            {
                throw new ArgumentNullException("dimensionInfo", "The dimension information cannot be null.");
            }

            // All levels for the dimensions are already separate, we just needed to know what
            // the first level for allocation purpose.
            int firstLevel = 1;
            if (dimensionInfo.HasAllLevel)
            {
                firstLevel = 2;
            }
            // Changed to 1-based, while above concerns shape & not MPC's levels.
            return firstLevel;
        }
        /// <summary>
        /// Gets the last level for a dimension.
        /// </summary>
        private int GetLastLevel(DimensionInfo dimensionInfo)
        {
            if (dimensionInfo == null)
            {
                throw new ArgumentNullException("dimensionInfo", "The dimension information cannot be null.");
            }

            // The last level builds on the first: with HasAllLevel and 3 levels, 2 + 3 - 1 = 4.
            // With no LevelInfo entries, the last level equals the first.
            int lastLevel = GetFirstLevel(dimensionInfo);

            // single-level?
            int levelCount = dimensionInfo.LevelInfoList.Count;
            if (levelCount > 0)
            {
                lastLevel = lastLevel + levelCount - 1;
            }
            return lastLevel;
        }
        /// <summary>
        /// Creates a set of writeback partitions, one for each cube.
        /// </summary>
        private void CreateWritebackPartitions(List<CubeInfo> cubeInfoList)
        {
            if (cubeInfoList == null)
            {
                throw new ArgumentNullException("cubeInfoList", "The cube list cannot be null.");
            }

            string writeBackTableNameSuffix = _cubeDefinitionTableNames[DefaultWritebackPartitionName];

            // One partition per cube; cubes with writeback off return early inside.
            foreach (CubeInfo cubeInfo in cubeInfoList)
            {
                CreateWritebackPartition(cubeInfo);
            }
        }
        /// <summary>
        /// Creates a writeback partition.
        /// </summary>
        private void CreateWritebackPartition(CubeInfo cubeInfo)
        {
            if (cubeInfo == null)
            {
                throw new ArgumentNullException("cubeInfo", "The cubeInfo cannot be null.");
            }

            string cubeName = cubeInfo.Name;
            bool writeEnabled = cubeInfo.WriteEnabled;
            if (!writeEnabled)
            {
                TraceFormat.Verbose("Writeback table for cube [" + cubeName + "] is off.  No writeback partition needs to be created.", "OlapServer");
                return;
            }
			// The writeback table name is the base fact table plus the suffix stored under
			// DefaultWritebackPartitionName; with "FINPER" and a suffix "_WB", it would be
			// "FINPER_WB".
			string writeBackTableName = cubeInfo.BaseFactTableName + _cubeDefinitionTableNames[DefaultWritebackPartitionName];
            // The dimension list is rebuilt from the cached model for each cube and covers every
            // model dimension, labelled with this cube's name in private mode.
            List<DimensionInfo> dimensionInfoList = CreateDimensionInfoList(cubeInfo.Name);

            // The writeback partition uses NOLAP storage, the WRITEBACK type and the cube's own
            // measure list.
            _olapTools.CreatePartition(cubeName, DefaultWritebackPartitionName, writeBackTableName, cubeInfo.MeasureList,
                OlapStorageMode.NOLAP, OlapPartitionType.WRITEBACK, dimensionInfoList);
			// Only AS2005 with AnalyticService goes through the OlapToolsAmo overload with false.
			// The cast throws InvalidCastException if _olapTools is another type.
			if (OlapServerVersion == OlapServerVersion.AS2005 && _modelType == ModelType.AnalyticService)
			{
				OlapToolsAmo olapToolsAmo = (OlapToolsAmo)_olapTools;
				olapToolsAmo.EnableWriteback(cubeName, DefaultWritebackPartitionName, false);
			}
			else
			{
				_olapTools.EnableWriteback(cubeName, DefaultWritebackPartitionName);
			}
        }
        /// <summary>
        /// Creates the set of measure infos from a measure defintion collection.
        /// </summary>
        private List<MeasureInfo> CreateMeasureInfoList(CubeDefList<CubeDefMeasureData> cubeDefMeasureDataList)
        {
            if (cubeDefMeasureDataList == null)
            {
                throw new ArgumentNullException("cubeDefMeasureData", "You must specify the measure data.");
            }
            List<MeasureInfo> measureInfoList = new List<MeasureInfo>();
            foreach (CubeDefMeasureData measureData in cubeDefMeasureDataList)
            {
                MeasureInfo measureInfo = new MeasureInfo();
                // Each measure's name doubles as its fact-table column; the column type is always
                // "NUMERIC".
                measureInfo.FactTableColumnName = measureData.Name;
                measureInfo.ColumnType = "NUMERIC";
                measureInfo.WritebackTableColumnName = null;
                // A fact table value column is tagged by giving the measure the same
                // name as the fact table column, ignoring case.
                if (measureInfo.FactTableColumnName.ToLower() == this.FactTableValueColumnName.ToLower())
                {
                    // The match uses ToLower on both sides, so fact column "value" against a
                    // FactTableValueColumnName of "VALUE" gets MeasureValueMemberName. Both
                    // branches aggregate by sum.
                    measureInfo.MeasureMemberName = this.MeasureValueMemberName;
                    measureInfo.AggregationType = AggregationType.aggSum;
                }
                else
                {
                    measureInfo.MeasureMemberName = measureData.Name;
                    measureInfo.AggregationType = AggregationType.aggSum;
                }
                measureInfoList.Add(measureInfo);
            }
            return measureInfoList;
        }
        /// <summary>
        /// Drops a table using a sql generated by the specific database type.
        /// </summary>
        private void DropTable(string tableName)
        {
            if (string.IsNullOrEmpty(tableName))
            {
                throw new ArgumentNullException("tableName", "You must specify a table name.");
            }
            GenericCommand wrappedCommand = null;
            try
            {
                // Drop the table
                string dropTableSql = CreateDropTableSql(tableName);
                // The SQL comes from CreateDropTableSql and is traced before it runs.
                TraceFormat.Verbose("Dropping the table [" + tableName + "] with SQL=\r\n" + dropTableSql, "OlapServer");
                wrappedCommand = new GenericCommand(dropTableSql, _cubeDefinitionDatabase.GenericConnection);
                // A failure is logged and rethrown; the command is disposed either way.
                wrappedCommand.ExecuteNonQuery();
                TraceFormat.Verbose("Table [" + tableName + "] dropped.", "OlapServer");
            }
            catch (Exception e)
            {
                TraceFormat.Exception("Unable to drop the table [" + tableName + "].", e);
                throw;
            }
            finally
            {
                if (wrappedCommand != null)
                {
                    wrappedCommand.Dispose();
                }
            }
        }
		/// <summary>
		/// Gets the fact table name, changing for a physical table and old style base fact tables.
		/// </summary>
		private string GetFactTableName(string baseFactTableName)
		{
            if (string.IsNullOrEmpty(baseFactTableName))
            {
                throw new ArgumentNullException("baseFactTableName", "You must specify the base fact table name.");
            }
            string factTableName = baseFactTableName;
            // With base name "FINPER", MPCDarwin keeps "FINPER", and other model types get
            // "FINPER" plus the "Base" suffix.
            if (_modelType != ModelType.MPCDarwin)
            {
                factTableName = factTableName + _cubeDefinitionTableNames["Base"];
			}
			return factTableName;
		}
        /// <summary>
        /// Converts the cube type stored in the cubedef to a strongly typed enum value.
        /// </summary>
        private CubeType ConvertToCubeType(string cubeTypeValue)
        {
            if (string.IsNullOrEmpty(cubeTypeValue))
            {
                throw new ArgumentNullException("cubeTypeValue", "You must specify the type.");
            }
            CubeType cubeType;
            // The codes are compared exactly and case-sensitively; any other value, including "f",
            // throws InvalidEnumValueException.
            switch (cubeTypeValue)
            {
            case "F":
                cubeType = CubeType.Financial;
                break;
            case "X":
                cubeType = CubeType.ExchangeRates;
                break;
            case "O":
                cubeType = CubeType.Customer;
                break;
            default:
                throw new InvalidEnumValueException("cubeTypeValue", cubeTypeValue, typeof(CubeType));
            }
            return cubeType;
        }
        /// <summary>
		/// Gets a value from the sysparams table for the specified parameter name.
		/// </summary>
		private string GetSysParamsValue(string parameterName)
		{
            if (string.IsNullOrEmpty(parameterName))
            {
                throw new ArgumentNullException("parameterName", "You must specify the parameter name.");
            }
            CubeDefModelData cubeDefModelData = GetCachedCubeDefModelData();
            // The lookup uses the lowercased name, so "WriteBackTableIndex" is looked up as
            // "writebacktableindex".
            parameterName = parameterName.ToLower();
            string value = null;
            // A missing parameter yields null instead of an exception, and callers check for that.
            if (cubeDefModelData.SystemParameters.ContainsKey(parameterName))
            {
                value = cubeDefModelData.SystemParameters[parameterName];
            }
            return value;
        }
        #endregion
    }
}
