namespace Microsoft.Office.Core {
    using System.Runtime.InteropServices;


    /// <summary>
    /// The base dispatch interface of the suite's objects; none of its members is called here.
    /// </summary>
    [ComImport()]
    [Guid("000C0300-0000-0000-C000-000000000046")]
    [TypeIdentifier()]
    public interface _IMsoDispObj {
    }
}
