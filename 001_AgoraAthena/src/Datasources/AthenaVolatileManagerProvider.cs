namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Provides access to an <see cref="AthenaVolatileManager"/>
    /// </summary>
    public interface AthenaVolatileManagerProvider
    {
        /// <summary>
        /// Provides access to an <see cref="AthenaVolatileManager"/>.
        /// </summary>
        /// <value>Instance of <see cref="AthenaVolatileManager"/>.</value>
        AthenaVolatileManager VolatileManager
        {
            // Read only access to the shared volatile manager.
            get;
        }
    }
}
