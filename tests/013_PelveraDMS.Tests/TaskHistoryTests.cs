using System;
using System.Data;
using System.IO;
using Xunit;

namespace Pelvera.DMS.Tests
{
    public class TaskHistoryTests : DataFolderTest
    {
        static void AddRun(TaskHistoryBase history, string task, DateTime start, string status)
        {
            DataRow row = history.TaskHistoryTable.NewRow();
            row[DMSConstants.THTASKNAME] = task;
            row[DMSConstants.THSTARTTIME] = start;
            row[DMSConstants.THENDTIME] = start.AddMinutes(5);
            row[DMSConstants.THSTATUS] = status;
            row[DMSConstants.THARCHIVED] = false;
            history.TaskHistoryTable.Rows.Add(row);
        }

        // Each run's history is saved in a date folder of the task and read back from all of them.
        [Fact]
        public void RunsSavedInDateFoldersAreReadBackTogether()
        {
            var start = new DateTime(2030, 3, 1, 10, 0, 0);
            for (int day = 0; day < 2; day++)
            {
                string dateFolder = Path.Combine(TaskManager.TaskHistoryFolderPath, "Import A", "2030030" + (day + 1));
                Directory.CreateDirectory(dateFolder);
                var run = new TaskHistoryBase("Import A", "Import", Path.Combine(dateFolder, DMSConstants.XMLFILENAME));
                AddRun(run, "Import A", start.AddDays(day), day == 0 ? "Completed" : "Failed");
                run.SaveHistory();
            }

            var all = new TaskHistoryBase("Import A", "Import");
            Assert.Equal(2, all.TaskHistoryTable.Rows.Count);
            Assert.Equal("Failed", all.TaskHistoryTable.Rows.Find(new object[] { "Import A", start.AddDays(1) })[DMSConstants.THSTATUS]);
        }

        // Unlocking marks every saved run of the task as archived, and writes each run back with
        // the servers it ran on.
        [Fact]
        public void UnlockArchivesEverySavedRunAndKeepsItsServers()
        {
            string dateFolder = Path.Combine(TaskManager.TaskHistoryFolderPath, "Import B", "20300301");
            Directory.CreateDirectory(dateFolder);
            var run = new TaskHistoryBase("Import B", "Import", Path.Combine(dateFolder, DMSConstants.XMLFILENAME));
            AddRun(run, "Import B", new DateTime(2030, 3, 1), "Completed");
            run.TaskHistoryTable.Rows[0][DMSConstants.THSERVERS] = "AGENT1";
            run.SaveHistory();

            new TaskHistoryBase("Import B", "Import").UnlockTaskHistory();

            var read = new TaskHistoryBase("Import B", "Import");
            Assert.True((bool)read.TaskHistoryTable.Rows[0][DMSConstants.THARCHIVED]);
            Assert.Equal("AGENT1", read.TaskHistoryTable.Rows[0][DMSConstants.THSERVERS]);
        }

        // A history file that is not there leaves an empty table.
        [Fact]
        public void MissingHistoryFileGivesNoRuns()
        {
            var history = new TaskHistoryBase("Nothing", "Import", Path.Combine(Folder, "none.xml"));
            Assert.Empty(history.TaskHistoryTable.Rows);
        }
    }
}
