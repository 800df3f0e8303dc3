Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Raises StartUpNextInstance when the program is started again; the handler below reacts
        ''' to it.
        ''' </summary>
        Private WithEvents singleinst As New SingleInstanceListener()

        Private Sub singleinst_startupnextinstance(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles singleinst.StartUpNextInstance
            ' The listener was made before the window's thread had its context, so its event comes
            ' on a worker thread: the window and My.Forms are the window thread's.
            If Me.MainForm.InvokeRequired Then
                Me.MainForm.Invoke(Sub() singleinst_startupnextinstance(sender, e))
                Return
            End If
            ' Shows the window and restores it from minimized before bringing it forward, so a
            ' hidden or minimized window comes back to the front.
            Me.MainForm.Visible = True
            If Me.MainForm.WindowState = FormWindowState.Minimized Then
                Me.MainForm.WindowState = FormWindowState.Normal
            End If
            Me.MainForm.BringToFront()
            Me.MainForm.Activate()
            ' Lets pending window messages run so the window repaints before a project loads.
            My.Application.DoEvents()
            If e.CommandLine.Count > 0 Then
                Dim args(e.CommandLine.Count - 1) As String
                Dim index As Integer = 0
                For Each arg As String In e.CommandLine
                    Try
                        args(index) = arg
                    Catch ex As Exception
                        args(index) = "could not write argument."
                    End Try
                    index += 1
                Next
                ' Only the first argument is opened, so a start with "a.proj b.proj" opens a.proj.
                My.Forms.MainForm.OpenProject(args(0))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' Second starts are not handled by the base class; they reach this class only through
            ' singleinst.
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            ' The same default instance is used later to open projects.
            Me.MainForm = Global.ChapterAndVerse.My.Forms.MainForm
        End Sub
    End Class
End Namespace
