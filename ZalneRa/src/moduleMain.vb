Module moduleMain

    Public Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As IntPtr, ByVal fuWinIni As Integer) As IntPtr

    Public Declare Function ShowCursor Lib "user32" Alias "ShowCursor" (ByVal bShow As Integer) As IntPtr
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr

    Private Const SPI_SCREENSAVERRUNNING = 97
    Private Const SPI_GETSCREENSAVERRUNNING = 114

    <STAThread()> _
    Public Sub Main()

        Dim h As IntPtr
        Dim frmScreenSaver As FormScreenSaver
        Dim frmConfig As FormConfig
        Dim frmDefaultConfig As FormConfig

        Dim mode As String    '/s = full screen (-s)       (default)
        '/c = configuration  (-c)
        '/p = preview         (-p)
        Dim WindowName As String

        WindowName = "MapTracker Screen Saver"

        'The forms make blocking web requests; under Mono these never return on a thread that holds
        'the Windows Forms synchronization context, so the forms do without it
        WindowsFormsSynchronizationContext.AutoInstall = False

        'Check is the screen saver is already running
        h = FindWindow(Nothing, WindowName)
        If h <> IntPtr.Zero Then Exit Sub

        'Tells windows we're running (changes a systemwide flag)
        h = SystemParametersInfo(SPI_SCREENSAVERRUNNING, True, h, 0)

        'Get the specified mode
        mode = LCase(Left(Trim(Command()), 2))

        ' Preview and /a do nothing and the program ends; unknown or missing arguments open
        ' configuration.
        If mode = "/s" Or mode = "-s" Or mode = "s" Then
            'Display full screen
            frmScreenSaver = New FormScreenSaver 'Create a new instance of our form
            frmScreenSaver.ShowDialog()
        ElseIf mode = "/c" Or mode = "-c" Or mode = "c" Then
            'Display configuration
            frmConfig = New FormConfig 'Create a new instance of our form
            frmConfig.ShowDialog()
        ElseIf mode = "/p" Or mode = "-p" Or mode = "p" Or mode = "/a" Or mode = "-a" Or mode = "a" Then
        Else
            'Passed parameters are incorrect or not present,
            'display the configuration
            frmDefaultConfig = New FormConfig 'Create a new instance of our form
            frmDefaultConfig.ShowDialog()
        End If

        'Tells windows we're no longer running
        h = SystemParametersInfo(SPI_SCREENSAVERRUNNING, False, IntPtr.Zero, 0)

    End Sub

End Module
