Imports System.IO
Imports Xunit

Public Class SaverTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this resets the folder, saved settings and
    ''' synchronization context before every one.
    ''' </summary>
    Public Sub New()
        BeginTest()
    End Sub

    <Fact>
    Public Sub TheSaverAnimatesReadsTheSettingsAndStopsAtTheDonorCheck()
        Configure("127.0.0.1:8080", NewFolder())
        Using Saver As New FormScreenSaver
            Saver.Show()
            ' Pump runs the message loop for up to 20 seconds until the status shows the refused
            ' donor check.
            Assert.True(Pump(Function() Saver.Status.Text = "User Not Found"))

            Assert.Equal("127.0.0.1:8080", Saver.Host.Text)
            Assert.Contains("Program Started", LogText)
            Assert.Contains("Screen Saver Running", LogText)
            ' Past the refused check, nothing connects.
            Assert.False(Saver.WaitTimer.Enabled)

            ' Cloned because the saver changes this array in place; the live array would always
            ' equal itself.
            Dim Points As Integer() = CType(CType(Member(Member(Saver, "Pix"), "x"), Integer()).Clone(), Integer())
            Dim Colour As Color = Saver.Status.ForeColor
            ' Half a second of pumping lets the timers run, so changed points and status colour
            ' show the animation goes on after the refusal.
            PumpFor(0.5)
            Assert.NotEqual(Points, CType(Member(Member(Saver, "Pix"), "x"), Integer()))
            Assert.NotEqual(Colour, Saver.Status.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub AFirstRunWhereTheLogCannotBeWrittenStillReachesTheDonorCheck()
        ' No settings saved yet, and no folder "c:" here to hold the log.
        Directory.SetCurrentDirectory(NewFolder())
        Using Saver As New FormScreenSaver
            Saver.Show()
            Assert.True(Pump(Function() Saver.Status.Text = "User Not Found"))
        End Using
    End Sub

    <Fact>
    Public Sub MoreThanTenClicksKeysOrMovesEndTheSaver()
        Dim Saver As New FormScreenSaver
        ' Keeps the startup timer from firing here, so only the simulated input acts on the saver.
        Saver.StartupTimer.Enabled = False
        Dim Ticks As Integer = 0
        Dim Events As Integer = 0
        Dim VisibleAfterTen As Boolean
        Dim Activity As New Timer With {.Interval = 100}
        AddHandler Activity.Tick, Sub()
                                      If Not Saver.Visible Then Exit Sub
                                      Ticks += 1
                                      ' The window settles first: the pointer may have moved over it as it opened.
                                      If Ticks < 5 Then Exit Sub
                                      ' Zeroing iCount here discards pointer moves made while the
                                      ' window opened, so the count starts with the first
                                      ' simulated event.
                                      If Ticks = 5 Then SetMember(Saver, "iCount", 0)
                                      Events += 1
                                      Select Case Events Mod 3
                                          Case 0 : CallPrivate(Saver, "OnClick", EventArgs.Empty)
                                          Case 1 : CallPrivate(Saver, "OnKeyPress", New KeyPressEventArgs("a"c))
                                          Case 2 : CallPrivate(Saver, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, Events, Events, 0))
                                      End Select
                                      If Events = 10 Then VisibleAfterTen = Saver.Visible
                                      ' A saver still showing after many more ends the test.
                                      If Events = 50 Then Saver.Close()
                                  End Sub
        Activity.Start()
        ' ShowDialog runs the message loop that fires the Activity ticks and returns once the
        ' saver closes.
        Saver.ShowDialog()
        Activity.Stop()

        Assert.True(VisibleAfterTen)
        ' Once the saver hides, the handler stops counting, so eleven events means it stayed up
        ' through ten and the eleventh ended it.
        Assert.Equal(11, Events)
        Saver.Dispose()
    End Sub

    <Fact>
    Public Sub AStartWhileTheSaverShowsEndsAtOnce()
        Using Saver As New FormScreenSaver
            Saver.StartupTimer.Enabled = False
            Saver.Show()
            PumpFor(0.5)
            ' A second copy started with /s must exit with code 0 within 20 seconds.
            Assert.True(ProgramEnds("/s", 20))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewEndsWithoutAWindow()
        Assert.True(ProgramEnds("/p", 20))
    End Sub

End Class
