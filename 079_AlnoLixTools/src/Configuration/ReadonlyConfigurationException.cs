/*
 * Exception with one parameterless constructor passing fixed resource texts for message and
 * Messages value to DWException.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class ReadonlyConfigurationException : DWException
    {
        public ReadonlyConfigurationException() :  
            base(Strings_Exceptions.Exp_ReadonlyConfigurationException, Messages.Mgs_DWCoreToolsReadonlyConfigurationException) { }
    }
}
