/*
 * Exception with fixed resource texts, raised bare or wrapping a cause; the wrapping constructor
 * hands the base the message first, then the inner exception, then the Messages value.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidRegistryAccessException : DWException
    {
        public InvalidRegistryAccessException() :
            base(Strings_Exceptions.Exp_DWCoreToolsInvalidRegistryAccessException, Messages.Mgs_DWCoreToolsInvalidRegistryAccessException) { }

        public InvalidRegistryAccessException(Exception inner) : 
            base(Strings_Exceptions.Exp_DWCoreToolsInvalidRegistryAccessException, inner, Messages.Mgs_DWCoreToolsInvalidRegistryAccessException) { }
    }
}
