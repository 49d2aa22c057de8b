' Loads a set of named values from the per-user settings store behind GetSetting into the form's
' controls when the form opens, and writes them all back when OK is pressed. Every value sits
' under one application name and section. Paired options are stored as "True"/"False" text, and
' text fields are stored as typed. The two hour lists are stored as hour numbers 0–23, which the
' selection handlers keep in each list's Tag. Option Compare Text makes the string tests here
' ignore case, including the "True" test and the hour labels matched by Select Case.
Option Compare Text

Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ''' <summary>
    ''' Boolean and Tag values passed here are converted to text implicitly, so a checked box is
    ''' stored as "True".
    ''' </summary>
    Private Sub SaveVar(ByVal Name As String, ByVal Value As String)
        SaveSetting("ZalneRa", "Settings", Name, Value)
    End Sub

    ''' <summary>
    ''' A missing key comes back as "". In Load, that empty string fails the integer conversion for
    ''' the hour lists on a first run.
    ''' </summary>
    Private Function LoadVar(ByVal Name As String) As String
        Return GetSetting("ZalneRa", "Settings", Name, "")
    End Function

    ''' <summary>
    ''' A missing key reads as "False". Under Option Compare Text, "true" in any casing counts as
    ''' True, and any other text counts as False.
    ''' </summary>
    Private Function LoadVarB(ByVal Name As String) As Boolean
        Dim Value As String = GetSetting("ZalneRa", "Settings", Name, "False")
        If Value = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any error in the loading steps skips the rest of them and jumps to L0, which applies the
    ''' defaults.
    ''' </summary>
    Private Sub FormConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        Servername.Text = LoadVar("Host")
        Destination.Text = LoadVar("Destination")
        Email.Text = LoadVar("Email")

        ' The saved value is an hour number, and it is assigned directly as the list index, so the
        ' item at each position must be that hour. Changing the index raises SelectedIndexChanged,
        ' which refills Tag so that a later save writes the same hour back.
        LimitStart.SelectedIndex = LoadVar("LimitStart")
        LimitEnd.SelectedIndex = LoadVar("LimitEnd")
        Anytime.Checked = LoadVarB("Anytime")
        SpecifiedTime.Checked = LoadVarB("SpecifiedTime")
        ' If neither option was saved as checked, for example because the keys are missing,
        ' Anytime is chosen. The wait and match pairs below follow the same rule.
        If Anytime.Checked = False And SpecifiedTime.Checked = False Then
            Anytime.Checked = True
        End If

        WaitOff.Checked = LoadVarB("WaitOff")
        WaitOn.Checked = LoadVarB("WaitOn")
        WaitTime.Text = LoadVar("WaitTime")
        If WaitOff.Checked = False And WaitOn.Checked = False Then
            WaitOff.Checked = True
        End If

        NonMatching.Checked = LoadVarB("NonMatching")
        Missing.Checked = LoadVarB("Missing")
        If NonMatching.Checked = False And Missing.Checked = False Then
            NonMatching.Checked = True
        End If

        ' On a first run the hour conversion above has already jumped to L0, so these keep the
        ' designer's defaults until a first save.
        AutoExecute.Checked = LoadVarB("AutoExecute")
        AutoUnzip.Checked = LoadVarB("AutoUnzip")
        NumDownloads.Text = LoadVar("NumDownloads")

        Exit Sub
