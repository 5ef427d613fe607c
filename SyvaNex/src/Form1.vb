Imports System.ServiceProcess
Imports System.IO

Public Class Form1

    Private Sub Button1_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Handle Agent update
        UpdateAgent()

        ' Handle Ticketing update
        UpdateTicketing()

        ' Both updates are done: closing the main form ends the program
        Me.Close()
    End Sub

    Private Sub UpdateAgent()
        If File.Exists("C:\LORLELOR\downloads\NewLORLELORAgent.exe") Then
            Try
                If ServiceController1.Status = ServiceProcess.ServiceControllerStatus.Running Then ServiceController1.Stop()
                Dim timeout As TimeSpan = TimeSpan.FromSeconds(60)
                ServiceController1.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, timeout)

                File.Copy("C:\LORLELOR\downloads\NewLORLELORAgent.exe", "C:\lorlelor\LORLELORAgent.exe", True)
                File.Delete("C:\LORLELOR\downloads\NewLORLELORAgent.exe")

                ServiceController1.Start()
            Catch ex As Exception
                LogError("Copy New Version: " & ex.Message)
                Try
                    ServiceController1.Start()
                Catch startEx As Exception
                    LogError("Start Service: " & startEx.Message)
                End Try
            End Try

        End If
    End Sub

    Private Sub UpdateTicketing()
        If File.Exists("C:\LORLELOR\downloads\Ticketing.exe") Then
            Dim processes = Process.GetProcessesByName("Ticketing")

            For Each proc In processes
                Try
                    ' Attempt to kill the process
                    proc.Kill()
                    proc.WaitForExit()
                Catch ex As Exception
                    LogError("Error terminating Ticketing.exe: " & ex.Message)
                    Exit Sub ' Exit if unable to terminate the process
                End Try
            Next

            ' Wait a few seconds to ensure the process releases all resources
            System.Threading.Thread.Sleep(10000)

            Try
                ' Copy the updated file to replace the old version
                My.Computer.FileSystem.CopyFile("C:\LORLELOR\downloads\Ticketing.exe", "C:\LORLELOR\Ticketing.exe", True)

                ' Wait for the system to stabilize before starting the new version
                Threading.Thread.Sleep(20000)

                Process.Start("C:\LORLELOR\Ticketing.exe")
            Catch ex As Exception
                LogError("Update Ticketing: " & ex.Message)
            Finally
                TryDeleteFile("C:\LORLELOR\downloads\Ticketing.exe")
            End Try

        End If
    End Sub

    Private Sub LogError(ByVal message As String)
        Using writer As New StreamWriter("C:\LORLELOR\log.txt", True)
            writer.WriteLine(String.Format("{0} - {1}", DateTime.Now, message))
        End Using
    End Sub

    Private Sub TryDeleteFile(ByVal filePath As String)
        Try
            File.Delete(filePath)
        Catch ex As Exception
            LogError("Delete File: " & ex.Message)
        End Try
    End Sub

End Class
