namespace Ixritra.PM.Olap
{
	using System;
	using System.Collections.Generic;
	using System.Data;
	using System.Data.SqlTypes;
	using System.Text;

	using Microsoft.AnalysisServices;
	using AdomdClient = Microsoft.AnalysisServices.AdomdClient;
	using ADOMD = ADODB;
	using COMException = System.Runtime.InteropServices.COMException;

	#region OlapServer

	/// <summary>
	/// Represents the OLAP server on which the OLAP cube(s) are hosted.
	/// </summary>
	public partial class OlapServer : IDisposable
	{
		#region Methods

		/// <summary>
		/// Creates the table used by the SQL job which periodically sucks in the values from the <c>WRITEBACK</c> database table
		/// and writes them back into the fact table used by the OLAP cube.
		/// </summary>
		/// <param name="cubeInfo">The cube information.</param>
		/// <param name="dimensionInfoList">The details of the associated cube dimensions, which need not be sorted into any
		/// particular order.</param>
		/// <exception cref="System.ArgumentNullException">If the dimension list or cube info object is a <see langword="null" />
		/// reference.</exception>
		private string CreateMpcWritebackTableSql(
			CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList)
		{
			if (cubeInfo == null)
			{
				throw new ArgumentNullException("cubeInfo", "The cube information cannot be null.");
			}
			// An empty dimension list is also rejected with ArgumentNullException.
			if ((cubeInfo.DimensionList == null) || (cubeInfo.DimensionList.Count < 1))
			{
				throw new ArgumentNullException("cubeInfo",
					"There are no dimensions associated with the cube.");
			}
			if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
			{
				throw new ArgumentNullException("dimensionInfoList",
					"The dimension list cannot be null or empty.");
			}

			string partitionNameSuffix =
				_cubeDefinitionTableNames[DefaultWritebackPartitionName];
			// The trigger dispatcher builds the same name from the same suffix, so the table and
			// its trigger refer to the same table.
			string tableToBeUsedForDml = cubeInfo.BaseFactTableName + partitionNameSuffix;

			string query = null;
			// AMO gets the AS2005 layout and DSO gets the AS2000 layout. Any other tools type is
			// rejected before any SQL is built.
			if (_olapTools is OlapToolsAmo)
			{
				query = CreateMpcAS2005WritebackTableSql(cubeInfo, dimensionInfoList,
					tableToBeUsedForDml);
			}
			else if (_olapTools is OlapToolsDso)
			{
				query = CreateMpcAS2000WritebackTableSql(cubeInfo, dimensionInfoList,
					tableToBeUsedForDml);
			}
			else
			{
				throw new InvalidOperationException("Unknown OlapTools object type found.");
			}

			return query;
		}

		/// <summary>
		/// Creates the table used by the SQL job which periodically sucks in the values from the <c>WRITEBACK</c> database table
		/// and writes them back into the fact table used by the OLAP cube.<br />
		/// <br />
		/// SQL is for Microsoft SQL Server 2000.
		/// </summary>
		/// <param name="cubeInfo">The cube information.</param>
		/// <param name="dimensionInfoList">The details of the associated cube dimensions, which need not be sorted into any
		/// particular order.</param>
		/// <param name="writebackTableName">The name of the table to write back the values to.</param>
		/// <exception cref="System.ArgumentNullException">If the dimension list or cube info object is a <see langword="null" />
		/// reference, or the table name is empty.</exception>
		private string CreateMpcAS2000WritebackTableSql(
			CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList, string writebackTableName)
		{
			if (cubeInfo == null)
			{
				throw new ArgumentNullException("cubeInfo", "The cube information cannot be null.");
			}
			if ((cubeInfo.DimensionList == null) || (cubeInfo.DimensionList.Count < 1))
			{
				throw new ArgumentNullException("cubeInfo",
					"There are no dimensions associated with the cube.");
			}
			if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
			{
				throw new ArgumentNullException("dimensionInfoList",
					"The dimension list cannot be null or empty.");
			}
			if (String.IsNullOrEmpty(writebackTableName))
			{
				throw new ArgumentNullException("writebackTableName",
					"You must specify the writeback table name.");
			}

			StringBuilder query = new StringBuilder();
			query.Append("CREATE TABLE [dbo].[" + writebackTableName + "]" +
				Environment.NewLine);
			query.Append("(" + Environment.NewLine);
			// In the AS2000 layout the audit columns come first. The trigger's first INSERT has no
			// column list, so its SELECT must keep exactly this order: user, time, dimension
			// levels, measures.
			query.Append("\tMS_AUDIT_USER varchar(32)," + Environment.NewLine);
			query.Append("\tMS_AUDIT_TIME DateTime," + Environment.NewLine);

			//	The layout of the columns:
			//	MS_AUDIT_USER,
			//	MS_AUDIT_TIME,
			//	<col1Name>...,
			//	<colNName>,
			//	<measure1Name>,
			//	<measureNName>
			//	It is important that the dimension columns are before the measure columns.
			foreach (CubeDimInfo cubeDimInfo in cubeInfo.DimensionList)
			{
				// Append as many columns as there are LEVELS for the dimension shape.
				// Hence, we need the rich *DimensionInfo* object.
				DimensionInfo dimensionInfo = dimensionInfoList.Find(
					new DimensionInfoSearcher(cubeDimInfo.DimensionName).FindDimensionName);
				// List.Find returns null when no DimensionInfo carries this name, and the helper
				// then throws ArgumentNullException. Every cube dimension therefore needs a
				// matching entry in dimensionInfoList. The same holds for every Find in this file.
				AppendMpcAS2000WritebackDimensionColumnsSql(query, dimensionInfo);
			}

			int columnCount = cubeInfo.MeasureList.Count;
			for (int i = 0; i < columnCount; i++)
			{
				MeasureInfo measureInfo = cubeInfo.MeasureList[i];
				string measureName = OlapTools.SanitizeSqlObjectName(measureInfo.FactTableColumnName);
				// This sets WritebackTableColumnName on the caller's MeasureInfo. The AS2000
				// trigger does not read that property back; it repeats the same comparison. Both
				// places must keep the same rule, or the trigger will select a column the table
				// does not have.
				if (String.Compare(measureName, FactTableValueColumnName, StringComparison.OrdinalIgnoreCase) == 0)
				{
					// The Business Layer DLL has sent us the original name of the column in the FACT table.
					// However, this name can be general for all the different languages supported, like ENGLISH,
					// FRENCH, GERMAN etc. and may not match the column in the Writeback table.
					// Hence we need to alias this name with a "known" entity, that is the VALUE column.
					measureInfo.WritebackTableColumnName = WritebackTableValueColumnName;
				}
				else
				{
					measureInfo.WritebackTableColumnName = measureName;
				}

				// Dimension columns always end in a comma, so the comma is handled only here:
				// every measure but the last gets one, and the last closes the list.
				query.Append("\t" + measureInfo.WritebackTableColumnName + " NUMERIC(28, 9)");
				if (i < columnCount - 1)
				{
					query.Append(",");
				}
				query.Append(Environment.NewLine);
			} // for (i = 0; i < columnCount; i++)

			query.Append(")" + Environment.NewLine);
			return query.ToString();
		}

