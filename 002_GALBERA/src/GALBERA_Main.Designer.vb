Partial Class GALBERA_Main
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents prgMapStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnMap As System.Windows.Forms.Panel
    Friend WithEvents pnDebug As System.Windows.Forms.Panel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMap As System.Windows.Forms.MenuItem
    Friend WithEvents pnGPSControls As System.Windows.Forms.Panel
    Friend WithEvents txtNumSat As System.Windows.Forms.TextBox
    Friend WithEvents txtDirection As System.Windows.Forms.TextBox
    Friend WithEvents txtSpeed As System.Windows.Forms.TextBox
    Friend WithEvents txtAltitude As System.Windows.Forms.TextBox
    Friend WithEvents txtLongitude As System.Windows.Forms.TextBox
    Friend WithEvents txtLatitude As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnStartStop As System.Windows.Forms.Panel
    Friend WithEvents lblSerialPort As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnStrength3 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength2 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength1 As System.Windows.Forms.Panel
    Friend WithEvents pnSatalite As System.Windows.Forms.Panel
    Friend WithEvents lblSatSNR5 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum5 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR10 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum10 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR9 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum9 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR8 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum8 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR7 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum7 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR2 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum2 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR3 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum3 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR4 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum4 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR6 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum6 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR1 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum1 As System.Windows.Forms.Label
    Friend WithEvents pnStrength10 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength9 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength8 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength7 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength6 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength5 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength4 As System.Windows.Forms.Panel
    Friend WithEvents cmdGPSStartStop As System.Windows.Forms.Button
    Friend WithEvents mnuRefreshMap As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainMap As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbortLoad As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomIn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomOut As System.Windows.Forms.MenuItem
    Friend WithEvents cmdSatMinus As System.Windows.Forms.Button
    Friend WithEvents cmdSatAdd As System.Windows.Forms.Button
    Friend WithEvents mnuSatalite As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColdReset As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.prgMapStatus = New System.Windows.Forms.ProgressBar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pnMap = New System.Windows.Forms.Panel
        Me.pnDebug = New System.Windows.Forms.Panel
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuColdReset = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuDebug = New System.Windows.Forms.MenuItem
        Me.mnuMap = New System.Windows.Forms.MenuItem
        Me.mnuSatalite = New System.Windows.Forms.MenuItem
        Me.mnuMainMap = New System.Windows.Forms.MenuItem
        Me.mnuRefreshMap = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuAbortLoad = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuZoomIn = New System.Windows.Forms.MenuItem
        Me.mnuZoomOut = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuShowHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.pnGPSControls = New System.Windows.Forms.Panel
        Me.txtNumSat = New System.Windows.Forms.TextBox
        Me.txtDirection = New System.Windows.Forms.TextBox
        Me.txtSpeed = New System.Windows.Forms.TextBox
        Me.txtAltitude = New System.Windows.Forms.TextBox
        Me.txtLongitude = New System.Windows.Forms.TextBox
        Me.txtLatitude = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblSpeed = New System.Windows.Forms.Label
        Me.lblDirection = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.pnStartStop = New System.Windows.Forms.Panel
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.cmdGPSStartStop = New System.Windows.Forms.Button
        Me.lblSerialPort = New System.Windows.Forms.Label
        Me.pnStrength3 = New System.Windows.Forms.Panel
        Me.pnStrength2 = New System.Windows.Forms.Panel
        Me.pnStrength1 = New System.Windows.Forms.Panel
        Me.pnSatalite = New System.Windows.Forms.Panel
        Me.lblSatSNR5 = New System.Windows.Forms.Label
        Me.lblSatNum5 = New System.Windows.Forms.Label
        Me.lblSatSNR10 = New System.Windows.Forms.Label
        Me.lblSatNum10 = New System.Windows.Forms.Label
        Me.lblSatSNR9 = New System.Windows.Forms.Label
        Me.lblSatNum9 = New System.Windows.Forms.Label
        Me.lblSatSNR8 = New System.Windows.Forms.Label
        Me.lblSatNum8 = New System.Windows.Forms.Label
        Me.lblSatSNR7 = New System.Windows.Forms.Label
        Me.lblSatNum7 = New System.Windows.Forms.Label
        Me.lblSatSNR2 = New System.Windows.Forms.Label
        Me.lblSatNum2 = New System.Windows.Forms.Label
        Me.lblSatSNR3 = New System.Windows.Forms.Label
        Me.lblSatNum3 = New System.Windows.Forms.Label
        Me.lblSatSNR4 = New System.Windows.Forms.Label
        Me.lblSatNum4 = New System.Windows.Forms.Label
        Me.lblSatSNR6 = New System.Windows.Forms.Label
        Me.lblSatNum6 = New System.Windows.Forms.Label
        Me.lblSatSNR1 = New System.Windows.Forms.Label
        Me.lblSatNum1 = New System.Windows.Forms.Label
        Me.pnStrength10 = New System.Windows.Forms.Panel
        Me.pnStrength9 = New System.Windows.Forms.Panel
        Me.pnStrength8 = New System.Windows.Forms.Panel
        Me.pnStrength7 = New System.Windows.Forms.Panel
        Me.pnStrength6 = New System.Windows.Forms.Panel
        Me.pnStrength5 = New System.Windows.Forms.Panel
        Me.pnStrength4 = New System.Windows.Forms.Panel
        Me.cmdSatMinus = New System.Windows.Forms.Button
        Me.cmdSatAdd = New System.Windows.Forms.Button
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(32, 26)
        Me.ListBox1.Size = New System.Drawing.Size(142, 86)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 2)
        Me.Button2.Size = New System.Drawing.Size(62, 24)
        Me.Button2.Text = "Debug"
        Me.Button2.Visible = False
        '
        'prgMapStatus
        '
        Me.prgMapStatus.Location = New System.Drawing.Point(18, 108)
        Me.prgMapStatus.Maximum = 29
        Me.prgMapStatus.Size = New System.Drawing.Size(186, 10)
        Me.prgMapStatus.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(28, 24)
        Me.PictureBox1.Size = New System.Drawing.Size(108, 76)
        '
        'pnMap
        '
        Me.pnMap.Controls.Add(Me.PictureBox1)
        Me.pnMap.Controls.Add(Me.prgMapStatus)
        Me.pnMap.Location = New System.Drawing.Point(8, 66)
        Me.pnMap.Size = New System.Drawing.Size(232, 154)
        '
        'pnDebug
        '
        Me.pnDebug.Controls.Add(Me.ListBox1)
        Me.pnDebug.Location = New System.Drawing.Point(260, 66)
        Me.pnDebug.Size = New System.Drawing.Size(214, 124)
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuFile)
        Me.MainMenu1.MenuItems.Add(Me.mnuView)
        Me.MainMenu1.MenuItems.Add(Me.mnuMainMap)
        Me.MainMenu1.MenuItems.Add(Me.mnuHelp)
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.Add(Me.mnuColdReset)
        Me.mnuFile.MenuItems.Add(Me.MenuItem4)
        Me.mnuFile.MenuItems.Add(Me.mnuOptions)
        Me.mnuFile.MenuItems.Add(Me.MenuItem3)
        Me.mnuFile.MenuItems.Add(Me.mnuExit)
        Me.mnuFile.Text = "&File"
        '
        'mnuColdReset
        '
        Me.mnuColdReset.Enabled = False
        Me.mnuColdReset.Text = "Cold Start"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'mnuOptions
        '
        Me.mnuOptions.Text = "&Options..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.MenuItems.Add(Me.mnuDebug)
        Me.mnuView.MenuItems.Add(Me.mnuMap)
        Me.mnuView.MenuItems.Add(Me.mnuSatalite)
        Me.mnuView.Text = "&View"
        '
        'mnuDebug
        '
        Me.mnuDebug.Checked = True
        Me.mnuDebug.Text = "&GPS Log"
        '
        'mnuMap
        '
        Me.mnuMap.Text = "&Map"
        '
        'mnuSatalite
        '
        Me.mnuSatalite.Text = "&Satalite"
        '
        'mnuMainMap
        '
        Me.mnuMainMap.MenuItems.Add(Me.mnuRefreshMap)
        Me.mnuMainMap.MenuItems.Add(Me.MenuItem1)
        Me.mnuMainMap.MenuItems.Add(Me.mnuAbortLoad)
        Me.mnuMainMap.MenuItems.Add(Me.MenuItem5)
        Me.mnuMainMap.MenuItems.Add(Me.mnuZoomIn)
        Me.mnuMainMap.MenuItems.Add(Me.mnuZoomOut)
        Me.mnuMainMap.Text = "Map"
        '
        'mnuRefreshMap
        '
        Me.mnuRefreshMap.Text = "&Refresh Map (F5)"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuAbortLoad
        '
        Me.mnuAbortLoad.Text = "&Abort Load"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "-"
        '
        'mnuZoomIn
        '
        Me.mnuZoomIn.Text = "Zoom &In (F1)"
        '
        'mnuZoomOut
        '
        Me.mnuZoomOut.Text = "Zoom &Out (F3)"
        '
        'mnuHelp
        '
        Me.mnuHelp.MenuItems.Add(Me.mnuShowHelp)
        Me.mnuHelp.MenuItems.Add(Me.mnuAbout)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuShowHelp
        '
        Me.mnuShowHelp.Text = "&Key Commands..."
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "&About..."
        '
        'pnGPSControls
        '
        Me.pnGPSControls.Controls.Add(Me.txtNumSat)
        Me.pnGPSControls.Controls.Add(Me.txtDirection)
        Me.pnGPSControls.Controls.Add(Me.txtSpeed)
        Me.pnGPSControls.Controls.Add(Me.txtAltitude)
        Me.pnGPSControls.Controls.Add(Me.txtLongitude)
        Me.pnGPSControls.Controls.Add(Me.txtLatitude)
        Me.pnGPSControls.Controls.Add(Me.Label1)
        Me.pnGPSControls.Controls.Add(Me.Label2)
        Me.pnGPSControls.Controls.Add(Me.Label3)
        Me.pnGPSControls.Controls.Add(Me.lblSpeed)
        Me.pnGPSControls.Controls.Add(Me.lblDirection)
        Me.pnGPSControls.Controls.Add(Me.Label4)
        Me.pnGPSControls.Location = New System.Drawing.Point(272, 200)
        Me.pnGPSControls.Size = New System.Drawing.Size(244, 84)
        '
        'txtNumSat
        '
        Me.txtNumSat.Location = New System.Drawing.Point(164, 56)
        Me.txtNumSat.ReadOnly = True
        Me.txtNumSat.Size = New System.Drawing.Size(74, 22)
        Me.txtNumSat.Text = ""
        '
        'txtDirection
        '
        Me.txtDirection.Location = New System.Drawing.Point(84, 56)
        Me.txtDirection.ReadOnly = True
        Me.txtDirection.Size = New System.Drawing.Size(74, 22)
        Me.txtDirection.Text = ""
        '
        'txtSpeed
        '
        Me.txtSpeed.Location = New System.Drawing.Point(6, 56)
        Me.txtSpeed.ReadOnly = True
        Me.txtSpeed.Size = New System.Drawing.Size(74, 22)
        Me.txtSpeed.Text = ""
        '
        'txtAltitude
        '
        Me.txtAltitude.Location = New System.Drawing.Point(164, 18)
        Me.txtAltitude.ReadOnly = True
        Me.txtAltitude.Size = New System.Drawing.Size(74, 22)
        Me.txtAltitude.Text = ""
        '
        'txtLongitude
        '
        Me.txtLongitude.Location = New System.Drawing.Point(6, 18)
        Me.txtLongitude.ReadOnly = True
        Me.txtLongitude.Size = New System.Drawing.Size(74, 22)
        Me.txtLongitude.Text = ""
        '
        'txtLatitude
        '
        Me.txtLatitude.Location = New System.Drawing.Point(84, 18)
        Me.txtLatitude.ReadOnly = True
        Me.txtLatitude.Size = New System.Drawing.Size(74, 22)
        Me.txtLatitude.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(84, 2)
        Me.Label1.Size = New System.Drawing.Size(74, 16)
        Me.Label1.Text = "Latitude :"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 2)
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.Text = "Longitude :"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(164, 2)
        Me.Label3.Size = New System.Drawing.Size(62, 16)
        Me.Label3.Text = "Altitude :"
        '
        'lblSpeed
        '
        Me.lblSpeed.Location = New System.Drawing.Point(6, 42)
        Me.lblSpeed.Size = New System.Drawing.Size(54, 16)
        Me.lblSpeed.Text = "Speed :"
        '
        'lblDirection
        '
        Me.lblDirection.Location = New System.Drawing.Point(84, 42)
        Me.lblDirection.Size = New System.Drawing.Size(74, 16)
        Me.lblDirection.Text = "Direction :"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(164, 42)
        Me.Label4.Size = New System.Drawing.Size(74, 16)
        Me.Label4.Text = "# Satalites :"
        '
        'pnStartStop
        '
        Me.pnStartStop.Controls.Add(Me.NumericUpDown1)
        Me.pnStartStop.Controls.Add(Me.cmdGPSStartStop)
        Me.pnStartStop.Controls.Add(Me.Button2)
        Me.pnStartStop.Controls.Add(Me.lblSerialPort)
        Me.pnStartStop.Location = New System.Drawing.Point(8, 30)
        Me.pnStartStop.Size = New System.Drawing.Size(230, 30)
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(77, 6)
        Me.NumericUpDown1.Size = New System.Drawing.Size(58, 20)
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmdGPSStartStop
        '
        Me.cmdGPSStartStop.Location = New System.Drawing.Point(157, 4)
        Me.cmdGPSStartStop.Size = New System.Drawing.Size(68, 24)
        Me.cmdGPSStartStop.Text = "Start"
        '
        'lblSerialPort
        '
        Me.lblSerialPort.Location = New System.Drawing.Point(5, 8)
        Me.lblSerialPort.Size = New System.Drawing.Size(70, 16)
        Me.lblSerialPort.Text = "Serial Port :"
        '
        'pnStrength3
        '
        Me.pnStrength3.BackColor = System.Drawing.Color.Black
        Me.pnStrength3.Location = New System.Drawing.Point(59, 48)
        Me.pnStrength3.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength2
        '
        Me.pnStrength2.BackColor = System.Drawing.Color.Black
        Me.pnStrength2.Location = New System.Drawing.Point(36, 48)
        Me.pnStrength2.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength1
        '
        Me.pnStrength1.BackColor = System.Drawing.Color.Black
        Me.pnStrength1.Location = New System.Drawing.Point(13, 48)
        Me.pnStrength1.Size = New System.Drawing.Size(12, 54)
        '
        'pnSatalite
        '
        Me.pnSatalite.BackColor = System.Drawing.Color.Silver
        Me.pnSatalite.Controls.Add(Me.cmdSatAdd)
        Me.pnSatalite.Controls.Add(Me.cmdSatMinus)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR5)
        Me.pnSatalite.Controls.Add(Me.lblSatNum5)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR10)
        Me.pnSatalite.Controls.Add(Me.lblSatNum10)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR9)
        Me.pnSatalite.Controls.Add(Me.lblSatNum9)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR8)
        Me.pnSatalite.Controls.Add(Me.lblSatNum8)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR7)
        Me.pnSatalite.Controls.Add(Me.lblSatNum7)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR2)
        Me.pnSatalite.Controls.Add(Me.lblSatNum2)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR3)
        Me.pnSatalite.Controls.Add(Me.lblSatNum3)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR4)
        Me.pnSatalite.Controls.Add(Me.lblSatNum4)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR6)
        Me.pnSatalite.Controls.Add(Me.lblSatNum6)
        Me.pnSatalite.Controls.Add(Me.lblSatSNR1)
        Me.pnSatalite.Controls.Add(Me.lblSatNum1)
        Me.pnSatalite.Controls.Add(Me.pnStrength10)
        Me.pnSatalite.Controls.Add(Me.pnStrength9)
        Me.pnSatalite.Controls.Add(Me.pnStrength8)
        Me.pnSatalite.Controls.Add(Me.pnStrength7)
        Me.pnSatalite.Controls.Add(Me.pnStrength6)
        Me.pnSatalite.Controls.Add(Me.pnStrength5)
        Me.pnSatalite.Controls.Add(Me.pnStrength4)
        Me.pnSatalite.Controls.Add(Me.pnStrength3)
        Me.pnSatalite.Controls.Add(Me.pnStrength2)
        Me.pnSatalite.Controls.Add(Me.pnStrength1)
        Me.pnSatalite.Location = New System.Drawing.Point(16, 252)
        Me.pnSatalite.Size = New System.Drawing.Size(244, 126)
        '
        'lblSatSNR5
        '
        Me.lblSatSNR5.Location = New System.Drawing.Point(101, 26)
        Me.lblSatSNR5.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR5.Text = "XX"
        '
        'lblSatNum5
        '
        Me.lblSatNum5.Location = New System.Drawing.Point(102, 106)
        Me.lblSatNum5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum5.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum5.Text = "XX"
        '
        'lblSatSNR10
        '
        Me.lblSatSNR10.Location = New System.Drawing.Point(216, 26)
        Me.lblSatSNR10.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR10.Text = "XX"
        '
        'lblSatNum10
        '
        Me.lblSatNum10.Location = New System.Drawing.Point(218, 106)
        Me.lblSatNum10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum10.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum10.Text = "XX"
        '
        'lblSatSNR9
        '
        Me.lblSatSNR9.Location = New System.Drawing.Point(193, 26)
        Me.lblSatSNR9.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR9.Text = "XX"
        '
        'lblSatNum9
        '
        Me.lblSatNum9.Location = New System.Drawing.Point(194, 106)
        Me.lblSatNum9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum9.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum9.Text = "XX"
        '
        'lblSatSNR8
        '
        Me.lblSatSNR8.Location = New System.Drawing.Point(170, 26)
        Me.lblSatSNR8.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR8.Text = "XX"
        '
        'lblSatNum8
        '
        Me.lblSatNum8.Location = New System.Drawing.Point(172, 106)
        Me.lblSatNum8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum8.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum8.Text = "XX"
        '
        'lblSatSNR7
        '
        Me.lblSatSNR7.Location = New System.Drawing.Point(147, 26)
        Me.lblSatSNR7.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR7.Text = "XX"
        '
        'lblSatNum7
        '
        Me.lblSatNum7.Location = New System.Drawing.Point(148, 106)
        Me.lblSatNum7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum7.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum7.Text = "XX"
        '
        'lblSatSNR2
        '
        Me.lblSatSNR2.Location = New System.Drawing.Point(32, 26)
        Me.lblSatSNR2.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR2.Text = "XX"
        '
        'lblSatNum2
        '
        Me.lblSatNum2.Location = New System.Drawing.Point(34, 106)
        Me.lblSatNum2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum2.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum2.Text = "XX"
        '
        'lblSatSNR3
        '
        Me.lblSatSNR3.Location = New System.Drawing.Point(55, 26)
        Me.lblSatSNR3.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR3.Text = "XX"
        '
        'lblSatNum3
        '
        Me.lblSatNum3.Location = New System.Drawing.Point(56, 106)
        Me.lblSatNum3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum3.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum3.Text = "XX"
        '
        'lblSatSNR4
        '
        Me.lblSatSNR4.Location = New System.Drawing.Point(78, 26)
        Me.lblSatSNR4.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR4.Text = "XX"
        '
        'lblSatNum4
        '
        Me.lblSatNum4.Location = New System.Drawing.Point(80, 106)
        Me.lblSatNum4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum4.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum4.Text = "XX"
        '
        'lblSatSNR6
        '
        Me.lblSatSNR6.Location = New System.Drawing.Point(124, 26)
        Me.lblSatSNR6.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR6.Text = "XX"
        '
        'lblSatNum6
        '
        Me.lblSatNum6.Location = New System.Drawing.Point(126, 106)
        Me.lblSatNum6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum6.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum6.Text = "XX"
        '
        'lblSatSNR1
        '
        Me.lblSatSNR1.Location = New System.Drawing.Point(9, 26)
        Me.lblSatSNR1.Size = New System.Drawing.Size(20, 16)
        Me.lblSatSNR1.Text = "XX"
        '
        'lblSatNum1
        '
        Me.lblSatNum1.Location = New System.Drawing.Point(10, 106)
        Me.lblSatNum1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSatNum1.Size = New System.Drawing.Size(20, 16)
        Me.lblSatNum1.Text = "XX"
        '
        'pnStrength10
        '
        Me.pnStrength10.BackColor = System.Drawing.Color.Black
        Me.pnStrength10.Location = New System.Drawing.Point(220, 48)
        Me.pnStrength10.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength9
        '
        Me.pnStrength9.BackColor = System.Drawing.Color.Black
        Me.pnStrength9.Location = New System.Drawing.Point(197, 48)
        Me.pnStrength9.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength8
        '
        Me.pnStrength8.BackColor = System.Drawing.Color.Black
        Me.pnStrength8.Location = New System.Drawing.Point(174, 48)
        Me.pnStrength8.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength7
        '
        Me.pnStrength7.BackColor = System.Drawing.Color.Black
        Me.pnStrength7.Location = New System.Drawing.Point(151, 48)
        Me.pnStrength7.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength6
        '
        Me.pnStrength6.BackColor = System.Drawing.Color.Black
        Me.pnStrength6.Location = New System.Drawing.Point(128, 48)
        Me.pnStrength6.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength5
        '
        Me.pnStrength5.BackColor = System.Drawing.Color.Black
        Me.pnStrength5.Location = New System.Drawing.Point(105, 48)
        Me.pnStrength5.Size = New System.Drawing.Size(12, 54)
        '
        'pnStrength4
        '
        Me.pnStrength4.BackColor = System.Drawing.Color.Black
        Me.pnStrength4.Location = New System.Drawing.Point(82, 48)
        Me.pnStrength4.Size = New System.Drawing.Size(12, 54)
        '
        'cmdSatMinus
        '
        Me.cmdSatMinus.Location = New System.Drawing.Point(206, 0)
        Me.cmdSatMinus.Size = New System.Drawing.Size(36, 14)
        Me.cmdSatMinus.Text = "->"
        '
        'cmdSatAdd
        '
        Me.cmdSatAdd.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdSatAdd.Location = New System.Drawing.Point(2, 0)
        Me.cmdSatAdd.Size = New System.Drawing.Size(36, 14)
        Me.cmdSatAdd.Text = "<-"
        '
        'GALBERA_Main
        '
        Me.ClientSize = New System.Drawing.Size(524, 735)
        Me.Controls.Add(Me.pnSatalite)
        Me.Controls.Add(Me.pnMap)
        Me.Controls.Add(Me.pnStartStop)
        Me.Controls.Add(Me.pnGPSControls)
        Me.Controls.Add(Me.pnDebug)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
