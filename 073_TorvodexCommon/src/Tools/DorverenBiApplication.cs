/*
 * Describes one known application by id, name, description, realm and type, and decides whether a
 * running process belongs to it. Equality and hashing use only Id, so two descriptions with the
 * same Guid are equal whatever their names. IsMyProcess first checks the process name, then checks
 * the required hosting assemblies against the process's loaded modules and the current AppDomain.
 * In that second check an assembly must carry the public key of this assembly, which the static
 * constructor reads once.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Collections.Generic;

namespace Torvodex.Common.Tools
{
    public sealed class DorverenBiApplication
    {
        private static byte[] _publicKey;
        private List<string> _processNames;
        private List<string> _hostingAssemblies;

        static DorverenBiApplication()
        {
            _publicKey = typeof(DorverenBiApplication).Assembly.GetName().GetPublicKey();
        }

        internal DorverenBiApplication(Guid id, string name, string description, DorverenBiApplicationRealm realm,
            DorverenBiApplicationType type, List<string> processNames, List<string> hostingAssemblies)
        {
            Id = id;
            Name = name;
            Description = description;
            Realm = realm;
            Type = type;
            _processNames = processNames;
            _hostingAssemblies = hostingAssemblies;
        }

        #region Public members
        public Guid Id { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
        public DorverenBiApplicationRealm Realm { get; private set; }
        public DorverenBiApplicationType Type { get; private set; }
        public IEnumerable<string> ProcessNames { get { return _processNames; } }
        #endregion

        #region Public overrides members
        public override string ToString()
        {
            return Name;
        }
        #endregion

        #region Public overrides members
        public override bool Equals(object obj)
        {
            var other = obj as DorverenBiApplication;
            if (other == null)
                return false;
            if (ReferenceEquals(this, other))
                return true;
            return Id == other.Id;
        }

        public override int GetHashCode()
        {
            return Id.GetHashCode();
        }

        /// <summary>
        /// Handles null: two nulls are equal, one null is unequal, and otherwise Id decides through
        /// Equals.
        /// </summary>
        public static bool operator ==(DorverenBiApplication a, DorverenBiApplication b)
        {
            if (ReferenceEquals(a, null) && ReferenceEquals(b, null))
                return true;
            if (ReferenceEquals(a, null) || ReferenceEquals(b, null))
                return false;
            return a.Equals(b);
        }

        public static bool operator !=(DorverenBiApplication a, DorverenBiApplication b)
        {
            return !(a == b);
        }
        #endregion
        
        /// <summary>
        /// The process name must first match one of the names, ignoring case; ProcessName carries
        /// no file extension.
        /// </summary>
        internal bool IsMyProcess(Process process)
        {
            if (!_processNames.Any(name => string.Compare(process.ProcessName, name, true) == 0))
                return false;
            if (_hostingAssemblies != null)
            {
                // Works on a copy so removals leave the stored list unchanged. An entry is dropped
                // when a module of the process has that name, ignoring case; module names include
                // the extension, so an entry like "Host.dll" can match here.
                var assemblies = new List<string>(_hostingAssemblies);
                assemblies.RemoveAll(assembly =>
                {
                    return process.Modules.Cast<ProcessModule>().Any(m => string.Compare(m.ModuleName, assembly, true) == 0);
                });
                if (assemblies.Count > 0)
                {
                    // Remaining entries are dropped when this AppDomain holds an assembly of that
                    // simple name, compared case-sensitively, with the same public key as this
                    // assembly. Example: with entries "A.dll" and "B", where the process loads
                    // a.dll and this domain holds B with the same key, none remain and the result
                    // is true.
                    var currentAssemblies = AppDomain.CurrentDomain.GetAssemblies();
                    assemblies.RemoveAll(assembly =>
                    {
                        return currentAssemblies.Any(asm => string.Compare(assembly, asm.GetName().Name) == 0 && _publicKey.SequenceEqual(asm.GetName().GetPublicKey()));
                    });
                }
                // Any unmatched entry means the process is not this application; a null list skips
                // the assembly checks entirely.
                if (assemblies.Count > 0)
                {
                    return false;
                }
            }
            return true;
        }
    }
}
