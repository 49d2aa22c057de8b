Option Explicit On

Imports System.Net
Imports System.IO


Public Class FormScreenSaver

    'CONSTANTS for system parameters API'

    ' Win 95/98
    Public Const SPI_SCREENSAVERRUNNING As Int32 = 97

    ' Win 98 Only
    Public Const SPI_GETSCREENSAVERRUNNING As Int32 = 114


    Public Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Int32, ByVal uParam As Int32, ByVal lpvParam As IntPtr, ByVal fuWinIni As Int32) As Int32
    Public Declare Function ShowCursor Lib "user32" (ByVal bShow As Int32) As Int32


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'GLOBAL VARIABLES
    Public Preview As Boolean = False

    'LOCAL GLOBAL VARIABLES

    Private iCount As Int32
    'Protocol and Server of data files provided by server setup file
    Dim Protocol As String
    Dim Server As String
    'Manages Downloading when using multiple threads
    Dim DLManager As DownloadManager
    'A set of classes that will generate up to 'x' threads to download files
    Private Agents(10) As DownloadAgent
    Private AgentStarts(10) As Threading.ThreadStart
    Private AgentThreads(10) As Threading.Thread
    'Set of boolean variables that regulate the initilization of the screen saver
    Private Missing As Boolean
    Private NumDownloads As Int32
    'Manages visual effect
    Private Shift As ColorShift = New ColorShift
    Private MyGDISurface As Graphics
    Private Pix As Mypoint = New Mypoint(Width, Height)
    'Checks if waiting period is complete
    Private WaitLength As Integer
    Private WaitedLength As Integer
    Private WaitLock As Boolean = True
    'Checks if program is allowed to run at this time
    Private TimeLock As Boolean = True
    Private Anytime As Boolean
    Private LimitStart As Integer
    Private LimitEnd As Integer
    Private WaitOff As Boolean
    'Checks that program is not downloading after activity has triggered
    Private DenyDownload As Boolean = False

    Private Const Logging As Boolean = True

    'Column codes for FileList columns
    Private Const ColFileName As Int32 = 0
    Private Const ColFullFileName As Int32 = 1
    Private Const ColFileSize As Int32 = 2
    Private Const ColFileDate As Int32 = 3
    Private Const ColKeyFile As Int32 = 4
    Private Const ColKeySize As Int32 = 5
    Private Const ColKeyDate As Int32 = 6
    Private Const ColDisplaySize As Int32 = 7
    Private Const ColDesc As Int32 = 8
    Private Const ColURL As Int32 = 9
    Private Const ColStatus As Int32 = 10
    Private Const ColDownload As Int32 = 11
    Private Const ColRename As Int32 = 12
    Private Const ColUnzip As Int32 = 13
    Private Const ColExecute As Int32 = 14
    Private Const ColSubfiles As Int32 = 15

    'Column codes for Lists column and ComboBox
    Private Const ColHost As Int32 = 0
    Private Const ColFolder As Int32 = 1

    'Set to halfway on the version numbering
    Private Const Version As Double = 2.2

#Region " FUNCTIONS/SUBS "


    'STARTUP/SHUTDOWN methods

    Private Sub StartLog()
        If File.Exists("c:\mtss.log") Then File.Delete("c:\mtss.log")
        Dim sw As New StreamWriter(File.Open("c:\mtss.log", FileMode.CreateNew))
        sw.Close()
    End Sub

    'Where the log cannot be written, the saver runs on without it
    Private Sub Log(ByVal Message As String)
        Try
            Using sw As New StreamWriter(File.Open("c:\mtss.log", FileMode.Append))
                sw.Write(Message & vbNewLine)
            End Using
        Catch Unwritable As IOException
        Catch Denied As UnauthorizedAccessException
        End Try
    End Sub

    'Idle to inactivity and stop timer
    Private Sub GoIdle(Optional ByVal Reason As String = "Idle")
        Status.Text = Reason
        StatusTimer.Enabled = False
        WaitTimer.Enabled = False
        DenyDownload = True
        ColorTimer.Enabled = True
    End Sub

    ' CONNECTION ROUTINES

    'Blank string to return on error - redirect must be implemented on host definition screen
    '   Make sure that http:// is in front of address
    Private Function OpenURL(ByVal Address As String) As String
        On Error GoTo L0

        Log("Opening URL: " & Address)

        Dim Xml As New XMLDoc

        Dim request As WebRequest = WebRequest.Create(Address)
        request.Timeout = 5000

        Dim response As WebResponse = request.GetResponse

        Dim reader As StreamReader = New StreamReader(response.GetResponseStream)
        Dim Listing As String = reader.ReadToEnd
        response.Close()

        Return Xml.PrepareBuffer(Listing)

