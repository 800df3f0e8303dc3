Imports HtmlAgilityPack
Imports System.Net

Partial Class MetadataHelper
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bundles a search's inputs (title, author, duration, Unique_ID) with its outputs (ImageURL,
    ''' FoundMetaData, MetadataFullText, MetadataRecords) in one object that can travel as a single
    ''' argument. MetadataRecords starts as an empty list rather than Nothing.
    ''' </summary>
    Public Class MyThreadArguments
        Public SearchTitle As String
        Public SearchAuthor As String
        Public CurrentDuration As String
        Public Unique_ID As String
        Public ImageURL As String
        Public FoundMetaData As Boolean
        Public MetadataFullText As String
        Public MetadataRecords As New List(Of Specialized.NameValueCollection)
    End Class

#Region "Private Functions"

    ''' <summary>
    ''' Summarizes the twelve field checkboxes as one tri-state value. Each Checked flag becomes 1
    ''' or 0 through Convert.ToInt32, and the flags are summed. A sum of 12 gives Checked, 0 gives
    ''' Unchecked, and any count in between, such as 5, gives Indeterminate. A new field checkbox
    ''' must be added to this list, or the summary will ignore it.
    ''' </summary>
    Private Function CheckIndividualCheckboxes() As CheckState

        Dim CheckboxList As New ArrayList

        CheckboxList.Add(Convert.ToInt32(TitleCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(AlbumCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(ArtistCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(AlbumArtistCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(ComposerCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(CommentsCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(GroupingCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(GenreCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(CopyrightCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(YearCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(ArtworkCheckBox.Checked))
        CheckboxList.Add(Convert.ToInt32(TrackDiscCheckBox.Checked))

        Dim CheckCount As Integer = 0
        Dim i As Integer = 0

        For i = 0 To CheckboxList.Count - 1

            CheckCount += CheckboxList.Item(i)


        Next

        ' Comparing against CheckboxList.Count rather than a fixed 12 keeps the all-checked test
        ' right when boxes are added to or removed from the list above.
        If CheckCount = CheckboxList.Count Then
            Return CheckState.Checked
        ElseIf CheckCount = 0 Then
            Return CheckState.Unchecked
        Else
            Return CheckState.Indeterminate
        End If

    End Function

    ''' <summary>
    ''' Opens the options dialog modally with this form as its owner. Before showing it, this
    ''' enables the dialog's advanced options group and switches to the metadata tab, so that tab is
    ''' the one the user sees first.
    ''' </summary>
    Private Sub OptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsButton.Click
        OptionsDialog.CenterMe()
        OptionsDialog.AdvancedOptionsGroupBoxEX.Enabled = True
        OptionsDialog.TabControlEX1.SelectTab("MetadataOptionsTabPageEX")
        OptionsDialog.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Every text field shares this pattern: any edit enables saving and marks the metadata as
    ''' changed. None of these handlers ever clears either flag again.
    ''' </summary>
    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub AlbumTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub ArtistTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtistTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub AlbumArtistTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumArtistTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub ComposerTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComposerTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub GroupingTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupingTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub CopyrightTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyrightTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub YearTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub GenreComboBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenreComboBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub CommentsTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommentsTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub TrackNTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackNTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub TrackMTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackMTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub DiscNTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiscNTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    Private Sub DiscMTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiscMTextBox.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    ''' <summary>
    ''' A change to ArtLabel's text counts as an artwork edit, so it enables saving just as the text
    ''' fields do.
    ''' </summary>
    Private Sub ArtLabel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtLabel.TextChanged
        SaveButton.Enabled = True
        MetadataChanged = True
    End Sub

    ''' <summary>
    ''' Digit-only filter shared by the year, track and disc boxes. Backspace (character code 8) is
    ''' let through so the user can delete. Codes 48 to 57 ('0' to '9') pass by default. Anything
    ''' else is swallowed by setting Handled and signalled with a beep.
    ''' </summary>
    Private Sub YearTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles YearTextBox.KeyPress

        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
                Beep()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same digit filter as YearTextBox_KeyPress, applied to the track total box.
    ''' </summary>
    Private Sub TrackMTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TrackMTextBox.KeyPress

        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
                Beep()
            End If
        End If

    End Sub

    Private Sub TrackNTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TrackNTextBox.KeyPress

        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
                Beep()
            End If
        End If

    End Sub

    Private Sub DiscMTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiscMTextBox.KeyPress

        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
                Beep()
            End If
        End If

    End Sub

    Private Sub DiscNTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiscNTextBox.KeyPress

        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
                Beep()
            End If
        End If

    End Sub

#End Region

End Class

#Region "MyWebClient"

''' <summary>
''' WebClient subclass that keeps cookies across requests. Every request it creates shares one
''' CookieContainer, so cookies a site sets are sent back on later calls made through the same
''' instance.
''' </summary>
Public Class MyWebClient
    Inherits WebClient


    ''' <summary>
    ''' Lives as long as the client instance, so a new MyWebClient starts with no cookies.
    ''' </summary>
    Private _CookiesRequest As New CookieContainer
    ''' <summary>
    ''' Replaced on each response with that response's cookies, so it holds only the most recent
    ''' set.
    ''' </summary>
    Private _CookiesResponse As New CookieCollection

    Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As System.Net.WebRequest

        Dim request As Net.HttpWebRequest
        ' The base request is assigned to an HttpWebRequest, so the address is expected to be HTTP
        ' or HTTPS. CookieContainer is a member of that type, not of WebRequest.
        request = MyBase.GetWebRequest(address)

        request.CookieContainer = _CookiesRequest
        Return request

    End Function

    Protected Overrides Function GetWebResponse(ByVal request As System.Net.WebRequest) As System.Net.WebResponse

        Dim response As Net.HttpWebResponse
        response = MyBase.GetWebResponse(request)

        _CookiesResponse = response.Cookies

        Return response

    End Function

    ''' <summary>
    ''' Asynchronous counterpart of the overload above. As with the synchronous one, any exception
    ''' from the base call passes on to the caller.
    ''' </summary>
    Protected Overrides Function GetWebResponse(ByVal request As System.Net.WebRequest, ByVal result As System.IAsyncResult) As System.Net.WebResponse

        Dim response As Net.HttpWebResponse

        response = MyBase.GetWebResponse(request, result)
        _CookiesResponse = response.Cookies
        GetWebResponse = response

    End Function

End Class

#End Region
