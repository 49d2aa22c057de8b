Imports System.IO
Imports System.Reflection
Imports Xunit

' The forms share one message loop and one settings store: run the tests one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestSupport

    ' Tests run in their own folder, which holds the folder "c:" for the program's c:\mtss.log.
    Public ReadOnly Workspace As String = CreateWorkspace()

    Private Function CreateWorkspace() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "zalnera-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Folder, "c:"))
        Return Folder
    End Function

    Public ReadOnly Property LogText As String
        Get
            Dim Log As String = Path.Combine(Workspace, "c:", "mtss.log")
            Return If(File.Exists(Log), File.ReadAllText(Log), "")
        End Get
    End Property

    Public Function NewFolder() As String
        Dim Folder As String = Path.Combine(Workspace, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ' Every test starts in the workspace, with no saved settings, and opens its forms as Main does:
    ' without the Windows Forms synchronization context.
    Public Sub BeginTest()
        Directory.SetCurrentDirectory(Workspace)
        WindowsFormsSynchronizationContext.AutoInstall = False
        Try
            DeleteSetting("ZalneRa")
        Catch Missing As ArgumentException
        End Try
    End Sub

    Public Function Setting(ByVal Name As String) As String
        Return GetSetting("ZalneRa", "Settings", Name, "")
    End Function

    ' Saves the settings through the configuration dialog, as a user would.
    Public Sub Configure(ByVal Host As String, ByVal Destination As String)
        Using Config As New FormConfig
            Config.Show()
            Config.Servername.Text = Host
            Config.Destination.Text = Destination
            Config.btnOK.PerformClick()
        End Using
    End Sub

    ' Runs the message loop until the condition holds or the seconds run out.
    Public Function Pump(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 20) As Boolean
        Dim Until As DateTime = DateTime.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            If Condition() Then Return True
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < Until
        Return Condition()
    End Function

    Public Sub PumpFor(ByVal Seconds As Double)
        Pump(Function() False, Seconds)
    End Sub

    Public Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target)
    End Function

    Public Sub SetMember(ByVal Target As Object, ByVal Name As String, ByVal Value As Object)
        Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Target, Value)
    End Sub

    Public Function CallPrivate(ByVal Target As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Return Target.GetType().GetMethod(Name, Flags).Invoke(Target, Args)
    End Function

    ' Closes every form that opens while Action runs (message boxes among them) and returns the
    ' texts each one showed.
    Public Function DialogsDuring(ByVal Action As Action) As List(Of String)
        Dim Before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim Seen As New List(Of String)
        Dim Closer As New Timer With {.Interval = 200}
        AddHandler Closer.Tick, Sub()
                                    For Each Dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If Before.Contains(Dialog) Then Continue For
                                        Dim Message As FieldInfo = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                        Seen.Add(If(Message Is Nothing, Dialog.Text, CStr(Message.GetValue(Dialog))))
                                        Dialog.Close()
                                    Next
                                End Sub
        Closer.Start()
        Try
            Action()
        Finally
            Closer.Stop()
        End Try
        Return Seen
    End Function

    ' Runs the program as a user would, and reports whether it ended within the seconds given.
    Public Function ProgramEnds(ByVal Arguments As String, ByVal Seconds As Double) As Boolean
        Dim Program As String = Path.Combine(Path.GetDirectoryName(GetType(FormConfig).Assembly.Location), "ZalneRa.exe")
        Using Run As Process = Process.Start(New ProcessStartInfo("mono", """" & Program & """ " & Arguments) With {.UseShellExecute = False})
            Dim Ended As Boolean = Pump(Function() Run.HasExited, Seconds)
            If Not Ended Then Run.Kill()
            Return Ended AndAlso Run.ExitCode = 0
        End Using
    End Function

End Module
