Imports System.IO
Imports Xunit

' The download run lies behind the donor check, which refuses here: each test sets the saver up
' as Startup does for a confirmed donor and goes on from the wait timer.
Public Class DownloadTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own loopback host and folder, because xUnit makes a new instance per
    ''' test. Dispose closes the host.
    ''' </summary>
    Private ReadOnly Host As New MapHost
    Private ReadOnly Destination As String = NewFolder()
    ''' <summary>
    ''' Listed is both the FILEDATE of the listing entries and the write time of files made by
    ''' OnDisk, so a file counts as older only when given an earlier date.
    ''' </summary>
    Private ReadOnly Listed As New DateTime(2020, 1, 2, 3, 4, 5)

    Public Sub New()
        BeginTest()
        ' Every test starts with AutoUnzip stored as "True".
        ' AnArchiveIsNeitherRunNorUnpackedWhenTheSettingsSayNo overwrites it.
        SaveSetting("ZalneRa", "Settings", "AutoUnzip", "True")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
    End Sub

    ''' <summary>
    ''' The optional arguments set the saver's members. No Hours means Anytime, and WaitTime 0 means
    ''' WaitOff with WaitLock cleared. Otherwise Hours(0) and Hours(1) become LimitStart and
    ''' LimitEnd.
    ''' </summary>
    Private Function SaverPastTheDonorCheck(Optional ByVal Missing As Boolean = False, Optional ByVal NumDownloads As Integer = 1, Optional ByVal WaitTime As Integer = 0, Optional ByVal Hours() As Integer = Nothing) As FormScreenSaver
        Dim Saver As New FormScreenSaver
        ' StartupTimer is turned off before Show, and the setup below is done by hand instead.
        Saver.StartupTimer.Enabled = False
        Saver.Show()
        ' What Startup does before the check,
        CallPrivate(Saver, "FileListFormat")
        SetMember(Saver, "MyGDISurface", Saver.CreateGraphics())
        SetMember(Saver, "Pix", New Mypoint(Saver.Width, Saver.Height))
        ' This raises ServicePointManager's per-host connection limit, so parallel downloads from
        ' the single test host are not queued behind one another.
        Net.ServicePointManager.DefaultConnectionLimit = 10
        ' then with the settings it reads, what it does after it.
        Saver.Host.Text = Host.Address
        ' The destination gets a trailing separator, the form in which btnOK stores it.
        Saver.Destination.Text = Destination & Path.DirectorySeparatorChar
        SetMember(Saver, "Missing", Missing)
        SetMember(Saver, "NumDownloads", NumDownloads)
        SetMember(Saver, "Anytime", Hours Is Nothing)
        If Hours IsNot Nothing Then
            SetMember(Saver, "LimitStart", Hours(0))
            SetMember(Saver, "LimitEnd", Hours(1))
        End If
        SetMember(Saver, "WaitOff", WaitTime = 0)
        If WaitTime = 0 Then
            SetMember(Saver, "WaitLock", False)
        Else
            ' For WaitTime 5 this gives 100 + 60000 * 5 = 300100, far more than the one second the
            ' wait test pumps.
            SetMember(Saver, "WaitLength", CInt(100 + 60000 * WaitTime))
        End If
        ' This leaves the saver showing "Waiting" with WaitTimer running. Each test goes on from
        ' this point.
        Saver.ColorTimer.Enabled = True
        Saver.StatusTimer.Enabled = False
        Saver.WaitTimer.Enabled = True
        Saver.Status.Text = "Waiting"
        Return Saver
    End Function

    ''' <summary>
    ''' OnDisk writes Size bytes of "x" and sets the write time, so both size and date can be made
    ''' to match or differ from a listing entry.
    ''' </summary>
    Private Sub OnDisk(ByVal Name As String, ByVal Size As Integer, ByVal Written As DateTime)
        File.WriteAllText(Path.Combine(Destination, Name), New String("x"c, Size))
        File.SetLastWriteTime(Path.Combine(Destination, Name), Written)
    End Sub

    ' Each row of the grid, its cells joined by "|".
    Private Shared Function Rows(ByVal Grid As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, ParamArray Cols() As Integer) As String()
        Dim Result As New List(Of String)
        ' The loop starts at row 1, so row 0 is never read. String.Join enumerates the Select at
        ' once, so each cell is read while Grid.Row still points at this row.
        For Row As Integer = 1 To Grid.Rows - 1
            Grid.Row = Row
            Result.Add(String.Join("|", Cols.Select(Function(Col)
                                                        Grid.Col = Col
                                                        Return Grid.Text
                                                    End Function)))
        Next
        Return Result.ToArray()
    End Function

    <Fact>
    Public Sub TheListingFromTheZipIsFollowedAndEachFileGetsItsStatus()
        ' partial.txt is smaller than its entry (4 vs 8), bigger.txt is larger (9 vs 4), and
        ' old.txt is a day older. match.txt agrees in size and date and is the one listed file
        ' missing from FileList.
        OnDisk("partial.txt", 4, Listed)
        OnDisk("bigger.txt", 9, Listed)
        OnDisk("old.txt", 4, Listed.AddDays(-1))
        OnDisk("match.txt", 4, Listed)
        OnDisk("pack.zip", 6, Listed)
        ' The .mtz holds an index.mtf that redirects to real.mtf. Files is keyed case-sensitively,
        ' so the redirect target is served only at "/MapTracker/real.mtf".
        Host.Add("/maptracker/index.mtz", MapHost.Zip("index.mtf", "<MAPTRACKER><REDIRECT>real.mtf</REDIRECT></MAPTRACKER>"))
        Host.Add("/MapTracker/real.mtf", Host.Listing(
                 MapHost.List("Maps",
                              MapHost.Entry("/maps/partial.txt", 8, Listed),
                              MapHost.Entry("/maps/bigger.txt", 4, Listed),
                              MapHost.Entry("/maps/old.txt", 4, Listed),
                              MapHost.Entry("/maps/match.txt", 4, Listed),
                              MapHost.Entry("/maps/missing.txt", 4, Listed),
                              MapHost.Entry("/maps/pack.zip", 6, Listed, "<KEYFILENAME>inner.txt</KEYFILENAME><KEYFILESIZE>3</KEYFILESIZE><KEYFILEDATE>2020-01-02</KEYFILEDATE>")),
                 MapHost.List("Extra", MapHost.Entry("/extra/other.txt", 4, Listed))))

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck()
            Assert.True(Pump(Function() Saver.Status.Text = "Downloading"))
            Saver.StatusTimer.Enabled = False

            ' Only the two listing files were requested, the zipped index and then its redirect
            ' target; nothing has been downloaded yet.
            Assert.Equal({"/maptracker/index.mtz", "/MapTracker/real.mtf"}, Host.Requests)
            Assert.Equal({"Maps", "Extra"}, Rows(Saver.Lists, 0))
            ' pack.zip agrees in size and date, yet reads "Archived" with "No" in column 11.
            Assert.Equal({"partial.txt|Partial|Yes", "bigger.txt|Unknown|Yes", "old.txt|Old|Yes", "missing.txt|Missing|Yes", "pack.zip|Archived|No"},
                         Rows(Saver.FileList, 0, 10, 11))
            ' Row 4 is missing.txt. Its column 1 joins the listing's FILESERVER with the entry
            ' path.
            Saver.FileList.Row = 4
            Saver.FileList.Col = 1
            Assert.Equal("http://" & Host.Address & "/maps/missing.txt", Saver.FileList.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyMissingFilesAreListedFromThePlainListingWhenAsked()
        OnDisk("partial.txt", 4, Listed)
        Host.Add("/maptracker/index.mtf", Host.Listing(MapHost.List("Maps", MapHost.Entry("/maps/partial.txt", 8, Listed), MapHost.Entry("/maps/missing.txt", 4, Listed))))

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck(Missing:=True)
            Assert.True(Pump(Function() Saver.Status.Text = "Downloading"))
            Saver.StatusTimer.Enabled = False

            ' The host holds no index.mtz and answers 404, and the plain index.mtf is asked for
            ' next.
            Assert.Equal({"/maptracker/index.mtz", "/maptracker/index.mtf"}, Host.Requests)
            ' With Missing set, only missing.txt appears; partial.txt would otherwise be listed as
            ' Partial, as in the first test.
            Assert.Equal({"missing.txt|Missing|Yes"}, Rows(Saver.FileList, 0, 10, 11))
        End Using
    End Sub

    <Fact>
    Public Sub AFileOrListWithoutItsClosingTagEndsItsPartOfTheListing()
        ' The cut FILE entry and the cut LIST are left out, and the complete entry before them is
        ' kept.
        Host.Add("/maptracker/index.mtf", Host.Listing(MapHost.List("Maps", MapHost.Entry("/maps/missing.txt", 4, Listed), "<FILE><FILENAME>/maps/cut.txt"), "<LIST><LISTNAME>Cut"))

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck()
            Assert.True(Pump(Function() Saver.Status.Text = "Downloading"))
            Saver.StatusTimer.Enabled = False

            Assert.Equal({"Maps"}, Rows(Saver.Lists, 0))
            Assert.Equal({"missing.txt|Missing"}, Rows(Saver.FileList, 0, 10))
        End Using
    End Sub

    <Fact>
    Public Sub AHostWithoutAListingDownloadsNothing()
        ' Only the log text written after this point is searched.
        Dim LogStart As Integer = LogText.Length
        Using Saver As FormScreenSaver = SaverPastTheDonorCheck()
            Assert.True(Pump(Function() Saver.Status.Text = "No New Files"))
            PumpFor(1.5)

            Assert.Contains("File Listing Not Found", LogText.Substring(LogStart))
            Assert.Equal("No New Files", Saver.Status.Text)
            ' Every request got a 404, and every requested path is a listing path, so no download
            ' was attempted.
            Assert.All(Host.Requests, Sub(Request) Assert.StartsWith("/maptracker/", Request))
        End Using
    End Sub

    <Fact>
    Public Sub TheSelectedFilesArriveSeveralAtATimeAndAZipIsUnpacked()
        ' Answer holds each download until two are in flight, or for 3 seconds, so MostAtOnce can
        ' only reach 2 if the saver fetches two files together.
        Host.HoldUntilAtOnce = 2
        Dim Pack As Byte() = MapHost.Zip("inner.txt", "map", "sub/deep.txt", "deeper")
        Host.Add("/maps/a.txt", "alpha")
        Host.Add("/maps/b.txt", "bravo!")
        Host.Add("/maps/pack.zip", Pack)
        Host.Add("/maptracker/index.mtf", Host.Listing(MapHost.List("Maps",
                 MapHost.Entry("/maps/a.txt", 5, Listed),
                 MapHost.Entry("/maps/b.txt", 6, Listed),
                 MapHost.Entry("/maps/pack.zip", Pack.Length, Listed, "<UNZIP>True</UNZIP><KEYFILENAME>inner.txt</KEYFILENAME><KEYFILESIZE>3</KEYFILESIZE><KEYFILEDATE>2020-01-02</KEYFILEDATE>"))))

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck(NumDownloads:=2)
            Assert.True(Pump(Function() Saver.Status.Text = "Complete", 30))

            ' The zip's entries are unpacked into the destination, including the subfolder entry.
            Assert.Equal({"alpha", "bravo!", "map", "deeper"}, {"a.txt", "b.txt", "inner.txt", Path.Combine("sub", "deep.txt")}.Select(Function(Name) File.ReadAllText(Path.Combine(Destination, Name))))
            Assert.False(File.Exists(Path.Combine(Destination, "pack.zip")))
            Assert.Equal(2, Host.MostAtOnce)
            Assert.Equal({"Complete", "Complete", ""}, {Saver.Status0.Text, Saver.Status1.Text, Saver.Status2.Text})
            Assert.Equal(Color.FromArgb(5, 255, 0), Saver.Status0.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub AnArchiveIsNeitherRunNorUnpackedWhenTheSettingsSayNo()
        ' These override the constructor's AutoUnzip and set AutoExecute, while the entry asks for
        ' both UNZIP and EXECUTE.
        SaveSetting("ZalneRa", "Settings", "AutoUnzip", "False")
        SaveSetting("ZalneRa", "Settings", "AutoExecute", "False")
        Dim Pack As Byte() = MapHost.Zip("inner.txt", "map")
        Host.Add("/maps/pack.zip", Pack)
        Host.Add("/maptracker/index.mtf", Host.Listing(MapHost.List("Maps", MapHost.Entry("/maps/pack.zip", Pack.Length, Listed, "<UNZIP>True</UNZIP><EXECUTE>True</EXECUTE>"))))

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck()
            Dim Shown As List(Of String) = DialogsDuring(Sub() Pump(Function() Saver.Status.Text = "Complete", 10))

            Assert.Empty(Shown)
            Assert.Equal("Complete", Saver.Status0.Text)
            ' The archive is kept byte for byte and nothing is extracted from it.
            Assert.Equal(Pack, File.ReadAllBytes(Path.Combine(Destination, "pack.zip")))
            Assert.False(File.Exists(Path.Combine(Destination, "inner.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub NothingSelectedReadsNoNewFiles()
        ' match.txt agrees with its entry in size and date, so nothing is selected for download.
        OnDisk("match.txt", 4, Listed)
        Host.Add("/maptracker/index.mtf", Host.Listing(MapHost.List("Maps", MapHost.Entry("/maps/match.txt", 4, Listed))))

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck()
            Assert.True(Pump(Function() Saver.Status.Text = "No New Files"))
            PumpFor(1.5)
            Assert.Equal("No New Files", Saver.Status.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NothingConnectsBeforeTheWaitOrOutsideTheHours()
        Host.Add("/maptracker/index.mtf", Host.Listing(MapHost.List("Maps")))
        Dim Hour As Integer = DateTime.Now.Hour

        ' The allowed hours start one hour ahead, so the current hour falls outside them. Mod 24
        ' wraps them: at hour 22 they are 23 and 0.
        Using Saver As FormScreenSaver = SaverPastTheDonorCheck(Hours:={(Hour + 1) Mod 24, (Hour + 2) Mod 24})
            PumpFor(1)
            Assert.Empty(Host.Requests)
        End Using

        Using Saver As FormScreenSaver = SaverPastTheDonorCheck(WaitTime:=5)
            PumpFor(1)
            Assert.Empty(Host.Requests)
            Assert.Equal("Waiting", Saver.Status.Text)

            ' Setting WaitedLength to WaitLength ends the wait, after which the host starts
            ' getting requests.
            SetMember(Saver, "WaitedLength", CInt(Member(Saver, "WaitLength")))
            Assert.True(Pump(Function() Host.Requests.Count > 0))
        End Using
    End Sub

End Class
