/*
 * Runs ut.exe under mono in a new temporary folder containing an old Ticketing.exe and a
 * downloaded one. It checks that the download replaced the old file and was then removed.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace ut.Tests
{
    public class UtTests
    {
        [Fact]
        public void ReplacesTicketingWithTheDownload()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            // Off Windows these Windows-style paths are plain relative file names, so both files
            // sit in dir, the folder ut runs in.
            File.WriteAllText(Path.Combine(dir, @"C:\vsl\downloads\Ticketing.exe"), "new");
            File.WriteAllText(Path.Combine(dir, @"C:\vsl\Ticketing.exe"), "old");

            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppContext.BaseDirectory, "ut.exe") + "\"")
            {
                WorkingDirectory = dir,
                UseShellExecute = false
            };
            using (var process = Process.Start(start))
            {
                Assert.True(process.WaitForExit(30000));
            }

            Assert.Equal("new", File.ReadAllText(Path.Combine(dir, @"C:\vsl\Ticketing.exe")));
            Assert.False(File.Exists(Path.Combine(dir, @"C:\vsl\downloads\Ticketing.exe")));
        }
    }
}
