using Agora.Athena.Functions.SQS;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Defines access to an <see cref="AthenaFunctionSQSCache"/>
    /// </summary>
    /// <seealso cref="AthenaFunctionSQSCache"/>
    public interface AthenaSQSCacheProvider
    {
        /// <summary>
        /// Provides access to an <see cref="AthenaFunctionSQSCache"/>
        /// </summary>
        /// <value>Instance of <see cref="AthenaFunctionSQSCache"/></value>
        AthenaFunctionSQSCache SQSCache
        {
            get;
        }

        /// <summary>
        /// Reports whether the cache should be used at all. It is a separate flag from SQSCache.
        /// </summary>
        bool IsSQSCacheEnabled { get; }
        /// <summary>
        /// Credentials are supplied by the provider and are read only here.
        /// </summary>
        string SQSUserName { get; }
        string SQSPassword { get; }
    }
}
