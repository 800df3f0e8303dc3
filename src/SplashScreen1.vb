Imports System.IO

Public NotInheritable Class SplashScreen1

    Private Sub SplashScreen1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Set the title of the application.
        Dim ApplicationTitle As String
        ' When no title is set, the assembly name without its extension is used instead.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.ApplicationTitle.Text = ApplicationTitle

        ' The designer text "Version {0}.{1:00}" serves as the pattern, so version 1.2 gives
        ' "Version 1.02".
        Me.Version.Text = System.String.Format(Me.Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        Me.Version.Text = String.Format("Version {0}", My.Application.Info.Version.ToString())
        Me.Copyright.Text = My.Application.Info.Copyright

    End Sub


End Class
