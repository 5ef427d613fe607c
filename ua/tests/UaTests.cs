using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace ua.Tests
{
    public class UaTests
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

        public UaTests()
        {
            Directory.CreateDirectory(root);
            // Off Windows, Path.Combine treats these backslashed Windows paths as plain relative
            // file names, so they become files directly inside root whose names contain the
            // backslashes.
            File.WriteAllText(Path.Combine(root, @"C:\lorlelor\downloads\NewLORLELORAgent.exe"), "new");
            File.WriteAllText(Path.Combine(root, @"C:\lorlelor\LORLELORAgent.exe"), "old");
        }

        private void RunUa()
        {
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppContext.BaseDirectory, "ua.exe") + "\"")
            {
                WorkingDirectory = root,
                UseShellExecute = false
            };
            using (var process = Process.Start(start))
            {
                // Fails the test if ua has not exited within 60 seconds, so a hung run cannot
                // stall the suite.
                Assert.True(process.WaitForExit(60000));
            }
        }

        [Fact]
        public void ReplacesAgentAndRestartsService()
        {
            File.WriteAllText(Path.Combine(root, "LORLELORAgent"), "Running");

            RunUa();

            Assert.Equal("new", File.ReadAllText(Path.Combine(root, @"C:\lorlelor\LORLELORAgent.exe")));
            Assert.False(File.Exists(Path.Combine(root, @"C:\lorlelor\downloads\NewLORLELORAgent.exe")));
            Assert.Equal("Running", File.ReadAllText(Path.Combine(root, "LORLELORAgent")));
        }

        [Fact]
        public void WithoutDownloadKeepsAgentAndService()
        {
            File.WriteAllText(Path.Combine(root, "LORLELORAgent"), "Running");
            File.Delete(Path.Combine(root, @"C:\lorlelor\downloads\NewLORLELORAgent.exe"));

            RunUa();

            Assert.Equal("old", File.ReadAllText(Path.Combine(root, @"C:\lorlelor\LORLELORAgent.exe")));
            Assert.Equal("Running", File.ReadAllText(Path.Combine(root, "LORLELORAgent")));
        }

        [Fact]
        public void WithoutServiceLogsErrorAndLeavesFiles()
        {
            RunUa();

            Assert.Contains("An error occurred", File.ReadAllText(Path.Combine(root, @"C:\lorlelor\log.txt")));
            Assert.Equal("old", File.ReadAllText(Path.Combine(root, @"C:\lorlelor\LORLELORAgent.exe")));
            Assert.True(File.Exists(Path.Combine(root, @"C:\lorlelor\downloads\NewLORLELORAgent.exe")));
        }
    }
}
