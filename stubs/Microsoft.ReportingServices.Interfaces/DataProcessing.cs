// Stand-in for the data-processing extension contract of Reporting Services (the report server
// and report designer, which can't be had here). It holds only the members that the
// program's extensions implement; the report server's part is played by the example program.
using System;
using System.Collections;

namespace Microsoft.ReportingServices.Interfaces
{
    /// <summary>An extension that the report server loads and configures.</summary>
    public interface IExtension
    {
        string LocalizedName { get; }
        void SetConfiguration(string configuration);
    }
}

namespace Microsoft.ReportingServices.DataProcessing
{
    public enum CommandBehavior { SingleResult = 0, SchemaOnly = 1 }

    public enum CommandType { Text = 1, StoredProcedure = 4, TableDirect = 512 }

    public interface IDbConnection : IDisposable, Microsoft.ReportingServices.Interfaces.IExtension
    {
        string ConnectionString { get; set; }
        int ConnectionTimeout { get; }
        IDbTransaction BeginTransaction();
        IDbCommand CreateCommand();
        void Open();
        void Close();
    }

    public interface IDbConnectionExtension : IDbConnection
    {
        string Impersonate { set; }
        string UserName { set; }
        string Password { set; }
        bool IntegratedSecurity { get; set; }
    }

    public interface IDbTransaction : IDisposable
    {
        void Commit();
        void Rollback();
    }

    public interface IDbCommand : IDisposable
    {
        string CommandText { get; set; }
        int CommandTimeout { get; set; }
        CommandType CommandType { get; set; }
        IDataParameterCollection Parameters { get; }
        IDbTransaction Transaction { get; set; }
        IDataReader ExecuteReader(CommandBehavior behavior);
        IDataParameter CreateParameter();
        void Cancel();
    }

    public interface IDbCommandAnalysis
    {
        IDataParameterCollection GetParameters();
    }

    public interface IDataParameter
    {
        string ParameterName { get; set; }
        object Value { get; set; }
    }

    public interface IDataParameterCollection : IEnumerable
    {
        int Add(IDataParameter parameter);
    }

    public interface IDataReader : IDisposable
    {
        int FieldCount { get; }
        Type GetFieldType(int fieldIndex);
        string GetName(int fieldIndex);
        object GetValue(int fieldIndex);
        int GetOrdinal(string fieldName);
        bool Read();
    }
}
