namespace Torvodex.Olap.ObjectModel
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using AlnoLix.ObjectModel;
    using Torvodex.Reporting.Common;
    using Torvodex.Reporting.Common.Exceptions;
    using AlnoLix.Tree;

    /// <summary>
    /// Project-wide calculation collection for one database alias, stored in the repository and
    /// mirrored as calculations on the OLAP server.
    /// </summary>
    internal class ProjectCalculationsEx : ProjectCalculations, ICalculations, INamedRepositoryObjects<ICalculation, CalculationEventArgs>
    {
        private DatabaseAlias parent;

        public ProjectCalculationsEx(DataObjectBase _parent)
            : base(_parent, false)
        {
            // The parent must be a ProjectAlias whose data source is a DatabaseAlias; otherwise a
            // NullReferenceException is thrown here.
            this.parent = (_parent as ProjectAlias).ProjectDataSource as DatabaseAlias;
        }

        public ICalculation this[int index]
        {
            get
            {
                return base[index] as ICalculation;
            }
        }

        public ICalculation this[Guid guid]
        {
            get
            {
                return base[guid] as ICalculation;
            }
        }

        public ICalculation this[string name]
        {
            get
            {
                return base[name] as ICalculation;
            }
        }

        public AlnoLix.ObjectModel.CollectionPermissionAccess Permission
        {
            get
            {
                return DWCoreObjectUpdater.GetChildrenPermissions(this.parent.Project);
            }
        }

        /// <summary>
        /// Reloads all of the calculations for the hierarchy.  It re-reads the calculations from the
        /// repository and recreates the calculations in the OLAP Server.
        /// </summary>
        /// <returns>Returns true on a successful refresh of the calculations.</returns>
        public bool Refresh()
        {
            // First drop all the calculations from the OLAP Server
            if (this.parent.Connected)
            {
                // Drops use the current repository set, so they must run before the reload
                // replaces it.
                foreach (ProjectCalculationEx calculation in this)
                {
                    calculation.Drop();
                }
            }

            // Reloads from the repository only after all old server calculations have been
            // dropped.
            base.Refresh(true);

            if (this.parent.Connected)
            {
                // Creation follows CreationOrder, so calculations that depend on earlier ones find
                // them on the server.
                foreach (ProjectCalculationEx calculation in this.SortedByCreationOrder)
                {
                    // Now create them on the OLAP Server
                    calculation.Create();
                }
            }

            // Notify all subscribers that it has been refreshed
            if (this.Refreshed != null)
            {
                this.Refreshed(this, EventArgs.Empty);
            }

            // Always returns true; failures surface as exceptions instead.
            return true;
        }

        /// <summary>
        /// Adds a new calculation to the hierarchy using the default format string.
        /// This method is not allowed by Alea.
        /// </summary>
        /// <param name="name">The name of the calculation.</param>
        /// <returns>The new calculation on null on error.</returns>
        public ICalculation Add(string name)
        {
            // Always returns null, because a calculation here requires an owning hierarchy.
            return null;
        }

        /// <summary>
        /// Adds a new calculation to the hierarchy using the default format string.
        /// </summary>
        /// <param name="name">The name of the calculation.</param>
        /// <param name="hierarchy">The owning hierarchy.</param>
        /// <returns>The new calculation on null on error.</returns>
        public ICalculation Add(string name, IHierarchy hierarchy)
        {
            return this.AddInternal(name, null, hierarchy);
        }

        /// <summary>
        /// Adds a new calculation to the hierarchy.
        /// </summary>
        /// <param name="name">The name of the calculation.</param>
        /// <param name="description">The description of the calculation.</param>
        /// <param name="hierarchy">The owning hierarchy.</param>
        /// <returns>The new calculation on null on error.</returns>
        public ICalculation Add(string name, string description, IHierarchy hierarchy)
        {
            return this.AddInternal(name, description, hierarchy);
        }

        /// <summary>
        /// Place the calculation information into a block of XML used by copy and paste.
        /// </summary>
        /// <param name="builder">The XML builder.</param>
        public void Copy(XmlBuilder builder)
        {
            builder.BeginElement("Calculations");
            foreach (ICalculation calculation in this)
            {
                calculation.Copy(builder);
            }

            builder.EndElement();
        }

        /// <summary>
        /// Creates a new calculation in the hierarchy from the pasted information.
        /// </summary>
        /// <param name="loader">The XML information to paste.</param>
        /// <param name="hierarchy">The owning hierarchy.</param>
        /// <returns>The new collection of pasted calculations.</returns>
        public IList<ICalculation> Paste(XmlLoader loader, IHierarchy hierarchy)
        {
            IList<ICalculation> pasted = new List<ICalculation>();

            // Accepts either a "Calculations" wrapper with child elements or a single
            // "Calculation" element; any other node gives null.
            if (loader.NodeName.CompareTo("Calculations") == 0)
            {
                loader.ForEachChildElement(() =>
                    {
                        // Each paste is created with a placeholder name and then overwritten from
                        // the XML, and each one commits in its own transaction.
                        ICalculation calculation = this.AddInternal("NewCalculation", null, hierarchy);
                        calculation.Overwrite(loader);
                        pasted.Add(calculation);
                    });
            }

            if (loader.NodeName.CompareTo("Calculation") == 0)
            {
                ICalculation calculation = this.AddInternal("NewCalculation", null, hierarchy);
                calculation.Overwrite(loader);
                pasted.Add(calculation);
            }

            // An empty result is returned as null, not as an empty list.
            if (pasted.Count > 0)
            {
                return pasted;
            }
            else
            {
                return null;
            }
        }

        public IEnumerator<ICalculation> GetEnumerator()
        {
            // Enumeration follows dictionary order, which is not creation order; use
            // SortedByCreationOrder when order matters.
            return this.Dictionary.Values.Cast<ICalculation>().GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }

        /// <summary>
        /// Add even to notify listeners when a calculation has been added.
        /// </summary>
        public event EventHandler<CalculationEventArgs> Added;

        /// <summary>
        /// Add event to notify listeners when a calculation has been refreshed.
        /// </summary>
        public event EventHandler<EventArgs> Refreshed;

        /// <summary>
        /// Gets the sorted calculations by creation order.
        /// </summary>
        /// <value>The sorted by creation order.</value>
        internal IEnumerable<ICalculation> SortedByCreationOrder
        {
            get
            {
                return this.Dictionary.Values.Cast<ICalculation>().OrderBy(calculation => calculation.CreationOrder);
            }
        }

        /// <summary>
        /// Adds a new calculation to the hierarchy.
        /// </summary>
        /// <param name="name">The name of the calculation.</param>
        /// <param name="description">The description of the calculation.</param>
        /// <param name="hierarchy">The owning hierarchy.</param>
        /// <returns>The new calculation or null on error.</returns>
        private ProjectCalculationEx AddInternal(
            string name,
            string description,
            IHierarchy hierarchy)
        {
            // Creation, property setting and update happen in one repository transaction so a
            // failure leaves no partial calculation behind.
            try
            {
                // Start a transaction with all the children that may be modified by this function
                this.Root().BeginTransaction(
                    ProjectCalculation.ObjectName());

                // Create the calculation in the repository
                ProjectCalculationEx newCalculation =
                    this.Add() as ProjectCalculationEx;

                // Set the properties on the calculation
                newCalculation.Name = name;
                // The hierarchy decides the owner, which SubCalculations uses to filter
                // calculations per hierarchy.
                newCalculation.Hierarchy = hierarchy;
                newCalculation.Description = description;

                // Update the repository with the changes.
                newCalculation.UpdateInternal(false);

                this.Root().CommitTransaction();

                // Subscribers are notified only after the commit succeeds.
                if (this.Added != null)
                {
                    this.Added(this, new CalculationEventArgs(newCalculation));
                }

                return newCalculation;
            }
            catch (Exception e)
            {
                // Any failure rolls back and is rethrown as CollectionAddException wrapping the
                // original error.
                this.Root().RollbackTransaction();

                throw new CollectionAddException(
                    this.parent.Parent.Parent.Parent.Parent.Parent,
                    e,
                    ProjectCalculation.ObjectName());
            }
        }

        int IRepositoryObjects.Count
        {
            get
            {
                return base.Count;
            }
        }
    }
}
