using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using System.Xml;
using System.ServiceModel;
using System.ServiceModel.Activation;
using System.Web;
using System.Web.UI;
using System.Runtime.Serialization;

using Torvodex.onVision.WebServices.Application.Classes.ScheduledTasksObjectModel;
using Torvodex.onVision.WebServices.Services.Faults;
using Torvodex.onVision.WebServices.ObjectSerializers;
using Torvodex.onVision.WebServices.Commands.Schedules;
using Torvodex.onVision.WSDataProvider.Schedules;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WebServices.Commands;
using Torvodex.onVision.WebServices.Resources;
using Torvodex.onVision.WSDataProvider.Books;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// WCF service implementation of ScheduledTasks
	/// </summary>
	[ServiceContract(Name = "ScheduledTasksService", Namespace = "http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks")]
	[AspNetCompatibilityRequirements(RequirementsMode = AspNetCompatibilityRequirementsMode.Required)]
	public class ScheduledTasksService
	{
		//NOTE: change from 0 to -1 due to inconsistencies in bookdesigner and scheduler paper source mapping. A paper source of 0 caused an issue where no results would output.
		//      All versions function correctly with a paper source = -1 
		private const int DEFAULT_PAPERSOURCE = -1;

			/// <summary>
		/// Checks the session state.
		/// </summary>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.UserIsNotLoggedInFault]"></exception>
		void CheckSessionState()
		{
			// The call only returns early when a connector exists, its process is started and its
			// user is logged in. Any other state falls through to the fault below.
			var mySessionVariables = TORVODEXSessionVariables.Instance;
			if (mySessionVariables != null)
			{
				var torvodex = mySessionVariables.CurrentTorvodexConnector;
				if (torvodex != null)
				{
					if (torvodex.isExeStarted && torvodex.isUserLogedIn)
					{
						return;
					}
				}
			}

			// The fault is thrown inside try/finally so the ASP.NET session is abandoned before
			// the fault reaches the client. The next request then starts with a fresh session.
			try
			{
				throw new FaultException<UserIsNotLoggedInFault>(new UserIsNotLoggedInFault());
			}
			finally
			{
				{
					var ctx = HttpContext.Current;
					// Without an HTTP context (for example, if ASP.NET compatibility were off)
					// there is no session to abandon, and only the fault is raised.
					if (ctx != null && ctx.Session != null)
					{
						ctx.Session.Abandon();
					}
				}
			}
		}

		#region ScheduledTasks service methods

		/// <summary>
		/// Gets the context for scheduled tasks.
		/// </summary>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public ScheduledTasksContext GetScheduledTasksContext()
		{
			// Every operation checks the session before its try block. That way
			// UserIsNotLoggedInFault reaches the client as declared and is not wrapped as
			// UnhandledServiceFault.
			CheckSessionState();

			try
			{

				// Get available timezones
				TimeZones zones;
				var timeZonesCommand = new GetAvailableTimeZonesCommand();
				// The time zones and sign-on providers are fetched first. If either command fails,
				// the call faults before any part of the context is built.
				if (timeZonesCommand.Execute(out zones) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_GETTIMEZONES,timeZonesCommand.ErrorDescription));
				}

				// Available SSO Providers
				SsoProviders ssoProviders;
				var ssoProvidersCommand = new GetAvailableSsoProvidersCommand();
				if (ssoProvidersCommand.Execute(out ssoProviders) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_GETTIMEZONES, ssoProvidersCommand.ErrorDescription));
				}

				var context = new ScheduledTasksContext();
				var torvodex = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
				// Gets the username of current user.
				if (torvodex.useNTAuthentication)
				{
					context.CurrentUser = torvodex.DisplayUser;
				}
				else
				{
					context.CurrentUser = torvodex.User;
				}
				// The culture is sent lowercased, so the client compares culture names in
				// lowercase.
				context.Culture = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.Culture.ToLower();
				context.Printers = GetPrinters();
				context.Languages = GetProjectLanguages();
				// The default paper source must exist before the per-printer mapping, because each
				// printer's list starts with this same entry.
				context.DefaultPaperSource = GetDefaultPaperSource();
				context.PrinterPaperSources = GetPrinterPaperSources(context.Printers, context.DefaultPaperSource);
				context.SsoProviders = ssoProviders.Providers;
				context.TimeZones = zones.Zones;
				context.SchedulerRootFolderDisplayName = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.RepositorySettings.SchedulerRootFolderDisplayName;
				
                return context;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Gets the scheduled tasks.
		/// </summary>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public List<ScheduledTask> GetScheduledTasks()
		{
			CheckSessionState();

			try
			{
				ScheduledTasks tasks;
				var command = new ScheduledTaskGetListCommand();
				if (command.Execute(out tasks) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_GETTASKLIST, command.ErrorDescription));
				}

				// Returns the list held by the command result. A failed command never reaches this
				// line.
				return tasks.Tasks;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Sets the report book for settings.
		/// </summary>
		/// <param name="book">The book.</param>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.UnhandledServiceFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public void SetReportBookForSettings(ReportBook book)
		{
			CheckSessionState();

			try
			{
				// The book is parked in session state so a later request from the same session can
				// pick it up through GetReportBookForSettings.
				var mySessionVariables = TORVODEXSessionVariables.Instance;
				if (mySessionVariables != null)
				{
					mySessionVariables.ReportBookForScheduler = book;
				}

			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Gets the report book for settings.
		/// </summary>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.UnhandledServiceFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public ReportBook GetReportBookForSettings()
		{
			CheckSessionState();

			try
			{
				var mySessionVariables = TORVODEXSessionVariables.Instance;
				if (mySessionVariables != null)
				{
					// This is a one-shot handoff: the first read after a set returns the book, and
					// any further read returns null until the book is set again.
					var book = mySessionVariables.ReportBookForScheduler;

					// After consuming, clear the value
					mySessionVariables.ReportBookForScheduler = null;

					return book;
				}
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}

			// Reached only when the session variables instance is null; the caller then gets no
			// book.
			return null;
		}

		/// <summary>
		/// Gets the report book definition.
		/// </summary>
		/// <param name="bookId">The book id.</param>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public ReportBook GetReportBookDefinition(string bookId)
		{
			CheckSessionState();

			try
			{
				ReportBook book;
				var command = new SerializeBookDefinition(bookId);
				if (command.Execute(out book) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_GETBOOKDEFINITION, command.ErrorDescription));
				}

				return book;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Gets the scheduled task definition.
		/// </summary>
		/// <param name="taskId">The task id.</param>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public ScheduledTaskDefinition GetScheduledTaskDefinition(string taskId)
		{
			CheckSessionState();

			try
			{
				ScheduledTaskDefinition task;
				var command = new ScheduledTaskGetDefinitionCommand(taskId);
				if (command.Execute(out task) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_GETTASKDEFINITION, command.ErrorDescription));
				}

				return task;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Saves the scheduled task.
		/// </summary>
		/// <param name="task">The task.</param>
		/// <returns>Save scheduled task command</returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public Guid? SaveScheduledTask(ScheduledTaskDefinition task)
		{
			CheckSessionState();

			try
			{
				Guid? scheduleID;
				var command = new ScheduledTaskSaveCommand(task);
				// The returned id comes straight from the save command and may be null, as the
				// nullable return type allows.
				if (command.Execute(out scheduleID) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_SAVETASK, command.ErrorDescription));
				}

				return scheduleID;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Deletes the scheduled task.
		/// </summary>
		/// <param name="taskId">The task id.</param>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public bool DeleteScheduledTask(string taskId)
		{
			CheckSessionState();

			try
			{
				// The initial value is always replaced by the command's out value, so the caller
				// sees what the delete command reported.
				bool deleted = true;
				var command = new ScheduledTaskDeleteCommand(taskId);
				if (command.Execute(out deleted) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_DELETETASK, command.ErrorDescription));
				}

				return deleted;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Adds the scheduled task for book.
		/// </summary>
		/// <param name="bookId">The book id.</param>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public ScheduledTaskDefinition AddScheduledTaskForBook(string bookId)
		{
			CheckSessionState();

			try
			{
				ScheduledTaskDefinition task;
				var command = new ScheduledTaskAddForBookCommand(bookId);
				if (command.Execute(out task) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_CREATEBOOKTASK, command.ErrorDescription));
				}

				return task;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}

		/// <summary>
		/// Adds the scheduled task for report.
		/// </summary>
		/// <param name="reportId">The report id.</param>
		/// <returns></returns>
		/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
		/// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
		[OperationContract]
		[FaultContract(typeof(UserIsNotLoggedInFault))]
		[FaultContract(typeof(CommandExecutionFault))]
		[FaultContract(typeof(UnhandledServiceFault))]
		public ScheduledTaskDefinition AddScheduledTaskForReport(string reportId)
		{
			CheckSessionState();

			try
			{
				ScheduledTaskDefinition task;
				var command = new ScheduledTaskAddForReportCommand(reportId);
				if (command.Execute(out task) != CommandStatus.Success)
				{
					throw new FaultException<CommandExecutionFault>(new CommandExecutionFault(Strings.ERROR_ST_CREATEREPORTTASK, command.ErrorDescription));
				}

				return task;
			}
			catch (FaultException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
			}
		}
        #region Common changes

            ///<summary>
            /// Create a report book for single report.
            ///</summary>
            ///<param name="guid"></param>
            ///<returns></returns>
            ///<exception cref="CommandExecutionFault">Unable to create book</exception>
            [OperationContract]
            [FaultContract(typeof (UserIsNotLoggedInFault))]
            [FaultContract(typeof (UnhandledServiceFault))]
            [FaultContract(typeof (CommandExecutionFault))]
            public ReportBook CreateReportBookForSingleReport(string guid)
            {
                CheckSessionState();
                try
                {
                    var command = new GetBookDefinitionForReport(guid);
                    ReportBook reportBook;
                    // The returned book wraps a single report, so scheduling can treat a lone
                    // report the same way as a report book.
                    var ret = command.Execute(out reportBook);
                    if (ret != CommandStatus.Success)
                    {
                        throw new FaultException<CommandExecutionFault>(
                            new CommandExecutionFault(Strings.ERROR_ST_CREATESINGLEREPORTBOOK,
                                                      command.ErrorDescription));
                    }

                    return reportBook;
                }
                catch (FaultException)
                {
                    throw;
                }
                catch (Exception ex)
                {
                    throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
                }
            }


            /// <summary>
            /// Gets the book tree.
            /// </summary>
            /// <param name="guid">Book id</param>
            /// <returns></returns>
            /// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
            /// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
            /// <exception cref="CommandExecutionFault">Unable to get book tree</exception>
            [FaultContract(typeof(UserIsNotLoggedInFault))]
            [FaultContract(typeof(UnhandledServiceFault))]
            [FaultContract(typeof(CommandExecutionFault))]
            [OperationContract]
            public BookTree GetBookTree(string guid)
            {
                CheckSessionState();

                BookTree bookTree = null;

                try
                {
                    var cmdId = CommandStatus.Invalid;

                    // The first load of a book tree reaches two levels below the starting node.
                    // Expanding later reaches one level, in ExpandBookTree.
                    const int nBookLookupDepth = 2;

                    var command = new SerializeBookTree(guid, nBookLookupDepth);
                    // Get Book Tree
                    cmdId = command.ExecuteTree(out bookTree);

                    if (cmdId != CommandStatus.Success)
                    {
                        throw new FaultException<CommandExecutionFault>(
                            new CommandExecutionFault(Strings.ERROR_ST_GETBOOKTREE, command.ErrorDescription));
                    }
                }
                catch (FaultException)
                {
                    throw;
                }
                catch (Exception ex)
                {
                    throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
                }

                // Returned after the try block; on success this is the tree filled by the command.
                return bookTree;
            }

            /// <summary>
            /// Expands the book tree.
            /// </summary>
            /// <param name="guid">Folder id</param>
            /// <returns></returns>
            /// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
            /// <exception cref="System.ServiceModel.FaultException`1[Torvodex.onVision.WebServices.Services.Faults.CommandExecutionFault"></exception>
            /// <exception cref="CommandExecutionFault">Unable to expand book</exception>
            [FaultContract(typeof(CommandExecutionFault))]
            [FaultContract(typeof(UnhandledServiceFault))]
            [FaultContract(typeof(UserIsNotLoggedInFault))]
            [OperationContract]
            public BookFolder ExpandBookTree(string guid)
            {
                CheckSessionState();

                BookTree bookTree = null;

                try
                {
                    var cmdId = CommandStatus.Invalid;

                    // Expansion loads one level only. The client asks for deeper levels node by
                    // node.
                    const int nBookLookupDepth = 1;

                    var command = new SerializeBookTree(guid, nBookLookupDepth);
                    // Get Book Tree
                    cmdId = command.ExecuteTree(out bookTree);

                    if (cmdId != CommandStatus.Success)
                    {
                        throw new FaultException<CommandExecutionFault>(
                            new CommandExecutionFault(Strings.ERROR_ST_EXPANDBOOKTREE, command.ErrorDescription));
                    }

                    // The requested folder is taken as the first folder of the loaded tree. The
                    // call relies on the command returning at least one folder on success.
                    return bookTree.Folders[0];
                }
                catch (FaultException)
                {
                    throw;
                }
                catch (Exception ex)
                {
                    throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
                }
            }
        #endregion

        #region Reports tree

        /// <summary>
        /// Gets the report tree for scheduler.
        /// </summary>
        /// <param name="guid">The starting folder id</param>
        /// <returns>
        /// Root report folder node with subnodes
        /// </returns>
        /// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
        [OperationContract]
        [FaultContract(typeof(UserIsNotLoggedInFault))]
        [FaultContract(typeof(UnhandledServiceFault))]
        public LodReportTree.Node GetReportTree(string guid)
        {
            CheckSessionState();

            try
            {
                // The tree is cached per session, so nodes loaded by earlier calls stay in place
                // and are reused.
                var reportTree = TORVODEXSessionVariables.Instance.LodReportTree;

                var node = reportTree.Load(guid);

                // Only folders and repositories with no loaded children trigger a load. Nodes
                // already expanded, and leaf nodes, are returned as they are.
                if (node.Children == null || node.Children.Count == 0)
                {
                    // First time loading
                    if (node.Type == LodReportTree.Node.NodeType.Folder || node.Type == LodReportTree.Node.NodeType.Repository)
                    {
                        //Load the tree to the MaxDepth.
                        reportTree.Load(node, false);
                    }
                }

                // The whole root is returned rather than the requested node, so the client
                // receives every branch loaded so far in this session.
                return reportTree.Root;
            }
            catch (Exception ex)
            {
                throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
            }
        }

        /// <summary>
				/// Expands the report tree for scheduler from the starting folder id.
				/// </summary>
				/// <param name="guid">The folder id.</param>
				/// <returns>Single report folder node with subnode</returns>
				/// <exception cref="System.ServiceModel.FaultException">Command:Async execution start failed - session expires</exception>
				[OperationContract]
				[FaultContract(typeof(UserIsNotLoggedInFault))]
				[FaultContract(typeof(UnhandledServiceFault))]
				public LodReportTree.Node ExpandReportTree(string guid)
				{
					CheckSessionState();

					try
					{
						var reportTree = TORVODEXSessionVariables.Instance.LodReportTree;

						var node = reportTree.Load(guid);

						if (node.Children == null || node.Children.Count == 0)
						{
							// First time loading
							if (node.Type == LodReportTree.Node.NodeType.Folder || node.Type == LodReportTree.Node.NodeType.Repository)
							{
								//Load the tree to the MaxDepth.
								reportTree.Load(node, false);
							}
						}

						// Unlike GetReportTree, only the requested node and its subnodes are
						// returned.
						return node;
					}
					catch (Exception ex)
					{
						throw new FaultException<UnhandledServiceFault>(new UnhandledServiceFault(ex));
					}
				}

		#endregion

		#endregion

		#region config session setup

		/// <summary>
		/// Gets the project languages.
		/// </summary>
		/// <returns></returns>
		List<CosProjectLanguage> GetProjectLanguages()
		{
			var wrap = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;
			var cosRoot = wrap.getCosProjects();
			var sCurrentProject = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.ProjectName;
			// The match compares the COS project name, as a string, with the connector's project
			// name. A project name with no match leaves the result null, and reading its languages
			// then throws, which the calling operation wraps as UnhandledServiceFault.
			var currentCosProject = cosRoot.CosProjects.Find(loop => loop.Name.ToString() == sCurrentProject);
			var projLanguages = currentCosProject.CosProjectLanguages;

			return projLanguages;
		}

		/// <summary>
		/// Gets the list of all printers available on the system.
		/// </summary>
		/// <returns></returns>
		List<string> GetPrinters()
		{
			// Lists the printers installed on the machine running the service, not on the client.
			return System.Drawing.Printing.PrinterSettings.InstalledPrinters.Cast<string>().ToList();
		}

		#region Paper sources

		/// <summary>
		/// Gets the paper sources mapping for printers.
		/// </summary>
		/// <param name="printers">The printers.</param>
		/// <param name="defaultPaperSource">The log default paper source.</param>
		/// <returns></returns>
		Dictionary<string, List<PaperSource>> GetPrinterPaperSources(List<string> printers, PaperSource defaultPaperSource)
		{
			var ret = new Dictionary<string, List<PaperSource>>();
			List<PaperSource> list;
			System.Drawing.Printing.PrinterSettings pSettings;
			System.Drawing.Printing.PaperSource[] pSources;
			foreach (var printer in printers)
			{
				list = new List<PaperSource>();
				// Each printer's list starts with the shared default entry, so the client always
				// has a default choice even when the driver reports no sources.
				list.Add(defaultPaperSource);

				// A new PrinterSettings object is bound to each printer by name, so that the
				// sources read are that printer's own.
				pSettings = new System.Drawing.Printing.PrinterSettings();
				pSettings.PrinterName = printer;
				pSources =
				  pSettings.PaperSources.OfType<System.Drawing.Printing.PaperSource>().Where(
					x => !String.IsNullOrEmpty(x.SourceName)).ToArray();
				foreach (var source in pSources)
				{
					// RawKind is kept as the value. Example: a printer with two named trays yields
					// three entries, the default with Value -1 followed by both trays with their
					// driver RawKind values.
					var ps = new PaperSource { Name = source.SourceName, Value = source.RawKind };
					list.Add(ps);
				}

				// Adding the same printer name twice would throw, so names in the list must be
				// distinct.
				ret.Add(printer, list);
			}

			return ret;
		}

		/// <summary>
		/// Gets the default paper source.
		/// </summary>
		/// <returns>
		/// Paper source
		/// </returns>
		PaperSource GetDefaultPaperSource()
		{
			// The display name comes from localized resources; the value is the shared default
			// constant.
			return new PaperSource { Name = Strings.DEFAULT, Value = DEFAULT_PAPERSOURCE };
		}

		#endregion
		#endregion

		#region Debug helpers

		/// <summary>
		/// Dumps the item in serialized to file id _DEBUG mode.
		/// </summary>
		/// <param name="msg">The MSG.</param>
		/// <param name="item">The item.</param>
		[System.Diagnostics.Conditional("DEBUG")]
		void DumpItem(string msg, object item)
		{
			var t = string.IsNullOrWhiteSpace(msg);

			if (item == null)
			{
				return;
			}
			DataContractSerializer dcs = new DataContractSerializer(item.GetType());
			using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
			{
				try
				{
					// Serialization errors are swallowed so that a debug dump can never break the
					// operation that calls it.
					XmlDictionaryWriter xmlTextWriter = XmlDictionaryWriter.CreateTextWriter(ms);
					dcs.WriteObject(xmlTextWriter, item);
					xmlTextWriter.Flush();
					string xml = Encoding.UTF8.GetString(ms.ToArray());
				}
				catch (Exception)
				{

				}
			}
		}
		#endregion
	}
}
