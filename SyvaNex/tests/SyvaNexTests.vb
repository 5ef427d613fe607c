Imports Xunit

''' <summary>
''' Runs SyvaNex.exe in a new folder that stands for the C: root, with the service LORLELORAgent
''' installed and running. SyvaNex closes its hidden form once both updates are done.
''' </summary>
Public Class SyvaNexTests
    Private Shared Function NewRoot() As String
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(root)
        File.WriteAllText(Path.Combine(root, "LORLELORAgent"), "Running")
        Return root
    End Function

    ''' <summary>True when SyvaNex ends by itself within a minute; else it is killed.</summary>
    Private Shared Function RunToEnd(root As String) As Boolean
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "SyvaNex.exe") & """") With {.WorkingDirectory = root, .UseShellExecute = False}
        Using syvanex = Process.Start(start)
            If syvanex.WaitForExit(60000) Then Return True
            syvanex.Kill()
            Return False
        End Using
    End Function

    <Fact>
    Public Sub ReplacesAgentAndRestartsService()
        Dim root = NewRoot()
        Dim download = Path.Combine(root, "C:\LORLELOR\downloads\NewLORLELORAgent.exe")
        Dim agent = Path.Combine(root, "C:\lorlelor\LORLELORAgent.exe")
        File.WriteAllText(download, "new")
        File.WriteAllText(agent, "old")

        Assert.True(RunToEnd(root))
        Assert.False(File.Exists(download))
        Assert.Equal("Running", File.ReadAllText(Path.Combine(root, "LORLELORAgent")))
        Assert.Equal("new", File.ReadAllText(agent))
    End Sub

    <Fact>
    Public Sub ReplacesTicketingAndLogsFailedStart()
        Dim root = NewRoot()
        Dim download = Path.Combine(root, "C:\LORLELOR\downloads\Ticketing.exe")
        Dim log = Path.Combine(root, "C:\LORLELOR\log.txt")
        File.WriteAllText(download, "new")
        File.WriteAllText(Path.Combine(root, "C:\LORLELOR\Ticketing.exe"), "old")

        Assert.True(RunToEnd(root))
        Assert.False(File.Exists(download))
        Assert.Equal("new", File.ReadAllText(Path.Combine(root, "C:\LORLELOR\Ticketing.exe")))
        Assert.Contains("Update Ticketing:", File.ReadAllText(log))
    End Sub
End Class
