using System;
using System.ComponentModel;
using System.ServiceModel;
using System.Threading;
using System.Windows.Input;
using NUnit.Framework;
using Torvodex.onVision.ScheduledTasks.Commands;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;
using Torvodex.onVision.ScheduledTasks.ViewModels;

namespace Torvodex.onVision.ScheduledTasks.Tests
{
    [TestFixture]
    public class ScheduledTaskCommandTests
    {
        private ScheduledTasksServer _server;
        private ScheduledTasksServiceHost _host;
        private ScheduledTasksServiceClient _client;

        [SetUp]
        public void SetUp()
        {
            _server = new ScheduledTasksServer();
            _host = new ScheduledTasksServiceHost(_server);
            _client = _host.CreateClient();
        }

        [TearDown]
        public void TearDown()
        {
            _client.Abort();
            _host.Dispose();
        }

        [Test]
        public void RefreshLoadsTheTaskListFromTheService()
        {
            _server.Tasks.Add(new ScheduledTask { LocalizedName = "Sales monthly", Owner = "anna", Type = ScheduleType.Export });
            _server.Tasks.Add(new ScheduledTask { LocalizedName = "Stock print", Owner = "ben", Type = ScheduleType.Print });
            var viewModel = new ScheduledTasksViewModel();
            var done = new ManualResetEvent(false);
            AsyncCompletedEventArgs failure = null;
            ICommand command = RefreshScheduledTaskListCommand.GetCommand(viewModel, _client,
                (s, e) => done.Set(), (s, e) => { failure = e; done.Set(); });

            Assert.That(command.CanExecute(null), Is.True);
            command.Execute(null);
            Assert.That(done.WaitOne(TimeSpan.FromSeconds(30)), Is.True, "no answer from the service");

            Assert.That(failure, Is.Null, failure == null ? null : failure.Error.ToString());
            Assert.That(viewModel.IsLocked, Is.False);
            Assert.That(viewModel.ScheduledTasks.Count, Is.EqualTo(2));
            Assert.That(viewModel.ScheduledTasks[0].LocalizedName, Is.EqualTo("Sales monthly"));
            Assert.That(viewModel.ScheduledTasks[1].Owner, Is.EqualTo("ben"));
            Assert.That(viewModel.ScheduledTasks[1].Type, Is.EqualTo(ScheduleType.Print));
            // A task as the service sent it is unchanged.
            Assert.That(viewModel.ScheduledTasks[0].IsDirty, Is.False);
        }

        [Test]
        public void RefreshReportsTheFaultOfAUserWhoIsNotLoggedIn()
        {
            _server.IsUserLoggedIn = false;
            var viewModel = new ScheduledTasksViewModel();
            var done = new ManualResetEvent(false);
            bool completed = false;
            AsyncCompletedEventArgs failure = null;
            ICommand command = RefreshScheduledTaskListCommand.GetCommand(viewModel, _client,
                (s, e) => { completed = true; done.Set(); }, (s, e) => { failure = e; done.Set(); });

            command.Execute(null);
            Assert.That(done.WaitOne(TimeSpan.FromSeconds(30)), Is.True, "no answer from the service");

            Assert.That(completed, Is.False);
            Assert.That(failure.Error, Is.InstanceOf<FaultException<UserIsNotLoggedInFault>>());
            Assert.That(viewModel.ScheduledTasks, Is.Null);
            Assert.That(viewModel.IsLocked, Is.False);
        }

        [Test]
        public void RefreshIsBlockedWhileLockedOrEditing()
        {
            var viewModel = new ScheduledTasksViewModel();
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
            Assert.That(changes, Is.EqualTo(4));
        }
    }
}