		/// <summary>
		/// Creates the table used by the SQL job which periodically sucks in the values from the <c>WRITEBACK</c> database table
		/// and writes them back into the fact table used by the OLAP cube.<br />
		/// <br />
		/// SQL is for Microsoft SQL Server 2005.
		/// </summary>
		/// <param name="cubeInfo">The cube information.</param>
		/// <param name="dimensionInfoList">The details of the associated cube dimensions, which need not be sorted into any
		/// particular order.</param>
		/// <param name="writebackTableName">The name of the table to write back the values to.</param>
		/// <exception cref="System.ArgumentNullException">If the dimension list or cube info object is a <see langword="null" />
		/// reference, or the table name is empty.</exception>
		private string CreateMpcAS2005WritebackTableSql(
			CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList, string writebackTableName)
		{
			if (cubeInfo == null)
			{
				throw new ArgumentNullException("cubeInfo", "The cube information cannot be null.");
			}
			if ((cubeInfo.DimensionList == null) || (cubeInfo.DimensionList.Count < 1))
			{
				throw new ArgumentNullException("cubeInfo",
					"There are no dimensions associated with the cube.");
			}
			if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
			{
				throw new ArgumentNullException("dimensionInfoList",
					"The dimension list cannot be null or empty.");
			}
			if (String.IsNullOrEmpty(writebackTableName))
			{
				throw new ArgumentNullException("writebackTableName",
					"You must specify the writeback table name.");
			}

			StringBuilder query = new StringBuilder();
			query.Append("CREATE TABLE [dbo].[" + writebackTableName + "]" +
				Environment.NewLine);
			query.Append("(" + Environment.NewLine);

			//	MICROSOFT ANALYSIS SERVICES 2005 NOTES:
			//	1.	The column names *matter* - this is because after us INSERTING records into this
			//		Writeback table, we need to call the ProcessCube().
			//		ANALYSIS SERVICES WILL LOOK UP THIS TABLE FOR COLUMNS HAVING THE NAME AS THE
			//		FACT COLUMN NAMES + SUFFIXES USED ON THE MEMBER KEYS OF THE CUBE!!!
			//		E.g. if the Fact Column Name = REVENUE, then Analysis Services will look up for a
			//		column in this table with name REVENUE_1 or REVENUE_2! Additionally, Analaysis Services
			//		will then in turn pass on SQL-89 DML commands for these tables, and PROBLEM!!! 
			//		Since in SQL-89 you cannot have spaces in the object names, ALWAYS SANITIZE THE NAMES!
			//		THIS MEANS GIVE THE COLUMNS *EXACT* NAMES ***WITHOUT SPACES*** AND ***WITHOUT SUFFIX***!
			//	2.	The column names in this table *need not* match the column names in the FACT database
			//		table... Well, at least the measure columns have to match, because when inserting
			//		into this table, we go by the colum ORDER in the insert statement, not the names,
			//		in view of Rule 1 above. For dimension member collumns, this suffix naming
			//		convention dictated by Analysis services (for any intermediate tables like this
			//		one)

			int maxColumnId = 0;
			// The layout of columns for MS AS2005:
			// <FactTableMeasureColumns><CubeDimAllColumns>MS_AUDIT_TIME_<N>MS_AUDIT_USER_<N + 1>.
			foreach (MeasureInfo measureInfo in cubeInfo.MeasureList)
			{
				// Unlike the AS2000 layout, no measure is renamed to WritebackTableValueColumnName
				// here; the column is always the sanitized fact column name plus its suffix.
				string historyColumnName = OlapTools.SanitizeSqlObjectName(
					measureInfo.FactTableColumnName);
				// Layout for AS2005: measures get suffixes 0 to m-1, then one MEM_ID column per
				// cube dimension gets m to m+d-1, then MS_AUDIT_TIME gets m+d and MS_AUDIT_USER
				// gets m+d+1. For example, measures REVENUE and COST with three dimensions give
				// REVENUE_0, COST_1, MEM_ID_2, MEM_ID_3, MEM_ID_4, MS_AUDIT_TIME_5,
				// MS_AUDIT_USER_6. CreateMpcAS2005WritebackTableTriggerSql rebuilds these names by
				// counting the same way, so MeasureList and DimensionList must be in the same
				// order when both scripts are generated.
				measureInfo.WritebackTableColumnName = historyColumnName + "_" + maxColumnId;
				query.Append("\t" + measureInfo.WritebackTableColumnName + " NUMERIC(28, 9)");
				query.Append("," + Environment.NewLine);
				maxColumnId++;
			}
			// One column per cube dimension, however many levels it has, so dimensionInfoList is
			// only validated in this layout, never read.
			foreach (CubeDimInfo cubeDimInfo in cubeInfo.DimensionList)
			{
				// This column contains our Generic Member Keys or Analysis Services Member Id's
				// depending. This column will be mapped to a Virtual Dimension in Analysis Services.
				query.Append("\tMEM_ID_" + maxColumnId + " INTEGER");
				query.Append("," + Environment.NewLine);
				maxColumnId++;
			}
			query.Append("\tMS_AUDIT_TIME_" + maxColumnId + " DateTime,");
			query.Append(Environment.NewLine);
			maxColumnId++;
			query.Append("\tMS_AUDIT_USER_" + maxColumnId + " varchar(32)");
			query.Append(Environment.NewLine);

			query.Append(")" + Environment.NewLine);
			return query.ToString();
		}

