using System;
using System.Collections;
using System.Collections.Generic;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>A database type registered for relational aliases (its name, caption and description).</summary>
    public interface IDatabaseProviderType
    {
        Guid ID { get; }
        string UniqueName { get; set; }
        string Caption { get; set; }
        string Description { get; set; }
        bool Update();
        bool Delete();
    }

    /// <summary>The credentials one user keeps for a database alias.</summary>
    public interface IDatabaseAliasUserSettings
    {
        string UserName { get; set; }
        string Password { get; set; }
        /// <summary>Whether the alias is logged in when the user's session connects its databases.</summary>
        bool Connect { get; set; }
        /// <summary>Whether a user name is kept, so the alias can log in without asking.</summary>
        bool HasSufficientLoginInfo { get; }
    }

    /// <summary>The connection settings of a database alias.</summary>
    public interface IDatabaseAliasSettings
    {
        bool KeepConnectionAlive { get; set; }
        bool AcceptSelfSignedCertificate { get; set; }
        int LanguageIdentifier { get; set; }
    }

    /// <summary>Settings of an Alea alias: its port and whether the connection is secured.</summary>
    public interface IAleaSettings : IDatabaseAliasSettings
    {
        bool Secured { get; set; }
        int Port { get; set; }
    }

    /// <summary>Settings of an Analysis Services alias.</summary>
    public interface IASSettings : IDatabaseAliasSettings
    {
        int CommandTimeOut { get; set; }
        UniqueNameStyleType UniqueNameStyle { get; set; }
        bool ExposePlaceHolderMembers { get; set; }
        ExecutionLocationType ExecutionLocation { get; set; }
        ASVersion ASVersion { get; set; }
    }

    /// <summary>Settings of a relational alias: the database type it connects to.</summary>
    public interface IRelationalSettings : IDatabaseAliasSettings
    {
        IDatabaseProviderType ProviderType { get; set; }
    }

    /// <summary>An alias of a relational database, whose settings are stored with it.</summary>
    public interface IRelationalDatabaseAlias : IDatabaseAlias
    {
        IDatabaseAliasSettings Settings { get; }
        bool Update();
    }

    /// <summary>How Analysis Services builds member unique names.</summary>
    public enum UniqueNameStyleType
    {
        Default = 0,
        KeyPath = 1,
        NamePath = 2,
        Version7X = 3,
        Unknown = 255
    }

    /// <summary>Where Analysis Services executes queries.</summary>
    public enum ExecutionLocationType
    {
        Default = 0,
        ClientSide = 2,
        ServerSide = 3,
        Unknown = 255
    }

    /// <summary>The Analysis Services provider version an alias connects with.</summary>
    public enum ASVersion
    {
        Default,
        AS2000,
        AS2005,
        AS2008
    }

    /// <summary>Default values of new aliases.</summary>
    public static class DatabaseAliasDefaults
    {
        public const int AleaPort = 7777;
        public const int AleaSecuredPort = 7778;
    }

    /// <summary>A level of a hierarchy.</summary>
    public interface ILevel : INamedObject
    {
        int Number { get; }
        long Cardinality { get; }
        /// <summary>The hierarchy the level belongs to.</summary>
        IHierarchy Parent { get; }
    }

    public interface ILevels : IEnumerable
    {
        int Count { get; }
    }
}

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>The settings of any alias, where its kind keeps them (relational aliases do).</summary>
    public static class DatabaseAliasSettingsAccess
    {
        extension(IDatabaseAlias alias)
        {
            public IDatabaseAliasSettings Settings
            {
                get
                {
                    IRelationalDatabaseAlias withSettings = alias as IRelationalDatabaseAlias;
                    return withSettings != null ? withSettings.Settings : null;
                }
            }
        }
    }
}
