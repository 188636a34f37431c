/*
 * Exception with only a parameterless constructor, so each instance is built from the same pair of
 * resource entries for its message and Messages value.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class DWCoreToolsConfigurationBadLogFilterMatchException : DWException
    {
        public DWCoreToolsConfigurationBadLogFilterMatchException() :
            base(Strings_Exceptions.Exp_DWCoreToolsConfigurationBadLogFilterMatchException, Messages.Mgs_DWCoreToolsConfigurationBadLogFilterMatchException) { }
    }
}