		/// <summary>
		/// Appends the dimension level columns of the Microsoft SQL Server 2000-based OLAP
		/// writeback table.
		/// </summary>
		/// <param name="query">The <see cref="System.Text.StringBuilder" /> object to which the
		/// result should be appended.</param>
		/// <param name="dimensionInfo">The dimension for which the column are to be appended.</param>
		/// <exception cref="System.ArgumentNullException">If the destination string builder object or
		/// dimension information object is a <see langword="null" /> reference.</exception>
		private void AppendMpcAS2000WritebackDimensionColumnsSql(StringBuilder query,
			DimensionInfo dimensionInfo)
		{
			if (query == null)
			{
				throw new ArgumentNullException("query", "The query cannot be null.");
			}
			if (dimensionInfo == null)
			{
				throw new ArgumentNullException("dimensionInfo",
					"The dimension information cannot be null.");
			}

			int startLevel = GetFirstLevel(dimensionInfo);
			int endLevel = GetLastLevel(dimensionInfo);
			string sanitizedDimensionName = OlapTools.SanitizeSqlObjectName(dimensionInfo.Name);
			for (int i = startLevel; i <= endLevel; i++)
			{
				// Columns are named <dim>_L<i> for each level from the first to the last,
				// inclusive. For example, PRODUCT with levels 0 to 2 gives PRODUCT_L0, PRODUCT_L1
				// and PRODUCT_L2. If the first level is greater than the last, no column is added.
				string columnName = sanitizedDimensionName + "_L" + i;
				query.Append("\t" + columnName + " INTEGER");
				// The comma is always appended, which relies on the measure columns following all
				// dimension columns.
				query.Append("," + Environment.NewLine);
			} // for (int i = startLevel; i <= endLevel; i++)
		}

		/// <summary>
		/// Creates the wrtieback table trigger to write back our stuff into a fully populated
		/// fact table.
		/// </summary>
		/// <param name="cubeInfo">The cube information.</param>
		/// <param name="dimensionInfoList">The details of the associated cube dimensions, which need not be sorted into any
		/// particular order.</param>
		/// <exception cref="System.ArgumentNullException">If the dimension list or cube info object is a <see langword="null" />
		/// reference, or the table name is empty.</exception>
		private string CreateMpcWritebackTableTriggerSql(
			CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList)
		{
			if (cubeInfo == null)
			{
				throw new ArgumentNullException("cubeInfo", "The cube information cannot be null.");
			}
			if ((cubeInfo.DimensionList == null) || (cubeInfo.DimensionList.Count < 1))
			{
				throw new ArgumentNullException("cubeInfo",
					"There are no dimensions associated with the cube.");
			}
			if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
			{
				throw new ArgumentNullException("dimensionInfoList",
					"The dimension list cannot be null or empty.");
			}

			string partitionNameSuffix =
				_cubeDefinitionTableNames[DefaultWritebackPartitionName];
			string tableToBeUsedForDml = cubeInfo.BaseFactTableName + partitionNameSuffix;

			string query = null;
			// The same tools type must be used here as for the table script, because each trigger
			// reads the column names of its own layout.
			if (_olapTools is OlapToolsAmo)
			{
				query = CreateMpcAS2005WritebackTableTriggerSql(cubeInfo, dimensionInfoList,
					tableToBeUsedForDml);
			}
			else if (_olapTools is OlapToolsDso)
			{
				query = CreateMpcAS2000WritebackTableTriggerSql(cubeInfo, dimensionInfoList,
					tableToBeUsedForDml);
			}
			else
			{
				throw new InvalidOperationException("Unknown OlapTools object type found.");
			}

			return query;
		}

