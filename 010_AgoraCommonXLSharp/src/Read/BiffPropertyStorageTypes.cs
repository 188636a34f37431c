/*
 * Internal property storage entry kinds; values 3 and 4 are unnamed.
 */
namespace Agora.Common.XLSharp.Read {
    internal enum BiffPropertyStorageTypes {
        NONE_PS_TYPE = 0x0,
        DIRECTORY_PS_TYPE = 0x1,
        FILE_PS_TYPE = 0x2,
        ROOT_ENTRY_PS_TYPE = 0x5
    }
}
