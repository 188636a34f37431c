/*
 * Identifies a context object by a type and a Guid, and converts that pair to and from text.
 * ToString always writes the form "10$" plus a four-letter type code plus "#" plus the Guid. Parse
 * also accepts two other forms: an "OBJ000"-prefixed form that has a type digit and an optional
 * bracketed suffix, and a "$"-first form that uses spelled-out type names. Equality compares the
 * type and the Guid. FindContextObject routes a lookup to the project subsystem that owns each
 * type.
 */
using System;
using System.Collections.Generic;
using AlnoLix.ObjectModel;

namespace Torvodex.Reporting.Common
{
    /// <summary>
    /// This class represents context object id.
    /// </summary>
    public class ContextObjectID
    {
        /// <summary>
        /// A shared instance with type None and Guid.Empty, returned by Empty.
        /// </summary>
        private static ContextObjectID empty = new ContextObjectID(ContextObjectType.None, Guid.Empty);
        
        /// <summary>
        /// The version number that ToString writes. Parse declares a local of the same name, which
        /// hides this field inside Parse.
        /// </summary>
        private static int version = 10;
        
        /// <summary>
        /// The length of a Guid in its default hyphenated text form (36 characters). Parse reads
        /// exactly this many characters after the separator.
        /// </summary>
        private static int guidStrSize = Guid.Empty.ToString().Length;
        
        /// <summary>
        /// Each of these four-letter codes maps to one ContextObjectType in both GetContextType
        /// overloads.
        /// </summary>
        private static string typeNone = "UNKN";
        
        private static string typeVariable = "PVAR";
        
        private static string typeList = "PLST";
        
        private static string typeString = "PSTR";
        
        private static string typeDatabaseAlias = "PDBA";
        
        private static string typeHiearchy = "PHIE";
        
        private static string typeFolder = "CFLD";
        
        private static string typeReport = "CREP";
        
        private static string typeReportVariable = "RVAR";
        
        private static string typeReportList = "RLST";
        
        private static string typeListView = "RLVW";
        
        private static string typeHyperBlock = "RHPB";
        
        private static string typePointOfView = "RPOV";
        
        /// <summary>
        /// The specific error messages are appended after this one, separated by a space.
        /// </summary>
        private static string argumentError = "Not a valid object identifier.";
        
        private static string objectTypeError = "Unknown object type.";
        
        private static string objectTypeFormatError = "Object type format error.";
        
        private static string guidFormatError = "Guid format error.";

        private static string versionFormatError = "Version format error.";
        
        private Guid id;
        
        private ContextObjectType type;

        public ContextObjectID()
        {
            id = Guid.Empty;
            type = ContextObjectType.None;
        }
        
        public ContextObjectID(ContextObjectType _type, Guid _id)
        {
            type = _type;
            id = _id;
        }
        
        /// <summary>
        /// Throws ArgumentException on malformed text. Any characters after the Guid are ignored,
        /// because the parsed length is discarded.
        /// </summary>
        public ContextObjectID(string idAsString)
        {
            int length;
            Parse(idAsString, out type, out id, out length);
        }
        
        public static ContextObjectID Empty
        {
            get { return empty; }
        }
        
        public ContextObjectType Type
        {
            get { return type; }
        }
        
        public Guid ID
        {
            get { return id; }
        }

        /// <summary>
        /// Hierarchy is not counted as global, even though FindContextObject looks it up in the
        /// same Olap subsystem as List and DatabaseAlias.
        /// </summary>
        public bool IsGlobal
        {
            get { return (type == ContextObjectType.List || type == ContextObjectType.Variable ||
                    type == ContextObjectType.DatabaseAlias || type == ContextObjectType.String); }
        }
        
        public override string ToString()
        {
            // Example: a Variable becomes "10$PVAR#" followed by the 36-character Guid.
            return string.Format("{0}${1}#{2}", version, GetContextType(type), id);
        }

        public override bool Equals(object obj)
        {
            return obj is ContextObjectID ? this == (ContextObjectID)obj : false;
        }

        public override int GetHashCode()
        {
            // Hashing only the id stays consistent with ==, because equal instances always share
            // an id.
            return id.GetHashCode();
        }

        public static bool operator ==(ContextObjectID a, ContextObjectID b)
        {
            // Reference checks come first, so two nulls compare equal and a single null compares
            // unequal, without any member access.
            if (object.ReferenceEquals(a, b))
                return true;

            if (object.ReferenceEquals(a, null) || object.ReferenceEquals(b, null))
                return false;

            if (a.id != b.id || a.type != b.type)
                return false;

            return true;
        }
        
        public static bool operator !=(ContextObjectID a, ContextObjectID b)
        {
            return !(a == b);
        }
        
