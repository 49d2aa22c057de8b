Partial Public Class FormScreenSaver
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents StartupTimer As System.Windows.Forms.Timer
    Friend WithEvents WaitTimer As System.Windows.Forms.Timer
    Friend WithEvents Status4 As System.Windows.Forms.Label
    Friend WithEvents ColorTimer As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Status2 As System.Windows.Forms.Label
    Friend WithEvents Status3 As System.Windows.Forms.Label
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents Status1 As System.Windows.Forms.Label
    Friend WithEvents Status0 As System.Windows.Forms.Label
    Friend WithEvents StatusTimer As System.Windows.Forms.Timer
    Friend WithEvents Lists As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
    Friend WithEvents Destination As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ZipEngine As AxEvvoDor.AxEvvotraZIPCtrl
    Friend WithEvents FileList As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
    Friend WithEvents Host As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormScreenSaver))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Host = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Destination = New System.Windows.Forms.Label
        Me.Status = New System.Windows.Forms.Label
        Me.FileList = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
        Me.ZipEngine = New AxEvvoDor.AxEvvotraZIPCtrl
        Me.StartupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Lists = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
        Me.StatusTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Status0 = New System.Windows.Forms.Label
        Me.Status1 = New System.Windows.Forms.Label
        Me.Status3 = New System.Windows.Forms.Label
        Me.Status2 = New System.Windows.Forms.Label
        Me.ColorTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Status4 = New System.Windows.Forms.Label
        Me.WaitTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.FileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ZipEngine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lists, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Conneted To:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Host
        '
        Me.Host.BackColor = System.Drawing.Color.Black
        Me.Host.ForeColor = System.Drawing.Color.White
        Me.Host.Location = New System.Drawing.Point(96, 8)
        Me.Host.Name = "Host"
        Me.Host.Size = New System.Drawing.Size(256, 16)
        Me.Host.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Black
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Saving To:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Destination
        '
        Me.Destination.BackColor = System.Drawing.Color.Black
        Me.Destination.ForeColor = System.Drawing.Color.White
        Me.Destination.Location = New System.Drawing.Point(96, 24)
        Me.Destination.Name = "Destination"
        Me.Destination.Size = New System.Drawing.Size(408, 16)
        Me.Destination.TabIndex = 3
        '
        'Status
        '
        Me.Status.BackColor = System.Drawing.Color.Black
        Me.Status.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.ForeColor = System.Drawing.Color.White
        Me.Status.Location = New System.Drawing.Point(8, 40)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(344, 32)
        Me.Status.TabIndex = 4
        Me.Status.Text = "Starting"
        Me.Status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FileList
        '
        Me.FileList.DataSource = Nothing
        Me.FileList.Location = New System.Drawing.Point(8, 72)
        Me.FileList.Name = "FileList"
        Me.FileList.OcxState = CType(resources.GetObject("FileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FileList.Size = New System.Drawing.Size(344, 296)
        Me.FileList.TabIndex = 5
        '
        'ZipEngine
        '
        Me.ZipEngine.Enabled = True
        Me.ZipEngine.Location = New System.Drawing.Point(712, 392)
        Me.ZipEngine.Name = "ZipEngine"
        Me.ZipEngine.OcxState = CType(resources.GetObject("ZipEngine.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ZipEngine.Size = New System.Drawing.Size(32, 32)
        Me.ZipEngine.TabIndex = 6
        '
        'StartupTimer
        '
        Me.StartupTimer.Enabled = True
        '
        'Lists
        '
        Me.Lists.DataSource = Nothing
        Me.Lists.Location = New System.Drawing.Point(520, 48)
        Me.Lists.Name = "Lists"
        Me.Lists.OcxState = CType(resources.GetObject("Lists.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Lists.Size = New System.Drawing.Size(232, 320)
        Me.Lists.TabIndex = 7
        Me.Lists.Visible = False
        '
        'StatusTimer
        '
        Me.StatusTimer.Interval = 1000
        '
        'Status0
        '
        Me.Status0.BackColor = System.Drawing.Color.Black
        Me.Status0.ForeColor = System.Drawing.Color.White
        Me.Status0.Location = New System.Drawing.Point(8, 376)
        Me.Status0.Name = "Status0"
        Me.Status0.Size = New System.Drawing.Size(440, 16)
        Me.Status0.TabIndex = 8
        '
        'Status1
        '
        Me.Status1.BackColor = System.Drawing.Color.Black
        Me.Status1.ForeColor = System.Drawing.Color.White
        Me.Status1.Location = New System.Drawing.Point(8, 392)
        Me.Status1.Name = "Status1"
        Me.Status1.Size = New System.Drawing.Size(440, 16)
        Me.Status1.TabIndex = 9
        '
        'Status3
        '
        Me.Status3.BackColor = System.Drawing.Color.Black
        Me.Status3.ForeColor = System.Drawing.Color.White
        Me.Status3.Location = New System.Drawing.Point(8, 424)
        Me.Status3.Name = "Status3"
        Me.Status3.Size = New System.Drawing.Size(440, 16)
        Me.Status3.TabIndex = 11
        '
        'Status2
        '
        Me.Status2.BackColor = System.Drawing.Color.Black
        Me.Status2.ForeColor = System.Drawing.Color.White
        Me.Status2.Location = New System.Drawing.Point(8, 408)
        Me.Status2.Name = "Status2"
        Me.Status2.Size = New System.Drawing.Size(440, 16)
        Me.Status2.TabIndex = 10
        '
        'ColorTimer
        '
        Me.ColorTimer.Interval = 25
        '
        'Status4
        '
        Me.Status4.BackColor = System.Drawing.Color.Black
        Me.Status4.ForeColor = System.Drawing.Color.White
        Me.Status4.Location = New System.Drawing.Point(8, 440)
        Me.Status4.Name = "Status4"
        Me.Status4.Size = New System.Drawing.Size(440, 16)
        Me.Status4.TabIndex = 12
        '
        'FormScreenSaver
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(760, 464)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Status4, Me.Status3, Me.Status2, Me.Status1, Me.Status0, Me.Lists, Me.ZipEngine, Me.FileList, Me.Status, Me.Destination, Me.Label2, Me.Host, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormScreenSaver"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MapTracker Screen Saver"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.FileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ZipEngine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lists, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