		/// <summary>
		/// Creates the wrtieback table trigger to write back our stuff into a fully populated
		/// fact table.<br />
		/// <br />
		/// SQL is for Microsoft SQL Server 2000.
		/// </summary>
		/// <param name="cubeInfo">The cube information.</param>
		/// <param name="dimensionInfoList">The details of the associated cube dimensions, which need not be sorted into any
		/// particular order.</param>
		/// <param name="writebackTableName">The name of the table to write back the values to.</param>
		/// <exception cref="System.ArgumentNullException">If the dimension list or cube info object is a <see langword="null" />
		/// reference.</exception>
		private string CreateMpcAS2000WritebackTableTriggerSql(
			CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList, string writebackTableName)
		{
			if (cubeInfo == null)
			{
				throw new ArgumentNullException("cubeInfo", "The cube information cannot be null.");
			}
			if ((cubeInfo.DimensionList == null) || (cubeInfo.DimensionList.Count < 1))
			{
				throw new ArgumentNullException("cubeInfo",
					"There are no dimensions associated with the cube.");
			}
			if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
			{
				throw new ArgumentNullException("dimensionInfoList",
					"The dimension list cannot be null or empty.");
			}

			StringBuilder query = new StringBuilder();
			// With INSTEAD OF INSERT, the caller's insert itself stores nothing. The trigger's own
			// INSERT into the same table is what stores the row, and SQL Server does not fire the
			// INSTEAD OF trigger again for that statement.
			query.Append("CREATE TRIGGER " + writebackTableName +
				"_ShadowUpdates ON " + writebackTableName +
				" INSTEAD OF INSERT AS" + Environment.NewLine);
			query.Append(Environment.NewLine);

			// No column list is given, so the SELECT below must follow the AS2000 table layout
			// column for column.
			query.Append("INSERT INTO " + writebackTableName + Environment.NewLine);
			query.Append("SELECT w.MS_AUDIT_USER," + Environment.NewLine);
			query.Append("\tw.MS_AUDIT_TIME," + Environment.NewLine);

			//	The layout of the measures:
			//	MS_AUDIT_USER,
			//	MS_AUDIT_TIME,
			//	<col1Name>,
			//	<colNName>,
			//	<measure1Name>,
			//	<measureNName>
			StringBuilder selectClauseForWriteback = new StringBuilder();
			StringBuilder fromClauseForWriteback = new StringBuilder();
			StringBuilder whereClauseForWriteback = new StringBuilder();
			foreach (CubeDimInfo cubeDimInfo in cubeInfo.DimensionList)
			{
				// Append as many columns as there are LEVELS for the dimension shape.
				// Hence, we need the rich *DimensionInfo* object.
				DimensionInfo dimensionInfo = dimensionInfoList.Find(
					new DimensionInfoSearcher(cubeDimInfo.DimensionName).FindDimensionName);
				AppendMpcAS2000WritebackTriggerSqlForWriteback(selectClauseForWriteback,
					fromClauseForWriteback, whereClauseForWriteback, dimensionInfo);
			}
			// Complete the SELECT list and attach the FROM clause content.
			selectClauseForWriteback.Append("," + Environment.NewLine);
			// Measures.
			int measureCount = cubeInfo.MeasureList.Count;
			for (int measureIndex = 0; measureIndex < measureCount; measureIndex++)
			{
				MeasureInfo measureInfo = cubeInfo.MeasureList[measureIndex];
				string measureName = OlapTools.SanitizeSqlObjectName(measureInfo.FactTableColumnName);
				if (String.Compare(measureName, FactTableValueColumnName, StringComparison.OrdinalIgnoreCase) == 0)
				{
					// The Business Layer DLL has sent us the original name of the column in the FACT table.
					// However, this name can be general for all the different languages supported, like ENGLISH,
					// FRENCH, GERMAN etc. and may not match the column in the Writeback table.
					// Hence we need to alias this name with a "known" entity, that is the VALUE column.
					measureName = WritebackTableValueColumnName;
				}
				selectClauseForWriteback.Append("\tw." + measureName);
				if (measureIndex < measureCount - 1)
				{
					selectClauseForWriteback.Append(",");
				}
				selectClauseForWriteback.Append(Environment.NewLine);
			}
			query.Append(selectClauseForWriteback.ToString());

			query.Append("FROM INSERTED w," + Environment.NewLine);
			query.Append(fromClauseForWriteback.ToString() + Environment.NewLine);
			query.Append("WHERE ");
			query.Append(whereClauseForWriteback.ToString() + Environment.NewLine);

			//	Now for the second part, do the same for the Shadow table.
			//	In the insert INTO statement, we need to specify the *Generic Dimension Member Keys*
			//	and not Analysis Services *Member Keys* as we did just now.
			//	Because if we have value = <UvValueStoreKeys, [Submission_Version, Area, Region,
			//	Category, Product, Period], -d1->, Revenue, -m1->, <x1, x2, x3, x4, x5, x6>>, then
			//	on the Shadow Layer, this value store will have to be redefined with generic member keys
			//	<UvValueStoreKeys, [Submission_Version, Area, Region, Category, Product, Period], -d1->,
			//	Revenue, -m1->, <a1, a2, a3, a4, a5, a6>>, which will then get resolved by the MPC Cube
			//	Connector to some sort of standard Analysis Services Member Keys <y1, y2, y3, y4, y5, y6>>.
			//	This way, our Shadow Layer is consistent across platforms, regardless of what Member Key
			//	Scheme the underlying OLAP server uses. In other words, for Analysis Services, our Shadow
			//	Layer value store will always remain <UvValueStoreKeys, [Submission_Version, Area, Region,
			//	Category, Product, Period], -d1->, Revenue, -m1->, <a1, a2, a3, a4, a5, a6>> and for other
			//	servers it will always remain <UvValueStoreKeys, [Submission_Version, Area, Region, Category,
			//	Product, Period], -d1->, Revenue, -m1->, <z1, z2, z3, z4, z5, z6>>, where zi, aj and yk are
			//	all Generic Dimension Member Keys, whilst yk may be some standard Analysis Services Member Key.
			//	Therefore, if we switch from one OLAP server type to another, all we would need to do is to just
			//	recalculate our Shadow Layer value stores above to reflect the necessary standard set of member
			//	keys on the Shadow Layer.
			StringBuilder selectClauseA = new StringBuilder();
			StringBuilder selectClauseB = new StringBuilder();
			StringBuilder insertValuesClause = new StringBuilder();
			// The shadow statement joins differently, with alias 1 only, on MEM_ID, so it needs a
			// fresh WHERE builder.
			whereClauseForWriteback = new StringBuilder();
			foreach (CubeDimInfo cubeDimInfo in cubeInfo.DimensionList)
			{
				// Append as many columns as there are LEVELS for the dimension shape.
				// Hence, we need the rich *DimensionInfo* object.
				DimensionInfo dimensionInfo = dimensionInfoList.Find(
					new DimensionInfoSearcher(cubeDimInfo.DimensionName).FindDimensionName);
				AppendMpcAS2000WritebackTriggerSqlForShadow(selectClauseA, selectClauseB,
					insertValuesClause, whereClauseForWriteback, dimensionInfo);
			}
			// Complete the SELECT list and attach the FROM clause content.
			selectClauseA.Append("," + Environment.NewLine);
			// Measures.
			insertValuesClause.Append(",");
			insertValuesClause.Append(Environment.NewLine);
			for (int measureIndex = 0; measureIndex < measureCount; measureIndex++)
			{
				MeasureInfo measureInfo = cubeInfo.MeasureList[measureIndex];
				string measureName = OlapTools.SanitizeSqlObjectName(measureInfo.FactTableColumnName);
				// The shadow column name is captured before the rename. A measure matching
				// FactTableValueColumnName is read from w.<WritebackTableValueColumnName> but
				// inserted under its sanitized fact column name.
				string aliasedMeasureName = measureName;
				if (String.Compare(measureName, FactTableValueColumnName, StringComparison.OrdinalIgnoreCase) == 0)
				{
					// The Business Layer DLL has sent us the original name of the column in the FACT table.
					// However, this name can be general for all the different languages supported, like ENGLISH,
					// FRENCH, GERMAN etc. and may not match the column in the Writeback table.
					// Hence we need to alias this name with a "known" entity, that is the VALUE column.
					measureName = WritebackTableValueColumnName;
				}

				selectClauseA.Append("\tw." + measureName + " AS " + aliasedMeasureName);
				insertValuesClause.Append("\t" + aliasedMeasureName);
				if (measureIndex < measureCount - 1)
				{
					selectClauseA.Append("," + Environment.NewLine);
					insertValuesClause.Append("," + Environment.NewLine);
				}
			}
			// This completes "SELECT ... FROM INSERTED w,". selectClauseB then lists one dimension
			// table, as alias 1, for each non-"F" dimension.
			selectClauseA.Append(" FROM INSERTED w,");

			// The shadow table name is the base fact table name plus the suffix stored under
			// "Shadow".
			string shadowPartitionNameSuffix = _cubeDefinitionTableNames["Shadow"];
			string shadowTableToBeUsedForDml = cubeInfo.BaseFactTableName + shadowPartitionNameSuffix;
			query.Append(Environment.NewLine);
			query.Append("INSERT INTO " + shadowTableToBeUsedForDml + "(" +
				insertValuesClause.ToString() + ")" + Environment.NewLine);
			query.Append("SELECT " + selectClauseA.ToString() + Environment.NewLine);
			query.Append("\t" + selectClauseB.ToString() + Environment.NewLine);
			query.Append("WHERE ");
			query.Append(whereClauseForWriteback.ToString() + Environment.NewLine);

			return query.ToString();
		}

