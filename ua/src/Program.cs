/*
 * Replaces the installed agent executable with a downloaded one and restarts its service. Main
 * stops the service, swaps the file, starts the service again and deletes the download. Any
 * exception skips the remaining steps and is appended to the log file. In that case the download
 * is kept, so the next run tries the update again.
 */
using System;
using System.IO;
using System.ServiceProcess;
using System.Threading;
namespace ua
{
    class Program
    {
        // Paths to the files
        private static string sourcePath = @"C:\lorlelor\downloads\NewLORLELORAgent.exe";
        private static string destinationPath = @"C:\lorlelor\LORLELORAgent.exe";
        private static string logFilePath = @"C:\lorlelor\log.txt";

        static void Main()
        {
            try
            {
                // Without a downloaded update there is nothing to install
                if (!File.Exists(sourcePath)) return;

                // Stop the service
                using (ServiceController sc = new ServiceController("LORLELORAgent"))
                {
                    // The service is stopped only if it is running; in any other state the program
                    // goes straight to replacing the file.
                    if (sc.Status == ServiceControllerStatus.Running)
                    {
                        sc.Stop();
                        // If the service is not stopped within a minute, WaitForStatus throws, and
                        // the installed file is left in place.
                        sc.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromMinutes(1));
                        // Wait for five seconds
                        Thread.Sleep(5000);
                    }
                }


                // Delete the original file
                if (File.Exists(destinationPath))
                {

                    // Clearing the read-only attribute first, because File.Delete fails on
                    // read-only files.
                    File.SetAttributes(destinationPath, FileAttributes.Normal);
                    File.Delete(destinationPath);
                }

                // Copy the new file in place
                File.Copy(sourcePath, destinationPath, true);

                // Restart the service
                using (ServiceController sc = new ServiceController("LORLELORAgent"))
                {
                    sc.Start();
                    sc.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromMinutes(1));
                }

                // Delete the source file
                if (File.Exists(sourcePath))
                {
                    // This runs only after the service has reached Running.
                    File.Delete(sourcePath);
                }
            }
            catch (Exception ex)
            {
                // ex.ToString() includes the stack trace, and the entry is stamped with local
                // time.
                LogError($"An error occurred: {ex}  - {DateTime.Now}");
            }
        }
        private static void LogError(string message)
        {
            File.AppendAllText(logFilePath, message + "\n");
        }
        
    }
}
