/*
 * Exception with a single parameterless constructor whose message and Messages value both come
 * from fixed resource entries.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidComputerForLogServiceException : DWException
    {
        public InvalidComputerForLogServiceException() : 
            base(Strings_Exceptions.Exp_DWCoreToolsInvalidComputerForLogServiceException, Messages.Mgs_DWCoreToolsInvalidComputerForLogServiceException) { }
    }
}