		/// <summary>
		/// Create <c>INSTEAD OF</c> trigger for the Microsoft SQL Server 2000-based OLAP
		/// writeback table.
		/// </summary>
		/// <param name="selectClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// final SELECT clause part of query should be appended.</param>
		/// <param name="fromClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// FROM clause part of query should be appended.</param>
		/// <param name="whereClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// final WHERE clause part of query should be appended.</param>
		/// <param name="dimensionInfo">The dimension for which the column are to be appended.</param>
		/// <exception cref="System.ArgumentNullException">If all the three string builder objects,
		/// as well as the dimension information object cannot be a <see langword="null" />
		/// reference.</exception>
		/// <exception cref="Ixritra.PM.InvalidEnumValueException">The dimension shape is invalid.</exception>
		private void AppendMpcAS2000WritebackTriggerSqlForWriteback(StringBuilder selectClause,
			StringBuilder fromClause, StringBuilder whereClause, DimensionInfo dimensionInfo)
		{
			if (selectClause == null)
			{
				throw new ArgumentNullException("selectClause", "The SELECT clause cannot be null.");
			}
			if (fromClause == null)
			{
				throw new ArgumentNullException("fromClause",
					"The FROM clause query cannot be null.");
			}
			if (whereClause == null)
			{
				throw new ArgumentNullException("whereClause", "The WHERE clause cannot be null.");
			}
			if (dimensionInfo == null)
			{
				throw new ArgumentNullException("dimensionInfo",
					"The dimension information cannot be null.");
			}

			int startLevel = GetFirstLevel(dimensionInfo);
			int endLevel = GetLastLevel(dimensionInfo);
			string sanitizedDimensionName = OlapTools.SanitizeSqlObjectName(dimensionInfo.Name);
			string selectColumnName = null;
			string selectColumnAlias = null;
			// This counter starts at 1 whatever the first level is. For an "M" dimension with
			// levels 0 to 2, it gives L1_ID AS X_L0, L2_ID AS X_L1 and L3_ID AS X_L2.
			int leafOrPrimaryLevel = 1;
			for (int i = startLevel; i <= endLevel; i++)
			{
				switch (dimensionInfo.Shape)
				{
					case "F":
						// Generic Key = [$$DimName]_L#
						// Physical Table Shadow Column Name = [$$DimName]_L#
						// Physical Table Fract Column Name = [$$DimName]_L#
						selectColumnName = "w." + sanitizedDimensionName + "_L" + i;
						selectColumnAlias = null;
						break;

					case "M":
						// Generic Key = [$$DimName]_L#
						// Physical Table Shadow Column Name = [$$DimName]_L#
						// Physical Table Fract Column Name = [$$DimName]_L#
						selectColumnName = dimensionInfo.TableName + "1.L" + leafOrPrimaryLevel + "_ID";
						selectColumnAlias = sanitizedDimensionName + "_L" + i;
						break;

					case "P":
						// Generic Key = [$$DimName]_L#
						// Physical Table Shadow Column Name = [$$DimName]_L#
						// Physical Table Fract Column Name = [$$DimName]_L#
						// NOTE: For Parent Child dimensions, the name of the column in the (Shadow and Fract) database table
						// is termed in the dimension constants file as MEM_ID_<SANITIZED_DIM_NAME>_L#, but
						// actually for all member key member keys it is always
						// <SANITIZED_DIMENSION_NAME>_L#. The <SANITIZED_DIM_NAME> prefix
						// is simply used to locate the dimension metadata details from the metadata cache.
						selectColumnName = dimensionInfo.TableName + "1.MEM_ID";
						selectColumnAlias = sanitizedDimensionName + "_L" + i;
						break;

					default:
						throw new InvalidEnumValueException("dimensionInfo.Shape",
							dimensionInfo.Shape, typeof(Olap.Constants.DimensionShape));
				} // switch (dimensionInfo.Shape)

				// The first dimension column gets no leading comma because the comma after
				// MS_AUDIT_TIME is already in the query.
				if (selectClause.Length > 0)
				{
					selectClause.Append("," + Environment.NewLine);
				}
				selectClause.Append("\t" + selectColumnName);
				if (! String.IsNullOrEmpty(selectColumnAlias))
				{
					selectClause.Append(" AS " + selectColumnAlias);
				}

				leafOrPrimaryLevel++;
			} // for (int i = startLevel; i <= endLevel; i++)

			if (dimensionInfo.Shape != "F")
			{
				if (fromClause.Length > 0)
				{
					fromClause.Append("," + Environment.NewLine);
				}
				// Two aliases of the same dimension table: alias 2 finds the member by the
				// incoming key, and alias 1 supplies the level IDs that are stored.
				fromClause.Append("\t" + dimensionInfo.TableName + " " +
					dimensionInfo.TableName + "1," + Environment.NewLine);
				fromClause.Append("\t" + dimensionInfo.TableName + " " +
					dimensionInfo.TableName + "2");
			}

			// After the loop, the alias belongs to the last level, so only the last-level column
			// is joined. w.X_L<last> must equal MEM_ID in alias 2, and alias 1 is any row with the
			// same ORIG_MEMBER. An entry with no matching MEM_ID is not stored, and one row is
			// stored for each alias-1 row sharing the name.
			if (! String.IsNullOrEmpty(selectColumnAlias))
			{
				if (whereClause.Length > 0)
				{
					whereClause.Append(" AND " + Environment.NewLine + "\t");
				}
				whereClause.Append("w." + selectColumnAlias);	// e.g. w.PRODUCT_L0
				whereClause.Append(" = ");
				whereClause.Append(dimensionInfo.TableName + "2.MEM_ID");
				whereClause.Append(" AND " + Environment.NewLine);
				whereClause.Append("\t");
				whereClause.Append(dimensionInfo.TableName + "1.ORIG_MEMBER");
				whereClause.Append(" = ");
				whereClause.Append(dimensionInfo.TableName + "2.ORIG_MEMBER");
			}
		}

