/*
 * Exception whose message text is supplied by the caller and handed, with a fixed Messages value,
 * to the DWException base constructor.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class CommonObjectStoreConfigurationException : DWException
    {
        public CommonObjectStoreConfigurationException(string message) : 
            base(message, Messages.Mgs_DWCoreToolsConfigurationCommonObjectStoreConfigurationException) {}
    }
}
