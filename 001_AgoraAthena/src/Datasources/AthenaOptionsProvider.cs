/*
 * Interface that exposes a read-only AthenaOptions instance to its callers.
 */
using Agora.Athena.Options;

namespace Agora.Athena.Datasources
{
    public interface AthenaOptionsProvider
    {
       AthenaOptions AthenaOptions
        {
            get;
        }

    }
}