        public IContextObject FindContextObject(IProject project)
        {
            return FindContextObject(project, null);
        }

        /// <summary>
        /// Types that cannot be found in a subsystem, such as None, return null. Only the Reporting
        /// lookup receives the optional context argument.
        /// </summary>
        public IContextObject FindContextObject(IProject project, IContextObject context)
        {
            switch (type)
            {
                case ContextObjectType.String:
                case ContextObjectType.Variable:
                    return project.SubSystems[SubSystemType.Common].ContextObjects.Find(this);
                case ContextObjectType.DatabaseAlias:
                case ContextObjectType.List:
                case ContextObjectType.Hierarchy:
                    return project.SubSystems[SubSystemType.Olap].ContextObjects.Find(this);
                case ContextObjectType.Report:
                case ContextObjectType.PointOfView:
                case ContextObjectType.ReportVariable:
                case ContextObjectType.ReportList:
                case ContextObjectType.ListView:
                case ContextObjectType.HyperBlock:
                case ContextObjectType.Folder:
                    return project.SubSystems[SubSystemType.Reporting].ContextObjects.Find(this, context);
                default:
                    return null;
            }
        }

        public ContextObjectID Clone()
        {
            return new ContextObjectID(type, id);
        }
        
        /// <summary>
        /// For the "OBJ000" form. Receives the text before "$", and the seventh character must be a
        /// digit in {1, 2, 3, 5}. Example: "OBJ0002" gives Variable. A shorter string, a non-digit
        /// or any other digit throws.
        /// </summary>
        private static ContextObjectType GetContextTypeVer5Old(string s)
        {
            if (s.Length < 7)
                throw new ArgumentException(argumentError + " " + objectTypeError);

            int t = -1;
            try { t = Convert.ToInt32(s.Substring(6, 1)); }
            catch { throw new ArgumentException(argumentError + " " + objectTypeError); }

            ContextObjectType type = ContextObjectType.None;
            switch (t)
            {
                case 1:
                    type = ContextObjectType.List;
                    break;
                case 2:
                    type = ContextObjectType.Variable;
                    break;
                case 3:
                    type = ContextObjectType.PointOfView;
                    break;
                case 5:
                    type = ContextObjectType.ListView;
                    break;
                default:
                    throw new ArgumentException(argumentError + " " + objectTypeError);
            }

            return type;
        }

        /// <summary>
        /// For "$"-first input with no version number. Names are compared case-insensitively, and
        /// any name outside these five throws.
        /// </summary>
        private static ContextObjectType GetContextTypeVer5(string s)
        {
            ContextObjectType type = ContextObjectType.None;

            if (string.Compare(s, "Variable", true) == 0)
                type = ContextObjectType.Variable;
            else if (string.Compare(s, "List", true) == 0)
                type = ContextObjectType.List;
            else if (string.Compare(s, "ListView", true) == 0)
                type = ContextObjectType.ListView;
            else if (string.Compare(s, "HyperBlock", true) == 0)
                type = ContextObjectType.HyperBlock;
            else if (string.Compare(s, "POV", true) == 0)
                type = ContextObjectType.PointOfView;
            else
                throw new ArgumentException(argumentError + " " + objectTypeError);
            
            return type;
        }

        /// <summary>
        /// An unrecognised code does not throw. Like "UNKN" and "NONE", it yields None.
        /// </summary>
        private static ContextObjectType GetContextType(string s)
        {
            if (string.Compare(s, typeDatabaseAlias, true) == 0)
                return ContextObjectType.DatabaseAlias;
            if (string.Compare(s, typeHiearchy, true) == 0)
                return ContextObjectType.Hierarchy;
            if (string.Compare(s, typeString, true) == 0)
                return ContextObjectType.String;
            if (string.Compare(s, typeVariable, true) == 0)
                return ContextObjectType.Variable;
            if (string.Compare(s, typeList, true) == 0)
                return ContextObjectType.List;
            if (string.Compare(s, typeFolder, true) == 0)
                return ContextObjectType.Folder;
            if (string.Compare(s, typeReport, true) == 0)
                return ContextObjectType.Report;
            if (string.Compare(s, typePointOfView, true) == 0)
                return ContextObjectType.PointOfView;
            if (string.Compare(s, typeReportVariable, true) == 0)
                return ContextObjectType.ReportVariable;
            if (string.Compare(s, typeReportList, true) == 0)
                return ContextObjectType.ReportList;
            if (string.Compare(s, typeListView, true) == 0)
                return ContextObjectType.ListView;
            if (string.Compare(s, typeHyperBlock, true) == 0)
                return ContextObjectType.HyperBlock;
            if (string.Compare(s, typeNone, true) == 0 || string.Compare(s, "NONE", true) == 0)
                return ContextObjectType.None;
            return ContextObjectType.None;
        }

