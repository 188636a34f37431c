/*
 * Exception with fixed resource texts; TextFileSink throws it when its name or folder validator
 * rejects a value.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidFileOrPathNameException : DWException
    {
        public InvalidFileOrPathNameException() : 
            base(Strings_Exceptions.Exp_InvalidFileOrPathNameException, Messages.Mgs_DWCoreToolsInvalidFileOrPathNameException) { }
    }
}
