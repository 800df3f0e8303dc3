Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program's main window on a thread of its own, as the program starts it, and lets the
''' tests act on it there: call its members, wait for its work, answer its dialogs.
''' </summary>
Friend Module Program

    Private ReadOnly Shown As New ManualResetEvent(False)
    Private UiThread As Thread
    Private Main As ChapterAndVerse.MainForm
    ''' <summary>Exceptions the program's window did not handle.</summary>
    Public ReadOnly Failures As New List(Of Exception)

    ''' <summary>The main window, started once (My.Forms.MainForm, as My.MyApplication makes it).</summary>
    Public ReadOnly Property Form As ChapterAndVerse.MainForm
        Get
            SyncLock Shown
                If UiThread Is Nothing Then
                    ' The program starts from its own folder, whose path ends in a separator (App_Path
                    ' relies on it); the test host gives its folder without one.
                    Dim folder = IO.Path.GetDirectoryName(GetType(ChapterAndVerse.MainForm).Assembly.Location)
                    Dim setup = DirectCast(GetType(AppDomain).GetMethod("getSetup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(AppDomain.CurrentDomain, Nothing), AppDomainSetup)
                    setup.ApplicationBase = folder & IO.Path.DirectorySeparatorChar
                    Environment.CurrentDirectory = folder
                    UiThread = New Thread(Sub()
                                              ' As My.MyApplication starts it: the application (and its
                                              ' single-instance listener) first, then its main window.
                                              Dim app = ChapterAndVerse.My.MyProject.Application
                                              app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
                                              Main = ChapterAndVerse.My.MyProject.Forms.MainForm
                                              AddHandler Main.Shown, Sub() Shown.Set()
                                              AddHandler Application.ThreadException, Sub(o, e) Failures.Add(e.Exception)
                                              Application.Run(Main)
                                          End Sub)
                    UiThread.SetApartmentState(ApartmentState.STA)
                    UiThread.IsBackground = True
                    UiThread.Start()
                End If
            End SyncLock
            Shown.WaitOne()
            If Failures.Count > 0 Then Throw New Exception("Unhandled in the program", Failures(0))
            Return Main
        End Get
    End Property

    ''' <summary>Runs the action on the window's thread and returns its result.</summary>
    Public Function Run(Of T)(ByVal action As Func(Of ChapterAndVerse.MainForm, T)) As T
        Dim f = Form
        Return DirectCast(f.Invoke(action, f), T)
    End Function

    Public Sub Run(ByVal action As Action(Of ChapterAndVerse.MainForm))
        Dim f = Form
        f.Invoke(action, f)
    End Sub

    ''' <summary>Calls a member of the main window by name, on its thread.</summary>
    Public Function CallMember(ByVal name As String, ParamArray args() As Object) As Object
        Return Run(Function(f) f.GetType().InvokeMember(name, BindingFlags.InvokeMethod Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, f, args))
    End Function

    ''' <summary>
    ''' Answers every dialog that opens over the program while the action runs by pressing the
    ''' button whose text is given (one of several texts given as "Save|No"; the first button when none
    ''' matches); returns the texts shown.
    ''' </summary>
    Public Function Answering(ByVal buttonText As String, ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As Windows.Forms.Timer = Nothing
        Run(Sub(f)
                timer = New Windows.Forms.Timer With {.Interval = 300}
                AddHandler timer.Tick, Sub()
                                           For Each open As Form In Application.OpenForms.Cast(Of Form).Reverse().ToArray() ' the newest dialog first
                                               If open Is f OrElse Not open.Modal OrElse Not open.Visible Then Continue For
                                               seen.Add(open.Text & ": " & String.Join(" ", AllControls(open).Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is TextBoxBase).Select(Function(c) c.Text)))
                                               Dim buttons = AllControls(open).OfType(Of Button)().Where(Function(b) b.Visible).ToList()
                                               Dim pick = buttons.FirstOrDefault(Function(b) buttonText.Split("|"c).Contains(b.Text.Replace("&", "")))
                                               If pick Is Nothing Then pick = buttons.FirstOrDefault()
                                               If pick IsNot Nothing Then open.BeginInvoke(New Action(AddressOf pick.PerformClick)) Else open.Close() ' after this tick, so a dialog it opens is answered too
                                               Exit For
                                           Next
                                       End Sub
                timer.Start()
            End Sub)
        Try
            action()
        Finally
            Run(Sub(f) timer.Dispose())
        End Try
        Return seen
    End Function

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>Makes an audio file with ffmpeg from its lavfi source and options; returns its path.</summary>
    Public Function MakeAudio(ByVal name As String, ByVal seconds As Double, Optional ByVal options As String = "-c:a aac -b:a 64k") As String
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "cv-tests")
        IO.Directory.CreateDirectory(dir)
        Dim path = IO.Path.Combine(dir, name)
        Dim p = Process.Start(New ProcessStartInfo("ffmpeg", String.Format(Globalization.CultureInfo.InvariantCulture, "-loglevel error -y -f lavfi -i sine=f=440:d={0} {1} ""{2}""", seconds, options, path)) With {.UseShellExecute = False})
        p.WaitForExit()
        Return path
    End Function

End Module
