/*
 * Exception built from fixed resource texts, thrown either on its own or around an inner
 * exception; the second constructor passes the inner exception to the base between the message and
 * the Messages value.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class DWCoreToolsConfigurationFilterIDOverflowException : DWException
    {
        public DWCoreToolsConfigurationFilterIDOverflowException() :
            base(Strings_Exceptions.Exp_DWCoreToolsConfigurationFilterIDOverflowException, Messages.Mgs_DWCoreToolsConfigurationFilterIDOverflowException) { }

        public DWCoreToolsConfigurationFilterIDOverflowException(System.Exception inner) : 
            base(Strings_Exceptions.Exp_DWCoreToolsConfigurationFilterIDOverflowException, inner, Messages.Mgs_DWCoreToolsConfigurationFilterIDOverflowException) { }

    }
}
