/*
 * Fills a DataSet from a command whose reader is an LsAgDataReader20. Fill(DataSet) replaces all
 * of the set's tables with one table built by Reader2Table and returns its row count. The
 * remaining overrides defer to DbDataAdapter, and event raising is turned off.
 */
using System.Data.Common;
using System.Data;

namespace Agora.DataProvider.V20
{
    class LsAgDataAdapter : DbDataAdapter
    {
        public LsAgDataAdapter()
        {
        }

        public override int Fill(DataSet dataSet)
        {
            
            dataSet.Tables.Clear();
            // The cast throws if SelectCommand returns any other reader type.
            DataTable table = ((LsAgDataReader20)SelectCommand.ExecuteReader()).Reader2Table();
            dataSet.Tables.Add(table);
            // The number of rows in the added table is returned.
            return table.Rows.Count;
        }

        protected override int Fill(DataTable dataTable, IDataReader dataReader)
        {
            return base.Fill(dataTable, dataReader);
        }

        protected override DataTable[] FillSchema(DataSet dataSet, SchemaType schemaType, string srcTable, IDataReader dataReader)
        {
            return base.FillSchema(dataSet, schemaType, srcTable, dataReader);
        }

        protected override bool CanRaiseEvents
        {
            get
            {
                return false;
            }
        }
    }
}
