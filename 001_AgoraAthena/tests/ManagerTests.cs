using System;
using System.IO;
using System.Threading;
using Agora.Athena.Datasources;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// The workbook cache as 025's handler sets it up: idle books leave memory for temp files in
    /// the working directory and come back on Get.
    /// </summary>
    [TestFixture]
    public class ManagerTests
    {
        [OneTimeTearDown]
        public void StopManager()
        {
            // Ends the manager's sweep thread so the test process can finish.
            AthenaManager.Instance.Dispose();
        }

        [Test]
        public void MovesAnIdleWorkbookToDiskAndBack()
        {
            string dir = Path.Combine(Path.GetTempPath(), "athena_manager_" + Guid.NewGuid().ToString("N"));
            AthenaManager manager = AthenaManager.Instance;
            manager.IdleTime = 0;
            manager.IterationsUntilSerialize = 1;
            manager.IterationsUntilCompress = 1;
            manager.IterationsUntilToDisk = 1;
            manager.AllowSerialization = true;
            manager.AllowCompression = true;
            manager.WorkingDirectory = dir;
            Assert.IsTrue(manager.AllowDiskAccess);

            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            wb.GetSheetAt(0).SetFormulaAt("A1", "4");
            wb.GetSheetAt(0).SetFormulaAt("A2", "=A1*10");
            manager.Add("session_1", wb);

            try
            {
                // Serialised, compressed, then written out: one step a sweep, about a second each.
                DateTime until = DateTime.Now.AddSeconds(30);
                while (Directory.GetFiles(dir, "*.tmp").Length == 0 && DateTime.Now < until)
                {
                    Thread.Sleep(200);
                }
                Assert.AreEqual(1, Directory.GetFiles(dir, "*.tmp").Length, "the idle workbook is in the working directory");

                AthenaWorkbook back = manager.Get("session_1", "user", "pwd");
                Assert.AreEqual(40.0, back.GetSheetAt(0).GetCellAt(1, 0).GetNumber());
                Assert.AreEqual(0, Directory.GetFiles(dir, "*.tmp").Length);
            }
            finally
            {
                manager.Remove("session_1");
                Directory.Delete(dir, true);
            }
        }
    }
}
