/*
 * Parameterless exception that hands one fixed resource message and one fixed Messages value to
 * its DWException base.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class DWCoreToolsConfigurationInvalidNameException : DWException
    {
        public DWCoreToolsConfigurationInvalidNameException() : 
            base(Strings_Exceptions.Exp_DWCoreToolsConfigurationInvalidName, Messages.Mgs_DWCoreToolsConfigurationInvalidNameException) {}
    }
}
