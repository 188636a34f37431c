using System;
using System.Runtime.InteropServices;
using System.Security;

using Torvodex.Reporting.Common;
using Torvodex.Common.Controls;
using Torvodex.Reporting.Forms.Resources;

namespace SharedNetwork
{
    /// <summary>
    /// Wraps the NetAPI32 enumeration of network computers and their shares. The buffers the API
    /// returns are always released in finally blocks.
    /// </summary>
    public sealed class NetworkBrowser
    {
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        [CLSCompliant(false)]
        public struct _SHARE_INFO_1
        {
            [MarshalAs(UnmanagedType.LPWStr)]
            internal string shi2_netname;
            internal int shi2_type;
            [MarshalAs(UnmanagedType.LPWStr)]
            internal string shi2_remark;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        [CLSCompliant(false)]
        public struct _SERVER_INFO_101
        {
            internal int sv101_platform_id;

            [MarshalAs(UnmanagedType.LPWStr)]
            internal string sv101_name;

            internal int sv101_version_major;

            internal int sv101_version_minor;

            internal int sv101_type;

            [MarshalAs(UnmanagedType.LPWStr)]
            internal string sv101_comment;
        }

        /// <summary>
        /// Level 101 returns an array of SERVER_INFO_101, which matches _SERVER_INFO_101.
        /// </summary>
        [DllImport("Netapi32", CharSet = CharSet.Auto, SetLastError = true), SuppressUnmanagedCodeSecurity]
        public static extern int NetServerEnum(
            string ServerName,
            int dwLevel,
            ref IntPtr pBuf,
            int dwPrefMaxLen,
            out int dwEntriesRead,
            out int dwTotalEntries,
            int dwServerType,
            string domain,// null for login domain
            out int dwResumeHandle
            );

        [DllImport("Netapi32", CharSet = CharSet.Auto, SetLastError = true), SuppressUnmanagedCodeSecurity]
        public static extern int NetShareEnum(
             [In, MarshalAs(UnmanagedType.LPWStr)] string servername,
             int level,
             ref IntPtr bufptr,
             // pointer to returned information
             int prefmaxlen,
             // maximum length, in bytes, of returned data
             out int entriesread,
             // pointer to a value that receives the count of elements actually enumerated
             out int totalentries,// pointer to a value that receives the total number of entries that could have been enumerated
             out int resume_handle
             // pointer to a value that contains a resume handle
             //  which is used to continue an existing server search
             );

        [DllImport("Netapi32",   SetLastError = true), SuppressUnmanagedCodeSecurity]

        // Description: The NetApiBufferFree function frees the memory that the NetApiBufferAllocate function allocates. 
        // Calling NetApiBufferFree also frees the memory that other network management functions use internally to return management information. 
        public static extern int NetApiBufferFree(IntPtr pBuf);
        // Parameters: pBuf [in] Pointer to the buffer to be freed.This buffer must have been allocated by a previous call to the NetApiBufferAllocate function or returned by a network management function. 
        // It is also acceptable to pass a NULL pointer to this function. Return Values: If the function succeeds, the return value is NERR_Success.


        IApplicationContext appContext;
        public NetworkBrowser(IApplicationContext context)
        {
            appContext = context;
        }

        public System.Collections.Generic.List<SharedComputerInfo> GetNetworkComputers()
        {
            System.Collections.Generic.List<SharedComputerInfo> netView = new System.Collections.Generic.List<SharedComputerInfo>();
            int workstationType = 1;
            int serverType = 2;
            IntPtr buffer = new IntPtr();
            IntPtr tmpBuffer = new IntPtr();
            int entriesRead = 0;
            int totalEntries = 0;
            int resHandle = 0;
            int structSize = Marshal.SizeOf(typeof(_SERVER_INFO_101));

            try
            {
                // A preferred length of -1 asks the API to allocate all the data at once. The
                // filter 1 | 2 selects workstations and servers.
                int ret = NetServerEnum(
                    null,
                    101,
                    ref buffer,
                    -1,
                    out entriesRead,
                    out totalEntries,
                    workstationType | serverType,
                    null,
                    out resHandle);

                // Any nonzero return, including the more-data code, yields an empty list and not
                // null. Null is returned only when an exception is thrown.
                if (ret == 0)
                {
                    // The loop is bounded by totalEntries, not entriesRead. The two are equal when
                    // the whole set was returned in one buffer.
                    for (int i = 0; i < totalEntries; i++)
                    {
                        // ToInt64 keeps the pointer arithmetic correct in both 32-bit and 64-bit
                        // processes.
                        tmpBuffer = new System.IntPtr(buffer.ToInt64() + (i * structSize));
                        _SERVER_INFO_101 svrInfo = (_SERVER_INFO_101)Marshal.PtrToStructure(tmpBuffer, typeof(_SERVER_INFO_101));
                        netView.Add(new SharedComputerInfo(svrInfo.sv101_name, svrInfo.sv101_type, svrInfo.sv101_comment, this));
                    }
                }
                return netView;
            }
            catch (Exception)
            {
                if (appContext != null)
                {
                    appContext.Messages.Information(Strings.UIOpenSave_INFO_NetworkError);
                }
                return null;
            }
            finally
            {
                // The buffer is freed even when enumeration fails. Passing a null pointer to
                // NetApiBufferFree is acceptable.
                NetApiBufferFree(buffer);
            }
        }

