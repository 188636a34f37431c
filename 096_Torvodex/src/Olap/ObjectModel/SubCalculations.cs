/*
 * Presents a read-only, per-hierarchy view of the calculations held by the hierarchy's database
 * alias, keeping only those whose owner ID matches the hierarchy's unique path. Nothing is copied:
 * counting, indexing and enumeration filter the alias collection again on every call. The
 * constructor subscribes to the alias collection's Added and Refreshed events and re-raises them
 * from this view, raising Added only for its own calculations. Adding and pasting throw
 * ReadOnlyCalculationCollection, and Copy throws NotSupportedException.
 */
namespace Torvodex.Olap.ObjectModel
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using AlnoLix.ObjectModel;
    using Torvodex.Reporting.Common;
    using Torvodex.Reporting.Common.Exceptions;
    using AlnoLix.Tree;

    internal class SubCalculations : ICalculations
    {
        private IHierarchy _hierarchy;
        private DatabaseAlias _alias;
        private string _owner;

        public SubCalculations(IHierarchy hierarchy)
        {
            _hierarchy = hierarchy;

            // The alias is found three parents up from the hierarchy. The owner key is taken once,
            // here, from the hierarchy's unique path, so later changes to that path are not seen.
            _alias = _hierarchy.Parent.Parent.Parent as DatabaseAlias;
            _alias.Calculations.Added += new EventHandler<CalculationEventArgs>(calculations_Added);
            _alias.Calculations.Refreshed += new EventHandler<EventArgs>(calculations_Refreshed);
            
            _owner = (_hierarchy as Hierarchy).HierarchyUniquePath.ToString();
        }

        /// <summary>
        /// Add even to notify listeners when a calculation has been added.
        /// </summary>
        public event EventHandler<CalculationEventArgs> Added;
        
        /// <summary>
        /// Add event to notify listeners when a calculation has been refreshed.
        /// </summary>
        public event EventHandler<EventArgs> Refreshed;

        #region ICalculations Members

        public int Count
        {
            get
            {
                // Cast throws InvalidCastException if the alias collection holds anything other
                // than ProjectCalculationEx.
                return _alias.Calculations.Cast<ProjectCalculationEx>().Count(IsMyCalculation);
            }
        }

        public ICalculation this[int index]
        {
            get 
            {
                IEnumerable<ProjectCalculationEx> mine = _alias.Calculations.Cast<ProjectCalculationEx>().Where(IsMyCalculation);
                // The index counts only this hierarchy's calculations, in the alias collection's
                // order: with A (own), B (other), C (own), index 1 gives C. ElementAt throws
                // ArgumentOutOfRangeException past the end.
                return mine.ElementAt(index);
            }
        }

        public ICalculation this[Guid guid]
        {
            get 
            {
                // The lookup runs across the whole alias, and then a match owned by another
                // hierarchy is reported as null.
                ProjectCalculationEx calc = _alias.Calculations[guid] as ProjectCalculationEx;
                if (calc != null && IsMyCalculation(calc))
                    return calc;

                return null;
            }
        }

        public ICalculation this[string name]
        {
            get 
            {
                ProjectCalculationEx calc = _alias.Calculations[name] as ProjectCalculationEx;
                if (calc != null && IsMyCalculation(calc))
                    return calc;

                return null;
            }
        }

        public CollectionPermissionAccess Permission 
        {
            get { return _alias.Calculations.Permission; }
        }

        public bool Refresh()
        {
            // Refreshes the entire alias collection, not just this hierarchy's calculations; its
            // Refreshed event comes back here through calculations_Refreshed.
            return _alias.Calculations.Refresh();
        }

        public ICalculation Add(string name)
        {
            throw new ReadOnlyCalculationCollection();
        }
        public ICalculation Add(string name, IHierarchy hierarchy)
        {
            throw new ReadOnlyCalculationCollection();
        }
        public ICalculation Add(
            string name,
            string description,
            IHierarchy hierarchy)
        {
            throw new ReadOnlyCalculationCollection();
        }

        public IList<ICalculation> Paste(XmlLoader loader, IHierarchy hierarchy)
        {
            throw new ReadOnlyCalculationCollection();
        }

        public void Copy(XmlBuilder builder)
        {
            throw new NotSupportedException("This method is not supported on the sub-collection.");
        }

        #endregion

        #region IEnumerable<ICalculation> Members

        public IEnumerator<ICalculation> GetEnumerator()
        {
            return _alias.Calculations.Cast<ProjectCalculationEx>().Where(IsMyCalculation).Cast<ICalculation>().GetEnumerator();
        }
        
        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        #endregion

        private void calculations_Added(object sender, CalculationEventArgs e)
        {
            // Event arguments whose object is not a ProjectCalculationEx become null and are
            // dropped; the original arguments are passed on unchanged.
            if (IsMyCalculation(e.Object as ProjectCalculationEx) && this.Added != null)
                this.Added(this, e);
        }

        private void calculations_Refreshed(object sender, EventArgs e)
        {
            // Every alias refresh is forwarded without filtering, because any calculation of this
            // hierarchy may have been reloaded.
            if (this.Refreshed != null)
                this.Refreshed(this, e);
        }

        private bool IsMyCalculation(ProjectCalculationEx calculation)
        {
            if (calculation == null) return false;

            // The comparison ignores case, so an OwnerID that differs from the hierarchy path only
            // in letter case still counts as this hierarchy's.
            if (string.Compare(_owner, calculation.OwnerID, true) != 0)
                return false;

            return true;
        }
    }
}
