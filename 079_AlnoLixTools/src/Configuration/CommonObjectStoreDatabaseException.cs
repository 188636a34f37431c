/*
 * Exception that forwards the caller's message and a fixed Messages value unchanged to its
 * DWException base constructor.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class CommonObjectStoreDatabaseException : DWException
    {
        public CommonObjectStoreDatabaseException(string message) :
            base(message, Messages.Mgs_DWCoreToolsCommonObjectStoreDatabaseException) { }
    }
}
