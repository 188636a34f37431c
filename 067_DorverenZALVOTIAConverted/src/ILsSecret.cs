/*
 * COM dispatch interface that LsSecret implements: decode one encoded line, or load a file and
 * decode it.
 */
using System.Runtime.InteropServices;

namespace Dorveren.ZALVOTIA.Converted
{
    [ComVisible(true)]
    [Guid("72F6D1A4-FA54-4EB7-8925-9DFD4DF95658")]
    public interface ILsSecret
    {
        [DispId(1)]
        string FileDeCrypt(string buffer);

        [DispId(2)]
        string FileLoadAndDeCrypt(string fileName, string password, bool ingorePassword);
    }
}
