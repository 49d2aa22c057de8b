Option Strict On

Imports System.Threading

Public Class FileData
	Public FileName As String
	Public FullFileName As String
	Public FileSize As Integer

	Public FileDate As DateTime
	Public HasKey As Boolean = False
	Public KeyFile As String
	Public KeySize As Integer
	Public KeyDate As DateTime

	Public Rename As String
	Public Unzip As Boolean = False
	Public Execute As Boolean = False
	Public Subfiles As String

	Public Sub New()
		Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
	End Sub
End Class

Partial Public Class DownloadAgent

	Public Data As New FileData

	Public MainForm As FormScreenSaver
	Public DLManager As DownloadManager
	Public Downloaded As Double

#Region "Friend Variables"
	Private FileDate As DateTime
	Private URL, Filename, Keyfile As String
	Public Status As String = "Idle"
	Public ID As Integer
	Public Percent As Integer = 0
	Private Started As DateTime
	Private LastSec As DateTime
	Private Elapsed As Long
	Public FileSize As Double
	Private Unzip, Execute As Boolean
	Private Directory As String
	Public Bandwidth As Integer = 0
	Private BandwidthSize As Long
	Public Estimate As Long
	Public TimeElapsed As String
#End Region

	Private Const ColFileName As Integer = 0
	Private Const ColStatus As Integer = 1
	Private Const ColFileSize As Integer = 2
	Private Const ColDownload As Integer = 3
	Private Const ColDesc As Integer = 4
	Private Const ColRename As Integer = 5
	Private Const ColLookFor As Integer = 6
	Private Const ColUnzip As Integer = 7
	Private Const ColExecute As Integer = 8
	Private Const ColFullFileName As Integer = 9

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
	End Sub

	Public Function Feedback() As String

		If Status <> "Idle" And FileSize <> 0 Then
			Return Status & ": " & Downloaded & " of " & FileSize
		End If

		Return Status
	End Function

	Public Sub PrepareDownload(ByRef CallingMainForm As FormScreenSaver, ByVal AgentID As Integer, ByVal WorkingDirectory As String, ByRef Manager As DownloadManager)

		MainForm = CallingMainForm
		Data = MainForm.GetNextFile

		DLManager = Manager

		If Data Is Nothing Then
			Status = "Finished"
			Exit Sub
		End If

		URL = Data.FullFileName
		Filename = Data.FileName
		FileSize = Data.FileSize
		FileDate = Data.FileDate

		If Data.HasKey = True Then
			Keyfile = Data.KeyFile
			FileDate = Data.KeyDate
		End If

		Unzip = Data.Unzip
		Execute = Data.Execute

		Me.ID = AgentID
		Directory = WorkingDirectory

		Status = "Initiated"
	End Sub

	Public Sub StartDownload()
		On Error GoTo DownloadError

		If Status <> "Initiated" Then Exit Sub
		Status = "Downloading"

		If Not IsInsideDirectory(Filename) Then
			Throw New ArgumentException("Invalid file name: " & Filename)
		End If
		If Unzip = True AndAlso Keyfile IsNot Nothing AndAlso Not IsInsideDirectory(Keyfile) Then
			Throw New ArgumentException("Invalid file name: " & Keyfile)
		End If

		Dim DLRequest As System.Net.WebRequest, DLResponse As System.Net.WebResponse
		Dim DataStream As System.IO.Stream
		Dim DataBuffer() As Byte
		Dim BytesRead As Integer = -1
		Dim StreamToSaveTo As System.IO.FileStream
		Dim AsyncDLResult As IAsyncResult
		Dim WriteResult As IAsyncResult
		Dim TempFilename As String = Directory & "temp" & ID.ToString & ".mtdat"
		Downloaded = 0

		DLRequest = System.Net.WebRequest.Create(URL)
		LastSec = Now

		' Begin the asynchronous request for the response.
		AsyncDLResult = DLRequest.BeginGetResponse(Nothing, Nothing)
		DLResponse = DLRequest.EndGetResponse(AsyncDLResult)
		DataStream = DLResponse.GetResponseStream

		' Delete if already exists
		System.IO.File.Delete(TempFilename)
		System.IO.File.Delete(Directory & Filename)

		' Read the stream in 8192 byte buffers until end has been reached
		' (when no bytes are returned)
		Started = Now

		BandwidthSize = 0
		StreamToSaveTo = New System.IO.FileStream(TempFilename, System.IO.FileMode.Append)

		Do Until BytesRead = 0
			System.Windows.Forms.Application.DoEvents()

			ReDim DataBuffer(8192)
			BytesRead = DataStream.EndRead(DataStream.BeginRead(DataBuffer, 0, 8192, Nothing, Nothing))
			WriteResult = StreamToSaveTo.BeginWrite(DataBuffer, 0, BytesRead, Nothing, Nothing)

			Downloaded += BytesRead
			DLManager.ReportDownload(BytesRead)

			If FileSize <> 0 Then Percent = CInt(100 * (Downloaded / FileSize))
			Elapsed = DateDiff(DateInterval.Second, Started, Now)
			If DateDiff(DateInterval.Second, LastSec, Now) <> 0 Then
				Bandwidth = CInt(Downloaded - BandwidthSize)
				LastSec = Now
				BandwidthSize = CLng(Downloaded)
				Bandwidth = CInt(Bandwidth / 1024)
			End If
			If Bandwidth <> 0 Then
				Estimate = CLng(((FileSize - Downloaded) / 1024) / Bandwidth)
			End If
			TimeElapsed = " Elapsed: " & Elapsed
			StreamToSaveTo.EndWrite(WriteResult)
		Loop

		DLResponse.Close()
		StreamToSaveTo.Close()

		System.IO.File.Move(TempFilename, Directory & Filename)
		System.IO.File.SetCreationTime(Directory & Filename, FileDate)

		If Execute = True Then Shell(Directory & Filename)

		If Unzip = True Then
			MainForm.UnzipFile(Directory, Filename)
			System.IO.File.SetCreationTime(Directory & Keyfile, FileDate)
			System.IO.File.Delete(Directory & Filename)
		End If

		DLManager.FileComplete()
		Status = "Complete"
		Bandwidth = 0
		Exit Sub

