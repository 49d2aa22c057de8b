' Stand-in for the form wrapper of the ZIP ActiveX control (AxEvvoDor.AxEvvotraZIPCtrl), which is
' not to be had here (no COM): a small control that does the called members' work with
' System.IO.Compression.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression

Namespace AxEvvoDor

    Public Class AxEvvotraZIPCtrl
        Inherits Control
        Implements ISupportInitialize

        Private Archive As ZipArchive

        Public Property OcxState As AxHost.State

        ' The folder that ExtractFile writes into.
        Public Property BasePath As String

        Public Sub OpenZip(ByVal Filename As String)
            Close()
            Archive = ZipFile.OpenRead(Filename)
        End Sub

        Public ReadOnly Property FileCount As Integer
            Get
                Return Archive.Entries.Count
            End Get
        End Property

        ' The name of entry rec, in archive order, with its folders.
        Public ReadOnly Property Filename(ByVal rec As Integer) As String
            Get
                Return Archive.Entries(rec).FullName
            End Get
        End Property

        ' Writes the entry under BasePath, keeping its folders and replacing an existing file.
        Public Sub ExtractFile(ByVal Filename As String)
            Dim Entry As ZipArchiveEntry = Archive.GetEntry(Filename)
            If Entry Is Nothing Then Throw New FileNotFoundException("No such entry in the archive", Filename)
            Dim Target As String = Path.Combine(BasePath, Filename)
            Directory.CreateDirectory(Path.GetDirectoryName(Target))
            If Entry.Name <> "" Then Entry.ExtractToFile(Target, True)
        End Sub

        Public Sub Close()
            If Archive IsNot Nothing Then Archive.Dispose()
            Archive = Nothing
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
