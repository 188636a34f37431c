/*
 * Maps shade names to colors for one theme color; the dictionary starts empty and the setter may
 * replace it.
 */
using System;
using System.Collections.Generic;

namespace Dorveren.ElmeRio.Core.Impl.Common
{
    public class ColorWrapper
    {
        private IDictionary<String, ColorInfo> colorInfo = new Dictionary<String, ColorInfo>();

        public IDictionary<String, ColorInfo> ColorInfo
        {
            get { return colorInfo; }
            set { colorInfo = value; }
        }
    }
}
