' Runs a tray-area form that opens a help-desk ticket page in the browser, tagged with the agent
' ID and license read from the local machine registry at load. A timer checks for a downloaded
' replacement executable and, when it finds one, launches an update program and exits. The timer
' also probes the help-desk server and switches the tray icon and tooltip between online and
' offline states. The load handler must run first, because the click handler builds its query
' string from the fields that load fills in.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading

Public Class FrmMain
    Dim chatURL = "http://livechat.example:3000"
    Dim objWriter As StreamWriter
    Dim objTimer As System.Threading.Timer
    Dim agentID As String
    Dim mspLicense As String

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Places the form flush against the bottom-right corner of the working area, which leaves
        ' out the taskbar.
        Me.Location = New Point(SystemInformation.WorkingArea.Right - Me.Width, SystemInformation.WorkingArea.Bottom - Me.Height)
        NotifyIcon1.Icon = New Icon(Me.GetType(), "online.ico")
        NotifyIcon1.Text = "Click to submit a trouble ticket."
        Try
            Dim regKey As Object
            ' A missing key or value makes the chained call dereference Nothing and throw, and the
            ' Catch then ends the whole application, so the form never runs without an agent ID.
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\LORLELORAgent").GetValue("AgentID")
            agentID = regKey.ToString()
        Catch
            End
        End Try
        Try
            Dim regKey As Object
            ' Unlike the agent ID, a missing license is tolerated and replaced with the text
            ' "unknown", so ticket links still carry a value.
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\LORLELORAgent").GetValue("License")
            mspLicense = regKey.ToString()
        Catch
            mspLicense = "unknown"
        End Try

        Try
            ' Dir returns an empty string when the file is absent, so deletion happens only when
            ' the file exists; any other error, such as a missing folder, is swallowed.
            If Dir("c:\lorlelor\ticketingOriginal.txt").Length > 0 Then My.Computer.FileSystem.DeleteFile("c:\lorlelor\ticketingOriginal.txt")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Scans every element of the embedded browser's document and returns True at the first one
    ''' whose inner HTML contains s, compared case-insensitively; with no match the function falls
    ''' through and returns the default False.
    ''' </summary>
    Private Function WebPageContains(ByVal s As String) As Boolean
        Dim i As Integer
        Dim oCurElement As Object

        For i = 0 To (WebBrowser1.Document.All.Count - 1)
            oCurElement = WebBrowser1.Document.All.Item(i)
            If Not oCurElement Is Nothing Then
                If InStr(1, oCurElement.innerHTML, s, vbTextCompare) > 0 Then
                    Return True
                End If
            End If
        Next
    End Function

    Private Sub NotifyIcon1_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseClick
        ' Opens the ticket page in the default browser, passing the agent ID and license that the
        ' load handler stored as query parameters.
        Process.Start("http://helpdesk.example/dashboard/agent/ticket.php?ep=" & agentID & "&c=" & mspLicense)
    End Sub

    Private Sub txtUserBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUserBox.KeyPress

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' The presence of the downloaded executable signals an update, so the update program
            ' is started and End terminates the application at once.
            If File.Exists("C:\lorlelor\downloads\ticketing.exe") Then
                Process.Start("c:\lorlelor\downloads\syvanex.exe")
                End
                Dim file As System.IO.StreamWriter
                file = New System.IO.StreamWriter("C:\LORLELOR\log.txt", True)
                file.Write("Saw ticketing " & vbCrLf)
                file.Close()
            End If
        Catch ex As Exception
            ' Any failure in the check or launch is appended to the shared log file, so the timer
            ' keeps ticking.
            Dim file As System.IO.StreamWriter
            file = New System.IO.StreamWriter("C:\LORLELOR\log.txt", True)
            file.Write("Starting syvanex " & ex.Message & vbCrLf)
            file.Close()
        End Try

        ' The icon shown until now is released once its replacement is set.
        Dim previousIcon As Icon = NotifyIcon1.Icon
        Try
            ' Any exception, including an HTTP error status, counts as offline; a successful
            ' response is closed at once because only reachability matters.
            System.Net.WebRequest.Create(New Uri("https://helpdesk.example/")).GetResponse().Close()
            NotifyIcon1.Icon = New Icon(Me.GetType(), "online.ico")
            NotifyIcon1.Text = "Click to submit a trouble ticket."
        Catch ex As Exception
            NotifyIcon1.Icon = New Icon(Me.GetType(), "offline.ico")
            NotifyIcon1.Text = "Cannot connect to server"
        End Try
        previousIcon.Dispose()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Hides the form by zero opacity without closing it, then posts a departure notice through
        ' the page's msgSubmit script and reloads the page.
        Me.Opacity = 0

        WebBrowser1.Document.InvokeScript("msgSubmit", {"The Host has left this chat."})

        WebBrowser1.Refresh()
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub

    Private Sub frmMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick

    End Sub
End Class