		/// <summary>
		/// Create <c>INSTEAD OF</c> trigger for the Microsoft SQL Server 2000-based OLAP
		/// writeback table.
		/// </summary>
		/// <param name="selectClauseA">The <see cref="System.Text.StringBuilder" /> object to which the
		/// final SELECT clause part of main query should be appended.</param>
		/// <param name="selectClauseB">The <see cref="System.Text.StringBuilder" /> object to which the
		/// FROM part of secondary query should be appended.</param>
		/// <param name="insertValuesClause">The <see cref="System.Text.StringBuilder" /> object to which
		/// the insert columns part of the (main) insert query should be appended.</param>
		/// <param name="whereClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// final WHERE clause part of query should be appended.</param>
		/// <param name="dimensionInfo">The dimension for which the column are to be appended.</param>
		/// <exception cref="System.ArgumentNullException">If all the string builder objects, as well
		/// as the dimension information object cannot be a <see langword="null" /> reference.</exception>
		/// <exception cref="Ixritra.PM.InvalidEnumValueException">The dimension shape is invalid.</exception>
		private void AppendMpcAS2000WritebackTriggerSqlForShadow(StringBuilder selectClauseA,
			StringBuilder selectClauseB, StringBuilder insertValuesClause, StringBuilder whereClause,
			DimensionInfo dimensionInfo)
		{
			if (selectClauseA == null)
			{
				throw new ArgumentNullException("selectClauseA",
					"The main SELECT clause cannot be null.");
			}
			if (selectClauseB == null)
			{
				throw new ArgumentNullException("selectClauseB",
					"The secondary SELECT clause cannot be null.");
			}
			if (insertValuesClause == null)
			{
				throw new ArgumentNullException("insertValuesClause",
					"The insert values clause cannot be null.");
			}
			if (whereClause == null)
			{
				throw new ArgumentNullException("whereClause", "The WHERE clause cannot be null.");
			}
			if (dimensionInfo == null)
			{
				throw new ArgumentNullException("dimensionInfo",
					"The dimension information cannot be null.");
			}

			string sanitizedDimensionName = OlapTools.SanitizeSqlObjectName(dimensionInfo.Name);
			string selectColumnName = null;
			// The shadow column is the dimension's ColumnName, one per dimension, not one per
			// level.
			string selectColumnAlias = dimensionInfo.ColumnName;
			int leafLevel = GetFirstLevel(dimensionInfo);
			switch (dimensionInfo.Shape)
			{
				case "F":
					// Generic Member Key = [$$DimName]_L#
					// Physical Table Shadow Column Name = [$$DimName]_L#
					// Physical Table Fract Column Name = [$$DimName]_L#
					selectColumnName = "w." + sanitizedDimensionName + "_L" + leafLevel;
					break;

				case "P":
				case "M":
					// Generic Member Key = [$$DimName]_L#
					// Physical Table Shadow Column Name = [$$DimName]_L#
					// Physical Table Fract Column Name = [$$DimName]_L#
					// NOTE: For Parent Child dimensions, the name of the column in the (Shadow and Fract) database table
					// is termed in the dimension constants file as [$$DimName]_L#, but because
					// this time we are taking the Original Names (not the IDs), the name of the figure column data type of
					// the original name column will be the same and we will just extract the original names for this Shadow
					// database table instead of the IDs (as we have already done above).
					selectColumnName = dimensionInfo.TableName + "1.ORIG_MEMBER";
					break;

				default:
					throw new InvalidEnumValueException("dimensionInfo.Shape",
						dimensionInfo.Shape, typeof(Olap.Constants.DimensionShape));
			} // switch (dimensionInfo.Shape)

			if (selectClauseA.Length > 0)
			{
				selectClauseA.Append("," + Environment.NewLine + "\t");
			}
			selectClauseA.Append(selectColumnName +	" AS " + selectColumnAlias);

			if (dimensionInfo.Shape != "F")
			{
				if (selectClauseB.Length > 0)
				{
					selectClauseB.Append("," + Environment.NewLine + "\t");
				}
				// Only alias 1 is used here. The shadow row takes its name from the member whose
				// MEM_ID is the incoming key.
				selectClauseB.Append(dimensionInfo.TableName + " " + dimensionInfo.TableName + "1");
			}

			if (insertValuesClause.Length > 0)
			{
				insertValuesClause.Append("," + Environment.NewLine + "\t");
			}
			insertValuesClause.Append(selectColumnAlias);

			if (dimensionInfo.Shape != "F")
			{
				if (whereClause.Length > 0)
				{
					whereClause.Append(" AND " + Environment.NewLine + "\t");
				}
				int finalLevel = GetLastLevel(dimensionInfo);
				// The join uses the last level's column against MEM_ID of alias 1. An entry whose
				// key matches no MEM_ID is not copied to the shadow table.
				whereClause.Append("w." + sanitizedDimensionName + "_L" + finalLevel);
				whereClause.Append(" = ");
				whereClause.Append(dimensionInfo.TableName + "1.MEM_ID");
			}
		}

