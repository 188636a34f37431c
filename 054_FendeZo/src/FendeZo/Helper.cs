using System;
using System.ComponentModel;
using System.DirectoryServices;
using System.Runtime.InteropServices;
using System.Collections;
using Torvodex.Win32.Security;
using System.Text;



namespace FendeZo
{

    [ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual),
    Description("This class contains just helper methods.")]
    [GuidAttribute("69281F48-BF1E-4959-9610-946C533EA22B")]
    public class Helper
    {
        private const string PATH_HEADER = "WinNT://";    // header of every active directory path
        private const string PATH_HEADERSHORT = "WinNT:";    // short header of every active directory path

        private const string PATH_SEPERATOR = @"/";    // seperator inside a path

        private const string PATH_USERTRAILER = ",user";    // user trailer
        private const string PATH_GROUPTRAILER = ",group";    // group trailer
        private const string DOMAIN_SEPERATOR = @"\";    // the domain - user/group seperator


        public Helper()
        {
            
        }
        
        /// <summary>
        /// get the unique windows SID of the domain user. Method returns SID or empty string.
        /// </summary>
        /// <param name="Name"></param>
        /// <returns></returns>
        [Description("get the unique windows SID of the domain user. Method returns SID or empty string.")]
        [DispId(300001)]
        public string GetSIDDomainUserName(string Name)
        {
            string sID = string.Empty;

            try
            {
                string strPath = ConvertCanonicalToPath(Name) + PATH_USERTRAILER;   // build path from name

                // The constructor never returns null and does not bind; a missing object fails
                // only when GetMemberSID reads the entry, which sends control into the catch and
                // the group path.
                DirectoryEntry entry=new DirectoryEntry(strPath, null,null,AuthenticationTypes.ReadonlyServer);

                try
                {
                    if (entry != null)
                    {
                        sID = GetMemberSID(entry);
                    }
                    else
                    {
                        strPath = ConvertCanonicalToPath(Name) + PATH_GROUPTRAILER;   // build path from name
                        entry=new DirectoryEntry(strPath, null,null,AuthenticationTypes.ReadonlyServer);
                        if (entry != null)
                        {
                            sID = GetMemberSID(entry);
                        }
                    }
                }
                catch (Exception)
                {
                    // Fallback when binding as a user fails: the same name is retried with the
                    // group trailer. A failure here reaches the outer catch and gives an empty
                    // string.
                    strPath = ConvertCanonicalToPath(Name) + PATH_GROUPTRAILER;   // build path from name
                    entry = new DirectoryEntry(strPath, null, null, AuthenticationTypes.ReadonlyServer);
                    if (entry != null)
                    {
                        sID = GetMemberSID(entry);
                    }
                }
            }
            catch (Exception)
            {
                sID = string.Empty;
            }


            // May also be null, when the entry is neither a User nor a Group, or is a BUILTIN or
            // NT AUTHORITY local group.
            return sID;
        }

        /// <summary>
        /// get the list of windows groups for a single windows user. In case of error exception is thrown
        /// </summary>
        /// <param name="Name"></param>
        /// <returns>return list of groups</returns>
        [Description("get the list of windows groups for a single windows user. In case of error exception is thrown")]
        [DispId(300002)]
        public string[] GetGroupNames(string Name)
        {
            // A SortedList returns names in sorted order, but Add throws on a duplicate name,
            // which ends the whole call with an exception.
            SortedList lGroupNames = new SortedList();

            try
            {
                string strPath = ConvertCanonicalToPath(Name) + PATH_USERTRAILER;   // build path from name

                DirectoryEntry entry = new DirectoryEntry(strPath,null,null,AuthenticationTypes.ReadonlyServer);

                if (entry != null)
                {
                    // Calls the ADSI Groups method through late binding; the result is enumerated
                    // as an IEnumerable of native group objects.
                    object obGroups = entry.Invoke("Groups");

                    // loop through all groups of the user
                    foreach (object ob in (IEnumerable)obGroups)
                    {
                        DirectoryEntry memberEntry = new DirectoryEntry(ob);

                        // search for machine local groups.
                        if (IsLocal(memberEntry.Path))
                        {
                            // split path into name and machine name
                            string name = this.ConvertPathToName(memberEntry.Path);
                            string machineName = this.ConvertPathToMachine(memberEntry.Path);

                            // Local groups are resolved through Sid, which returns the account's
                            // canonical name instead of the machine path.
                            Sid sid = new Sid(name, machineName);

                            if (sid.IsValid)
                            {
                                lGroupNames.Add(sid.CanonicalName, sid.CanonicalName);
                            }
                        }

                        // search for all other groups the object is member of
                        else
                        {
                            string name = this.ConvertPathToCanonical(memberEntry.Path);

                            lGroupNames.Add(name, name);
                        }

                    }
                }
            }
            catch (Exception x)
            {
                // Rethrowing this way resets the stack trace to this method.
                throw x;
            }

            // Copies the values out in key order, so the result is sorted without duplicates.
            string[] strResults = new string[lGroupNames.Count];

            for (int i = 0; i < lGroupNames.Count; i++)
            {
                strResults[i ] = (string)lGroupNames.GetByIndex(i);
            }
            return strResults;
        }

        #region helper methods

        /// <summary>
        /// returns the objec sid of a directory entry object.
        /// </summary>
        /// <param name="entry"></param>
        /// <returns></returns>
        private string GetMemberSID(DirectoryEntry entry)
        {
            string sID = null;

            if (entry != null)
            {
                // The schema class names compared here are case-sensitive: "User" and "Group" must
                // match exactly.
                if (entry.SchemaClassName == "User")
                {
                    // local user
                    if (this.IsLocal(entry.Path))
                    {
                        // split path into name and machine name
                        string name = this.ConvertPathToName(entry.Path);
                        string machineName = this.ConvertPathToMachine(entry.Path);

                        Sid sid = new Sid(name, machineName);

                        if (sid.IsValid)
                        {
                            sID = sid.SidString;
                        }
                    }

                    // domain user
                    else
                    {
                        // get canonical name
                        string name = this.ConvertPathToCanonical(entry.Path);

                        PropertyCollection pcoll = entry.Properties;
                        // Domain accounts carry their binary SID in objectSid, which is converted
                        // to the "S-1-5-..." string form below.
                        object obVal = pcoll["objectSid"].Value; // gives byte array

                        sID = ConvertByteToStringSid((byte[])obVal);
                    }
                }

                if (entry.SchemaClassName == "Group")
                {
                    // local group
                    if (this.IsLocal(entry.Path))
                    {
                        // split path into name and machine name
                        string name = this.ConvertPathToName(entry.Path);
                        string machineName = this.ConvertPathToMachine(entry.Path);

                        Sid sid = new Sid(name, machineName);

                        if (sid.IsValid)
                        {
                            // Well-known built-in groups give null rather than a SID.
                            switch (sid.DomainName)
                            {
                                case "BUILTIN":
                                case "NT AUTHORITY":
                                    break;

                                default:
                                    sID = sid.SidString;
                                    break;

                            }
                        }
                    }

                    // domain group
                    else
                    {
                        // get canonical name
                        string name = this.ConvertPathToCanonical(entry.Path);

                        PropertyCollection pcoll = entry.Properties;
                        object obVal = pcoll["objectSid"].Value; // gives byte array

                        sID = ConvertByteToStringSid((byte[])obVal);
                    }
                }
            }

            return sID;
        }

        /// <summary>
        /// Builds the SDDL string: revision, authority, then sub-authorities. For example revision
        /// 1, authority 5, sub-authorities 21 and 500 give "S-1-5-21-500".
        /// </summary>
        private string ConvertByteToStringSid(Byte[] sidBytes)
        {
            StringBuilder strSid = new StringBuilder();
            strSid.Append("S-");

            try
            {
                // Add SID revision.
                strSid.Append(sidBytes[0].ToString());

                // Bytes 2 to 7 are the SID authority value, big-endian.
                if (sidBytes[2] != 0 ||
                    sidBytes[3] != 0)
                {
                    String strAuth = String.Format("0x{0:x2}{1:x2}{2:x2}{3:x2}{4:x2}{5:x2}",
                        (Int16)sidBytes[2],
                        (Int16)sidBytes[3],
                        (Int16)sidBytes[4],
                        (Int16)sidBytes[5],
                        (Int16)sidBytes[6],
                        (Int16)sidBytes[7]);
                    strSid.Append("-");
                    strSid.Append(strAuth);
                }
                else
                {
                    // This branch reads the low four authority bytes 4 to 7 big-endian, such as 5
                    // giving "5".
                    Int64 iVal = ((Int64)sidBytes[4] << 24) +
                                 ((Int64)sidBytes[5] << 16) +
                                 ((Int64)sidBytes[6] << 8) +
                                 (Int64)sidBytes[7];


                    strSid.Append("-");
                    strSid.Append(iVal.ToString());
                }

                //Get sub authority count...
                int iSubCount = Convert.ToInt32(sidBytes[1]);
                int iSubAuthOffset = 0;
                //Loop through Sub Auths...
                for (int iSubCounter = 0; iSubCounter < iSubCount; iSubCounter++)
                {
                    //Each sub auth is 32 bits, or 4 bytes, which makes the offset
                    //8 + (<subauth#> * 4)
                    iSubAuthOffset = 8 + (iSubCounter * 4);

                    // break here to avoid blowing up on this BYTE beyond boundaries
                    if (iSubAuthOffset >= sidBytes.Length)
                    {
                        break;
                    }

                    uint iSubAuth = BitConverter.ToUInt32(sidBytes, iSubAuthOffset);
                    strSid.Append("-");
                    strSid.Append(iSubAuth.ToString());
                }

            }
            catch (Exception)
            {
                // intentionally left blank
            }

            return strSid.ToString();
        }

        /// <summary>
        /// converts canonical name to windows path (WinNT://) name
        /// </summary>
        /// <param name="CanonicalName">canonical name</param>
        /// <returns>path name</returns>
        private string ConvertCanonicalToPath(string CanonicalName)
        {
            string Name = CanonicalName;
            Name = PATH_HEADER + Name.Replace(@"\", PATH_SEPERATOR);
            return Name;
        }

        /// <summary>
        /// converts a path to canonical name.
        /// </summary>
        /// <param name="Path">names path</param>
        /// <returns>canonical name</returns>
        private string ConvertPathToCanonical(string Path)
        {
            string Name = string.Empty;

            if (Path.StartsWith(PATH_HEADER))
            {
                Name = Path.Substring(PATH_HEADER.Length);

                Name = Name.Replace(PATH_SEPERATOR, DOMAIN_SEPERATOR);
            }

            // The user and group trailers are each stripped at most once, user first.
            if (Name.EndsWith(PATH_USERTRAILER))
            {
                Name = Name.Substring(0, Name.Length - PATH_USERTRAILER.Length);
            }

            if (Name.EndsWith(PATH_GROUPTRAILER))
            {
                Name = Name.Substring(0, Name.Length - PATH_GROUPTRAILER.Length);
            }

            return Name;
        }

        /// <summary>
        /// tests if this windows group is local. returns true or false.
        /// </summary>
        /// <param name="Path">path name</param>
        /// <returns>true if local</returns>
        private bool IsLocal(string Path)
        {
            string Name = string.Empty;

            if (Path.StartsWith(PATH_HEADER))
            {
                Name = Path.Substring(PATH_HEADER.Length);

                Name = Name.Replace(PATH_SEPERATOR, DOMAIN_SEPERATOR);
                int firstSeparator = Name.IndexOf(DOMAIN_SEPERATOR);
                int lastSeparator = Name.LastIndexOf(DOMAIN_SEPERATOR);

                return (firstSeparator != lastSeparator);
            }

            return false;
        }

        /// <summary>
        /// Takes the middle segment of a three-part path; callers only use it after IsLocal
        /// returned true.
        /// </summary>
        private string ConvertPathToMachine(string Path)
        {
            string Name = string.Empty;

            if (Path.StartsWith(PATH_HEADER))
            {
                Name = Path.Substring(PATH_HEADER.Length);

                Name = Name.Replace(PATH_SEPERATOR, DOMAIN_SEPERATOR);
                int firstSeparator = Name.IndexOf(DOMAIN_SEPERATOR);
                int lastSeparator = Name.LastIndexOf(DOMAIN_SEPERATOR);

                return Name.Substring(firstSeparator + 1, lastSeparator - firstSeparator - 1);

            }

            return Name;
        }


        /// <summary>
        /// Takes everything after the last "/", and drops a ",user" or ",group" trailer if one is
        /// present.
        /// </summary>
        private string ConvertPathToName(string Path)
        {
            string Name = string.Empty;

            if (Path.StartsWith(PATH_HEADER))
            {
                int i = Path.LastIndexOf(PATH_SEPERATOR);

                Name = Path.Substring(i + 1);

                if (Name.EndsWith(PATH_USERTRAILER))
                {
                    Name = Name.Substring(0, Name.Length - PATH_USERTRAILER.Length);
                }
                else if (Name.EndsWith(PATH_GROUPTRAILER))
                {
                    Name = Name.Substring(0, Name.Length - PATH_GROUPTRAILER.Length);
                }
            }

            return Name;
        }
        #endregion
    }
}
