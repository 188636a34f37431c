using System;
using System.Runtime.InteropServices;


namespace FendeZo
{
    /// <summary>
    /// The basic interface all data objects and data collections must implement.
    /// </summary>
    [Guid("4259724A-88F0-4f48-A746-AF97611FCD09"),
        System.ComponentModel.Description("The basic interface all data objects and data collections must implement. "),
        InterfaceType(ComInterfaceType.InterfaceIsDual),
        System.Runtime.InteropServices.ComVisible(false)]
    public interface ITreeBase
    {
        /// <summary>
        /// Get the identification for this object which is
        /// unique and used for access to the data with the servers.
        /// </summary>
        [System.Runtime.InteropServices.ComVisible(false)]
        Guid Identification();

        /// <summary>
        /// Get the object type.
        /// </summary>
        [System.Runtime.InteropServices.ComVisible(false)]
        string ObjectType();       
    }
}
