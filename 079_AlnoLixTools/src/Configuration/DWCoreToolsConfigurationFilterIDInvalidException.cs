/*
 * Exception whose message is a resource format string with the given id inserted at its {0}
 * placeholder, passed with a fixed Messages value to DWException.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class DWCoreToolsConfigurationFilterIDInvalidException : DWException
    {
        public DWCoreToolsConfigurationFilterIDInvalidException(string id) :
            base(string.Format(Strings_Exceptions.Exp_DWCoreToolsConfigurationFilterIDInvalidException, id), 
            Messages.Mgs_DWCoreToolsConfigurationFilterIDInvalidException) { }
    }
}
