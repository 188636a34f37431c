using System.Data.Common;
using Agora.Gateway;
using System.Security.Cryptography;


namespace Agora.DataProvider.V20
{
  /// <summary>
  /// The Vision provider is a namespace into its own datasource for the .net framework.
  /// It can be accessed through the DBProviderFactories class once it is registered as 
  /// a DBProvider.
  /// Once you get hold of this factory you can demand it to produce instances of the 
  /// connection, command, dataadapter and database of the Vision namespace.
  /// </summary>
  public class LsAgProviderFactory : DbProviderFactory
  {
    public static readonly LsAgProviderFactory Instance;

    static LsAgProviderFactory()
    {
      if (Instance == null)
      {
        Instance = new LsAgProviderFactory();
      }
    }

    public override DbConnection CreateConnection()
    {
        return new LsAgConnection20();
    }

    public override DbDataSourceEnumerator CreateDataSourceEnumerator()
    {
        return base.CreateDataSourceEnumerator();
    }

    public override DbCommand CreateCommand()
    {
        return new LsAgCommand20();
    }

    public override DbConnectionStringBuilder  CreateConnectionStringBuilder()
    {
        return new LsAgConnectionStringBuilder20();
    }

    public override DbParameter CreateParameter()
    {
        return new LsAgParameter20();
    }

    public override DbDataAdapter CreateDataAdapter()
    {
        return new LsAgDataAdapter();
    }
  }
}