        public System.Collections.ArrayList GetSharedFolders(string serverName)
        {

            System.Collections.ArrayList netView = new System.Collections.ArrayList();
            IntPtr buffer = new IntPtr();
            IntPtr tmpBuffer = new IntPtr();
            int entriesRead = 0;
            int totalEntries = 0;
            int resHandle = 0;
            int structSize = Marshal.SizeOf(typeof(_SHARE_INFO_1));

            try
            {
                int ret = NetShareEnum(serverName, 1, ref buffer, -1, out entriesRead, out totalEntries, out resHandle);
                if (ret == 0)
                {
                    for (int i = 0; i < totalEntries; i++)
                    {
                        tmpBuffer = new System.IntPtr(buffer.ToInt64() + (i * structSize));
                        _SHARE_INFO_1 svrInfo = (_SHARE_INFO_1)Marshal.PtrToStructure(tmpBuffer, typeof(_SHARE_INFO_1));
                        // Share names ending in "$" are administrative or hidden shares, such as
                        // C$ or IPC$, and are left out of the list.
                        if (!svrInfo.shi2_netname.EndsWith("$"))
                        {
                            netView.Add(new SharedResourcesInfo(svrInfo.shi2_netname, svrInfo.shi2_type, svrInfo.shi2_remark));
                        }
                    }
                }
                return netView;
            }
            catch (Exception)
            {
                if (appContext != null)
                {
                    appContext.Messages.Information(Strings.UIOpenSave_INFO_ConnectionServerFail, serverName);
                }
                // Callers must handle a null result, which is distinct from an empty list of
                // shares.
                return null;
            }
            finally
            {
                NetApiBufferFree(buffer);
            }
        }
        //Description: Retrieves information about each shared resource on a server.
        //Return Value : If the function succeeds, the return value is NERR_Success.
        //Parameters: Parameter      Description 
        //servername [in] Pointer to a constant string that specifies the DNS or NetBIOS name of the remote server on which the function is to execute.
        // If this parameter is NULL, the local computer is used.
        //level [in] Specifies the information level of the data requested. This parameter can be one of the following values. Value   Meaning
        //  0  Return information about the shared resource name.
        //  1  Return information about the shared resource name, type, remark, and permissions.
        //  2  Return information about the shared resource name, type, remark, and permissions.In addition, this level returns the maximum number of concurrent connections to the shared resource, the path for the shared resource, and the local username in use by the shared resource.
        //  501  Return information about the shared resource name, type, and remark.Also, this level returns information specific to the Macintosh(R)(MAC) server volume. 
        //  502  Return information about the shared resource name, type, remark, permissions, maximum number of uses, current number of uses, local path, and password.
        //    In addition, this level returns information specific to the MAC server volume.
        //  503  Return information about the shared resource name, type, remark, permissions, maximum number of uses, current number of uses, local path, and password.This level is valid only on Microsoft(R) Windows NT(R).In addition, this level returns information specific to the MAC server volume.
        //  1005  Return information about the shared resource name, type, remark, permissions, maximum number of uses, current number of uses, local path, and password.This level is valid only on Windows NT.In addition, this level returns information specific to the MAC server volume.Also, this level returns whether the MAC server volume uses a file ID database and whether to build the volume.
        //bufptr [out] Pointer to a buffer that receives the information. The format of this data depends on the value of the level parameter.
        //   This buffer is allocated by the system and must be freed using the NetApiBufferFree function.Note that you must free the buffer even if the function fails with ERROR_MORE_DATA.
        //prefmaxlen [in] Specifies the preferred maximum length, in bytes, of returned data.If you specify MAX_PREFERRED_LENGTH, the function allocates the amount of memory required for the data. If you specify another value in this parameter, it can restrict the number of bytes that the function returns.If the buffer size is insufficient to hold all entries, the function returns ERROR_MORE_DATA.See Network Management Function Buffers and Network Management Function Buffer Lengths for more information.
        //entriesread [out] Pointer to a value that receives the count of elements actually enumerated. 
        //   totalentries[out] Pointer to a value that receives the total number of entries that could have been enumerated. 
        //   resume_handle[in, out] Pointer to a value that contains a resume handle which is used to continue an existing share search.
        //  The handle should be zero on the first call and left unchanged for subsequent calls. If resume_handle is NULL, no resume handle is stored.
        //  Windows NT 4.0 and earlier : The server returns ERROR_EXTENDED_ERROR. 
        //         Use NetGetExtendedError to retrieve the unique value of ERROR_MORE_DATA set by the server, and restart the enumeration.
        //  Remarks : This function requires Computer Browser service and the Server service. 
        //           NetShareEnum will fail if the Server service is stopped even if the Computer Browser service is started. 

    }

