/*
 * Exception built from two fixed resource entries that also carries a caller-supplied name, which
 * outside code can read through Name but only the constructor can set.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class CommonObjectStoreAlreadyExistException : DWException
    {
        public CommonObjectStoreAlreadyExistException(string name) :
            base(Strings_Exceptions.Exp_DWCoreToolsCommonObjectStoreAlreadyExistException, Messages.Mgs_DWCoreToolsCommonObjectStoreAlreadyExistException) 
        { 
            this.Name = name;
        }

        public string Name
        {
            get;
            private set;
        }
    }
}
