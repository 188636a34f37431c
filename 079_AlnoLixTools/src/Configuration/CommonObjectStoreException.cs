/*
 * Exception taking a caller-supplied message plus a fixed Messages value, both passed straight to
 * DWException.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class CommonObjectStoreException : DWException
    {
        public CommonObjectStoreException(string message) :
            base(message, Messages.Mgs_DWCoreToolsCommonObjectStoreException) { }
    }
}
