/*
 * Parameterless exception that passes one fixed resource message and one fixed Messages value to
 * its DWException base constructor.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class DWCoreToolsConfigurationEmptyConnectionStringException : DWException
    {
        public DWCoreToolsConfigurationEmptyConnectionStringException() : 
            base(Strings_Exceptions.Exp_DWCoreToolsConfigurationEmptyConnectionStringException, Messages.Mgs_DWCoreToolsConfigurationEmptyConnectionStringException) { }
    }
}
