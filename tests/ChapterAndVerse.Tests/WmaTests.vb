Imports Xunit

<Collection("MainForm")>
Public Class WmaTests

    ''' <summary>An ffmpeg WMA under another extension is known by its ASF header, not its name.</summary>
    <Fact>
    Public Sub GetWMAInfoKnowsAWmaFileByItsContent()
        Dim wma = MakeAudio("voice.dat", 2, "-c:a wmav2 -f asf")
        Dim mp3 = MakeAudio("voice.mp3", 2, "-c:a libmp3lame")
        Dim wmaInfo As Object() = {wma, False, False, True, ""}
        Dim mp3Info As Object() = {mp3, False, False, True, ""}
        CallMember("GetWMAInfo", wmaInfo)
        CallMember("GetWMAInfo", mp3Info)
        Assert.Equal(New Object() {wma, True, True, False, "WMA"}, wmaInfo)
        Assert.Equal(New Object() {mp3, True, False, False, "Unknown"}, mp3Info)
    End Sub

End Class
