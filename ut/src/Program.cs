using System;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;

namespace ut
{
    class Program
    {
        private static string logFilePath = @"C:\vsl\log.txt";

        // Main entry-point to the program
        static async Task Main(string[] args)
        {
            string sourceFile = @"C:\vsl\downloads\Ticketing.exe";
            string destFile = @"C:\vsl\Ticketing.exe";

            // First check if the source file, i.e., the downloaded update exists
            if (File.Exists(sourceFile))
            {
                // Kill all instances of 'Ticketing.exe'
                foreach (Process process in Process.GetProcessesByName("Ticketing"))
                {
                    try
                    {
                        process.Kill();
                        process.WaitForExit(); // Wait for the process to exit
                    }
                    catch (Exception ex)
                    {
                        // Log an exception if unable to kill the process
                        LogError($"Could not kill process - {ex.Message} - {DateTime.Now}");
                    }
                }

                // Move the file and start it
                try
                {
                    // Check if Ticketing.exe already exists and delete it if it does
                    if (File.Exists(destFile))
                    {
                        File.Delete(destFile);
                    }

                    File.Move(sourceFile, destFile);
                    Process.Start(destFile);
                }
                catch (Exception ex)
                {
                    // Log an exception if unable to move or start the process
                    LogError($"Error moving or starting Ticketing.exe - {ex.Message} - {DateTime.Now}");
                }
            }

            // Wait a moment before exiting
            await Task.Delay(1000);
        }

        private static void LogError(string message)
        {
            File.AppendAllText(logFilePath, message + Environment.NewLine);
        }
    }
}
