using Agora.Athena.Datasources;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Allows access to an <see cref="AthenaFormatManager"/>
    /// <seealso cref="AthenaFormatManager"/>
    /// </summary>
    public interface AthenaFormatManagerProvider
    {


        /// <summary>
        /// Provides access to an <see cref="AthenaFormatManager"/>
        /// </summary>
        /// <value>Instance of <see cref="AthenaFormatManager"/></value>
        AthenaFormatManager FormatManager
        {
            // Read only. Callers share the provider's manager and do not replace it.
            get;
        }
    }
}
