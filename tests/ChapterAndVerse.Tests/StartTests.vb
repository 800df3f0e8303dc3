' Tests the main form's startup and close behaviour and its repeated message-box questions. Each
' test reads or drives the form through Run lambdas and wraps dialog-raising steps in Answering
' with the button text to press. The shared MainForm collection keeps these tests from running in
' parallel with other tests in that collection.
Imports Xunit

<Collection("MainForm")>
Public Class StartTests

    <Fact>
    Public Sub SecondStartHandsItsProjectToTheFirst()
        Dim file = MakeAudio("handed.m4a", 3)
        Dim project = IO.Path.Combine(IO.Path.GetDirectoryName(file), "handed book.cvp")
        CallMember("AddFiles", New Object() {New String() {file}})
        CallMember("WriteProjectXML", project)
        ' Emptying the grid means the final assertion passes only if the second process's project
        ' reaches this form.
        Run(Sub(f) f.InputFilesGridView.Rows.Clear())
        Dim exe = GetType(ChapterAndVerse.MainForm).Assembly.Location
        Answering("No", Sub()
                            ' Both paths are quoted so spaces such as "handed book" survive; the
                            ' second process must exit within 30 seconds.
                            Dim second = Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & project & """") With {.UseShellExecute = False})
                            Assert.True(second.WaitForExit(30000))
                            Dim deadline = Now.AddSeconds(20)
                            ' Polls every 200 ms for up to 20 seconds until a row arrives and no
                            ' auto build is running.
                            While Run(Function(f) f.InputFilesGridView.RowCount = 0 OrElse f.AutoBuildInProcess) AndAlso Now < deadline
                                Threading.Thread.Sleep(200)
                            End While
                        End Sub)
        Assert.Equal(file, Run(Function(f) CStr(f.InputFilesGridView.Rows(0).Cells(1).Value)))
    End Sub

    <Fact>
    Public Sub ClosingAChangedProjectAsksToSaveAndCancelKeepsItOpen()
        Dim file = MakeAudio("start.m4a", 3)
        CallMember("AddFiles", New Object() {New String() {file}})
        ' Cancel on the save prompt must leave the form visible and not disposed.
        Dim dialogs = Answering("Cancel", Sub() Run(Sub(f) f.Close()))
        Assert.Contains(dialogs, Function(d) d.Contains("Do you want to save the changes"))
        Assert.True(Run(Function(f) f.Visible AndAlso Not f.IsDisposed))
    End Sub

    <Fact>
    Public Sub QuestionsAskedAgainShowTheirButtonsAtTheSameSize()
        Dim box = Run(Function(f) ChapterAndVerse.My.MyProject.Forms.MessageBoxEx)
        Dim widths As New List(Of String)
        Run(Sub(f) AddHandler box.OK_Button.Click, Sub() widths.Add(String.Join(" ", box.MyTableLayoutPanel.Controls.OfType(Of Button).Select(Function(b) b.Width))))
        Dim answers As New List(Of Object)
        Answering("Yes|Retry", Sub()
                                   ' Each style is asked twice, so the second pass can be compared
                                   ' with the first.
                                   For Each kind In {"YN", "YNCancel", "RetryCancel", "YN", "YNCancel", "RetryCancel"}
                                       answers.Add(Run(Function(f) CallByName(box, "MyMsgBox" & kind, CallType.Method, "Question?", MsgBoxStyle.Question, "Title")))
                                   Next
                               End Sub)
        Assert.Equal("Yes Yes Retry Yes Yes Retry", String.Join(" ", answers))
        ' The first three recorded layouts have 2, 3 and 2 buttons, matching YN, YNCancel and
        ' RetryCancel.
        Assert.Equal({2, 3, 2}, widths.Take(3).Select(Function(w) w.Split(" "c).Length))
        ' Asking again must record the same button widths as the first round.
        Assert.Equal(widths.Take(3), widths.Skip(3))
    End Sub

End Class
