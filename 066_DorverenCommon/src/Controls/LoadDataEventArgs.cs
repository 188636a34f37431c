/*
 * Carries paging, sort and filter inputs for a data load as public fields; a new instance has zero
 * rows and null collections.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Dorveren.Common.Controls
{
    public class LoadDataEventArgs : EventArgs
    {
        public int StartRow;
        public int PageSize;
        public SortDescriptionCollection SortDescriptors;
        public List<string> FilterConditions;

        public LoadDataEventArgs()
        {
            
        }
    }
}
