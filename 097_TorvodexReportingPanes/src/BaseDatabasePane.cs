/*
 * Connects a database pane to the login cycle of the database aliases on its connection.
 * Registration subscribes to the application context's logout event, to the alias collection's
 * Added event, and to LoggingIn and Deleted on each alias already present. Aliases added later are
 * hooked up by the Added handler, and a deleted alias is unhooked by the Deleted handler. When an
 * alias lacks login information, a modal settings dialog decides whether the login continues. A
 * logout that is not cancelled removes the same subscriptions for the connection that is logging
 * out.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvodex.Common.Controls;
using Torvodex.Common.Tools;
using Torvodex.ListControls;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Common.Constants;
using Torvodex.Reporting.Common.Resources;
using Torvodex.Reporting.Common.Util;
using Torvodex.Reporting.Forms;
using Torvodex.Reporting.Panes.DatabasePane.Nodes;
using Torvodex.Reporting.Panes.Resources;

namespace Torvodex.Reporting.Panes
{
    namespace DatabasePane
    {
        /// <summary>
        /// Base Database pane
        /// </summary>
        public abstract class BaseDatabasePane : Pane, IDisposable
        {
            /// <summary>
            /// Initializes a new instance of BaseDatabasePane.
            /// </summary>
            internal BaseDatabasePane(IApplicationContext context)
                : base(context)
            {
            }

            /// <summary>
            /// Gets the selected object
            /// </summary>
            public abstract object Selection
            {
                get;
            }

            /// <summary>
            /// Gets the current application connection
            /// </summary>
            /// <returns></returns>
            protected abstract IApplicationConnection GetApplicationConnection();

            #region --= registration/unregistration for logging in(out) DatabaseAlias objs =--

            /// <summary>
            /// Subscribes to logout before touching the connection, so the logout hook exists even
            /// when connection is null. C# events do not deduplicate handlers, so calling this
            /// twice without unregistering attaches every handler twice.
            /// </summary>
            protected void RegisterDatabaseAliasesEventsForLogging(IApplicationConnection connection)
            {
                try
                {
                    this.ApplicationContext.LoggingOut += new EventHandler<LoggingInOutEventArgs>(ApplicationContext_LoggingOut);

                    if (connection != null)
                    {
                        IOlapSubSystem olapSubSystem = connection.OlapSubSystem;
                        // Get DatabaseAliases:
                        olapSubSystem.DatabaseAliases.Added += new EventHandler<DatabaseAliasEventArgs>(DatabaseAliases_Added);
                        // Only the aliases present at this moment are enumerated here; aliases
                        // created later are covered by DatabaseAliases_Added.
                        foreach (IDatabaseAlias databaseAlias in olapSubSystem.DatabaseAliases)
                        {
                            databaseAlias.LoggingIn += new EventHandler<DatabaseAliasLoggingInEventArgs>(DatabaseAlias_LoggingIn);
                            databaseAlias.Deleted += new EventHandler<EventArgs>(DatabaseAlias_Deleted);
                        }
                    }
                }
                catch(NullReferenceException exc)
                {
                    // Only a NullReferenceException is reported through the context's message
                    // service; any other exception thrown while subscribing propagates to the
                    // caller, unlike the unregister path, which catches everything.
                    this.ApplicationContext.Messages.Error(Strings.Session_Error_RegisterDatabasesLoggingEvents, exc);
                }
            }

            protected void UnregisterDatabaseAliasesEventsForLogging(IApplicationConnection connection)
            {
                try
                {
                    // Removing a handler that was never attached does nothing for C# events, so
                    // this method can run without a matching registration.
                    if(this.ApplicationContext != null)
                    {
                        this.ApplicationContext.LoggingOut -= this.ApplicationContext_LoggingOut;
                    }
                    if(connection != null)
                    {
                        IOlapSubSystem olapSubSystem = connection.OlapSubSystem;
                        olapSubSystem.DatabaseAliases.Added -= this.DatabaseAliases_Added;
                        foreach(IDatabaseAlias databaseALias in olapSubSystem.DatabaseAliases)
                        {
                            databaseALias.LoggingIn -= this.DatabaseAlias_LoggingIn;
                            databaseALias.Deleted -= this.DatabaseAlias_Deleted;
                        }
                    }
                }
                catch(Exception exc)
                {
                    this.ApplicationContext.Messages.Error(Strings.Session_Error_UnRegisterDatabasesLoggingEvents, exc);
                }
            }

            /// <summary>
            /// Gives aliases created after registration the same LoggingIn and Deleted handling as
            /// the aliases enumerated at registration time.
            /// </summary>
            private void DatabaseAliases_Added(object sender, DatabaseAliasEventArgs e)
            {
                e.Object.LoggingIn += new EventHandler<DatabaseAliasLoggingInEventArgs>(DatabaseAlias_LoggingIn);
                e.Object.Deleted += new EventHandler<EventArgs>(DatabaseAlias_Deleted);
            }

            /// <summary>
            /// Detaches both per-alias handlers from the removed alias; the collection-level Added
            /// subscription stays in place.
            /// </summary>
            private void DatabaseAlias_Deleted(object sender, EventArgs e)
            {
                IDatabaseAlias databaseAlias = sender as IDatabaseAlias;
                databaseAlias.LoggingIn -= this.DatabaseAlias_LoggingIn;
                databaseAlias.Deleted -= this.DatabaseAlias_Deleted;
            }

            /// <summary>
            /// Acts only when the alias reports missing login information; otherwise e.Cancel keeps
            /// whatever value the raiser set. The dialog opens in login-failed mode with a
            /// one-alias list and one error entry keyed by that alias's unique name. OK lets the
            /// login continue, and any other result or any exception cancels it.
            /// </summary>
            private void DatabaseAlias_LoggingIn(object sender, DatabaseAliasLoggingInEventArgs e)
            {
                if(e.NeedLoginInfo)
                {
                    try
                    {
                        Dictionary<string, string> results = new Dictionary<string, string>();
                        results.Add(e.DatabaseAlias.UniqueName, Strings.Error_DBAliasLoginFailed_NotEnoughLoginInfo);
                        DBAliasUserSettingsForm form = new DBAliasUserSettingsForm(this.GetApplicationConnection(), DBAliasUserSettingsForm.Mode.DBAliasLoginFailed);
                        List<IDatabaseAlias> databaseAliases = new List<IDatabaseAlias>();
                        databaseAliases.Add(e.DatabaseAlias);
                        form.Initialize(databaseAliases, results);
                        form.ShowDialog(this.ApplicationContext.MainWindow);
                        if(form.UserResult == DBAliasUserSettingsForm.Result.OK)
                        {
                            e.Cancel = false;
                        }
                        else
                        {
                            e.Cancel = true;
                        }
                    }
                    catch(Exception)
                    {
                        e.Cancel = true;
                    }
                }
            }

            /// <summary>
            /// A cancelled logout keeps every subscription. Otherwise the handlers are removed for
            /// the connection in the event arguments, which also detaches this handler.
            /// </summary>
            private void ApplicationContext_LoggingOut(object sender, LoggingInOutEventArgs e)
            {
                if(e.Cancel)
                {
                    return;
                }
                this.UnregisterDatabaseAliasesEventsForLogging(e.Connection);
            }

            #endregion
        }
    }

}