L0:
        Return ""
    End Function

    ' FILE HANDLING METHODS


    Public Sub UnzipFile(ByVal Directory As String, ByVal FileName As String)
        On Error GoTo L0

        'Check if auto unzip is on, then unzip if it is
        '(archives themselves are not compressed if contents are compressed)
        If LoadVarB("AutoUnzip") = False Then Exit Sub

        SyncLock ZipEngine
            ZipEngine.BasePath = Directory

            ZipEngine.OpenZip(Directory & FileName)


            'Loop through the contents of the archive and extract files
            For i As Int32 = 0 To ZipEngine.FileCount - 1
                Dim textfilename As String = ZipEngine.Filename(i)
                If EntryInside(Directory, textfilename) Then
                    ZipEngine.ExtractFile(textfilename)
                End If
            Next

            ZipEngine.Close()
        End SyncLock

        Exit Sub

L0:
        SyncLock ZipEngine
            ZipEngine.Close()
        End SyncLock
        MsgBox("Error Unzipping File")
    End Sub

    'Resolves an archive entry against the extraction folder and reports whether it stays inside it
    Private Function EntryInside(ByVal BasePath As String, ByVal EntryName As String) As Boolean
        Try
            Dim root As String = BasePath
            If root = "" Then root = "."
            root = Path.GetFullPath(root)
            If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root = root & Path.DirectorySeparatorChar.ToString()
            Dim target As String = Path.GetFullPath(Path.Combine(root, EntryName))
            Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    Public Function GetNextFile() As FileData
        'We will resolve this to a zero if nothing is found
        GetNextFile = New FileData

        'Go through files looking for the first item set for download
        'Send back FileData object

        SyncLock FileList

            For i As Int32 = 1 To FileList.Rows - 1 'Skip header
                FileList.Row = i
                If GetData(ColDownload) = "Yes" Then Exit For
                If GetData(ColDownload) = "No" And (i = FileList.Rows - 1) Then Return Nothing
            Next

            'Current row will be set to a "No" and its information sent back

            SetData(ColDownload, "No")

            GetNextFile.FullFileName = GetData(ColFullFileName)
            GetNextFile.FileName = GetData(ColFileName)
            GetNextFile.FileSize = CInt(GetData(ColFileSize))
            GetNextFile.FileDate = DateTime.Parse(GetData(ColFileDate))
            If GetData(ColKeyFile) <> "" Then
                GetNextFile.HasKey = True
                GetNextFile.KeyFile = GetData(ColKeyFile)
                GetNextFile.KeyDate = DateTime.Parse(GetData(ColKeyDate))
                GetNextFile.KeySize = CInt(GetData(ColKeySize))
            End If

            GetNextFile.Rename = GetData(ColRename)

            'A flagged file is unzipped or run only where the user's settings allow it
            GetNextFile.Unzip = CBool(GetData(ColUnzip)) And LoadVarB("AutoUnzip")
            GetNextFile.Execute = CBool(GetData(ColExecute)) And LoadVarB("AutoExecute")

            GetNextFile.Subfiles = GetData(ColSubfiles)

        End SyncLock

    End Function

    ' ONLINE SERVER BEHAVIOR

    ' SERVER CONNECTIONS
    Private Sub LoadLogo(ByVal LogoURL As String)
        'Gets a logo to display on the background
        On Error GoTo L0

        If LogoURL = "" Then Exit Sub

        Dim sRequest As WebRequest = WebRequest.Create(LogoURL)
        Dim sResponse As WebResponse = sRequest.GetResponse()

        Dim ServerLogo As New Bitmap(sResponse.GetResponseStream) 'then load it!
        BackgroundImage = New Bitmap(ServerLogo) 'a copy, which outlives the response
        ServerLogo.Dispose()
        sResponse.Close()

        Exit Sub

