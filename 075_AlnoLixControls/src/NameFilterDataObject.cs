/*
 * Holds five name patterns (manual user, Windows user, Windows group, manual group and role) as a
 * mutable value object, each starting as "*". Callers build it through the parameterless
 * constructor, CreateDefault or the five-argument constructor, then read or replace patterns
 * through the properties; no pattern is checked or normalised.
 */
namespace AlnoLix.Controls
{
    public class NameFilterDataObject
    {
        /// <summary>
        /// Field initialisers give every pattern "*", so the parameterless constructor already
        /// yields the default state.
        /// </summary>
        private string m_strManualUserNamePattern = "*";
        private string m_strWindowsUserNamePattern = "*";
        private string m_strWindowsGroupNamePattern = "*";
        private string m_strManualGroupNamePattern = "*";
        private string m_strRolePattern           = "*";

        /// <summary>
        /// Produces the same state as the parameterless constructor.
        /// </summary>
        public static NameFilterDataObject CreateDefault()
        {
            return new NameFilterDataObject("*", "*", "*", "*","*");
        }

        public NameFilterDataObject() { }

        /// <summary>
        /// Arguments map by position, so swapping two would silently cross the filters; a null
        /// argument replaces the "*" default unchanged.
        /// </summary>
        public NameFilterDataObject(string manualUserNamePattern, 
                                    string windowsUserNamePattern, 
                                    string windowsGroupNamePattern, 
                                    string manualGroupNamePattern,
                                    string RoleNamePattern)
        {
            m_strManualUserNamePattern      = manualUserNamePattern;
            m_strWindowsUserNamePattern     = windowsUserNamePattern;
            m_strWindowsGroupNamePattern    = windowsGroupNamePattern;
            m_strManualGroupNamePattern = manualGroupNamePattern;
            m_strRolePattern = RoleNamePattern;
        }

        public string ManualUserNamePattern
        {
            get { return m_strManualUserNamePattern; }
            set { m_strManualUserNamePattern = value; }
        }

        public string WindowsUserNamePattern
        {
            get { return m_strWindowsUserNamePattern; }
            set { m_strWindowsUserNamePattern = value; }
        }

        public string WindowsGroupNamePattern
        {
            get { return m_strWindowsGroupNamePattern; }
            set { m_strWindowsGroupNamePattern = value; }
        }

        public string ManualGroupNamePattern
        {
            get { return m_strManualGroupNamePattern; }
            set { m_strManualGroupNamePattern = value; }
        }

        /// <summary>
        /// Backed by m_strRolePattern, whose name differs from the property's.
        /// </summary>
        public string RoleNamePattern
        {
            get { return m_strRolePattern; }
            set { m_strRolePattern = value; }
        }


    }
}