        /// <summary>
        /// The inverse of the string overload. Any value without a case is written as "UNKN".
        /// </summary>
        private static string GetContextType(ContextObjectType t)
        {
            switch (t)
            {
                case ContextObjectType.DatabaseAlias:
                    return typeDatabaseAlias;
                case ContextObjectType.Hierarchy:
                    return typeHiearchy;
                case ContextObjectType.String:
                    return typeString;
                case ContextObjectType.Variable:
                    return typeVariable;
                case ContextObjectType.List:
                    return typeList;
                case ContextObjectType.Folder:
                    return typeFolder;
                case ContextObjectType.Report:
                    return typeReport;
                case ContextObjectType.PointOfView:
                    return typePointOfView;
                case ContextObjectType.ReportVariable:
                    return typeReportVariable;
                case ContextObjectType.ReportList:
                    return typeReportList;
                case ContextObjectType.ListView:
                    return typeListView;
                case ContextObjectType.HyperBlock:
                    return typeHyperBlock;
                case ContextObjectType.None:
                    return typeNone;
                default:
                    return typeNone;
            }
        }

        /// <summary>
        /// Example: "10$PVAR#" plus a Guid. Here pos=2 and numPos=7, so the type text is "PVAR",
        /// the Guid starts at index 8, and length becomes 44. With "OBJ0002$" plus a Guid, the type
        /// comes from the digit before "$" and the Guid starts right after "$".
        /// </summary>
        private static void Parse(string s, out ContextObjectType type, out Guid id, out int length)
        {
            type = ContextObjectType.None;
            id = Guid.Empty;
            length = 0;
            
            if (string.IsNullOrEmpty(s))
                throw new ArgumentException(argumentError);

            int pos = s.IndexOf('$');
            if (pos < 0)
                throw new ArgumentException(argumentError);

            bool vwerOld = false;
            int version = 5;
            int numPos = -1;

            // In this form "$" serves as the separator before the Guid, so no "#" is looked for.
            if (s.StartsWith("OBJ000", StringComparison.Ordinal))
            {
                vwerOld = true;
                numPos = pos;
            }
            else
            {
                numPos = s.IndexOf('#');
                // A "#" must exist after the "$".
                if (numPos < 0 || pos > numPos)
                    throw new ArgumentException(argumentError);

                // When "$" is the first character, no version is read and it stays 5. That value
                // selects the spelled-out type names below.
                if (pos > 0)
                {
                    try
                    {
                        version = Convert.ToInt32(s.Substring(0, pos));
                        // Any explicit version under 10 is raised to 10, so every explicit version
                        // uses the four-letter codes.
                        if (version < 10)
                        {
                            version = 10;
                        }
                    }
                    catch { throw new ArgumentException(argumentError + " " + versionFormatError); }
                }
            }

            if (vwerOld)
            {
                string t = s.Substring(0, pos);
                type = GetContextTypeVer5Old(t);
            }
            else
            {
                pos++;
                string t = s.Substring(pos, numPos - pos);
                if (version == 5)
                {
                    type = GetContextTypeVer5(t);
                }
                else
                {
                    if (t.Length != 4)
                        throw new ArgumentException(argumentError + " " + objectTypeFormatError);
                    type = GetContextType(t);
                }
            }

            numPos++;
            // Too few characters or non-hex text makes the Guid constructor or Substring throw.
            // Either way, the caller gets an ArgumentException with the Guid format message.
            try { id = new Guid(s.Substring(numPos, guidStrSize)); }
            catch { throw new ArgumentException(argumentError + " " + guidFormatError); }

            // Length is the index just past the Guid. It lets a caller continue reading a longer
            // string after the identifier.
            length = numPos + guidStrSize;

            if (vwerOld)
            {
                // Old-form ids may carry a "[...]" suffix right after the Guid. It is counted in
                // length only when a closing bracket follows.
                if (s.Length > length)
                {
                    pos = length;
                    if (s[pos] == '[')
                    {
                        numPos = s.IndexOf(']', pos);
                        if (numPos > pos)
                            length = numPos + 1;
                    }
                }
            }
        }
        
        public static ContextObjectID Parse(string s)
        {
            ContextObjectType t;
            Guid g;
            int length;
            Parse(s, out t, out g, out length);
            return new ContextObjectID(t, g);
        }
        
        /// <summary>
        /// The length output reports how many leading characters of s the identifier took up.
        /// </summary>
        public static ContextObjectID Parse(string s, out int length)
        {
            ContextObjectType t;
            Guid g;
            Parse(s, out t, out g, out length);
            return new ContextObjectID(t, g);
        }
    }
}
