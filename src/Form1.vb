Imports System.IO

Public Class Form1

    ''' <summary>
    ''' Runs the iTEncoder over the chosen files into the fixed folder "C:\My AudioBooks\",
    ''' reporting progress through ProgressBar1 and FileStatusLabel. On success it lists the
    ''' selected paths joined by line breaks; on failure it shows an aborted message.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Create a new Open File Dialog form.
        Me.OpenFileDialog1.Filter = "All files (*.*)|*.*"
        Me.OpenFileDialog1.FilterIndex = 1
        Me.OpenFileDialog1.RestoreDirectory = True
        ' Multiselect lets several files be converted in one run through FileNames.
        Me.OpenFileDialog1.Multiselect = True
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.Title = "Select Files to Convert"


        ' Display the dialog and wait to see if the DialogResult is OK.
        Dim dr As DialogResult = Me.OpenFileDialog1.ShowDialog()

        If dr = Windows.Forms.DialogResult.OK Then
            Dim Filenames As String()
            Dim Converter As New iTEncoder

            Filenames = Me.OpenFileDialog1.FileNames
            Dim ConversionSuccess As Boolean
            Dim s As String
            ConversionSuccess = Converter.ConvertSingleFiles(Filenames, Me.ProgressBar1, Me.FileStatusLabel, Me, My.Settings.KeepiTunesOpenAfterConversion, "C:\My AudioBooks\")

            If ConversionSuccess Then
                s = String.Join(vbCrLf, Filenames)
                MsgBox(s, MsgBoxStyle.Information, "Output Files")
            Else
                MsgBox("Conversion Aborted", MsgBoxStyle.Information, "Output Files")
            End If


        End If
        ' Cancel button was selected.


    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Calling ReadSettings here fills SettingsLabel before the form is first shown.
        ReadSettings()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub CheckSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSettingsButton.Click
        ReadSettings()

    End Sub

    ''' <summary>
    ''' GetEncoderSettingsStrings returns an array whose element 0 is the encoder name. Elements 1
    ''' to 7 (channels, mono and stereo bitrate, sample rate, voice, VBR, high efficiency) are shown
    ''' only when element 0 is exactly "Custom...". A beep sounds when iTunesRunning is true.
    ''' </summary>
    Private Sub ReadSettings()
        Dim settings() As String
        Dim Converter As New iTEncoder

        If Converter.iTunesRunning Then
            Beep()
        End If

        settings = Converter.GetEncoderSettingsStrings()
        Me.SettingsLabel.Text = "Current Encoder Setting:  " + settings(0) + vbCrLf

        ' Display the custom settings if the current encoder setting is custom 
        If settings(0) = "Custom..." Then

            Me.SettingsLabel.Text &= "Channels: " + settings(1) + vbCrLf
            Me.SettingsLabel.Text &= "Mono Bitrate: " + settings(2) + vbCrLf
            Me.SettingsLabel.Text &= "Stereo Bitrate: " + settings(3) + vbCrLf
            Me.SettingsLabel.Text &= "Sample Rate: " + settings(4) + vbCrLf
            Me.SettingsLabel.Text &= "Optimize for Voice: " + settings(5) + vbCrLf
            Me.SettingsLabel.Text &= "Use VBR Encoding: " + settings(6) + vbCrLf
            Me.SettingsLabel.Text &= "Use High Efficiency: " + settings(7) + vbCrLf

        End If

    End Sub

    Private Sub ChangeSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettingsButton.Click
        Dim DialogResult As DialogResult

        DialogResult = SettingsForm.ShowDialog

        ' Settings are read again unless the dialog was cancelled, so the label reflects any
        ' change just made.
        If DialogResult <> Windows.Forms.DialogResult.Cancel Then
            ReadSettings()
        End If

    End Sub

End Class
