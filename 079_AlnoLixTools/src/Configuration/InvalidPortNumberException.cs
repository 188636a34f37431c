/*
 * Parameterless exception that passes a fixed resource message and a fixed Messages value to its
 * DWException base.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidPortNumberException : DWException
    {
        public InvalidPortNumberException()
            : base(Strings_Exceptions.Exp_DWCoreToolsInvalidPortNumberException, Messages.Mgs_DWCoreToolsInvalidPortNumberException) { }
    }
}
