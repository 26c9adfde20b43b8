using System;
using System.Collections.Generic;
using System.IO;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    // A folder of the test's own with the planner's log writer open in it; both go at the end.
    public abstract class LogFolderTest : IDisposable
    {
        protected readonly string _folder = Path.Combine(Path.GetTempPath(), "planner-" + Guid.NewGuid().ToString("N"));

        protected LogFolderTest()
        {
            Directory.CreateDirectory(_folder);
            LogService.CloseLogWriter();
            LogService.CreateLogWriter(_folder, "Planner", new Dictionary<string, string>());
        }

        public virtual void Dispose()
        {
            LogService.CloseLogWriter();
            try { Directory.Delete(_folder, true); } catch { }
        }
    }
}
