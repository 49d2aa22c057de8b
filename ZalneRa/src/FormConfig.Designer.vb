<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Servername = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Email = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LimitStart = New System.Windows.Forms.ComboBox
        Me.LimitEnd = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.WaitLabel = New System.Windows.Forms.Label
        Me.WaitTime = New System.Windows.Forms.NumericUpDown
        Me.WaitOn = New System.Windows.Forms.RadioButton
        Me.WaitOff = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.SpecifiedTime = New System.Windows.Forms.RadioButton
        Me.Anytime = New System.Windows.Forms.RadioButton
        Me.Destination = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Missing = New System.Windows.Forms.RadioButton
        Me.NonMatching = New System.Windows.Forms.RadioButton
        Me.AutoExecute = New System.Windows.Forms.CheckBox
        Me.AutoUnzip = New System.Windows.Forms.CheckBox
        Me.NumDownloads = New System.Windows.Forms.NumericUpDown
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.WaitTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumDownloads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Servername
        '
        Me.Servername.Location = New System.Drawing.Point(88, 8)
        Me.Servername.Name = "Servername"
        Me.Servername.Size = New System.Drawing.Size(200, 20)
        Me.Servername.TabIndex = 0
        Me.Servername.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Host:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(48, 344)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(168, 344)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Cancel"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Donor E-Mail:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Email
        '
        Me.Email.Location = New System.Drawing.Point(88, 56)
        Me.Email.Name = "Email"
        Me.Email.Size = New System.Drawing.Size(200, 20)
        Me.Email.TabIndex = 5
        Me.Email.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.LimitStart, Me.LimitEnd, Me.Panel1, Me.Label3, Me.SpecifiedTime, Me.Anytime})
        Me.GroupBox1.Location = New System.Drawing.Point(32, 192)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 144)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Limitations"
        '
        'LimitStart
        '
        Me.LimitStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LimitStart.Items.AddRange(New Object() {"12 AM", "1 AM", "2 AM", "3 AM", "4 AM", "5 AM", "6 AM", "7 AM", "8 AM", "9 AM", "10 AM", "11 AM", "12 PM", "1 PM", "2 PM", "3 PM", "4 PM", "5 PM", "6 PM", "7 PM", "8 PM", "9 PM", "10 PM", "11 PM"})
        Me.LimitStart.Location = New System.Drawing.Point(16, 48)
        Me.LimitStart.Name = "LimitStart"
        Me.LimitStart.Size = New System.Drawing.Size(64, 21)
        Me.LimitStart.TabIndex = 6
        '
        'LimitEnd
        '
        Me.LimitEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LimitEnd.Items.AddRange(New Object() {"12 AM", "1 AM", "2 AM", "3 AM", "4 AM", "5 AM", "6 AM", "7 AM", "8 AM", "9 AM", "10 AM", "11 AM", "12 PM", "1 PM", "2 PM", "3 PM", "4 PM", "5 PM", "6 PM", "7 PM", "8 PM", "9 PM", "10 PM", "11 PM"})
        Me.LimitEnd.Location = New System.Drawing.Point(104, 48)
        Me.LimitEnd.Name = "LimitEnd"
        Me.LimitEnd.Size = New System.Drawing.Size(64, 21)
        Me.LimitEnd.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.WaitLabel, Me.WaitTime, Me.WaitOn, Me.WaitOff})
        Me.Panel1.Location = New System.Drawing.Point(8, 72)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(216, 64)
        Me.Panel1.TabIndex = 4
        '
        'WaitLabel
        '
        Me.WaitLabel.Location = New System.Drawing.Point(72, 40)
        Me.WaitLabel.Name = "WaitLabel"
        Me.WaitLabel.Size = New System.Drawing.Size(64, 24)
        Me.WaitLabel.TabIndex = 3
        Me.WaitLabel.Text = "Minutes"
        Me.WaitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WaitTime
        '
        Me.WaitTime.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.WaitTime.Location = New System.Drawing.Point(16, 40)
        Me.WaitTime.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.WaitTime.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.WaitTime.Name = "WaitTime"
        Me.WaitTime.Size = New System.Drawing.Size(48, 20)
        Me.WaitTime.TabIndex = 2
        Me.WaitTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'WaitOn
        '
        Me.WaitOn.Location = New System.Drawing.Point(0, 24)
        Me.WaitOn.Name = "WaitOn"
        Me.WaitOn.Size = New System.Drawing.Size(208, 16)
        Me.WaitOn.TabIndex = 1
        Me.WaitOn.Text = "Wait Before Downloading Files"
        '
        'WaitOff
        '
        Me.WaitOff.Checked = True
        Me.WaitOff.Location = New System.Drawing.Point(0, 8)
        Me.WaitOff.Name = "WaitOff"
        Me.WaitOff.Size = New System.Drawing.Size(208, 16)
        Me.WaitOff.TabIndex = 0
        Me.WaitOff.TabStop = True
        Me.WaitOff.Text = "Immidiately Start Downloading Files"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(80, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "And"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'SpecifiedTime
        '
        Me.SpecifiedTime.Location = New System.Drawing.Point(8, 32)
        Me.SpecifiedTime.Name = "SpecifiedTime"
        Me.SpecifiedTime.Size = New System.Drawing.Size(152, 16)
        Me.SpecifiedTime.TabIndex = 1
        Me.SpecifiedTime.Text = "Download Only Between"
        '
        'Anytime
        '
        Me.Anytime.Checked = True
        Me.Anytime.Location = New System.Drawing.Point(8, 16)
        Me.Anytime.Name = "Anytime"
        Me.Anytime.Size = New System.Drawing.Size(216, 16)
        Me.Anytime.TabIndex = 0
        Me.Anytime.TabStop = True
        Me.Anytime.Text = "Download Anytime Screensaver Starts"
        '
        'Destination
        '
        Me.Destination.Location = New System.Drawing.Point(88, 32)
        Me.Destination.Name = "Destination"
        Me.Destination.Size = New System.Drawing.Size(200, 20)
        Me.Destination.TabIndex = 7
        Me.Destination.Text = "c:\"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 24)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Destination:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Missing
        '
        Me.Missing.Location = New System.Drawing.Point(56, 104)
        Me.Missing.Name = "Missing"
        Me.Missing.Size = New System.Drawing.Size(192, 16)
        Me.Missing.TabIndex = 9
        Me.Missing.Text = "Download Only Missing Files"
        '
        'NonMatching
        '
        Me.NonMatching.Checked = True
        Me.NonMatching.Location = New System.Drawing.Point(56, 88)
        Me.NonMatching.Name = "NonMatching"
        Me.NonMatching.Size = New System.Drawing.Size(192, 16)
        Me.NonMatching.TabIndex = 10
        Me.NonMatching.TabStop = True
        Me.NonMatching.Text = "Download All Non-Matching Files"
        '
        'AutoExecute
        '
        Me.AutoExecute.Checked = True
        Me.AutoExecute.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoExecute.Location = New System.Drawing.Point(56, 128)
        Me.AutoExecute.Name = "AutoExecute"
        Me.AutoExecute.Size = New System.Drawing.Size(192, 16)
        Me.AutoExecute.TabIndex = 11
        Me.AutoExecute.Text = "Auto-Execute"
        '
        'AutoUnzip
        '
        Me.AutoUnzip.Checked = True
        Me.AutoUnzip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoUnzip.Location = New System.Drawing.Point(56, 144)
        Me.AutoUnzip.Name = "AutoUnzip"
        Me.AutoUnzip.Size = New System.Drawing.Size(192, 16)
        Me.AutoUnzip.TabIndex = 12
        Me.AutoUnzip.Text = "Auto-Unzip"
        '
        'NumDownloads
        '
        Me.NumDownloads.Location = New System.Drawing.Point(184, 168)
        Me.NumDownloads.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumDownloads.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumDownloads.Name = "NumDownloads"
        Me.NumDownloads.Size = New System.Drawing.Size(40, 20)
        Me.NumDownloads.TabIndex = 13
        Me.NumDownloads.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(232, 168)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 24)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "!"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Simultaneous Downloads"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FormConfig
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(298, 376)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.Button1, Me.NumDownloads, Me.AutoUnzip, Me.AutoExecute, Me.NonMatching, Me.Missing, Me.Label4, Me.Destination, Me.GroupBox1, Me.Email, Me.Label2, Me.BtnCancel, Me.btnOK, Me.Label1, Me.Servername})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormConfig"
        Me.Text = "MapTracker Screensaver Config"
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.WaitTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumDownloads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LimitEnd As System.Windows.Forms.ComboBox
    Friend WithEvents LimitStart As System.Windows.Forms.ComboBox
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents WaitTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents WaitOn As System.Windows.Forms.RadioButton
    Friend WithEvents Destination As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SpecifiedTime As System.Windows.Forms.RadioButton
    Friend WithEvents NonMatching As System.Windows.Forms.RadioButton
    Friend WithEvents WaitOff As System.Windows.Forms.RadioButton
    Friend WithEvents AutoExecute As System.Windows.Forms.CheckBox
    Friend WithEvents AutoUnzip As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumDownloads As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Missing As System.Windows.Forms.RadioButton
    Friend WithEvents Anytime As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Email As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Servername As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button

End Class
