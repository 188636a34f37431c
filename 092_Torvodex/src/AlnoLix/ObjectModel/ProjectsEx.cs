/*
 * Wraps the base Projects collection as a typed IProjects view tied to one connection, which the
 * Parent property exposes. Lookups and enumeration read from the base storage and cast entries to
 * IProject. Add creates a project inside a repository transaction and raises Added only after the
 * commit succeeds. Refresh reloads the base collection and then raises Refreshed. Both events
 * store their handlers in private delegate fields, which are updated without locks.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using AlnoLix.LogAPI;
using AlnoLix.Tree;
using static AlnoLix.Tree.PermissionID;

namespace AlnoLix.ObjectModel
{
    internal sealed class ProjectsEx : Projects, IProjects
    {
        /// <summary>
        /// The connection passed at construction; returned by Parent.
        /// </summary>
        private COSConnection cos;

        /// <summary>
        /// Creates projects collection.
        /// </summary>
        /// <param name="parent">is parent</param>
        /// <param name="_cos">is connection</param>
        public ProjectsEx(DataObjectBase parent, COSConnection _cos)
            : base(parent, false)
        {
            cos = _cos;
        }

        /// <summary>
        /// Handlers for Added, invoked by Add after a successful commit.
        /// </summary>
        private EventHandler<ProjectEventArgs> cb;
        /// <summary>
        /// Handlers for Refreshed, invoked by Refresh after the base collection reloads.
        /// </summary>
        private EventHandler<EventArgs> cc;


        #region Custom

        public ICOSConnection Parent
        {
            get { return cos; }
        }

        /// <summary>
        /// The `as` cast yields null instead of throwing when the base entry is not an IProject.
        /// </summary>
        public IProject this[int index]
        {
            get { return base[index] as IProject; }
        }

        public IProject this[Guid guid]
        {
            get { return base[guid] as IProject; }
        }

        public IProject this[string name]
        {
            get { return base[name] as IProject; }
        }

        /// <summary>
        /// Read access is always granted. Insert is added only when the root grants the inherited
        /// InsertProject permission.
        /// </summary>
        public CollectionPermissionAccess Permission
        {
            get
            {
                CollectionPermissionAccess result = CollectionPermissionAccess.Read;
                if (base.Root().GetInheritedPermission(RepositoryPermission.InsertProject))
                    result |= CollectionPermissionAccess.Insert;

                return result;
            }
        }
        
        /// <summary>
        /// Reloads through the base with true, then notifies Refreshed subscribers. The result is
        /// always true.
        /// </summary>
        public bool Refresh()
        {
            base.Refresh(true);
            if (cc != null) cc(this, EventArgs.Empty);
            return true;
        }

        public IProject Add(string name)
        {
            return Add(name, null);
        }

        public IProject Add(string name, string description)
        {
            try
            {
                // The transaction is opened on the project and database provider object names
                // before the new project is created or changed.
                base.Root().BeginTransaction(new string[] { Project.ObjectName(), DatabaseProviderType.ObjectName() });
                // The base creates the entry. A result that is not a ProjectEx becomes null here,
                // and the null then fails on the next line, which sends control to the rollback.
                ProjectEx newProject = base.Add() as ProjectEx;
                newProject.Name = name;
                newProject.Description = description;
                // The value is discarded. Reading the getter makes any work it does run inside the
                // transaction, before the update.
                var _s = newProject.SubSystems;
                DWCoreObjectUpdater.Update(newProject);

                base.Root().CommitTransaction();

                // Subscribers are notified only after the commit, so they receive a project that
                // has already been stored.
                if (cb != null) cb(this, new ProjectEventArgs(newProject));
                return newProject;
            }
            catch (Exception)
            {
                // Any failure between begin and commit undoes the transaction, and the original
                // exception is rethrown unchanged.
                base.Root().RollbackTransaction();
                throw;
            }
        }
        
        public event EventHandler<ProjectEventArgs> Added
        {
            add
            {
                // The loop combines the handler into a snapshot of the field and publishes it with
                // a compare-and-swap. When another thread changed the field in the meantime, the
                // exchange fails and the loop retries with the newer value, so no concurrent
                // subscription is lost.
                EventHandler<ProjectEventArgs> current = cb;
                EventHandler<ProjectEventArgs> previous;
                do
                {
                    previous = current;
                    EventHandler<ProjectEventArgs> combined = (EventHandler<ProjectEventArgs>)System.Delegate.Combine(previous, value);
                    current = System.Threading.Interlocked.CompareExchange(ref cb, combined, previous);
                } while (current != previous);
            }
            remove
            {
                // Same compare-and-swap retry as in add, using Delegate.Remove. Removing a handler
                // that is not subscribed leaves the list unchanged.
                EventHandler<ProjectEventArgs> current = cb;
                EventHandler<ProjectEventArgs> previous;
                do
                {
                    previous = current;
                    EventHandler<ProjectEventArgs> reduced = (EventHandler<ProjectEventArgs>)System.Delegate.Remove(previous, value);
                    current = System.Threading.Interlocked.CompareExchange(ref cb, reduced, previous);
                } while (current != previous);
            }
        }

        /// <summary>
        /// Uses the same lock-free add and remove pattern as Added, applied to the cc field.
        /// </summary>
        public event EventHandler<EventArgs> Refreshed
        {
            add
            {
                EventHandler<EventArgs> current = cc;
                EventHandler<EventArgs> previous;
                do
                {
                    previous = current;
                    EventHandler<EventArgs> combined = (EventHandler<EventArgs>)System.Delegate.Combine(previous, value);
                    current = System.Threading.Interlocked.CompareExchange(ref cc, combined, previous);
                } while (current != previous);
            }
            remove
            {
                EventHandler<EventArgs> current = cc;
                EventHandler<EventArgs> previous;
                do
                {
                    previous = current;
                    EventHandler<EventArgs> reduced = (EventHandler<EventArgs>)System.Delegate.Remove(previous, value);
                    current = System.Threading.Interlocked.CompareExchange(ref cc, reduced, previous);
                } while (current != previous);
            }
        }

        #endregion
        
        #region IEnumerable Members

        public System.Collections.Generic.IEnumerator<IProject> GetEnumerator()
        {
            // Enumerates the base dictionary's values in that dictionary's order. Cast throws
            // InvalidCastException on the first value that is not an IProject.
            return base.Dictionary.Values.Cast<IProject>().GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // The generic enumerator also implements the non-generic interface, so this cast
            // succeeds.
            return (System.Collections.IEnumerator)GetEnumerator();
        }

        #endregion

        #region IRepositoryObjects Members

        int IRepositoryObjects.Count
        {
            get { return base.Count; }
        }

        #endregion
    }
}
