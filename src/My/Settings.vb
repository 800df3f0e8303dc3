Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Under Mono a Keys setting that was never read is saved as Nothing, which its
        ''' KeysConverter refuses, and the save on exit fails; reading it first lets it save.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            Dim HotKey As Keys = Me.AddChapterNowHotKey
        End Sub

    End Class

End Namespace
