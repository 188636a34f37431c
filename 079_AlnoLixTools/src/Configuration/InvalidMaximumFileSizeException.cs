/*
 * Exception for a value outside a numeric range: without arguments it uses the resource text
 * unchanged and leaves both bound properties at 0, while the bounded constructor formats the text
 * with minimum {0} and maximum {1} and stores them.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidMaximumFileSizeException : DWException
    {
        public InvalidMaximumFileSizeException() : 
            base(Strings_Exceptions.Exp_DWCoreToolsInvalidMaximumFileSizeException, Messages.Mgs_DWCoreToolsInvalidMaximumFileSizeException) 
        {}

        /// <summary>
        /// TextFileSink passes 1 and 100 here, its megabyte limits.
        /// </summary>
        public InvalidMaximumFileSizeException(int minimum, int maximum) :
            base(String.Format(Strings_Exceptions.Exp_DWCoreToolsInvalidMaximumFileSizeException, minimum, maximum),
            Messages.Mgs_DWCoreToolsInvalidMaximumFileSizeException)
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
