/*
 * Parameterless exception whose message and Messages value are fixed resource entries passed to
 * the DWException base constructor.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidConfigurationVersionException : DWException
    {
        public InvalidConfigurationVersionException() :
            base(Strings_Exceptions.Exp_InvalidConfigurationVersionException, Messages.Mgs_DWCoreToolsInvalidConfigurationVersionException) { }
    }
}
