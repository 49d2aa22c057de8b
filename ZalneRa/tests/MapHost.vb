Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Threading

' The map host of the download tests: serves the files it holds over HTTP on 127.0.0.1, and can
' hold each download (a file outside /maptracker/) until a number of them are under way at once.
Public Class MapHost
    Implements IDisposable

    ''' <summary>
    ''' Gate guards Files, Requested, InFlight and MostAtOnce across the request threads.
    ''' </summary>
    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Files As New Dictionary(Of String, Byte())
    Private ReadOnly Requested As New List(Of String)
    Private ReadOnly Gate As New Object
    Private InFlight As Integer

    Public ReadOnly Address As String
    Public HoldUntilAtOnce As Integer = 0
    Public MostAtOnce As Integer = 0

    Public Sub New()
        ' Binding to port 0 lets the OS pick a free port. The probe is stopped so the HttpListener
        ' can take that port.
        Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Address = "127.0.0.1:" & CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Listener.Prefixes.Add("http://" & Address & "/")
        Listener.Start()
        ' A background thread does not keep the test process alive.
        Dim Server As New Thread(AddressOf Serve) With {.IsBackground = True}
        Server.Start()
    End Sub

    Public Sub Add(ByVal UrlPath As String, ByVal Body As Byte())
        SyncLock Gate
            ' A second Add for the same path replaces the earlier body.
            Files(UrlPath) = Body
        End SyncLock
    End Sub

    Public Sub Add(ByVal UrlPath As String, ByVal Text As String)
        ' Each character becomes one byte of its code, so a character above 255 makes CByte throw.
        Add(UrlPath, Text.Select(Function(c) CByte(AscW(c))).ToArray())
    End Sub

    Public ReadOnly Property Requests As List(Of String)
        Get
            SyncLock Gate
                ' A copy is returned, so callers can enumerate it while requests keep arriving.
                Return New List(Of String)(Requested)
            End SyncLock
        End Get
    End Property

    ' A zip archive holding the given entries (name, text).
    Public Shared Function Zip(ParamArray Entries() As String) As Byte()
        Using Buffer As New MemoryStream
            Using Archive As New ZipArchive(Buffer, ZipArchiveMode.Create)
                ' Entries come in pairs of name then text. An odd count makes the last Entries(i +
                ' 1) read past the end.
                For i As Integer = 0 To Entries.Length - 1 Step 2
                    Using Writer As New StreamWriter(Archive.CreateEntry(Entries(i)).Open())
                        Writer.Write(Entries(i + 1))
                    End Using
                Next
            End Using
            ' ToArray runs after the ZipArchive is disposed, which is when its directory is
            ' written. MemoryStream.ToArray still works after the archive closes the stream.
            Return Buffer.ToArray()
        End Using
    End Function

    ' A listing whose server is this host, with one list per argument.
    Public Function Listing(ParamArray Lists() As String) As String
        ' FILESERVER points back at this host, so every download from the listing comes here.
        Return "<MAPTRACKER><SERVER><TRANSFERTYPE>http</TRANSFERTYPE><FILESERVER>http://" & Address & "/</FILESERVER></SERVER>" & String.Concat(Lists) & "</MAPTRACKER>"
    End Function

    Public Shared Function List(ByVal Name As String, ParamArray Entries() As String) As String
        Return "<LIST><LISTNAME>" & Name & "</LISTNAME>" & String.Concat(Entries) & "</LIST>"
    End Function

    Public Shared Function Entry(ByVal UrlPath As String, ByVal Size As Long, ByVal FileDate As DateTime, Optional ByVal Extra As String = "") As String
        Return "<FILE><FILENAME>" & UrlPath & "</FILENAME><FILESIZE>" & Size & "</FILESIZE><FILEDATE>" & FileDate.ToString("yyyy-MM-dd HH:mm:ss") & "</FILEDATE>" & Extra & "</FILE>"
    End Function

    Private Sub Serve()
        Do
            Dim Context As HttpListenerContext
            Try
                ' GetContext blocks until a request arrives. After Dispose closes the listener it
                ' throws, which ends the loop.
                Context = Listener.GetContext()
            Catch Stopped As Exception
                Exit Sub
            End Try
            ' Each request is answered on the thread pool, so a held download does not stop others
            ' from being accepted.
            ThreadPool.QueueUserWorkItem(Sub() Answer(Context))
        Loop
    End Sub

    Private Sub Answer(ByVal Context As HttpListenerContext)
        Dim Body As Byte() = Nothing
        ' Any path outside /maptracker/, in any letter case, counts as a download.
        Dim Download As Boolean = Not Context.Request.Url.AbsolutePath.ToLower().StartsWith("/maptracker/")
        SyncLock Gate
            Requested.Add(Context.Request.Url.AbsolutePath)
            ' An unknown path leaves Body as Nothing, which becomes a 404 below.
            Files.TryGetValue(Context.Request.Url.AbsolutePath, Body)
            If Download Then InFlight += 1
            MostAtOnce = Math.Max(MostAtOnce, InFlight)
        End SyncLock
        Dim Until As DateTime = DateTime.Now.AddSeconds(3)
        ' With HoldUntilAtOnce at 0 there is no wait. Otherwise the request sleeps in 20 ms steps
        ' until enough downloads are in flight or 3 seconds pass.
        Do While Download AndAlso InFlight < HoldUntilAtOnce AndAlso DateTime.Now < Until
            Thread.Sleep(20)
        Loop
        If Body Is Nothing Then
            Context.Response.StatusCode = 404
        Else
            Context.Response.ContentLength64 = Body.Length
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
        End If
        Context.Response.Close()
        SyncLock Gate
            ' The request counts as in flight until its response is closed.
            If Download Then InFlight -= 1
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub

End Class
