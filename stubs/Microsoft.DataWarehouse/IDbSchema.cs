// Stand-in for the schema contract of the business-intelligence designers' data-source-view
// designer (Microsoft.DataWarehouse.Design, which can't be had here): a provider's schema source,
// asked for the schema collections of its connection.
using System.Data;
using System.Data.Common;

namespace Microsoft.DataWarehouse.Design
{
    public interface IDbSchema
    {
        DbConnection DbConnection { get; set; }
        DataTable GetSchema();
        DataTable GetSchema(string collectionName);
        DataTable GetSchema(string collectionName, string[] restrictionValues);
        void Dispose();
    }
}
