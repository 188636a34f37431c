/*
 * Parameterless exception whose message and Messages value are both fixed resource entries handed
 * to the DWException base.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class ValueIsNullOrEmptyException : DWException
    {
        public ValueIsNullOrEmptyException() :
            base(Strings_Exceptions.Exp_ValueIsNullOrEmptyException, Messages.Mgs_DWCoreToolsValueIsNullOrEmptyException) { }
    }
}
