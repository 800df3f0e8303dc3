Imports System.IO.Pipes
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml.Linq
Imports Microsoft.VisualBasic.ApplicationServices

Public Class SingleInstanceListener

    '''<summary>
    ''' Implements a single instance application
    ''' for .net application
    ''' 
    ''' Ensure that only one instance of the application is running, 
    ''' Provides an event whereby any subsequent instance  
    ''' (e.g: when Launched from the ShellEx)
    ''' can pass its paramters and ensure that only the first instance is brought to the foreground.
    '''
    ''' Set your Main method as follows:
    ''' 
    '''    Public Shared Sub Main(ByVal args As String())
    '''        Dim m As New SingleInstanceListener
    '''        AddHandler m.StartUpNextInstance, Sub(ss As Object, vv As StartupEventArgs)
    '''                                           'we need to passin the arguements in justcase
    '''                                           main()
    '''                                          System.Diagnostics.Debug.Print("Same time")
    '''                                      End Sub
    '''
    '''        'ensure the appliation does not continue if the application is just about to open 
    '''    End Sub
    ''' 
    '''</summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The pipe name defaults to the assembly's GUID (its GuidAttribute) followed by its major and
        ' minor version, so copies that share major.minor also share one pipe.
        Me.New(GetAppIDName(System.Reflection.Assembly.GetExecutingAssembly))
    End Sub

    Public Sub New(ByVal name As String)

        Me.m_Name = name

        ' This captures the constructing thread's synchronization context, so Listen can post back
        ' to it from its worker thread. If there is no context, posts go to the thread pool.
        Me.m_sync = AsyncOperationManager.CreateOperation(Nothing)

        'make sure no one else is connected: a first copy that answers takes the arguments
        If Me.Notify(GetArgsAsXML) OrElse Not IsFirstInstance() Then

            ' A later copy hands its arguments to the first copy and then ends its own process
            ' with End, so code after New never runs in that copy.
            End

        End If

    End Sub

    Private Function IsFirstInstance() As Boolean

        ' Any failure to create the server pipe counts as "not first", including the name already
        ' being held by another process.
        If Me.m_ServerPipe Is Nothing Then
            If InitServer() Then
                Dim d As ListenerDelegate = AddressOf Me.Listen
                ' BeginInvoke runs Listen on a thread-pool thread, so the constructor returns
                ' while that thread blocks waiting for clients.
                d.BeginInvoke(Nothing, Nothing)
            End If
        End If

        Return Me.m_ServerPipe IsNot Nothing

    End Function

    Private Function InitServer() As Boolean

        Try
            If Me.m_ServerPipe IsNot Nothing Then
                ' Disposing the previous stream releases the server instance for this name before
                ' a new one is made for the next client.
                Me.m_ServerPipe.Dispose()
            End If

            Me.m_ServerPipe = New System.IO.Pipes.NamedPipeServerStream(Me.m_Name)

            Return True
        Catch ex As Exception
            ' The field is left Nothing on any failure, and IsFirstInstance reads that as another
            ' copy owning the name.
            Me.m_ServerPipe = Nothing
        End Try

        Return False
    End Function

    Private Sub Listen()
        Do
            ' This blocks until a later copy connects, then reads lines until that copy closes its
            ' end and ReadLine returns Nothing.
            Me.m_ServerPipe.WaitForConnection()
            Try
                Using sr As New System.IO.StreamReader(Me.m_ServerPipe)
                    Dim data As New Text.StringBuilder
                    Do
                        Dim s As String = sr.ReadLine
                        If s Is Nothing Then Exit Do
                        ' Lines are joined with no separator, so line breaks inside an argument are
                        ' lost.
                        data.Append(s)
                    Loop

                    ' Posting through the captured context makes StartUpNextInstance fire there
                    ' instead of on the listener thread.
                    Me.m_sync.Post(AddressOf OnStartUpNextInstanceCallback, GetArgsFromXML(data.ToString))
                End Using
            Catch ex As Exception
                ' A message that cannot be read or parsed is dropped, and the server waits for
                ' the next copy.
            End Try
        Loop While (InitServer())
    End Sub

    Private Function Notify(ByVal [message] As String) As Boolean

        Using cp As New System.IO.Pipes.NamedPipeClientStream(Me.m_Name)
            ' Connect waits half a second for a first copy's server; with none there is no one
            ' to tell.
            Try
                cp.Connect(500)
            Catch ex As Exception
                Return False
            End Try

            Using sw As New System.IO.StreamWriter(cp)
                sw.AutoFlush = True
                ' Disposing the writer and client closes the pipe, which ends the reader loop in
                ' the first copy.
                sw.WriteLine(message)
            End Using
        End Using
        Return True

    End Function


    Private Sub OnStartUpNextInstanceCallback(ByVal args As Object)
        Dim ea As New StartupEventArgs(DirectCast(args, System.Collections.ObjectModel.ReadOnlyCollection(Of String)))
        RaiseEvent StartUpNextInstance(Me, ea)
    End Sub

    Private Function GetArgsFromXML(ByVal xmlString As String) As ReadOnlyCollection(Of String)
        'http://stackoverflow.com/questions/9545622/readonlycollection-of-t-is-go-out-of-scope

        Dim x As XElement = XElement.Parse(xmlString)
        ' The empty namespace makes the names match unqualified elements.
        Dim ns As XNamespace = XNamespace.Get("")
        Dim header = ns.GetName("item")
        ' Only the item children directly under the root are taken, in document order.
        Dim items = From i In x.Elements(header) Select i.Value

        Return New ReadOnlyCollection(Of String)(items.ToArray)
    End Function

    Private Function GetArgsAsXML() As String

        Dim ns As XNamespace = XNamespace.Get("")
        Dim header = ns.GetName("item")

        ' Skip(1) drops the executable path that comes first. For example, app.exe a.mp3 b.mp3
        ' gives items holding a.mp3 and b.mp3. With no arguments the root is empty and the
        ' receiver gets an empty collection.
        Dim items = From item In Environment.GetCommandLineArgs.Skip(1) _
                    Select New XElement(header) With {.Value = item}

        Dim r As New XElement(ns.GetName("items"))
        r.Add(items)
        Return r.ToString
    End Function


    'http://www.codeproject.com/Tips/697092/Ensuring-a-Single-Instance-of-an-Application
    Private Shared Function GetAppIDName(ByVal assemb As Reflection.Assembly) As String

        Dim version() As String = assemb.GetName.Version.ToString().Split(New Char() {CChar(".")})
        Return DirectCast(assemb.GetCustomAttributes(GetType(GuidAttribute), False)(0), GuidAttribute).Value + version(0) + "." + version(1)

    End Function

    Private Delegate Sub ListenerDelegate()
    Private m_ServerPipe As NamedPipeServerStream
    Private m_sync As AsyncOperation
    Private m_Name As String
    Public Event StartUpNextInstance(ByVal sender As Object, ByVal ev As StartupEventArgs)

End Class
