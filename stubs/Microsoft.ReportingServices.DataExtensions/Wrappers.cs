// Stand-in for the Reporting Services data-extension wrappers (Microsoft.ReportingServices.DataExtensions,
// part of the report server and report designer, which can't be had here): they let an ADO.NET
// provider (System.Data) serve as a Reporting Services data extension by calling through to it.
// Only the members that the program's extensions use or override.
using System;
using System.Collections;
using RS = Microsoft.ReportingServices.DataProcessing;

namespace Microsoft.ReportingServices.DataExtensions
{
    /// <summary>A wrapper that hands out the ADO.NET connection it stands for.</summary>
    public interface IDbConnectionWrapper
    {
        System.Data.IDbConnection Connection { get; }
    }

    /// <summary>A Reporting Services connection over an ADO.NET connection.</summary>
    public class ConnectionWrapper : RS.IDbConnection
    {
        private readonly System.Data.IDbConnection m_underlying;

        public ConnectionWrapper(System.Data.IDbConnection connection)
        {
            m_underlying = connection;
        }

        public System.Data.IDbConnection UnderlyingConnection
        {
            get { return m_underlying; }
        }

        public virtual string ConnectionString
        {
            get { return m_underlying.ConnectionString; }
            set { m_underlying.ConnectionString = value; }
        }

        public virtual int ConnectionTimeout
        {
            get { return m_underlying.ConnectionTimeout; }
        }

        public virtual string LocalizedName
        {
            get { return null; }
        }

        public virtual void SetConfiguration(string configuration)
        {
        }

        public virtual RS.IDbTransaction BeginTransaction()
        {
            return new TransactionWrapper(m_underlying.BeginTransaction());
        }

        public virtual RS.IDbCommand CreateCommand()
        {
            return new CommandWrapper(m_underlying.CreateCommand());
        }

        /// <summary>Opens the connection on the wrapper's connection string.</summary>
        public virtual void Open()
        {
            string connectionString = ConnectionString;
            if (m_underlying.ConnectionString != connectionString)
                m_underlying.ConnectionString = connectionString;
            m_underlying.Open();
        }

        public virtual void Close()
        {
            m_underlying.Close();
        }

        public virtual void Dispose()
        {
            m_underlying.Dispose();
        }
    }

    /// <summary>A connection wrapper that also takes the report server's credentials.</summary>
    public class ConnectionExtension : ConnectionWrapper, RS.IDbConnectionExtension
    {
        protected string m_connectionString;
        protected string m_userName;
        protected string m_password;
        protected bool m_integratedSecurity;
        protected string m_impersonate;

        public ConnectionExtension(System.Data.IDbConnection connection)
            : base(connection)
        {
        }

        public virtual string Impersonate
        {
            set { m_impersonate = value; }
        }

        public virtual string UserName
        {
            set { m_userName = value; }
        }

        public virtual string Password
        {
            set { m_password = value; }
        }

        public virtual bool IntegratedSecurity
        {
            get { return m_integratedSecurity; }
            set { m_integratedSecurity = value; }
        }

        /// <summary>The connection string with the credentials in it.</summary>
        protected virtual string AppendCredentials()
        {
            return m_connectionString;
        }
    }

    internal class TransactionWrapper : RS.IDbTransaction
    {
        private readonly System.Data.IDbTransaction m_underlying;

        public TransactionWrapper(System.Data.IDbTransaction transaction)
        {
            m_underlying = transaction;
        }

        public void Commit() { m_underlying.Commit(); }
        public void Rollback() { m_underlying.Rollback(); }
        public void Dispose() { m_underlying.Dispose(); }
    }

    /// <summary>A Reporting Services command over an ADO.NET command.</summary>
    public class CommandWrapper : RS.IDbCommand
    {
        private readonly System.Data.IDbCommand m_underlying;
        private readonly ParameterCollectionWrapper m_parameters;

        public CommandWrapper(System.Data.IDbCommand command)
        {
            m_underlying = command;
            m_parameters = new ParameterCollectionWrapper(command.Parameters);
        }

        public System.Data.IDbCommand UnderlyingCommand
        {
            get { return m_underlying; }
        }

        public virtual string CommandText
        {
            get { return m_underlying.CommandText; }
            set { m_underlying.CommandText = value; }
        }

