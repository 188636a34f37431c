/*
 * COM-visible error codes for the decryption exceptions. Each value exceeds int.MaxValue, so it
 * needs unchecked. Each last digit matches the EXCEPTION_ID suffix of the exception with the same
 * name.
 */
using System;
using System.Runtime.InteropServices;

namespace Dorveren.ZALVOTIA.Converted
{
    [ComVisible(true)]
    [Guid("8B575421-58AE-42C7-9370-C9C4CAEDD956")]
    public enum ConvertedExceptionHResults
    {
        TextDeCryptException = unchecked((int)0xA4040001),
        DeCryptPasswordIncorrectException = unchecked((int)0xA4040002),
        CorruptFileException = unchecked((int)0xA4040003),
        FileDeCryptException = unchecked((int)0xA4040004)
    }
}
