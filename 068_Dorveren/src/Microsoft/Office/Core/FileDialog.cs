namespace Microsoft.Office.Core {
    using System.Reflection;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Only the members this code calls are declared; with TypeIdentifier the runtime treats this
    /// as the suite's own type, so the GUID must stay exact.
    /// </summary>
    [ComImport()]
    [Guid("000C0362-0000-0000-C000-000000000046")]
    [DefaultMember("Item")]
    [TypeIdentifier()]
    public interface FileDialog : Microsoft.Office.Core._IMsoDispObj {
        
        void _VtblGap1_6();
        
        string Title {
            [DispId(1610809348)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
    
            [DispId(1610809348)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        void _VtblGap2_6();
        
        string InitialFileName {
            [DispId(1610809356)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
    
            [DispId(1610809356)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        void _VtblGap3_3();
        
        /// <summary>
        /// Calls bind by vtable slot: the gap methods stand for the members not declared here,
        /// the base interface's Application and Creator first.
        /// </summary>
        [DispId(1610809361)]
        int Show();
    }
}
