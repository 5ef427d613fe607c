''' <summary>
''' Context that Module1.main runs: shows FrmMain (hidden by its opacity) so that its Load reads
''' the registry and sets the tray icon, then starts Timer1 for the update check and server probe.
''' </summary>
Public Class MyContext
    Inherits ApplicationContext

    Public Sub New()
        Dim frm As New FrmMain()
        MainForm = frm
        frm.Show()
        frm.Timer1.Start()
    End Sub
End Class
