using System.Linq;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>The setup's logs list: what the engine logged of its users (user logging is on as the install leaves it).</summary>
    [TestFixture]
    public class LoggingTests
    {
        [Test]
        public void LogsListTheEnginesUserEntries()
        {
            LocalSession Session;
            var App = SetupSession.Open(out Session);
            try
            {
                string err = "";
                var Log = App.getLoggingObject(ref err);
                Log.setLoggingListChanged();
                var List = Session.Dismissing(() => Log.getLoggingList(ref err));
                Assert.AreEqual("", err);
                // the session's user ANNA, made through the engine at the session's start: her entry's code is the session and the action
                Assert.That(List.Select(i => i.Code.Split(':').Last() + " " + i.DataText2), Does.Contain("ADD ANNA / Admin"));
            }
            finally
            {
                Session.Stop();
            }
        }
    }
}
