' Defines an installer that setup tooling discovers through the RunInstaller attribute. After the
' install is committed, it launches the ticketing program from the install folder and from a fixed
' agent folder, then opens a web page keyed by the agent ID from the registry. The Install, Commit
' and Rollback overrides only pass through to the base class. Failures in the post-commit steps
' are appended with a timestamp to the agent log instead of failing the install.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel

Public Class InstallerClass
    <RunInstaller(True)> Public Class TicketingInstall
        Inherits Configuration.Install.Installer

        Public Sub New()
            MyBase.New()
        End Sub
        Private Sub MyInstaller_Committing(sender As Object, e As Configuration.Install.InstallEventArgs) Handles MyBase.Committing
        End Sub
        Private Sub MyInstaller_Committed(sender As Object, e As Configuration.Install.InstallEventArgs) Handles MyBase.Committed
            Try
                ' Makes the assembly's own folder the working directory, so the program launched
                ' next resolves relative paths from there.
                IO.Directory.SetCurrentDirectory(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location))
                Process.Start(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Ticketing.exe")
                Process.Start("c:\lorlelor\Ticketing.exe")
                ' The agent ID becomes the entire query string rather than a named parameter.
                Dim regKey As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\LORLELORAgent").GetValue("AgentID").ToString()
                Process.Start("http://helpdesk.example/agent/ticketing/ticketing.asp?" & regKey)
            Catch ex As Exception
                Dim file As System.IO.StreamWriter
                file = New System.IO.StreamWriter("C:\LORLELOR\log.txt", True)
                file.Write("Install  " & ex.Message() & " " & Now.ToString & vbCrLf)
                file.Close()
            End Try

        End Sub

        Public Overrides Sub Install(savedState As IDictionary)
            MyBase.Install(savedState)

        End Sub

        Public Overrides Sub Commit(savedState As IDictionary)
            MyBase.Commit(savedState)

        End Sub

        Public Overrides Sub Rollback(savedState As IDictionary)
            MyBase.Rollback(savedState)

        End Sub
    End Class
End Class
