/*
 * A Prism region adapter that lets a Grid host a region with one active view at a time. It mirrors
 * the region's view collection into the grid's children: added views are appended, and removed
 * views are taken out. After each removed view, the shortcut context is cleared through
 * SharepointExtensions.
 */
using System;
using System.Windows;
using Microsoft.Practices.Prism.Regions;
using System.Windows.Controls;
using Dorveren.Common.Controls;
using System.Collections.Specialized;

namespace Dorveren.Common.RegionAdapters
{
    public class GridRegionAdapter : RegionAdapterBase<Grid>
    {
        public GridRegionAdapter(IRegionBehaviorFactory behaviorFactory) : base(behaviorFactory)
        {
        }

        protected override void Adapt(Microsoft.Practices.Prism.Regions.IRegion region, System.Windows.Controls.Grid regionTarget)
        {
            region.Views.CollectionChanged += (s, e) =>
            {
                //Add the views to the container
                if (e.Action == NotifyCollectionChangedAction.Add)
                {
                    // Only Add and Remove actions change the grid, and other actions such as Reset
                    // leave its children as they are; each view must be a FrameworkElement, or the
                    // loop's cast throws.
                    foreach (FrameworkElement item in e.NewItems)
                    {
                        regionTarget.Children.Add(item);
                    }
                }

                //Remove the views from the container
                if (e.Action == NotifyCollectionChangedAction.Remove)
                {
                    foreach (FrameworkElement item in e.OldItems)
                    {
                        regionTarget.Children.Remove(item);
                        SharepointExtensions.ClearShortCutContext();
                    }
                }
            };
        }

        protected override IRegion CreateRegion()
        {
            return new SingleActiveRegion();
        }
    }
}