		/// <summary>
		/// Create <c>INSTEAD OF</c> trigger for the Microsoft SQL Server 2005-based OLAP
		/// writeback table.
		/// </summary>
		/// <param name="cubeInfo">The cube information.</param>
		/// <param name="dimensionInfoList">The details of the associated cube dimensions, which need not be sorted into any
		/// particular order.</param>
		/// <param name="writebackTableName">The name of the writeback table.</param>
		/// <exception cref="System.ArgumentNullException">If the dimension list or cube info object is a <see langword="null" />
		/// reference.</exception>
		private string CreateMpcAS2005WritebackTableTriggerSql(
			CubeInfo cubeInfo, List<DimensionInfo> dimensionInfoList, string writebackTableName)
		{
			if (cubeInfo == null)
			{
				throw new ArgumentNullException("cubeInfo", "The cube information cannot be null.");
			}
			if ((cubeInfo.DimensionList == null) || (cubeInfo.DimensionList.Count < 1))
			{
				throw new ArgumentNullException("cubeInfo",
					"There are no dimensions associated with the cube.");
			}
			if ((dimensionInfoList == null) || (dimensionInfoList.Count < 1))
			{
				throw new ArgumentNullException("dimensionInfoList",
					"The dimension list cannot be null or empty.");
			}

			StringBuilder query = new StringBuilder();
			query.Append("CREATE TRIGGER " + writebackTableName +
				"_ShadowUpdates ON " + writebackTableName +
				" INSTEAD OF INSERT AS" + Environment.NewLine);
			query.Append(Environment.NewLine);

			//	The layout of the columns:
			//	...<CubeKeys>...,
			//	MS_AUDIT_TIME,
			//	MS_AUDIT_USER
			//	Note that CubeKeys contain both the measures and the cube dim member keys.
			query.Append("INSERT INTO " + writebackTableName + Environment.NewLine);
			query.Append("SELECT ");
			// This counter must reproduce the table's suffixes: measures take 0 to m-1, and the
			// dimension loop below continues from m.
			int finalColumnId = 0;
			int measureCount = cubeInfo.MeasureList.Count;
			for (int i = 0; i < measureCount; i++)
			{
				MeasureInfo measureInfo = cubeInfo.MeasureList[i];
				string measureName = OlapTools.SanitizeSqlObjectName(measureInfo.FactTableColumnName);
				if (finalColumnId > 0)
				{
					query.Append("\t");
				}
				// Every measure line ends in a comma because at least the two audit columns always
				// follow. The first line gets no tab because it follows "SELECT " directly.
				query.Append("w." + measureName + "_" + finalColumnId + "," + Environment.NewLine);
				finalColumnId++;
			}

			StringBuilder selectClauseForWriteback = new StringBuilder();
			StringBuilder fromClauseForWriteback = new StringBuilder();
			StringBuilder whereClauseForWriteback = new StringBuilder();

			int dimCount = cubeInfo.DimensionList.Count;
			for (int i = 0; i < dimCount; i++)
			{
				CubeDimInfo cubeDimInfo = cubeInfo.DimensionList[i];
				// Append as many columns as there are LEVELS for the dimension shape.
				// Hence, we need the rich *DimensionInfo* object.
				DimensionInfo dimensionInfo = dimensionInfoList.Find(
					new DimensionInfoSearcher(cubeDimInfo.DimensionName).FindDimensionName);
				AppendMpcAS2005WritebackTriggerSqlForWriteback(selectClauseForWriteback,
					fromClauseForWriteback, whereClauseForWriteback, dimensionInfo, finalColumnId);
				// The counter advances for every dimension, including "F", so that each dimension
				// keeps the MEM_ID_ suffix the table gave it.
				finalColumnId++;
			}
			selectClauseForWriteback.Append("\tw.MS_AUDIT_TIME_" + finalColumnId + "," +
				Environment.NewLine);
			finalColumnId++;
			selectClauseForWriteback.Append("\tw.MS_AUDIT_USER_" + finalColumnId + Environment.NewLine);
			query.Append(selectClauseForWriteback.ToString());

			query.Append("FROM INSERTED w," + Environment.NewLine);
			query.Append(fromClauseForWriteback.ToString() + Environment.NewLine);
			query.Append("WHERE ");
			query.Append(whereClauseForWriteback.ToString() + Environment.NewLine);

			//	Now for the second part, do the same for the Shadow table. In the insert INTO statement, we need
			//	to specify the generic member names and not the Analysis Services member key IDs -
			//	so the suffixes go away this time, so do the MEM_IDs get named as they
			//	originally had been, that is as the <SANITIZED_DIMENSION_NAME>. Note that we do this for
			//	the Independent MultiLevel, because these dimension shapes do not have MEM_IDs - Analysis
			//	Services convention dictates that the SECOND column of the Independent MultiLevel dimensions
			//	(which has a numeric data type) in any given table be used as the member key:
			//	RegionID|RegionL1_ID|RegionL2_ID|RegionL3_ID|RegionL4_ID...|Region
			//	Year.MonthID|Year.QuarterID|Year.YearID|Year
			//	ProdID|ProdL1_ID|ProdL2_ID|ProdL3_ID|ProdL4_ID...|Prod	
			//	AccID|AcctL1_ID|AcctL2_ID|AcctL3_ID|AcctL4_ID...|Account
			//	Also if a dimension in the layout is an encoded dimension (with Member IDs only), then we do not
			//	want to name that dimension member key because Analysis Services will just ignore the column
			//	anyway, hence every SELECT AS clause will occur in a list which also specifies every dimension
			//	member who will attach directly to any given virtual dimension.
			StringBuilder selectClauseA = new StringBuilder();
			StringBuilder selectClauseB = new StringBuilder();
			//	Although strictly in Analysis Services the following is not required, we
			//	are doing it because it is useful when switching to/from any other OLAP Engine: name this Insert INTO
			//	columns with the generic dimension and measure names and not the Analysis Services
			//	<Sanitized_Dimension_Name>_<Suffix> nomenclature.
			StringBuilder insertValuesClause = new StringBuilder();
			whereClauseForWriteback = new StringBuilder();
			// Reset to the measure count so that the shadow part sees the same MEM_ID_ suffixes as
			// the first statement. With 2 measures, the first dimension is MEM_ID_2 again.
			finalColumnId = cubeInfo.MeasureList.Count;
			foreach (CubeDimInfo cubeDimInfo in cubeInfo.DimensionList)
			{
				// Append as many columns as there are LEVELS for the dimension shape.
				// Hence, we need the rich *DimensionInfo* object.
				DimensionInfo dimensionInfo = dimensionInfoList.Find(
					new DimensionInfoSearcher(cubeDimInfo.DimensionName).FindDimensionName);
				AppendMpcAS2005WritebackTriggerSqlForShadow(selectClauseA, selectClauseB,
					insertValuesClause, whereClauseForWriteback, dimensionInfo, finalColumnId);
				finalColumnId++;
			}
			// Complete the SELECT list
			selectClauseA.Append("," + Environment.NewLine);

			// Measures.
			insertValuesClause.Append("," + Environment.NewLine);
			// Measure suffixes restart at 0, matching the table layout.
			finalColumnId = 0;
			for (int i = 0; i < measureCount; i++)
			{
				MeasureInfo measureInfo = cubeInfo.MeasureList[i];
				string measureName = OlapTools.SanitizeSqlObjectName(measureInfo.FactTableColumnName);
				string aliasedMeasureName = measureName;
				// The shadow column drops the suffix: w.REVENUE_0 AS REVENUE, and REVENUE goes
				// into the column list.
				measureName = measureName + "_" + finalColumnId;
				selectClauseA.Append("\tw." + measureName + " AS " + aliasedMeasureName);
				insertValuesClause.Append("\t" + aliasedMeasureName);
				if (i < measureCount - 1)
				{
					selectClauseA.Append("," + Environment.NewLine);
					insertValuesClause.Append("," + Environment.NewLine);
				}
				finalColumnId++;
			}
			selectClauseA.Append(" FROM INSERTED w,");

			string shadowPartitionNameSuffix = _cubeDefinitionTableNames["Shadow"];
			string shadowTableToBeUsedForDml = cubeInfo.BaseFactTableName + shadowPartitionNameSuffix;
			query.Append(Environment.NewLine);
			query.Append("INSERT INTO " + shadowTableToBeUsedForDml + "(" +
				insertValuesClause.ToString() + ")" + Environment.NewLine);
			query.Append("SELECT " + selectClauseA.ToString() + Environment.NewLine);
			query.Append("\t" + selectClauseB.ToString() + Environment.NewLine);
			query.Append("WHERE ");
			query.Append(whereClauseForWriteback.ToString());

			return query.ToString();
		}

