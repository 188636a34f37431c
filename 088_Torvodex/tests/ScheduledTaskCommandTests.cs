/*
 * Runs the view model's refresh command against a web site started once for the fixture, which
 * hosts the scheduled-tasks service. Each test builds a fresh HttpClient with its own cookie
 * container and a service client whose HTTP transport uses that same container, so a logon made
 * through the HttpClient authenticates the following service calls. The command answers
 * asynchronously through a completed and a failed callback; the tests wait on a ManualResetEvent
 * that either callback sets, limited to 30 seconds, before checking the view model.
 */
using System;
using System.ComponentModel;
using System.Net;
using System.Net.Http;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading;
using System.Windows.Input;
using NUnit.Framework;
using Torvodex.onVision.ScheduledTasks.Commands;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;
using Torvodex.onVision.ScheduledTasks.ViewModels;
using Torvodex.onVision.WebServices.Tests;

namespace Torvodex.onVision.ScheduledTasks.Tests
{
    /// <summary>
    /// The view-model commands against 091's ScheduledTasksService served by WebHost, in a browser session that
    /// logs on (or not) through 091's pages: the client sends the session's cookies, as the browser does.
    /// </summary>
    [TestFixture]
    public class ScheduledTaskCommandTests
    {
        private WebSite _site;
        private HttpClient _session;
        private ScheduledTasksServiceClient _client;

        [OneTimeSetUp]
        public void StartSite()
        {
            _site = new WebSite();
            _site.Start();
        }

        [OneTimeTearDown]
        public void StopSite()
        {
            _site.Stop();
        }

        [SetUp]
        public void SetUp()
        {
            // A new, empty container per test means a logon never carries over, which the
            // not-logged-in test depends on.
            var handler = new HttpClientHandler { CookieContainer = new CookieContainer(), AllowAutoRedirect = false };
            _session = new HttpClient(handler) { BaseAddress = new Uri(WebSite.Url), Timeout = TimeSpan.FromSeconds(60) };
            // The application's binding, with the browser's cookies.
            var binding = new CustomBinding(ServiceReferenceClientConfiguration.GetBindingForEndpoint_ScheduledTasksService_ScheduledTasksService_IScheduledTasksService());
            // Found in the copied binding, so this change affects only this test's client.
            var transport = binding.Elements.Find<HttpTransportBindingElement>();
            transport.AllowCookies = true;
            // With AllowCookies on, the transport keeps a cookie container; replacing it with the
            // handler's container makes service calls send the cookies the HttpClient got at
            // logon.
            transport.GetProperty<IHttpCookieContainerManager>(new BindingContext(binding, new BindingParameterCollection())).CookieContainer = handler.CookieContainer;
            // Built after the container is set, so its channel uses the cookie-sharing transport.
            _client = new ScheduledTasksServiceClient(binding, new EndpointAddress(WebSite.Url + "ScheduledTasksService.svc"));
        }

        [TearDown]
        public void TearDown()
        {
            // Abort, unlike Close, does not throw on a channel left faulted by a service fault.
            _client.Abort();
            _session.Dispose();
        }

        [Test]
        public void RefreshLoadsTheTaskListFromTheService()
        {
            // Logging on first puts the session cookie in the shared container before Execute
            // sends the call.
            WebSite.LogOn(_session);
            var viewModel = new ScheduledTasksViewModel();
            var done = new ManualResetEvent(false);
            AsyncCompletedEventArgs failure = null;
            // Either callback releases the wait; the failure one also keeps its arguments for the
            // assertion message.
            ICommand command = RefreshScheduledTaskListCommand.GetCommand(viewModel, _client,
                (s, e) => done.Set(), (s, e) => { failure = e; done.Set(); });

            Assert.That(command.CanExecute(null), Is.True);
            command.Execute(null);
            Assert.That(done.WaitOne(TimeSpan.FromSeconds(30)), Is.True, "no answer from the service");

            // The message is built only when failure is set, since reading Error on null would
            // throw.
            Assert.That(failure, Is.Null, failure == null ? null : failure.Error.ToString());
            // The command is expected to unlock the view model once the answer is in.
            Assert.That(viewModel.IsLocked, Is.False);
            Assert.That(viewModel.ScheduledTasks.Count, Is.EqualTo(2));
            Assert.That(viewModel.ScheduledTasks[0].LocalizedName, Is.EqualTo("Monthly revenue"));
            Assert.That(viewModel.ScheduledTasks[1].LocalizedName, Is.EqualTo("Weekly margin"));
            Assert.That(viewModel.ScheduledTasks[1].Owner, Is.EqualTo("alice"));
            Assert.That(viewModel.ScheduledTasks[1].Type, Is.EqualTo(ScheduleType.Export));
            // A task as the service sent it is unchanged.
            Assert.That(viewModel.ScheduledTasks[0].IsDirty, Is.False);
        }

        [Test]
        public void RefreshReportsTheFaultOfAUserWhoIsNotLoggedIn()
        {
            // No logon, so the request carries no session cookie.
            var viewModel = new ScheduledTasksViewModel();
            var done = new ManualResetEvent(false);
            bool completed = false;
            AsyncCompletedEventArgs failure = null;
            ICommand command = RefreshScheduledTaskListCommand.GetCommand(viewModel, _client,
                (s, e) => { completed = true; done.Set(); }, (s, e) => { failure = e; done.Set(); });

            command.Execute(null);
            Assert.That(done.WaitOne(TimeSpan.FromSeconds(30)), Is.True, "no answer from the service");

            Assert.That(completed, Is.False);
            // The service's fault reaches the failure callback as a typed FaultException; the
            // completed callback never runs and the list stays null.
            Assert.That(failure.Error, Is.InstanceOf<FaultException<UserIsNotLoggedInFault>>());
            Assert.That(viewModel.ScheduledTasks, Is.Null);
            Assert.That(viewModel.IsLocked, Is.False);
        }

        [Test]
        public void RefreshIsBlockedWhileLockedOrEditing()
        {
            var viewModel = new ScheduledTasksViewModel();
            // Null callbacks suffice because the command is never executed here.
            ICommand command = RefreshScheduledTaskListCommand.GetCommand(viewModel, _client, null, null);
            int changes = 0;
            command.CanExecuteChanged += (s, e) => changes++;

            viewModel.IsEditing = true;
            Assert.That(command.CanExecute(null), Is.False);
            viewModel.IsEditing = false;
            viewModel.IsLocked = true;
            Assert.That(command.CanExecute(null), Is.False);
            viewModel.IsLocked = false;
            Assert.That(command.CanExecute(null), Is.True);
            // Four flag assignments, each changing the value: IsEditing true and false, IsLocked
            // true and false, hence four notifications.
            Assert.That(changes, Is.EqualTo(4));
        }
    }
}