L0:
        MsgBox("Unable to load server logo.")
    End Sub

    'Removes "http://" from IP Address and "/" from end
    Public Function StandardizeHost(ByVal Address As String) As String

        'Strip off protocol
        Dim sloc As Int32 = InStr(Address, "://")
        If sloc <> 0 Then Address = Strings.Right(Address, Len(Address) - (sloc + 2))

        'Strip off final slash
        If Strings.Right(Address, 1) = "/" Then
            Address = Strings.Left(Address, Len(Address) - 1)
        End If

        StandardizeHost = Address

    End Function

    Public Function DirStrip(ByVal FileWithPath As String) As String
        Dim NewName As String = FileWithPath
        'Remove directory portion

        Dim Slash As Int32
        Slash = InStr(1, NewName, "/", CompareMethod.Text)

        While Slash <> 0
            NewName = Mid(NewName, Slash + 1)
            Slash = InStr(1, NewName, "/", CompareMethod.Text)
        End While

        Slash = InStr(1, NewName, "\", CompareMethod.Text)

        While Slash <> 0
            NewName = Mid(NewName, Slash + 1)
            Slash = InStr(1, NewName, "\", CompareMethod.Text)
        End While

        DirStrip = NewName
    End Function

    'FILE LIST HELPER FUNCTIONS

    Private Sub SetData(ByVal Col As Int32, ByVal Text As String)
        FileList.Col = Col
        FileList.Text = Text
    End Sub

    Private Sub SetData(ByVal Col As Int32, ByVal Row As Int32, ByVal Text As String)
        FileList.Col = Col
        FileList.Row = Row
        FileList.Text = Text
    End Sub


    Private Function GetData(ByVal Col As Int32) As String
        FileList.Col = Col
        Return FileList.Text
    End Function

    Private Function GetData(ByVal Col As Int32, ByVal Row As Int32) As String
        FileList.Col = Col
        FileList.Row = Row
        Return FileList.Text
    End Function

    Private Sub HideCol(ByVal Col As Int32)
        FileList.ColWidth(Col, 0) = 0
    End Sub

    Private Sub FileListFormat()
        'XML order: NAME, SIZE, DATE, DESC, PARAMS

        'Set column headers
        SetData(ColFileName, 0, "File Name")
        SetData(ColFullFileName, "Full File Name")
        SetData(ColFileSize, "File Size") '(used for download)
        SetData(ColFileDate, "File Date")
        SetData(ColKeyFile, "Key File")
        SetData(ColKeySize, "Key Size")
        SetData(ColKeyDate, "Key Date")
        SetData(ColDisplaySize, "File Size") 'Displayed in MB (used in display only)
        SetData(ColDesc, "File Desc")
        SetData(ColURL, "File URL") '(used in download)
        SetData(ColStatus, "File Status")
        SetData(ColDownload, "Download") '(used internally)
        SetData(ColRename, "Rename")
        SetData(ColUnzip, "Unzip")
        SetData(ColExecute, "Execute")
        SetData(ColSubfiles, "Subfiles")

        'Hide columns
        HideCol(ColDesc)
        HideCol(ColFullFileName)
        HideCol(ColFileDate)
        HideCol(ColFileSize)
        HideCol(ColKeyFile)
        HideCol(ColKeySize)
        HideCol(ColKeyDate)
        HideCol(ColURL)
        HideCol(ColRename)
        HideCol(ColUnzip)
        HideCol(ColExecute)
        HideCol(ColSubfiles)
        'RESIZE COLUMNS
        FileList.ColWidth(ColFileName, 0) = 275 * 9
        FileList.ColWidth(ColDisplaySize, 0) = 95 * 9
        FileList.ColWidth(ColStatus, 0) = 95 * 9
        FileList.ColWidth(ColDownload, 0) = 825
        FileList.ColAlignment(ColDownload) = 3
        FileList.ColAlignment(ColStatus) = 3

    End Sub

    'Must exist due to Interop.ZipLib unmanaged resource needing proper closing
    Private Sub SysShutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        On Error GoTo L0

L0:
    End Sub

    Private Sub Startup()

        StartupTimer.Enabled = False

        Log("Program Started")

        FileListFormat()
        Log("FileList Formatted")

        Refresh()

        MyGDISurface = Me.CreateGraphics()

        Pix = New Mypoint(Width, Height)

        Log("Points initilized")

        Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Net.ServicePointManager.DefaultConnectionLimit = 10

        Log("In English, Service Points set")

        Dim qx As Int64 = 0

        qx = SystemParametersInfo(SPI_SCREENSAVERRUNNING, -1, qx, 0)
        qx = ShowCursor(0)

        Log("Screen Saver Running")

        'Start as long as a Missing host is available
        Host.Text = LoadVar("Host")
        Destination.Text = LoadVar("Destination")
        Missing = LoadVarB("Missing")
        NumDownloads = CInt(Val(LoadVar("NumDownloads")))
        Anytime = LoadVarB("Anytime")
        LimitStart = CInt(Val(LoadVar("LimitStart")))
        LimitEnd = CInt(Val(LoadVar("LimitEnd")))
        WaitOff = LoadVarB("WaitOff")

        If ConfirmEmail(LoadVar("Email")) = False Then
            GoIdle("User Not Found")
            Exit Sub
        End If

        If Not Directory.Exists(Destination.Text) Or Host.Text = "" Then
            GoIdle("Incomplete Setup")
            Exit Sub
        End If

        Log("Settings Loaded")

        ColorTimer.Enabled = True
        Log("Timer Enabled")

        'Full Steam Ahead
        If WaitOff = True Then
            WaitLock = False
        Else

            'Enter wait time code and then Connect
            ' Wait length (in milliseconds)
            WaitLength = CInt(100 + 60000 * CDbl(LoadVar("WaitTime")))

        End If

        'Initiate off of wait timer
        StatusTimer.Enabled = False
        WaitTimer.Enabled = True

        Status.Text = "Waiting"

    End Sub

    ' CONNECT METHODS

    Private Sub Connect()

        'Open primary server
        Dim HostData As String
        Dim maindir As String
        Dim tag As String
        Dim ServerData As String

        Dim Xml As New XMLDoc

        ClearList(FileList)
        ClearList(Lists)

        'Look at first record that has missing files and is automatically chosen

        HostData = OpenHost(Host.Text)

        'Share Tree Behavior
        'For the URL://Host/maptracker appended to the base.
        'Open index.xml, recursively open linked indexes.

        'Virtual Directory Behavior
        'Assumes base path alrady set, list of .pack available in index.xml
        'Use open filename to grab each file, and recursively open each held directory pack

        'Use the XML to decide HOW to process this server profile
        'If not available, return error



        If HostData <> "" Then '<REDIRECT>

            'Check for REDIRECT
            tag = Xml.TagExtract("<REDIRECT>", HostData)

            Do While tag <> ""
                Log("Redirecting")
                HostData = OpenURL("http://" & StandardizeHost(Host.Text) & "/MapTracker/" & tag)
                tag = Xml.TagExtract("<REDIRECT>", HostData)
                'Should find a <MAPTRACKER> entry.
            Loop
        Else
            Log("File Listing Not Found")
            Status.Text = "File Listing Not Found"
            Exit Sub

        End If


        ServerData = Xml.TagExtract("<SERVER>", HostData)

        maindir = Xml.TagExtract("<DEFAULTDIR>", ServerData)

        LoadLogo(Xml.TagExtract("<SERVERLOGO>", ServerData))

        'Share Tree Server
        Protocol = Xml.TagExtract("<TRANSFERTYPE>", ServerData)
        Server = StandardizeHost(Xml.TagExtract("<FILESERVER>", ServerData))

        Do While Xml.TagFind("<LIST>", HostData)
            Dim List As String = Xml.TagExtract("<LIST>", HostData)
            If List Is Nothing Then Exit Do 'a list without its closing tag ends the listing
            ListAdd(List)
        Loop

        'Delete place holder
        If Lists.Rows > 2 Then
            Lists.RemoveItem(1)
        End If

        If Lists.Rows > 1 Then
            Lists.Row = 1
            Lists_ClickEvent(Me, Nothing)
        Else
            GoIdle("Bad File Listing")
        End If


    End Sub

    'Confirms eMail address in associated database
    Private Function ConfirmEmail(ByVal EMailAddress As String) As Boolean
        Dim result As String

        On Error GoTo L0

        Dim Xml As New XMLDoc
        Dim request As WebRequest = WebRequest.Create("http://www.verify.example/verifyscr.asp?id=" & EMailAddress)
        Dim response As WebResponse = request.GetResponse
        Dim reader As StreamReader = New StreamReader(response.GetResponseStream)

        result = reader.ReadToEnd

        If InStr(result, "True", CompareMethod.Text) <> 0 Then

            Log("User Confirmed")
            Status.Text = "User Confirmed"
            Return True
        Else
            Log("User Not Found")
            Status.Text = "User Not Found"
            Return False
        End If

L0:

        Log("Confirm E-Mail Error: " & Err.Description)
        Status.Text = "Confirm E-Mail Error"
        Return False

    End Function

    Private Function OpenHost(ByVal TargetHost As String) As String
        Dim HostName As String

        Dim Template As String

        Dim Xml As New XMLDoc

        'Started by making sure the target host doesn't have
        '"http://", "ftp://", or whatever and strip the final "/".
        'Then the function runs this command.
        HostName = StandardizeHost(TargetHost)

        'Look for a zip, mtf, push, htm, asp, php, cfm, or whatever file
        'and keep looking for another configuration until found a
        'configuration with a <MAPTRACKER> tag. If none are found, the routine
        'making the call will come up with its own error.

        Template = OpenZipHost("http://" & HostName & "/maptracker/index.mtz")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.mtf")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.cfm")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.php")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.asp")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.jsp")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.php")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.shtml")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.dhtml")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.htm")

        If Xml.TagFind("<MAPTRACKER>", Template) = False Then _
            Template = OpenURL("http://" & HostName & "/maptracker/index.html")

        If Xml.TagFind("<MAPTRACKER>", Template) = True Then
            Status.Text = "File Listing Found"
        End If

        OpenHost = Template

    End Function

    'Compressed files usually turn out of a smaller byte count than their respective .mtf individual counterparts
    Private Function OpenZipHost(ByVal TargetHost As String) As String
        Log("Open Zip Host: " & TargetHost)
        Dim res As String
        On Error GoTo L0

        Dim Xml As New XMLDoc

        Dim ZipRequest As HttpWebRequest = CType(WebRequest.Create(TargetHost), HttpWebRequest)

        Dim bytesRead As Int32 = -1

        Dim Response As HttpWebResponse
        Dim Stream As Stream

        Dim asyncRequest As IAsyncResult
        asyncRequest = ZipRequest.BeginGetResponse(Nothing, Nothing)

        Response = CType(ZipRequest.EndGetResponse(asyncRequest), HttpWebResponse)

        Stream = Response.GetResponseStream

        If File.Exists("index.mtz") Then File.Delete("index.mtz")

        Dim LocalCopy As New FileStream("index.mtz", FileMode.Append)

        Dim buf() As Byte
        Dim WriteResult As IAsyncResult

        Do Until bytesRead = 0
            ReDim buf(131072)
            bytesRead = Stream.EndRead(Stream.BeginRead(buf, 0, 131072, Nothing, Nothing))
            WriteResult = LocalCopy.BeginWrite(buf, 0, bytesRead, Nothing, Nothing)
            LocalCopy.EndWrite(WriteResult)
        Loop

        Response.Close()
        LocalCopy.Close()

        Dim ziploc As String = Directory.GetCurrentDirectory & "\index.mtz"
        Dim mtfloc As String = Directory.GetCurrentDirectory & "\index.mtf"

        ziploc = Replace(ziploc, "\\", "\")
        mtfloc = Replace(mtfloc, "\\", "\")

        Log(ziploc)

        Dim extractdir As String = Directory.GetCurrentDirectory()
        ZipEngine.BasePath = extractdir
        ZipEngine.OpenZip(ziploc)
        For i As Int32 = 0 To ZipEngine.FileCount - 1
            Dim entryname As String = ZipEngine.Filename(i)
            If EntryInside(extractdir, entryname) Then
                ZipEngine.ExtractFile(entryname)
            End If
        Next
        ZipEngine.Close()

        Dim rdr As StreamReader = File.OpenText(mtfloc)

        res = Xml.PrepareBuffer(rdr.ReadToEnd)
        rdr.Close()
        File.Delete(mtfloc)
        File.Delete(ziploc)

        If res <> "" Then Log("Open Zip Found File")
        Return res

L0:
        Log("Open Zip Host Error: " & Err.Description & " " & Err.Source)
        'The response, the local copy and the archive are let go even where closing them fails too
        On Error GoTo -1
        On Error Resume Next
        If Response IsNot Nothing Then Response.Close()
        If LocalCopy IsNot Nothing Then LocalCopy.Close()
        ZipEngine.Close()

        Return ""

    End Function

    ' STORED SETTINGS

    Private Sub SaveVar(ByVal Name As String, ByVal Value As String)
        SaveSetting("ZalneRa", "Settings", Name, Value)
    End Sub

    Private Function LoadVar(ByVal Name As String) As String
        Return GetSetting("ZalneRa", "Settings", Name, "")
    End Function

    Private Function LoadVarB(ByVal Name As String) As Boolean
        Dim S As String
        S = GetSetting("ZalneRa", "Settings", Name, "False")
        If S = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    ' LIST CONTENTS - DOWNLOADS

    Private Sub SelectMissing()
        Dim i As Int32

        For i = 1 To FileList.Rows - 1
            FileList.Row = i
            If GetData(ColStatus) = "Missing" Then
                SetDownload(i, "Yes")
            Else
                SetDownload(i, "No")
            End If
        Next i

    End Sub

    Private Sub SelectOld()
        Dim i As Int32

        For i = 1 To FileList.Rows - 1
            FileList.Row = i
            If GetData(ColStatus) = "Partial" Or GetData(ColStatus) = "Missing" Or GetData(ColStatus) = "Old" Or GetData(ColStatus) = "Unknown" Then
                SetDownload(i, "Yes")
            Else
                SetDownload(i, "No")
            End If

        Next i
    End Sub


    Private Sub Lists_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lists.ClickEvent
        Dim Hold As String
        Dim Xml As New XMLDoc

        'lost connection and list change cannot be handled

        ClearList(FileList)

        'This is each list
        Lists.Col = 1
        Hold = Lists.Text

        Do While Xml.TagFind("<FILE>", Hold)
            Dim Entry As String = Xml.TagExtract("<FILE>", Hold)
            If Entry Is Nothing Then Exit Do 'a file without its closing tag ends the list
            FileAdd(Entry)
        Loop


        'Delete place holder
        If FileList.Rows > 2 Then
            FileList.RemoveItem(1)
        End If

        Lists.Col = 0

        'Either way, automatically only download files that need updating
        SelectOld()
    End Sub

    Private Sub FileAdd(ByVal FileEntry As String)
        'Obtain parameters

        Dim Xml As New XMLDoc

        Dim Line As String
        Dim Equation As String
        Dim ExpectedSize As Int32
        Dim DisplaySize As String

        Dim FileName As String

        Dim FileSize As String
        Dim KeySize As String

        Dim FileDate As String
        Dim KeyDate As String

        Dim Key As String

        Dim tRename As String
        Dim tUnzip As String
        Dim tExecute As String
        Dim tSubfiles As String


        Line = FileEntry
        FileName = Xml.TagExtract("<FILENAME>", Line)
        FileSize = Xml.TagExtract("<FILESIZE>", Line)
        FileDate = Xml.TagExtract("<FILEDATE>", Line)
        Key = Xml.TagExtract("<KEYFILENAME>", Line)
        KeySize = Xml.TagExtract("<KEYFILESIZE>", Line)
        KeyDate = Xml.TagExtract("<KEYFILEDATE>", Line)
        Dim FileDesc As String = Xml.TagExtract("<DESC>", Line)
        Dim FileURL As String = Xml.TagExtract("<URL>", Line)

        tRename = Xml.TagExtract("<RENAME>", Line)
        tUnzip = Xml.TagExtract("<UNZIP>", Line)
        tExecute = Xml.TagExtract("<EXECUTE>", Line)
        tSubfiles = Xml.TagExtract("<SUBFILES>", Line)

        Dim download As String

        Dim URLName As String = FileName

        'Pre-Strip of \\ for URL
        URLName = Replace(URLName, "\", "/")

        Dim fullfilename As String = Protocol & "://" & Server & URLName

        'Strip Path Information from file name
        FileName = DirStrip(FileName)

        Equation = FileName
        ExpectedSize = CInt(FileSize)

        'Modified variable to account for times not in UTC
        Dim DateNum As Date = DateTime.Parse(FileDate)

        'in place of renaming - replace with Key File

        If tRename <> "" Then Equation = DirStrip(tRename)

        'Addon to account for Key Files
        If Key <> "" Then
            Equation = DirStrip(Key)
            ExpectedSize = CInt(KeySize)
            'Modified variable to account for times not in UTC
            DateNum = DateTime.Parse(KeyDate)
        End If


        tUnzip = Xml.StandardizeTF(tUnzip)
        tExecute = Xml.StandardizeTF(tExecute)

        'Confirm that Dest ends with the directory separator ("\" on Windows)
        If Strings.Right(Destination.Text, 1) <> Path.DirectorySeparatorChar Then Destination.Text = Destination.Text & Path.DirectorySeparatorChar

        Dim File As String
        File = Destination.Text & Equation

        'If file exists
        If System.IO.File.Exists(File) Then

            'generate file object
            Dim fi As New FileInfo(File)
            'Compare size

            Line = "Exists"

            Dim DateUpdated As Date = IO.File.GetCreationTime(File)
            Dim FileOnDisk As Int32 = CInt(fi.Length)
            If ExpectedSize > FileOnDisk Then Line = "Partial"
            If ExpectedSize < FileOnDisk Then Line = "Unknown"
            'else existing file is older, newer, or same date
            If ExpectedSize = FileOnDisk Then

                If DateNum > DateUpdated Then Line = "Old"
                If DateNum <= DateUpdated Then Line = "Match"
                If DateNum < DateUpdated Then Line = "Unknown"

            End If


        Else

            Line = "Missing"

            If System.IO.File.Exists(Destination.Text & FileName) Then
                Dim fi As New FileInfo(Destination.Text & FileName)
                If fi.Length = CDbl(FileSize) Then
                    Line = "Archived"
                Else
                    Line = "Unknown"
                End If
            End If

        End If

        download = "No"

        'formats the file size into 2 decimal place numeric form and forces it to be String
        DisplaySize = Format((CDbl(FileSize) / 1048576), "N") & " MB"

        Equation = FileName & vbTab & fullfilename & vbTab & FileSize & vbTab & FileDate & vbTab & Key & vbTab & KeySize & vbTab & KeyDate & vbTab & DisplaySize & vbTab & FileDesc & vbTab & FileURL & vbTab & Line & vbTab & download & vbTab & tRename & vbTab & tUnzip & vbTab & tExecute & vbTab & tSubfiles


        'avoids situation where "Match" files are added instead of just files that need to be downloaded
        'this helps auto-download smoothly function

        If Missing = True Then
            If Line = "Missing" Then FileList.AddItem(Equation)
        Else
            If Line <> "Match" Then FileList.AddItem(Equation)
        End If

    End Sub


    Private Sub Lists_KeyUpEvent(ByVal sender As Object, ByVal e As AxMSHierarchicalFlexGridLib.DMSHFlexGridEvents_KeyUpEvent) Handles Lists.KeyUpEvent
        'Same bug as click event
        Lists_ClickEvent(Me, Nothing)
    End Sub

    Private Sub ListAdd(ByVal List As String)
        Dim Hold As String = List
        Dim ListName As String
        Dim Xml As New XMLDoc

        ListName = Xml.TagExtract("<LISTNAME>", Hold)
        Lists.AddItem(ListName & vbTab & Hold)


        Lists.Col = 1
        Lists.Row = 2

    End Sub

    Private Sub ClearList(ByRef Grid As Object)

        Grid.AddItem("")
        Do While Grid.Rows > 2
            Grid.RemoveItem(1)
        Loop

    End Sub

    ' FILE LOADING


    Private Sub SetDownload(ByVal Row As Int32, ByVal YesNo As String)
        Dim Holder As Int32

        Holder = FileList.Row
        FileList.Row = Row
        If YesNo = "Yes" And GetData(ColDownload) = "No" Then SetData(ColDownload, "Yes")
        If YesNo = "No" And GetData(ColDownload) = "Yes" Then SetData(ColDownload, "No")
        FileList.Row = Holder
    End Sub


    Private Sub StartupTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartupTimer.Tick
        Startup()
    End Sub

    Private Sub ColorTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorTimer.Tick
        Pix.Draw(MyGDISurface)
        Shift.Iterate()
        Status.ForeColor = Shift.GetLight
        Host.ForeColor = Shift.GetLight
        Destination.ForeColor = Shift.GetLight
        Label1.ForeColor = Shift.GetDark
        Label2.ForeColor = Shift.GetDark
        FileList.BackColor = Shift.GetLight
        FileList.BackColorFixed = Shift.GetDark
    End Sub

    'Wait counts down and can be manually released, but also serves as the timer for downloads
    Private Sub WaitTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WaitTimer.Tick
        'Decrement wait length

        WaitedLength = WaitedLength + 100
        '100 milliseconds

        If WaitedLength > WaitLength Then WaitLock = False


        If Anytime = True Then
            TimeLock = False
        Else
            'if start <end then accept start thru before end hour
            If LimitStart < LimitEnd Then
                If Hour(Now()) >= LimitStart And Hour(Now()) <= LimitEnd Then
                    TimeLock = False
                End If

            Else 'else reject before start thru after end hour
                If (Hour(Now()) >= LimitStart) Or (Hour(Now()) <= LimitEnd) Then
                    TimeLock = False
                End If
            End If
        End If


        If WaitLock = False And TimeLock = False Then
            Connect() 'Was inline

            Log("Connected")

            'Start Download

            Log("Starting Downloads")

            StartDownload()

            StatusTimer.Enabled = True
            WaitTimer.Enabled = False

        End If

    End Sub

    ' A general set of functions that just sets up the DL
    Private Sub StartDownload()
        'If was denied download quit immediately (DO NOT DOWNLOAD)
        If DenyDownload = True Then Exit Sub

        Dim i As Int32
        Dim FileIndex As Integer
        Dim TotalFiles As Integer
        Dim TotalSize As Int32 = 0

        ' Setup the Agent queue

        For FileIndex = 0 To 9
            Agents(FileIndex) = New DownloadAgent
        Next FileIndex
        TotalFiles = 0

        Status.Text = "Downloading"

        For i = 0 To FileList.Rows - 1
            FileList.Row = i
            If GetData(ColDownload) = "Yes" Then

                TotalFiles = TotalFiles + 1
                TotalSize = CInt(TotalSize + CDbl(GetData(ColFileSize)))

            End If
        Next

        If TotalFiles > 0 Then

            'Download Manager thread
            DLManager = New DownloadManager(TotalSize)

            DLManager.SetFiles(TotalFiles)

            StatusTimer.Enabled = True

            'Else No Files
        Else
            GoIdle("No New Files")
            Exit Sub
        End If
    End Sub

    'Keeps up to NumDownloads agents busy, one per status line, until every selected file is done
    Private Sub StatusTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusTimer.Tick
        Dim StatusLines() As Label = {Status0, Status1, Status2, Status3, Status4}
        Dim Busy As Boolean = False
        Dim i As Int32

        'A denied download starts no agent
        If DenyDownload = True Then
            StatusTimer.Enabled = False
            Exit Sub
        End If

        For i = 0 To Math.Min(NumDownloads, StatusLines.Length) - 1
            'A free agent takes the next selected file and downloads it on its own thread
            If Agents(i).Status = "Idle" Or Agents(i).Status = "Complete" Or Agents(i).Status = "Error" Then
                Agents(i).PrepareDownload(Me, i, Destination.Text, DLManager)
                If Agents(i).Status = "Initiated" Then
                    AgentStarts(i) = New Threading.ThreadStart(AddressOf Agents(i).StartDownload)
                    AgentThreads(i) = New Threading.Thread(AgentStarts(i))
                    AgentThreads(i).Start()
                End If
            End If

            StatusLines(i).Text = StatusInformation(i)
            StatusLines(i).ForeColor = DownloadColor(Agents(i).Percent)
            If Agents(i).Status <> "Finished" Then Busy = True
        Next i

        If Busy = False Then EndDownload()
    End Sub

    Private Function StatusInformation(ByVal AgentIndex As Integer) As String
        StatusInformation = Agents(AgentIndex).Status & " "

        If Agents(AgentIndex).FileSize <> 0 AndAlso (Agents(AgentIndex).Status <> "Complete" And Agents(AgentIndex).Status <> "Error") Then
            Dim hours As String = CStr(Agents(AgentIndex).Estimate \ 3600)
            Dim minutes As String = CStr((Agents(AgentIndex).Estimate Mod 3600) \ 60)
            Dim seconds As String = CStr(CInt(Agents(AgentIndex).Estimate Mod 60))

            If Len(minutes) = 1 Then minutes = "0" & minutes
            If Len(seconds) = 1 Then seconds = "0" & seconds

            StatusInformation = StatusInformation & CInt(Agents(AgentIndex).Downloaded / 1024) & " of " & CInt(Agents(AgentIndex).FileSize / 1024) & " k "
            StatusInformation = StatusInformation & "(" & CStr(Agents(AgentIndex).Percent) & "%) "
            StatusInformation = StatusInformation _
                & hours & ":" _
                & minutes & ":" _
                & seconds & " Remaining"
        End If

        If Agents(AgentIndex).Status = "Idle" Then StatusInformation = ""

        If Agents(AgentIndex).Percent = 100 Then StatusInformation = "Complete"

    End Function


    ' Red from 0 to 50, yellow from ~50 to ~0, green stays at and above zero value
    Private Function DownloadColor(ByVal percent As Int32) As Color
        If percent >= 0 And percent <= 100 Then
            If percent < 50 Then
                DownloadColor = Color.FromArgb(255, 5 * (percent + 1), 0)
            Else
                DownloadColor = Color.FromArgb(255 - ((percent - 50) * 5), 255, 0)
            End If
        Else
            DownloadColor = Color.FromArgb(255, 255, 255)
        End If
    End Function

    'BODY

    'Form_load transferred to startup


    Private Sub EndDownload()
        StatusTimer.Enabled = False
        FileList.Enabled = True
        Status.Text = "Complete"
    End Sub

    'MOUSE EVENTS

    Private Sub Form_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RegisterMove()
    End Sub

    Private Sub Form_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RegisterMove()
    End Sub

    Private Sub Form_Key(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        RegisterMove()
    End Sub

    Sub Form_MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        RegisterMove()
    End Sub

    'Closes all active connections and hides the download form
    Private Sub ExitSaver()
        Dim i As Int32

        'Closes all active connections and hides the download window

        For i = 0 To 9
            If AgentThreads(i) IsNot Nothing Then AgentThreads(i).Abort()
        Next

        Dim Arg As Int64
        If Preview = False Then
            Arg = SystemParametersInfo(SPI_SCREENSAVERRUNNING, 0, Arg, 0)
            Arg = ShowCursor(True)
            Me.Hide()
        End If

    End Sub

    ' Counts to ten motions and then closes program
    Private Sub RegisterMove()
        iCount += 1
        Log(CStr(iCount))
        If iCount > 10 Then
            ExitSaver()
        End If
    End Sub

    Private Sub FormScreenSaver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#End Region


End Class
