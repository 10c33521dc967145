Partial Class fGALBERA_Options
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMapZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents pnIP As System.Windows.Forms.Panel
    Friend WithEvents txtExportPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtExportIP As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboExport As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkShowGPS As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboHemispere As System.Windows.Forms.ComboBox
    Friend WithEvents chkEnableMap As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtWaitTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboWAAS As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cboBaud As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboStopBit As System.Windows.Forms.ComboBox
    Friend WithEvents cboDatabit As System.Windows.Forms.ComboBox
    Friend WithEvents cboParity As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtMapZoom = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.chkEnableMap = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.pnIP = New System.Windows.Forms.Panel
        Me.txtExportPort = New System.Windows.Forms.NumericUpDown
        Me.txtExportIP = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboExport = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.cboWAAS = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtWaitTime = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.cboHemispere = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkShowGPS = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.cboBaud = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboStopBit = New System.Windows.Forms.ComboBox
        Me.cboDatabit = New System.Windows.Forms.ComboBox
        Me.cboParity = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        '
        'txtMapZoom
        '
        Me.txtMapZoom.Location = New System.Drawing.Point(96, 12)
        Me.txtMapZoom.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.txtMapZoom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtMapZoom.Size = New System.Drawing.Size(66, 20)
        Me.txtMapZoom.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(24, 14)
        Me.Label8.Size = New System.Drawing.Size(70, 16)
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Location = New System.Drawing.Point(2, 2)
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(210, 218)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.chkEnableMap)
        Me.TabPage4.Controls.Add(Me.Label2)
        Me.TabPage4.Controls.Add(Me.txtMapZoom)
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Size = New System.Drawing.Size(202, 192)
        Me.TabPage4.Text = "Map"
        '
        'chkEnableMap
        '
        Me.chkEnableMap.Location = New System.Drawing.Point(96, 46)
        Me.chkEnableMap.Size = New System.Drawing.Size(62, 18)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 46)
        Me.Label2.Size = New System.Drawing.Size(84, 18)
        Me.Label2.Text = "Auto-Update :"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 14)
        Me.Label1.Size = New System.Drawing.Size(70, 16)
        Me.Label1.Text = "Map Zoom :"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.pnIP)
        Me.TabPage5.Controls.Add(Me.cboExport)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Size = New System.Drawing.Size(202, 192)
        Me.TabPage5.Text = "Export"
        '
        'pnIP
        '
        Me.pnIP.BackColor = System.Drawing.SystemColors.Control
        Me.pnIP.Controls.Add(Me.txtExportPort)
        Me.pnIP.Controls.Add(Me.txtExportIP)
        Me.pnIP.Controls.Add(Me.Label7)
        Me.pnIP.Controls.Add(Me.Label6)
        Me.pnIP.Location = New System.Drawing.Point(26, 36)
        Me.pnIP.Size = New System.Drawing.Size(162, 60)
        '
        'txtExportPort
        '
        Me.txtExportPort.Location = New System.Drawing.Point(46, 34)
        Me.txtExportPort.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.txtExportPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtExportPort.Size = New System.Drawing.Size(78, 20)
        Me.txtExportPort.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtExportIP
        '
        Me.txtExportIP.Location = New System.Drawing.Point(46, 8)
        Me.txtExportIP.Size = New System.Drawing.Size(106, 22)
        Me.txtExportIP.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 36)
        Me.Label7.Size = New System.Drawing.Size(50, 16)
        Me.Label7.Text = "Port :"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(22, 12)
        Me.Label6.Size = New System.Drawing.Size(114, 14)
        Me.Label6.Text = "IP :"
        '
        'cboExport
        '
        Me.cboExport.Items.Add("Disable")
        Me.cboExport.Items.Add("File")
        Me.cboExport.Items.Add("TCP")
        Me.cboExport.Items.Add("File (kml)")
        Me.cboExport.Location = New System.Drawing.Point(59, 12)
        Me.cboExport.Size = New System.Drawing.Size(124, 22)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(7, 14)
        Me.Label5.Size = New System.Drawing.Size(52, 16)
        Me.Label5.Text = "Export :"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.cboWAAS)
        Me.TabPage6.Controls.Add(Me.Label11)
        Me.TabPage6.Controls.Add(Me.txtWaitTime)
        Me.TabPage6.Controls.Add(Me.Label10)
        Me.TabPage6.Controls.Add(Me.cboHemispere)
        Me.TabPage6.Controls.Add(Me.Label3)
        Me.TabPage6.Controls.Add(Me.chkShowGPS)
        Me.TabPage6.Controls.Add(Me.Label9)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Size = New System.Drawing.Size(202, 192)
        Me.TabPage6.Text = "Misc"
        '
        'cboWAAS
        '
        Me.cboWAAS.Items.Add("Default")
        Me.cboWAAS.Items.Add("Enable(Must Stop & Start)")
        Me.cboWAAS.Items.Add("Disable(Must Stop & Start)")
        Me.cboWAAS.Location = New System.Drawing.Point(56, 120)
        Me.cboWAAS.Size = New System.Drawing.Size(142, 22)
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(10, 122)
        Me.Label11.Size = New System.Drawing.Size(58, 18)
        Me.Label11.Text = "WAAS :"
        '
        'txtWaitTime
        '
        Me.txtWaitTime.Location = New System.Drawing.Point(102, 85)
        Me.txtWaitTime.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.txtWaitTime.Size = New System.Drawing.Size(70, 20)
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 86)
        Me.Label10.Size = New System.Drawing.Size(92, 18)
        Me.Label10.Text = "Connect Wait :"
        '
        'cboHemispere
        '
        Me.cboHemispere.Items.Add("East")
        Me.cboHemispere.Items.Add("West")
        Me.cboHemispere.Location = New System.Drawing.Point(92, 46)
        Me.cboHemispere.Size = New System.Drawing.Size(90, 22)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 48)
        Me.Label3.Size = New System.Drawing.Size(80, 18)
        Me.Label3.Text = "Hemisphere :"
        '
        'chkShowGPS
        '
        Me.chkShowGPS.Location = New System.Drawing.Point(114, 15)
        Me.chkShowGPS.Size = New System.Drawing.Size(76, 18)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 16)
        Me.Label9.Size = New System.Drawing.Size(102, 16)
        Me.Label9.Text = "Show GPS Data :"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(86, 228)
        Me.cmdOK.Size = New System.Drawing.Size(58, 22)
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(156, 228)
        Me.cmdCancel.Size = New System.Drawing.Size(58, 22)
        Me.cmdCancel.Text = "Cancel"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cboStopBit)
        Me.TabPage1.Controls.Add(Me.cboDatabit)
        Me.TabPage1.Controls.Add(Me.cboParity)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.cboBaud)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Size = New System.Drawing.Size(202, 192)
        Me.TabPage1.Text = "Port"
        '
        'cboBaud
        '
        Me.cboBaud.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cboBaud.Location = New System.Drawing.Point(76, 16)
        Me.cboBaud.Size = New System.Drawing.Size(112, 22)
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(32, 20)
        Me.Label4.Size = New System.Drawing.Size(82, 18)
        Me.Label4.Text = "Baud :"
        '
        'cboStopBit
        '
        Me.cboStopBit.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cboStopBit.Location = New System.Drawing.Point(76, 104)
        Me.cboStopBit.Size = New System.Drawing.Size(52, 22)
        '
        'cboDatabit
        '
        Me.cboDatabit.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cboDatabit.Location = New System.Drawing.Point(76, 76)
        Me.cboDatabit.Size = New System.Drawing.Size(52, 22)
        '
        'cboParity
        '
        Me.cboParity.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cboParity.Location = New System.Drawing.Point(76, 48)
        Me.cboParity.Size = New System.Drawing.Size(73, 22)
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.Location = New System.Drawing.Point(15, 108)
        Me.Label12.Size = New System.Drawing.Size(64, 16)
        Me.Label12.Text = "Stop bits:"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.Location = New System.Drawing.Point(15, 80)
        Me.Label13.Size = New System.Drawing.Size(66, 14)
        Me.Label13.Text = "Data bits:"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label14.Location = New System.Drawing.Point(33, 50)
        Me.Label14.Size = New System.Drawing.Size(48, 18)
        Me.Label14.Text = "Parity:"
        '
        'fGALBERA_Options
        '
        Me.ClientSize = New System.Drawing.Size(216, 253)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TabControl2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "fGALBERA_Options"

    End Sub
End Class
