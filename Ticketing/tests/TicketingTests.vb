Imports Xunit

Public Class TicketingTests
    ''' <summary>
    ''' Resolves to the Ticketing.exe copied next to the test assembly, so every test runs the same
    ''' build.
    ''' </summary>
    Private Shared ReadOnly TicketingExe As String = Path.Combine(AppContext.BaseDirectory, "Ticketing.exe")

    ''' <summary>
    ''' A new folder that stands for the C: root, with HKLM under reg\ holding the agent ID if one
    ''' is given.
    ''' </summary>
    Private Shared Function NewRoot(agentID As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim key = Path.Combine(dir, "reg", "LocalMachine", "software", "lorleloragent")
        Directory.CreateDirectory(key)
        If agentID IsNot Nothing Then
            File.WriteAllText(Path.Combine(key, "values.xml"), "<values><value name=""AgentID"" type=""string"">" & agentID & "</value></values>")
        End If
        Return dir
    End Function

    Private Shared Function StartMono(root As String, arguments As String) As Process
        Dim start As New ProcessStartInfo("mono", arguments) With {.WorkingDirectory = root, .UseShellExecute = False}
        ' Sets the variable only on the child process, so its registry reads go to the fake HKLM
        ' under root.
        start.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(root, "reg")
        Return Process.Start(start)
    End Function

    ''' <summary>
    ''' Polls every 100 ms for up to 20 s, about 200 checks, and returns False once the deadline
    ''' passes. DoEvents pumps messages so that a form's timer in this process can tick while
    ''' waiting.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim ends = DateTime.Now.AddSeconds(20)
        Do Until condition()
            If DateTime.Now > ends Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function

    Private Shared Function Logged(root As String, text As String) As Boolean
        ' Joins root with the same literal path the app writes to, so it finds the log the app
        ' wrote under its working directory.
        Dim log = Path.Combine(root, "C:\LORLELOR\log.txt")
        Return File.Exists(log) AndAlso File.ReadAllText(log).Contains(text)
    End Function

    <Fact>
    Public Sub StartNeedsAgentIDAndDeletesTicketingOriginal()
        ' With Nothing, Load ends the process before it reaches the delete, so the file survives.
        ' With "A-42", Load deletes the file and the process stays up until it is killed.
        For Each agentID In {Nothing, "A-42"}
            Dim root = NewRoot(agentID)
            Dim original = Path.Combine(root, "c:\lorlelor\ticketingOriginal.txt")
            File.WriteAllText(original, "")
            Using ticketing = StartMono(root, """" & TicketingExe & """")
                If agentID Is Nothing Then
                    Assert.True(ticketing.WaitForExit(20000))
                    Assert.True(File.Exists(original))
                Else
                    Assert.True(WaitFor(Function() Not File.Exists(original)))
                    Assert.False(ticketing.HasExited)
                    ticketing.Kill()
                End If
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TickWithDownloadStartsSyvanex()
        Dim root = NewRoot("A-42")
        ' This file makes the first 5000 ms tick try to start syvanex.exe. No syvanex.exe exists
        ' under root, so the start throws and the catch writes "Starting syvanex" to the log.
        File.WriteAllText(Path.Combine(root, "C:\lorlelor\downloads\ticketing.exe"), "")
        Using ticketing = StartMono(root, """" & TicketingExe & """")
            Try
                Assert.True(WaitFor(Function() Logged(root, "Starting syvanex")))
            Finally
                ticketing.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TickWithoutServerShowsOffline()
        ' MyContext runs in this process, so the registry path must be set on the test process
        ' itself.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(NewRoot("A-42"), "reg"))
        Dim context As New MyContext()
        Dim form = CType(context.MainForm, FrmMain)
        Try
            ' Load has just set the online text, and the first tick's probe is expected to fail
            ' and switch it to the offline text.
            Assert.Equal("Click to submit a trouble ticket.", form.NotifyIcon1.Text)
            Assert.True(WaitFor(Function() form.NotifyIcon1.Text = "Cannot connect to server"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InstallerLogsFailedStartInInstallFolder()
        Dim root = NewRoot(Nothing)
        File.Copy(TicketingExe, Path.Combine(root, "Ticketing.exe"))
        ' Runs with root as the working directory, and the assertion below reads the log there
        ' through Logged.
        Using installutil = StartMono(root, "/usr/lib/mono/4.5/installutil.exe Ticketing.exe")
            Assert.True(installutil.WaitForExit(60000))
        End Using
        Assert.True(Logged(root, "Install  "))
    End Sub
End Class
