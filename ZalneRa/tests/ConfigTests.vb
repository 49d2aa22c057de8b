Imports System.IO
Imports Xunit

''' <summary>
''' Each test drives a new FormConfig through its own controls and buttons, then checks either the
''' form's state or the values that btnOK stored and FormConfig_Load reads back.
''' </summary>
Public Class ConfigTests

    Public Sub New()
        ' xUnit builds a new instance of the class for each Fact, so BeginTest runs before every
        ' test.
        BeginTest()
    End Sub

    <Fact>
    Public Sub OkSavesEverySettingAndClosesWhenTheDestinationExists()
        ' The folder has to exist: otherwise btnOK shows a message and keeps the dialog open, and
        ' the Visible check below fails.
        Dim Destination As String = NewFolder()
        Using Config As New FormConfig
            ' Show raises Load, so FormConfig_Load has filled the controls before the test
            ' overwrites them.
            Config.Show()
            Config.Servername.Text = "127.0.0.1:8080"
            Config.Destination.Text = Destination
            Config.Email.Text = "donor@example.org"
            Config.SpecifiedTime.Checked = True
            ' Setting Text on the drop-downs selects the item, and SelectedIndexChanged sets Tag
            ' to 3 and 17. btnOK saves those Tag numbers, not the text.
            Config.LimitStart.Text = "3 AM"
            Config.LimitEnd.Text = "5 PM"
            Config.WaitOn.Checked = True
            Config.WaitTime.Value = 10
            Config.Missing.Checked = True
            Config.AutoExecute.Checked = False
            Config.NumDownloads.Value = 3

            Assert.Empty(DialogsDuring(Sub() Config.btnOK.PerformClick()))
            Assert.False(Config.Visible)
        End Using

        ' btnOK adds the trailing separator to Destination, stores each Boolean as "True" or
        ' "False", and stores each hour as its 24-hour number ("5 PM" becomes "17").
        Assert.Equal({"127.0.0.1:8080", Destination & Path.DirectorySeparatorChar, "donor@example.org", "False", "True", "3", "17"},
                     {Setting("Host"), Setting("Destination"), Setting("Email"), Setting("Anytime"), Setting("SpecifiedTime"), Setting("LimitStart"), Setting("LimitEnd")})
        ' The test never touches AutoUnzip, so "True" is the checked state the form opened with.
        Assert.Equal({"False", "True", "10", "False", "True", "False", "True", "3"},
                     {Setting("WaitOff"), Setting("WaitOn"), Setting("WaitTime"), Setting("NonMatching"), Setting("Missing"), Setting("AutoExecute"), Setting("AutoUnzip"), Setting("NumDownloads")})

        ' The dialog opens again on what was saved.
        Using Config As New FormConfig
            Config.Show()
            ' On reopening, Load turns the stored "3" and "17" back into indexes. The items run in
            ' hour order, so index 17 shows "5 PM".
            Assert.Equal({"127.0.0.1:8080", Destination & Path.DirectorySeparatorChar, "3 AM", "5 PM", "10"},
                         {Config.Servername.Text, Config.Destination.Text, Config.LimitStart.Text, Config.LimitEnd.Text, Config.WaitTime.Text})
            Assert.True(Config.SpecifiedTime.Checked And Config.WaitOn.Checked And Config.Missing.Checked)
            Assert.Equal({False, True}, {Config.AutoExecute.Checked, Config.AutoUnzip.Checked})
            Assert.Equal("3", Config.NumDownloads.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AFirstRunOpensOnTheDefaults()
        Using Config As New FormConfig
            Config.Show()
            ' With no stored hours, the empty LimitStart string fails to convert to an index and
            ' Load jumps to L0. L0 checks these three options and selects indexes 0 and 23.
            Assert.True(Config.Anytime.Checked And Config.WaitOff.Checked And Config.NonMatching.Checked)
            Assert.Equal({"12 AM", "11 PM", "1"}, {Config.LimitStart.Text, Config.LimitEnd.Text, Config.NumDownloads.Text})
            Assert.True(Config.AutoExecute.Checked And Config.AutoUnzip.Checked)
            ' With Anytime and WaitOff checked, their CheckedChanged handlers leave the hour and
            ' wait pickers disabled.
            Assert.False(Config.LimitStart.Enabled Or Config.WaitTime.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OkOnAMissingFolderSaysSoAndStaysOpen()
        Using Config As New FormConfig
            Config.Show()
            ' This path is never created, so IO.Directory.Exists fails in btnOK.
            Config.Destination.Text = Path.Combine(Workspace, "no such folder")

            Dim Shown As List(Of String) = DialogsDuring(Sub() Config.btnOK.PerformClick())

            ' btnOK still saves every value before the folder check, then shows exactly this one
            ' message and does not call Close.
            Assert.Equal({"Destination folder does not exist."}, Shown)
            Assert.True(Config.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CancelClosesWithoutSaving()
        Using Config As New FormConfig
            Config.Show()
            Config.Servername.Text = "127.0.0.1:8080"
            Config.BtnCancel.PerformClick()
            Assert.False(Config.Visible)
        End Using
        ' BtnCancel_Click only closes the form, so the typed host never reaches SaveVar.
        Assert.Equal("", Setting("Host"))
    End Sub

    <Fact>
    Public Sub TheRadioButtonsEnableTheirPickers()
        Using Config As New FormConfig
            Config.Show()
            Config.SpecifiedTime.Checked = True
            Config.WaitOn.Checked = True
            Assert.True(Config.LimitStart.Enabled And Config.LimitEnd.Enabled And Config.WaitTime.Enabled)

            ' Checking the partner option clears the first one in its group, and that handler
            ' disables the pickers again.
            Config.Anytime.Checked = True
            Config.WaitOff.Checked = True
            Assert.False(Config.LimitStart.Enabled Or Config.LimitEnd.Enabled Or Config.WaitTime.Enabled)
        End Using
    End Sub

End Class
