/*
 * Tests ErrorReport's appending to a log file and its restarting of that file. The constructor
 * points the static LogFilePath at a temporary file and moves local time to the evening. Dispose
 * puts back the path, MaxSizeLogFile and TZ and deletes the file, because these settings are
 * static and outlive the test. Each entry's separator line carries a 24-hour stamp, which is
 * checked against DateTime.Now read before and after the calls.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using Xunit;

namespace ErrorLog.Tests
{
    public class ErrorReportTests : IDisposable
    {
        private readonly string logFile = Path.Combine(Path.GetTempPath(), "ErrorReportTests-" + Guid.NewGuid().ToString("N") + ".log");
        private readonly string oldPath = ErrorReport.LogFilePath;
        private readonly int oldMax = ErrorReport.MaxSizeLogFile;
        private readonly string oldTz = Environment.GetEnvironmentVariable("TZ");

        public ErrorReportTests()
        {
            ErrorReport.LogFilePath = logFile;
            // Local time is moved to the evening (an Etc/GMT zone, read by Mono from TZ), so a
            // 12-hour stamp could not pass for the 24-hour one.
            int offset = ((21 - DateTime.UtcNow.Hour) % 24 + 24) % 24;
            // Folds the offset into -11..12. For example, 23 becomes -1, and "Etc/GMT+1" (UTC-1)
            // turns 22:00 UTC into 21:00 local. Etc/GMT names carry the inverted sign, so
            // "Etc/GMT-12" means UTC+12.
            if (offset > 12) offset -= 24;
            Environment.SetEnvironmentVariable("TZ", offset >= 0 ? "Etc/GMT-" + offset : "Etc/GMT+" + -offset);
            // Without clearing the cache, DateTime.Now would keep using the local zone it had
            // already loaded, not the new TZ.
            TimeZoneInfo.ClearCachedData();
        }

        public void Dispose()
        {
            ErrorReport.LogFilePath = oldPath;
            ErrorReport.MaxSizeLogFile = oldMax;
            Environment.SetEnvironmentVariable("TZ", oldTz);
            TimeZoneInfo.ClearCachedData();
            File.Delete(logFile);
        }

        private void AssertStampsAreNow(DateTime before, DateTime after)
        {
            // The stamp starts right after the 28-character separator prefix and is 19 characters
            // long, which is the length of "dd.MM.yyyy HH:mm:ss".
            foreach (var line in File.ReadAllLines(logFile).Where(l => l.StartsWith("--------------------------  ")))
            {
                var stamp = DateTime.ParseExact(line.Substring(28, 19), "dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                // The stamp has no fraction of a second, so the lower bound is cut to a whole
                // second. For example, before = 21:04:05.700 gives a bound of 21:04:05.000, and a
                // stamp of 21:04:05 still passes.
                Assert.InRange(stamp, before.AddTicks(-(before.Ticks % TimeSpan.TicksPerSecond)), after);
            }
        }

        [Fact]
        public void LogMessageAppendsStampedEntries()
        {
            var before = DateTime.Now;
            ErrorReport.LogMessage("first message");
            ErrorReport.LogMessage("second message");
            var after = DateTime.Now;

            var text = File.ReadAllText(logFile);
            Assert.True(text.IndexOf("first message") < text.IndexOf("second message"));
            // Splitting on "WebLog: " yields one piece more than there are occurrences, so two
            // entries give 3 pieces.
            Assert.Equal(2, text.Split(new[] { "WebLog: " }, StringSplitOptions.None).Length - 1);
            AssertStampsAreNow(before, after);
        }

        [Fact]
        public void LogErrorAppendsUntilTheFileIsOverMaxSizeThenStartsOver()
        {
            var before = DateTime.Now;
            ErrorReport.LogError(new Exception("first failure", new InvalidOperationException("inner cause")));
            ErrorReport.LogError(new Exception("second failure"));
            var text = File.ReadAllText(logFile);
            Assert.Contains("Exception: first failure", text);
            Assert.Contains("InnerException: inner cause", text);
            Assert.Contains("Exception: second failure", text);

            // Setting the limit one byte under the current length puts the file over its maximum.
            // The next LogError then starts the file over, which the missing first and second
            // failures confirm.
            ErrorReport.MaxSizeLogFile = (int)new FileInfo(logFile).Length - 1;
            ErrorReport.LogError(new Exception("third failure"));
            var after = DateTime.Now;

            text = File.ReadAllText(logFile);
            Assert.DoesNotContain("first failure", text);
            Assert.DoesNotContain("second failure", text);
            Assert.Contains("Exception: third failure", text);
            AssertStampsAreNow(before, after);
        }
    }
}