' Setting the indexes here also raises SelectedIndexChanged, so each Tag is recomputed from the
' text of the selected item.
L0:
        'If there's some kind of error, set defaults
        Anytime.Checked = True
        WaitOff.Checked = True
        NonMatching.Checked = True
        LimitStart.SelectedIndex = 0
        LimitEnd.SelectedIndex = 23
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The destination is normalised before saving. For example, "C:/maps" becomes "C:\maps" and
    ''' then "C:\maps\" on Windows.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Force destination directory to a directory separator ending (a backslash on Windows)
        Destination.Text = Replace(Destination.Text, "/", IO.Path.DirectorySeparatorChar)
        ' The server name is kept with forward slashes, so "host\maps" is stored as "host/maps".
        Servername.Text = Replace(Servername.Text, "\", "/")

        If Strings.Right(Destination.Text, 1) = "/" Then
            Destination.Text = Strings.Left(Destination.Text, Len(Destination.Text) - 1)
        End If
        ' This guarantees a trailing separator. An empty destination is saved as the separator alone.
        If Strings.Right(Destination.Text, 1) <> IO.Path.DirectorySeparatorChar Then
            Destination.Text = Destination.Text & IO.Path.DirectorySeparatorChar
        End If

        ' Every value is saved before the folder check, so settings persist even when the form
        ' stays open.
        SaveVar("Host", Servername.Text)
        SaveVar("Destination", Destination.Text)
        SaveVar("Email", Email.Text)

        SaveVar("Anytime", Anytime.Checked)
        SaveVar("SpecifiedTime", SpecifiedTime.Checked)
        ' Tag holds the hour number from TextToHour, not the list index or the label text.
        SaveVar("LimitStart", LimitStart.Tag)
        SaveVar("LimitEnd", LimitEnd.Tag)

        SaveVar("WaitOff", WaitOff.Checked)
        SaveVar("WaitOn", WaitOn.Checked)
        SaveVar("WaitTime", WaitTime.Text)

        SaveVar("NonMatching", NonMatching.Checked)
        SaveVar("Missing", Missing.Checked)

        SaveVar("AutoExecute", AutoExecute.Checked)
        SaveVar("AutoUnzip", AutoUnzip.Checked)

        SaveVar("NumDownloads", NumDownloads.Text)

        ' Only an existing folder closes the form. Otherwise a message is shown, but the values
        ' above are already stored.
        If IO.Directory.Exists(Destination.Text) Then
            Close()
        Else
            MsgBox("Destination folder does not exist.")
        End If

    End Sub

    ''' <summary>
    ''' The new Checked value is not tested, so this runs on both checking and unchecking.
    ''' </summary>
    Private Sub Anytime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anytime.CheckedChanged

        LimitStart.Enabled = False
        LimitEnd.Enabled = False

    End Sub

    Private Sub SpecifiedTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecifiedTime.CheckedChanged
        LimitStart.Enabled = True
        LimitEnd.Enabled = True
        ' A blank list is given the full-day range, from midnight to the last hour.
        If LimitStart.Text = "" Then LimitStart.Text = "12 AM"
        If LimitEnd.Text = "" Then LimitEnd.Text = "11 PM"
    End Sub

    ''' <summary>
    ''' Enables the wait label and field on any change of WaitOn, checked or unchecked.
    ''' </summary>
    Private Sub WaitOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaitOn.CheckedChanged
        WaitLabel.Enabled = True
        WaitTime.Enabled = True
    End Sub

    ''' <summary>
    ''' Disables the wait label and field on any change of WaitOff, whether checked or unchecked.
    ''' </summary>
    Private Sub WaitOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaitOff.CheckedChanged
        WaitLabel.Enabled = False
        WaitTime.Enabled = False
    End Sub

    ''' <summary>
    ''' Explains why a small value for simultaneous downloads is suggested for the NumDownloads
    ''' setting.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        MsgBox("Since you're downloading maps while the computer is otherwise unused, often it's best to download fewer maps as fast as possible to ensure completion.  Therefore, often its advisable that you have fewer simultaneous downloads.")
    End Sub

    ''' <summary>
    ''' This also runs when Load sets the index, so Tag stays in step with the selection that btnOK
    ''' saves.
    ''' </summary>
    Private Sub LimitStart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitStart.SelectedIndexChanged
        LimitStart.Tag = TextToHour(LimitStart.Text)
    End Sub

    Private Sub LimitEnd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitEnd.SelectedIndexChanged
        LimitEnd.Tag = TextToHour(LimitEnd.Text)
    End Sub

    ''' <summary>
    ''' Converts a 12-hour label to a 24-hour number. For example, "12 AM" gives 0, "12 PM" gives 12
    ''' and "3 PM" gives 15. Unknown text also gives 0, the same as midnight.
    ''' </summary>
    Private Function TextToHour(ByVal Text As String) As Integer
        Select Case Text
            Case "12 AM"
                Return 0
            Case "1 AM"
                Return 1
            Case "2 AM"
                Return 2
            Case "3 AM"
                Return 3
            Case "4 AM"
                Return 4
            Case "5 AM"
                Return 5
            Case "6 AM"
                Return 6
            Case "7 AM"
                Return 7
            Case "8 AM"
                Return 8
            Case "9 AM"
                Return 9
            Case "10 AM"
                Return 10
            Case "11 AM"
                Return 11
            Case "12 PM"
                Return 12
            Case "1 PM"
                Return 13
            Case "2 PM"
                Return 14
            Case "3 PM"
                Return 15
            Case "4 PM"
                Return 16
            Case "5 PM"
                Return 17
            Case "6 PM"
                Return 18
            Case "7 PM"
                Return 19
            Case "8 PM"
                Return 20
            Case "9 PM"
                Return 21
            Case "10 PM"
                Return 22
            Case "11 PM"
                Return 23
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' The inverse of TextToHour. For example, 13 gives "1 PM". Numbers outside 0–23 give "12 AM".
    ''' </summary>
    Private Function HourToText(ByVal Hour As Integer) As String
        Select Case Hour
            Case 0
                Return "12 AM"
            Case 1
                Return "1 AM"
            Case 2
                Return "2 AM"
            Case 3
                Return "3 AM"
            Case 4
                Return "4 AM"
            Case 5
                Return "5 AM"
            Case 6
                Return "6 AM"
            Case 7
                Return "7 AM"
            Case 8
                Return "8 AM"
            Case 9
                Return "9 AM"
            Case 10
                Return "10 AM"
            Case 11
                Return "11 AM"
            Case 12
                Return "12 PM"
            Case 13
                Return "1 PM"
            Case 14
                Return "2 PM"
            Case 15
                Return "3 PM"
            Case 16
                Return "4 PM"
            Case 17
                Return "5 PM"
            Case 18
                Return "6 PM"
            Case 19
                Return "7 PM"
            Case 20
                Return "8 PM"
            Case 21
                Return "9 PM"
            Case 22
                Return "10 PM"
            Case 23
                Return "11 PM"
            Case Else
                Return "12 AM"
        End Select
    End Function

End Class
