using System;
using System.IO;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.OlapObjectModel.ClientCache
{
    /// <summary>The client cache of member data read from OLAP servers, per user, alias and dimension.</summary>
    public abstract class Cache
    {
        public abstract void Put(CachedContext context, string data);

        /// <summary>The data kept for the context, or null.</summary>
        public abstract string Get(CachedContext context);

        /// <summary>Whether the cache keeps data.</summary>
        public abstract bool Active { get; }

        /// <summary>Removes the cached objects whose last use the predicate picks; the number removed.</summary>
        public abstract int RemoveUnusedObjects(Func<DateTime, bool> lastUsed);
    }

    /// <summary>
    /// Keeps the cached data as files in a folder (one file per user, alias and dimension), while
    /// the subsystem's callback enables the client cache.
    /// </summary>
    internal sealed class FileSystemCache : Cache
    {
        private readonly IApplicationLog log;
        private readonly IOlapSubSystemCallback callback;
        private readonly string directory;

        public FileSystemCache(IApplicationLog log, IOlapSubSystemCallback callback, string directory)
        {
            this.log = log;
            this.callback = callback;
            this.directory = directory;
        }

        public override void Put(CachedContext context, string data)
        {
            if (!callback.ClientCacheEnabled)
            {
                return;
            }
            try
            {
                Directory.CreateDirectory(directory);
                File.WriteAllText(PathOf(context), data);
            }
            catch (IOException e)
            {
                log.Write(LogId.OlapSubSystem, e);
            }
        }

        public override string Get(CachedContext context)
        {
            string path = PathOf(context);
            return callback.ClientCacheEnabled && File.Exists(path) ? File.ReadAllText(path) : null;
        }

        public override bool Active
        {
            get { return callback.ClientCacheEnabled; }
        }

        public override int RemoveUnusedObjects(Func<DateTime, bool> lastUsed)
        {
            if (!Directory.Exists(directory))
            {
                return 0;
            }
            int count = 0;
            foreach (string path in Directory.GetFiles(directory, "*.cache"))
            {
                if (!lastUsed(File.GetLastWriteTime(path)))
                {
                    continue;
                }
                try
                {
                    File.Delete(path);
                    count++;
                }
                catch (IOException e)
                {
                    log.Write(LogId.OlapSubSystem, e);
                }
            }
            return count;
        }

        private string PathOf(CachedContext context)
        {
            CachedDimensionContext dimension = context as CachedDimensionContext;
            string name = context.UserName + "_" + context.Alias + (dimension == null ? "" : "_" + dimension.Dimension);
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                name = name.Replace(c, '_');
            }
            return Path.Combine(directory, name + ".cache");
        }
    }
}
