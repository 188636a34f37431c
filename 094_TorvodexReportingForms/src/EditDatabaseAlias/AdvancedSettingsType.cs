/*
 * Keys for the rows of the advanced database-alias settings; AdvancedSettingsAlea builds and
 * validates its rows by switching on them.
 */
namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal enum AdvancedSettingsType
  {
    ConnectionTimeout = 0,
    CommandTimeout = 1,
    CustomProperties = 2,
    KeepAlive = 3,
    UniqueNameStyle = 4,
    ExposePlaceHolderMember = 5,
    ExecutionLocation = 6,
    LanguageIdentifier = 7,
    ASProviderVersion = 8,
    AdminServerLocation = 9,
    Provider = 10,
    CASServer = 11,
    CASPort = 12,
    LDAPServer = 13,
    LDAPPort = 14,
    MeasureDimension = 15,
    AcceptSelfCertificate = 16,
    Port = 17,
    Secured = 18,
    DbType = 19
  }
}
