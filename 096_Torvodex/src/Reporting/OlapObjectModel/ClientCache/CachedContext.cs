namespace Torvodex.Reporting.OlapObjectModel.ClientCache
{
    /// <summary>
    /// Base for client-cache keys, identified by user and alias.
    /// </summary>
    public abstract class CachedContext
    {
        /// <summary>
        /// Gets or sets the name of the user.
        /// </summary>
        /// <value>The name of the user.</value>
        public string UserName { get; set; }

        public string Alias { get; set; }
    }

    /// <summary>
    /// Narrows the cache context to a single dimension.
    /// </summary>
    public class CachedDimensionContext : CachedContext
    {
        public string Dimension { get; set; }
    }
}