        public virtual int CommandTimeout
        {
            get { return m_underlying.CommandTimeout; }
            set { m_underlying.CommandTimeout = value; }
        }

        public virtual RS.CommandType CommandType
        {
            get { return (RS.CommandType)m_underlying.CommandType; }
            set { m_underlying.CommandType = (System.Data.CommandType)value; }
        }

        public virtual RS.IDataParameterCollection Parameters
        {
            get { return m_parameters; }
        }

        public virtual RS.IDbTransaction Transaction
        {
            get { return null; }
            set { }
        }

        public virtual RS.IDataParameter CreateParameter()
        {
            return new ParameterMultiValueWrapper(m_underlying.CreateParameter());
        }

        public virtual RS.IDataReader ExecuteReader(RS.CommandBehavior behavior)
        {
            return new DataReaderWrapper(m_underlying.ExecuteReader((System.Data.CommandBehavior)behavior));
        }

        public virtual void Cancel()
        {
            m_underlying.Cancel();
        }

        public virtual void Dispose()
        {
            m_underlying.Dispose();
        }

        /// <summary>Keeps the command's parameters and text so that a run cannot change them.</summary>
        protected void SaveCommandObject(out ArrayList parameters, out int parameterCount, out string commandText)
        {
            parameters = new ArrayList(m_underlying.Parameters);
            parameterCount = parameters.Count;
            commandText = m_underlying.CommandText;
        }

        /// <summary>Puts back what SaveCommandObject kept.</summary>
        protected void RestoreCommandObject(ArrayList parameters, int parameterCount, string commandText)
        {
            m_underlying.Parameters.Clear();
            for (int i = 0; i < parameterCount; i++)
                m_underlying.Parameters.Add(parameters[i]);
            m_underlying.CommandText = commandText;
        }
    }

    /// <summary>The command's parameters: each Reporting Services parameter goes to the ADO.NET one it wraps.</summary>
    internal class ParameterCollectionWrapper : RS.IDataParameterCollection
    {
        private readonly System.Data.IDataParameterCollection m_underlying;

        public ParameterCollectionWrapper(System.Data.IDataParameterCollection parameters)
        {
            m_underlying = parameters;
        }

        public int Add(RS.IDataParameter parameter)
        {
            ParameterMultiValueWrapper wrapper = parameter as ParameterMultiValueWrapper;
            if (wrapper != null)
                return m_underlying.Add(wrapper.UnderlyingParameter);
            throw new ArgumentException("The parameter was not made by this command's CreateParameter.", "parameter");
        }

        public IEnumerator GetEnumerator()
        {
            return m_underlying.GetEnumerator();
        }
    }

    /// <summary>A Reporting Services parameter (of one or several report values) over an ADO.NET parameter.</summary>
    public class ParameterMultiValueWrapper : RS.IDataParameter
    {
        private readonly System.Data.IDataParameter m_underlying;

        public ParameterMultiValueWrapper(System.Data.IDataParameter parameter)
        {
            m_underlying = parameter;
        }

        public System.Data.IDataParameter UnderlyingParameter
        {
            get { return m_underlying; }
        }

        public virtual string ParameterName
        {
            get { return m_underlying.ParameterName; }
            set { m_underlying.ParameterName = value; }
        }

        public virtual object Value
        {
            get { return m_underlying.Value; }
            set { m_underlying.Value = value; }
        }
    }

    /// <summary>A Reporting Services data reader over an ADO.NET data reader.</summary>
    public class DataReaderWrapper : RS.IDataReader
    {
        private readonly System.Data.IDataReader m_underlying;

        public DataReaderWrapper(System.Data.IDataReader reader)
        {
            m_underlying = reader;
        }

        public virtual int FieldCount { get { return m_underlying.FieldCount; } }
        public virtual Type GetFieldType(int fieldIndex) { return m_underlying.GetFieldType(fieldIndex); }
        public virtual string GetName(int fieldIndex) { return m_underlying.GetName(fieldIndex); }
        public virtual object GetValue(int fieldIndex) { return m_underlying.GetValue(fieldIndex); }
        public virtual int GetOrdinal(string fieldName) { return m_underlying.GetOrdinal(fieldName); }
        public virtual bool Read() { return m_underlying.Read(); }
        public virtual void Dispose() { m_underlying.Dispose(); }
    }
}