    /// <summary>
    /// One computer found by NetServerEnum. Its shares are fetched lazily on first access.
    /// </summary>
    public class SharedComputerInfo
    {
        NetworkBrowser netBrowser;
        string computerName;
        int type;//WORKSTATION = 1, SERVER = 2
        string comment;
        System.Collections.ArrayList listSharedInfo;
        System.Net.IPHostEntry hostEntry;

        public SharedComputerInfo(string name, int type, string comment, NetworkBrowser nb)
        {
            netBrowser = nb;
            computerName = name;
            this.type = type;
            this.comment = comment;
            try
            {
                // A DNS lookup runs synchronously in the constructor, once per enumerated
                // computer, so this can block on a slow resolver. On failure a placeholder entry
                // that carries the name and empty address and alias arrays is used.
                hostEntry = System.Net.Dns.GetHostEntry(computerName);
            }
            catch
            {
                hostEntry = new System.Net.IPHostEntry();
                hostEntry.AddressList = new System.Net.IPAddress[0];
                hostEntry.Aliases = new string[0];
                hostEntry.HostName = computerName;
            }
        }

        public string ComputerName { get { return computerName; } }

        public string Comment { get { return comment; } }

        public string Type
        {
            get
            {
                // The workstation bit is tested first, so a machine that has both bits set reports
                // as a workstation.
                if ((type & 1) == 1)
                    return Strings.UIOpenSave_SharedItems_Workstation;
                else if ((type & 2) == 2)
                    return Strings.UIOpenSave_SharedItems_Server;
                return Strings.UIOpenSave_SharedItems_Invalid;
            }
        }

        public System.Collections.ArrayList SharedResources
        {
            get
            {
                // The shares are cached after the first call. A null result from a failed lookup
                // is not cached, so the next access retries.
                if (listSharedInfo == null)
                {
                    listSharedInfo = netBrowser.GetSharedFolders(computerName);
                }
                return listSharedInfo;
            }
        }

        public System.Net.IPHostEntry HostEntry
        {
            get
            {
                try
                {
                    if (this.hostEntry == null)
                    {
                        hostEntry = System.Net.Dns.GetHostEntry(computerName);
                    }
                }
                catch (Exception)
                {
                    // The fallback sets empty address and alias arrays, so callers can enumerate
                    // them without a null check.
                    hostEntry = new System.Net.IPHostEntry();
                    hostEntry.AddressList = new System.Net.IPAddress[0];
                    hostEntry.Aliases = new string[0];
                    hostEntry.HostName = computerName;
                }
                return hostEntry;
            }
        }

        public NetworkBrowser NetBrowser { get { return netBrowser; } }
    }

    public class SharedResourcesInfo
    {
        string netName;
        int type;
        string comment;

        public SharedResourcesInfo(string name, int type, string comment)
        {
            netName = name;
            this.type = type;
            this.comment = comment;
        }

        public string SharedName { get { return netName; } }

        public string Comment { get { return comment; } }

        public string Type
        {
            get
            {
                // Only the low values 0 to 3 are recognised. A type that carries extra flag bits
                // in its high bits falls through to "invalid".
                switch (type)
                {
                    case 0: return Strings.UIOpenSave_SharedItems_Disk;
                    case 1: return Strings.UIOpenSave_SharedItems_Print;
                    case 2: return Strings.UIOpenSave_SharedItems_CharDevice;
                    case 3: return Strings.UIOpenSave_SharedItems_IPC;
                }
                return Strings.UIOpenSave_SharedItems_Invalid;
            }
        }
    }
}
