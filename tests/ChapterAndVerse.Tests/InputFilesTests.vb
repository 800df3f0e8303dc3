Imports Xunit

<Collection("MainForm")>
Public Class InputFilesTests

    <Fact>
    Public Sub AddFilesListsEachFileWithItsLength()
        Dim first = MakeAudio("first.m4a", 7)
        Dim second = MakeAudio("second.m4a", 4)
        Run(Sub(f) f.InputFilesGridView.Rows.Clear())
        Dim dialogs = Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {first, second}}))
        Dim rows = Run(Function(f) f.InputFilesGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue)))).ToList())
        Assert.Empty(dialogs)
        Assert.Equal(2, rows.Count)
        Assert.Contains("first.m4a", rows(0))
        Assert.EndsWith("first.m4a|7000|309724", rows(0))
        Assert.Contains("second.m4a|4000|", rows(1))
    End Sub

End Class