DownloadError:
		MsgBox("There was an error: " & Err.Description, MsgBoxStyle.Critical, Err.Number)
		'The response and the temp file are let go before the agent takes another file, even where
		'closing them fails too
		On Error GoTo -1
		On Error Resume Next
		If DLResponse IsNot Nothing Then DLResponse.Close()
		If StreamToSaveTo IsNot Nothing Then StreamToSaveTo.Close()
		Status = "Error"
		Bandwidth = 0
		Exit Sub
	End Sub

	Public Function Finished() As AsyncCallback

	End Function

	Private Function IsInsideDirectory(ByVal Name As String) As Boolean
		Dim BaseFolder As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Directory & "x"))
		Dim Target As String = System.IO.Path.GetFullPath(Directory & Name)
		If Not BaseFolder.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then BaseFolder &= System.IO.Path.DirectorySeparatorChar
		Return Target.StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase)
	End Function
End Class

'-----------------------------------------------------------------------------

Public Class DownloadManager
	Private DownloadStarted As DateTime
	Private TotalBytes As Integer
	Private LockObject As Object
	Private DownloadedBytes, TotalFiles As Integer

	Public Sub SetFiles(ByVal NumFiles As Integer)
		TotalFiles = NumFiles
	End Sub

	Public Function RemainingFiles() As Integer
		Return TotalFiles
	End Function

	Public Sub FileComplete()
		SyncLock Me
			TotalFiles -= 1
		End SyncLock
	End Sub

	Public Sub New(ByVal BytesToDownload As Integer)
		Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
		TotalBytes = BytesToDownload
		DownloadStarted = Now
		LockObject = New Object
		DownloadedBytes = 0
	End Sub

	Public Function ReportDownload(ByVal NumBytes As Integer) As Integer
		SyncLock Me
			DownloadedBytes += NumBytes
			Return TotalBytes
		End SyncLock
	End Function

	Public Sub StartDownload()
		DownloadStarted = Now
	End Sub

	Public Function Bandwidth() As Integer
		If Elapsed() = 0 Then Return 0
		Return CInt(DownloadedBytes / Elapsed())
	End Function

	Public Function Estimate() As Integer
		Dim BytesLeft As Integer = TotalBytes - DownloadedBytes
		If Me.Bandwidth <> 0 Then
			Return CInt(BytesLeft / Me.Bandwidth)
		End If
		Return -1
	End Function

	Public Function EstimateText() As String
		If Estimate() <> -1 Then
			Return SecToText(Estimate(), True)
		Else
			Return "Measuring"
		End If
	End Function

	Public Function Elapsed() As Integer
		Return CInt(DateDiff(DateInterval.Second, DownloadStarted, Now))
	End Function

	Public Function ElapsedText() As String
		Return SecToText(Elapsed())
	End Function

	Private Function SecToText(ByVal Seconds As Integer, Optional ByVal Inaccurate As Boolean = False) As String
		Dim H As String = CStr(Math.Floor(Seconds / 3600))
		Dim M As String = CStr(Math.Floor((Seconds / 60) - (CDbl(H) * 60)))
		Dim S As String = CStr(Seconds Mod 60)

		If Inaccurate = True Then
			If CDbl(H) = 0 And CDbl(M) = 0 Then
				Return "Under 1m"
			Else
				Return H & "h " & M & "m"
			End If
		End If

		If Len(M) = 1 Then M = "0" & M
		If Len(S) = 1 Then S = "0" & S

		Return H & ":" & M & ":" & S
	End Function

	Public Function Downloaded() As Integer
		Return DownloadedBytes
	End Function

	Public Function Remaining() As Integer
		Return TotalBytes - DownloadedBytes
	End Function

	Public Function PercentComplete() As Integer
		Return CInt(DownloadedBytes / TotalBytes * 100)
	End Function
End Class

Public Class ColorShift
	Public R As Integer = 0
	Public G As Integer = 0
	Public B As Integer = 0
	Private TargetR, TargetG, TargetB As Integer

	Public Sub New()
		ChooseTarget()
	End Sub

	Private Sub ChooseTarget()
		Dim R As New Random
		Randomize()
		TargetR = (R.Next() Mod 14) * 10
		TargetG = (R.Next() Mod 14) * 10
		TargetB = (R.Next() Mod 14) * 10
	End Sub

	Public Function GetDark() As System.Drawing.Color
		Return System.Drawing.Color.FromArgb(R, G, B)
	End Function

	Public Function GetLight() As System.Drawing.Color
		Return System.Drawing.Color.FromArgb(R + 125, G + 125, B + 125)
	End Function

	Public Sub Iterate()
		R += GetDir(R, TargetR)
		G += GetDir(G, TargetG)
		B += GetDir(B, TargetB)
		If GetDir(R, TargetR) = 0 And GetDir(G, TargetG) = 0 And GetDir(B, TargetB) = 0 Then ChooseTarget()
	End Sub

	Private Function GetDir(ByVal FromColor As Integer, ByVal ToColor As Integer) As Integer
		If FromColor = ToColor Then Return 0
		If FromColor > ToColor Then Return -5
		If FromColor < ToColor Then Return 5
	End Function
End Class
