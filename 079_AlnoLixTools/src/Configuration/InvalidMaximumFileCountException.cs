/*
 * Exception for a value outside a numeric range: the bare constructor uses the resource text as it
 * is, while the bounded one formats it with the minimum at {0} and the maximum at {1} and keeps
 * both bounds as properties.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidMaximumFileCountException : DWException
    {
        public InvalidMaximumFileCountException() :
            base(Strings_Exceptions.Exp_InvalidMaximumFileCountException, Messages.Mgs_DWCoreToolsInvalidMaximumFileCountException) { }

        /// <summary>
        /// TextFileSink passes 2 and 100 here, its file count limits.
        /// </summary>
        public InvalidMaximumFileCountException(int minimum, int maximum) :
            base(String.Format(Strings_Exceptions.Exp_InvalidMaximumFileCountException, minimum, maximum), 
            Messages.Mgs_DWCoreToolsInvalidMaximumFileCountException) 
        {
            MinimumValue = minimum;
            MaximumValue = maximum;
        }

        public int MinimumValue
        {
            get;
            private set;
        }

        public int MaximumValue
        {
            get;
            private set;
        }
    }
}
