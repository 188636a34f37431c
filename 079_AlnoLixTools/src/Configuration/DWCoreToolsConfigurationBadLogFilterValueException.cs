/*
 * Exception with no arguments; its message and Messages value are the same two fixed resource
 * entries on every throw.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class DWCoreToolsConfigurationBadLogFilterValueException : DWException
    {
        public DWCoreToolsConfigurationBadLogFilterValueException() :
            base(Strings_Exceptions.Exp_DWCoreToolsConfigurationBadLogFilterValueException, Messages.Mgs_DWCoreToolsConfigurationBadLogFilterValueException) { }
    }
}