		/// <summary>
		/// Create <c>INSTEAD OF</c> trigger for the Microsoft SQL Server 2005-based OLAP
		/// writeback table.
		/// </summary>
		/// <param name="selectClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// final SELECT clause part of query should be appended.</param>
		/// <param name="fromClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// FROM clause part of query should be appended.</param>
		/// <param name="whereClause">The <see cref="System.Text.StringBuilder" /> object to which the
		/// final WHERE clause part of query should be appended.</param>
		/// <param name="dimensionInfo">The dimension for which the column are to be appended.</param>
		/// <param name="columnIndex">The MEM_ID_# column index into the Analysis Services Writeback
		/// table.</param>
		/// <exception cref="System.ArgumentNullException">If all the three string builder objects,
		/// as well as the dimension information object cannot be a <see langword="null" />
		/// reference.</exception>
		/// <exception cref="Ixritra.PM.InvalidEnumValueException">The dimension shape is invalid.</exception>
		private void AppendMpcAS2005WritebackTriggerSqlForWriteback(StringBuilder selectClause,
			StringBuilder fromClause, StringBuilder whereClause, DimensionInfo dimensionInfo,
			int columnIndex)
		{
			if (selectClause == null)
			{
				throw new ArgumentNullException("selectClause", "The SELECT clause cannot be null.");
			}
			if (fromClause == null)
			{
				throw new ArgumentNullException("fromClause",
					"The FROM clause query cannot be null.");
			}
			if (whereClause == null)
			{
				throw new ArgumentNullException("whereClause", "The WHERE clause cannot be null.");
			}
			if (dimensionInfo == null)
			{
				throw new ArgumentNullException("dimensionInfo",
					"The dimension information cannot be null.");
			}

			int lastLevel = GetLastLevel(dimensionInfo);
			string selectColumnName = null;
			string selectColumnAlias = null;
			switch (dimensionInfo.Shape)
			{
				// Generic Member Key = [$$DimName]_L#
				// Physical Table Shadow Column Name = [$$DimName]_L#
				// Physical Table Fract Column Name = [$$DimName]_L#
				case "F":
					// This is not so much of a "generic key" as this is just the Fact Table
					// as provided by AMO. Hence its name is the same everywhere.
					selectColumnName = "w.MEM_ID_" + columnIndex;
					selectColumnAlias = null;
					break;

				case "M":
					// This is not so much of a "generic key" as this is just the Fact Table
					// as provided by AMO SELECT having the suffix aliase to the member keys.
					selectColumnName = dimensionInfo.TableName +
						"1.L" + dimensionInfo.LevelInfoList.Count + "_ID";
					selectColumnAlias = "MEM_ID_" + columnIndex;					
					break;

				case "P":
					// Although for Analysis Services, the Bridging Table Key are
					// MEM_ID and the data type is an int, let us keep the <SanitizedDimName_LastLevel>
					// as the key for Generic Dimension structure, and let the mappings happen within the
					// MDO for separate MDS servers. 
					selectColumnName = dimensionInfo.TableName + "1.MEM_ID";
					selectColumnAlias = "MEM_ID_" + columnIndex;
					break;

				default:
					throw new InvalidEnumValueException("dimensionInfo.Shape",
						dimensionInfo.Shape, typeof(Olap.Constants.DimensionShape));
			} // switch (dimensionInfo.Shape)

			selectClause.Append("\t" + selectColumnName);
			if (! String.IsNullOrEmpty(selectColumnAlias))
			{
				selectClause.Append(" AS " + selectColumnAlias);
			}
			// Each dimension entry ends in a comma because the caller always appends the two audit
			// columns after the last one.
			selectClause.Append("," + Environment.NewLine);

			// Each non-"F" dimension table is joined twice: alias 2 finds the member by the
			// incoming key, and alias 1 supplies the row with the same original name.
			if (dimensionInfo.Shape != "F")
			{
				if (fromClause.Length > 0)
				{
					fromClause.Append("," + Environment.NewLine);
				}
				fromClause.Append("\t" + dimensionInfo.TableName + " " +
					dimensionInfo.TableName + "1,"	+ Environment.NewLine);
				fromClause.Append("\t" + dimensionInfo.TableName + " " +
					dimensionInfo.TableName + "2");
			}
			if (! String.IsNullOrEmpty(selectColumnAlias))
			{
				if (whereClause.Length > 0)
				{
					whereClause.Append(" AND " + Environment.NewLine + "\t");
				}
				// The incoming key is matched to the member row in alias 2, and alias 1 is any row
				// with the same ORIG_MEMBER. Alias 1 supplies the stored key. Because these are
				// inner joins, an entry whose key matches no MEM_ID is not stored. One row is
				// stored for each alias-1 row that shares the original name.
				whereClause.Append("w." + selectColumnAlias);	// w.PRODUCT_<suffix>
				whereClause.Append(" = ");
				whereClause.Append(dimensionInfo.TableName + "2.MEM_ID");
				whereClause.Append(" AND " + Environment.NewLine);
				whereClause.Append("\t");
				whereClause.Append(dimensionInfo.TableName + "1.ORIG_MEMBER");
				whereClause.Append(" = ");
				whereClause.Append(dimensionInfo.TableName + "2.ORIG_MEMBER");
			}
		}
		#endregion
	}

	#endregion
}
