/*
 * Identifier for command-line arguments that can serve as a registry key and is compared by its
 * string, case-sensitively. Instances come from Create, which returns null for null, empty or
 * whitespace text, from FromArgument, or from Empty.
 */
using System;
using Torvodex.Common.Tools.CliTools.Registry;

namespace Torvodex.Common.Tools.CliTools.Common
{
    [System.Diagnostics.DebuggerDisplay("ArgId={_id}")]
    public class ArgId : IRegistryKey
    {
        /// <summary>
        /// This is the only instance with empty text, since Create refuses it.
        /// </summary>
        public static readonly ArgId Empty = new ArgId(string.Empty);
        private const bool CmpIgnoreCase = false;
        private readonly string _id;

        private ArgId(string id)
        {
            _id = id;
        }

        public string AsString
        {
            get { return _id; }
        }

        public static ArgId Create(string id)
        {
            ArgId instance = null;
            if (!string.IsNullOrWhiteSpace(id))
            {
                instance = new ArgId(id);
            }
            return instance;
        }

        /// <summary>
        /// Reads the public field named ID from the given type. It throws NotImplementedException
        /// when the field is missing, and the cast throws when the field holds something other than
        /// an ArgId.
        /// </summary>
        public static ArgId FromArgument(Type t)
        {
            var argIdField = t.GetField("ID");
            if (argIdField == null)
            {
                throw new NotImplementedException("The field 'ID' must be implemented on type Argument.");
            }
            return (ArgId) argIdField.GetValue(t);
        }

        public override bool Equals(object obj)
        {
            var other = obj as ArgId;
            if (other == null)
            {
                return false;
            }
            // CmpIgnoreCase is false, so "Help" and "help" are different ids.
            return string.Compare(_id, other._id, CmpIgnoreCase) == 0;
        }

        public override int GetHashCode()
        {
            return _id.GetHashCode();
        }
    }
}
