Imports System.IO

''' <summary>
''' One test a job of the main window, used as a new user would.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub MainWindowOpensInLogViewWithSavedPort()
        Using h As New Harness()
            ' Options are saved before Open so the form's load sees them. The Harness constructor
            ' has already deleted any settings file, so every other field is at its default.
            Harness.SaveOptions(Sub(o) o.pnComPort = 3)
            Dim f As GALBERA_Main = h.Open()
            Assert.Equal("GALBERA v1.0", f.Text)
            ' 3D is a Decimal literal, matching the type of NumericUpDown.Value so that
            ' Assert.Equal compares like with like.
            Assert.Equal(3D, f.NumericUpDown1.Value)
            Assert.True(f.pnDebug.Visible)
            Assert.True(f.mnuDebug.Checked)
            Assert.False(f.mnuMainMap.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StartShowsReceiverStatusAndStopReturnsToStart()
        Using h As New Harness()
            ' StartReceiver(2) lets two GGA sentences without a fix through ahead of the fixed
            ' ones, giving the track a stretch in which Yellow can be seen before Green.
            h.StartReceiver(2)
            Dim f As GALBERA_Main = h.Open()
            Dim oStart As Color = f.BackColor
            f.cmdGPSStartStop.PerformClick()
            Assert.Equal("Stop", f.cmdGPSStartStop.Text)
            ' Blue is checked right after the click, with no wait, so the click itself must set
            ' it; Yellow and Green come later from posted UI work, hence WaitFor.
            Assert.Equal(Color.Blue, f.BackColor)
            Assert.True(Harness.WaitFor(Function() f.BackColor = Color.Yellow))
            Assert.True(Harness.WaitFor(Function() f.BackColor = Color.Green), "green")
            f.cmdGPSStartStop.PerformClick()
            ' The failure message carries the button's text, so a timeout shows which state the
            ' button was left in.
            Assert.True(Harness.WaitFor(Function() f.cmdGPSStartStop.Text = "Start"), "start " & f.cmdGPSStartStop.Text)
            ' Stopping must restore the colour captured before Start, not some fixed colour.
            Assert.Equal(oStart, f.BackColor)
            Assert.True(Harness.WaitFor(Function() h.LogHas("GpsCommState:Stopped")))
        End Using
    End Sub

    <Fact>
    Public Sub PortThatCannotOpenIsLoggedAndButtonReturnsToStart()
        Using h As New Harness()
            ' COM9 points at a path that is never created, so opening the port fails. The test
            ' expects an 'Error:' log entry and the button back at 'Start'.
            Environment.SetEnvironmentVariable("COM9", Path.Combine(h.WorkDir, "missing"))
            Dim f As GALBERA_Main = h.Open()
            f.NumericUpDown1.Value = 9
            f.cmdGPSStartStop.PerformClick()
            Assert.True(Harness.WaitFor(Function() f.cmdGPSStartStop.Text = "Start"))
            Assert.True(h.LogHas("Error:"))
        End Using
    End Sub

    <Fact>
    Public Sub ReceiverDataIsShown()
        Using h As New Harness()
            ' With the longitude factor saved as -1, the shown longitude is expected to begin
            ' '-122.'.
            Harness.SaveOptions(Sub(o) o.pnLongitudeFactor = -1)
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            f.cmdGPSStartStop.PerformClick()
            ' The test waits until all three boxes are filled, then checks every shown value once.
            Assert.True(Harness.WaitFor(Function() f.txtLongitude.Text <> "" AndAlso f.txtSpeed.Text <> "" AndAlso f.txtNumSat.Text <> ""))
            Assert.StartsWith("-122.", f.txtLongitude.Text)
            Assert.StartsWith("45.5", f.txtLatitude.Text)
            Assert.NotEqual("", f.txtAltitude.Text)
            Assert.Contains(f.txtDirection.Text, {"N", "NE", "E", "SE", "S", "SW", "W", "NW"})
            ' The satellite box must read as three colon-separated numbers whose last is 12, e.g.
            ' '7:9:12'.
            Assert.Matches("^\d+:\d+:12$", f.txtNumSat.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LogShowsStatesAndRawSentencesNewestFirstAndEnterShowsEntry()
        Using h As New Harness()
            ' ShowGPSData is turned on so that raw $GP sentences are written to the log along with
            ' the state entries.
            Harness.SaveOptions(Sub(o) o.pbolShowGPSData = True)
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            f.cmdGPSStartStop.PerformClick()
            Assert.True(Harness.WaitFor(Function() h.LogHas("$GPGGA")))
            Dim oItems As List(Of String) = h.Log()
            ' The log is newest first, so a smaller index means a later entry: Running must follow
            ' Opening, and the newest $GP sentence must follow Running.
            Dim nRunning As Integer = oItems.IndexOf("GpsCommState:Running")
            Assert.True(nRunning < oItems.IndexOf("GpsCommState:Opening"))
            Assert.True(oItems.FindIndex(Function(s) s.StartsWith("$GP")) < nRunning)

            f.ListBox1.SelectedIndex = nRunning
            Dim sShown As String = ""
            ' The dialog hook is armed before the call, because the call opens a modal box and
            ' blocks until it closes; the hook's timer runs inside that box's message loop.
            Harness.OnNextDialog(Sub(d) sShown = Harness.TextsOf(d))
            ' The handler is invoked by name through reflection, with an Enter KeyEventArgs in
            ' place of real keyboard input.
            h.CallForm("ListBox1_KeyUp", f.ListBox1, New KeyEventArgs(Keys.Enter))
            Assert.Contains("GpsCommState:Running", sShown)
        End Using
    End Sub

    <Fact>
    Public Sub SataliteViewShowsTenBarsAndScrolls()
        Using h As New Harness()
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            ' Switching to the satellite view must show its panel and hide the log panel.
            f.mnuSatalite.PerformClick()
            Assert.True(f.pnSatalite.Visible)
            Assert.False(f.pnDebug.Visible)
            f.cmdGPSStartStop.PerformClick()
            ' The track's data puts satellite 2 in slot 1, 26 in slot 10 and SNR 14 on the first
            ' bar, whose height must then exceed the 1-pixel minimum.
            Assert.True(Harness.WaitFor(Function() f.lblSatNum1.Text = "2"))
            Assert.Equal("26", f.lblSatNum10.Text)
            Assert.Equal("14", f.lblSatSNR1.Text)
            Assert.True(f.pnStrength1.Height > 1)
            For nSat As Integer = 1 To 10
                ' The ten labels are read through Field by their private names. Each one's bottom
                ' edge must lie within one label height of the panel's client bottom.
                Dim oNum As Label = h.Field("_lblSatNum" & nSat)
                Assert.InRange(f.pnSatalite.ClientSize.Height - oNum.Bottom, 0, oNum.Height)
            Next
            Assert.InRange(f.lblSatSNR1.Top, 0, f.pnSatalite.ClientSize.Height - f.lblSatSNR1.Height)
            ' One minus click moves slot 1 from 2 to 5 and slot 10 from 26 to 27.
            f.cmdSatMinus.PerformClick()
            Assert.Equal("5", f.lblSatNum1.Text)
            Assert.Equal("27", f.lblSatNum10.Text)
            f.cmdSatMinus.PerformClick()
            f.cmdSatMinus.PerformClick()
            ' After three minus clicks, slot 10 is past the end of the list, so it shows 'XX' with
            ' a 1-pixel bar.
            Assert.Equal("XX", f.lblSatNum10.Text)
            Assert.Equal(1, f.pnStrength10.Height)
            ' Four add clicks, one more than the three minus clicks, must stop at the start,
            ' leaving slot 1 at 2 again.
            For nClick As Integer = 1 To 4
                f.cmdSatAdd.PerformClick()
            Next
            Assert.Equal("2", f.lblSatNum1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WaasIsSentOnceAfterEachStart()
        Using h As New Harness()
            Harness.SaveOptions(Sub(o) o.penuWAAS = GALBERA_Options.eWAASState.eWAASState_Enable)
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            ' Two full start/stop cycles. After cycle n, the receiver's printed count of the given
            ' sentence must equal n, so each Start sends it exactly once.
            For nStart As Integer = 1 To 2
                f.cmdGPSStartStop.PerformClick()
                Assert.True(Harness.WaitFor(Function() f.BackColor = Color.Green))
                ' The pause keeps the receiver running for a while after the green colour before
                ' Stop.
                Harness.Pump(2500)
                f.cmdGPSStartStop.PerformClick()
                Assert.True(Harness.WaitFor(Function() f.cmdGPSStartStop.Text = "Start"))
                Assert.True(Harness.WaitFor(Function() h.ReceiverCount("$PSRF151,01*0f") = nStart))
            Next
            Assert.Equal(2, h.Log().FindAll(Function(s) s = "Sending WAAS ON").Count)
            Assert.True(h.ReceiverCount("$PNMRX114,1,1*6D") > 0)
        End Using
    End Sub

    <Fact>
    Public Sub ExportFollowsOptionsToCsvKmlAndTcp()
        Using h As New Harness()
            Harness.SaveOptions(Sub(o) o.penuExportType = GALBERA_Options.eExportType.eExportType_File)
            ' The listener takes a random port from 9000 to 9998 and starts before the program, so
            ' it is already listening when TCP export is chosen.
            Dim oListener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 9000 + New Random().Next(999))
            oListener.Start()
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            f.cmdGPSStartStop.PerformClick()
            ' The test waits for exactly one CSV export file holding the header and at least two
            ' data rows.
            Assert.True(Harness.WaitFor(Function() h.ExportFiles("*GPS-*.txt").Length = 1 AndAlso File.ReadAllLines(h.ExportFiles("*GPS-*.txt")(0)).Length >= 3))
            Dim aryCsv() As String = File.ReadAllLines(h.ExportFiles("*GPS-*.txt")(0))
            Assert.Equal("Time,Longitude,Latitude,Alt", aryCsv(0))
            ' Each row holds a 14-digit timestamp, a longitude, a latitude and an altitude.
            Assert.Matches("^\d{14},-?122\.\d+,45\.\d+,[\d.]+$", aryCsv(1))

            Harness.OnNextDialog(Sub(d)
                                     ' Index 3 is FileKML in eExportType's order. OK applies it
                                     ' while tracking is still running, and a .kml file must then
                                     ' appear.
                                     CType(d, fGALBERA_Options).cboExport.SelectedIndex = 3
                                     CType(d, fGALBERA_Options).cmdOK.PerformClick()
                                 End Sub)
            f.mnuOptions.PerformClick()
            Assert.True(Harness.WaitFor(Function() h.ExportFiles("*GPS-*.kml").Length = 1))

            Dim nPort As Integer = CType(oListener.LocalEndpoint, System.Net.IPEndPoint).Port
            Harness.OnNextDialog(Sub(d)
                                     Dim o As fGALBERA_Options = d
                                     o.cboExport.SelectedIndex = 2
                                     o.txtExportIP.Text = "127.0.0.1"
                                     o.txtExportPort.Value = nPort
                                     o.cmdOK.PerformClick()
                                 End Sub)
            f.mnuOptions.PerformClick()
            ' By the time the options menu returns, the KML file must already end with </Document>
            ' and </kml>, so leaving KML export must finish the file.
            Dim sKml As String = File.ReadAllText(h.ExportFiles("*GPS-*.kml")(0))
            Assert.Contains("<Placemark>", sKml)
            Assert.EndsWith("</Document>" & Environment.NewLine & "</kml>" & Environment.NewLine, sKml)

            ' The listener goes away and comes back on the same port: the export connects again.
            For nListen As Integer = 1 To 2
                ' In round 1 the listener's connection is closed and the listener stopped; an
                ' 'ERR:' entry must then appear. A new listener on the same port, with
                ' ReuseAddress set, must receive another CSV line in round 2.
                Dim oAccept = oListener.AcceptTcpClientAsync()
                Assert.True(Harness.WaitFor(Function() oAccept.IsCompleted))
                Dim oLine = New StreamReader(oAccept.Result.GetStream()).ReadLineAsync()
                Assert.True(Harness.WaitFor(Function() oLine.IsCompleted))
                Assert.Matches("^\d{14},-?122\.\d+,45\.\d+,[\d.]+$", oLine.Result)
                oAccept.Result.Close()
                oListener.Stop()
                If nListen = 1 Then
                    Assert.True(Harness.WaitFor(Function() h.LogHas("ERR:")))
                    oListener = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, nPort)
                    oListener.Server.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                    oListener.Start()
                End If
            Next
        End Using
    End Sub

    <Fact>
    Public Sub OptionsDialogLoadsSavesAndCancels()
        Using h As New Harness()
            Harness.SaveOptions(Sub(o)
                                    o.penuExportType = GALBERA_Options.eExportType.eExportType_TCP
                                    o.psExportIP = "127.0.0.2"
                                    o.pnMapZoomLevel = 5
                                    o.pnBuadRate = CType(9600, OpenNETCF.IO.Serial.BaudRates)
                                    o.peParity = OpenNETCF.IO.Serial.Parity.Even
                                    o.penuWAAS = GALBERA_Options.eWAASState.eWAASState_Disable
                                    o.pnLongitudeFactor = -1
                                End Sub)
            Dim f As GALBERA_Main = h.Open()
            Harness.OnNextDialog(Sub(d)
                                     Dim o As fGALBERA_Options = d
                                     ' Export type TCP shows the IP panel; changing the index to 1
                                     ' (File) must hide it.
                                     o.TabControl2.SelectedTab = o.TabPage5
                                     Assert.True(o.pnIP.Visible)
                                     Assert.Equal("127.0.0.2", o.txtExportIP.Text)
                                     Assert.Equal(5D, o.txtMapZoom.Value)
                                     Assert.Equal(9600, o.cboBaud.SelectedItem)
                                     Assert.Equal("8", o.cboDatabit.Text)
                                     Assert.Equal("Even", o.cboParity.Text)
                                     ' Disable is index 2 in eWAASState's order, which matches
                                     ' cboWAAS.
                                     Assert.Equal(2, o.cboWAAS.SelectedIndex)
                                     ' A longitude factor of -1 is expected to show as hemisphere
                                     ' index 0.
                                     Assert.Equal(0, o.cboHemispere.SelectedIndex)
                                     o.cboExport.SelectedIndex = 1
                                     Assert.False(o.pnIP.Visible)
                                     o.txtMapZoom.Value = 3
                                     o.cboBaud.SelectedItem = 4800
                                     o.cmdOK.PerformClick()
                                 End Sub)
            f.mnuOptions.PerformClick()
            Harness.OnNextDialog(Sub(d)
                                     Dim o As fGALBERA_Options = d
                                     Assert.Equal(3D, o.txtMapZoom.Value)
                                     o.txtMapZoom.Value = 7
                                     o.cmdCancel.PerformClick()
                                 End Sub)
            f.mnuOptions.PerformClick()
            f.Close()
            ' A fresh GALBERA_Options reads the file after the form closes. It must hold OK's zoom
            ' 3, File export and 4800 baud, drop Cancel's 7, and keep the untouched factor -1.
            Dim oSaved As New GALBERA_Options()
            Assert.Equal(3, oSaved.pnMapZoomLevel)
            Assert.Equal(GALBERA_Options.eExportType.eExportType_File, oSaved.penuExportType)
            Assert.Equal(CType(4800, OpenNETCF.IO.Serial.BaudRates), oSaved.pnBuadRate)
            Assert.Equal(-1, oSaved.pnLongitudeFactor)
        End Using
    End Sub

    <Fact>
    Public Sub SuspendAndResumeRestartsTheReceiverAfterTheWait()
        Using h As New Harness()
            ' With a total wait of 2000, the log is expected to count in steps of 1000.
            Harness.SaveOptions(Sub(o) o.pnTotalWaitTime = 2000)
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            f.cmdGPSStartStop.PerformClick()
            Assert.True(Harness.WaitFor(Function() f.BackColor = Color.Green))
            ' COREDLL_POWER, set by the Harness, names this 'power' file in the working folder.
            ' FileMode.Open requires the file to exist already.
            Using oPipe As New FileStream(Path.Combine(h.WorkDir, "power"), FileMode.Open, FileAccess.Write)
                Dim aryBytes() As Byte = Text.Encoding.ASCII.GetBytes("suspend" & vbLf & "resuming" & vbLf)
                oPipe.Write(aryBytes, 0, aryBytes.Length)
            End Using
            ' The wake-up handler stops, counts down and starts again within one UI call.
            Assert.True(Harness.WaitFor(Function() h.LogHas("Restarting:1000")))
            Dim oLog As List(Of String) = h.Log()
            ' Read newest first, these mean the log ran Stopped, then Restarting:2000, then
            ' Restarting:1000.
            Assert.True(oLog.IndexOf("Restarting:1000") < oLog.IndexOf("Restarting:2000"))
            Assert.True(oLog.IndexOf("Restarting:2000") < oLog.IndexOf("GpsCommState:Stopped"))
            Assert.True(Harness.WaitFor(Function() f.cmdGPSStartStop.Text = "Stop" AndAlso f.BackColor = Color.Green))
            ' Two Running entries: one from the first Start and one from the restart.
            Assert.Equal(2, h.Log().FindAll(Function(s) s = "GpsCommState:Running").Count)
        End Using
    End Sub

    <Fact>
    Public Sub HelpAboutAndExit()
        Using h As New Harness()
            Dim f As GALBERA_Main = h.Open()
            Dim sHelp As String = ""
            Harness.OnNextDialog(Sub(d)
                                     sHelp = d.GetType().Name
                                     CType(d, fGALBERA_Help).Button1.PerformClick()
                                 End Sub)
            f.mnuShowHelp.PerformClick()
            Assert.Equal("fGALBERA_Help", sHelp)
            Dim oAbout As fAbout = Nothing
            Dim sAbout As String = ""
            Harness.OnNextDialog(Sub(d)
                                     oAbout = d
                                     ' The About box's title, its version and its image size are
                                     ' gathered into one string, so a single comparison checks all
                                     ' three.
                                     sAbout = oAbout.lblTitle.Text & "|" & oAbout.lblVersion.Text & "|" & oAbout.PictureBox1.Image.Size.ToString
                                     oAbout.cmdClose.PerformClick()
                                 End Sub)
            f.mnuAbout.PerformClick()
            Assert.Equal("TORVOTEC GPS|Version: 1.0|{Width=182, Height=54}", sAbout)
            ' Closing through cmdClose must dispose the About form, not just hide it.
            Assert.True(oAbout.IsDisposed)
            f.NumericUpDown1.Value = 4
            ' Exit must dispose the main form and save the current port, so 4 is read back from
            ' the file.
            f.mnuExit.PerformClick()
            Assert.True(f.IsDisposed)
            Assert.Equal(4, New GALBERA_Options().pnComPort)
        End Using
    End Sub

    <Fact>
    Public Sub StartRunsStartUpConfigProgramFirst()
        Using h As New Harness()
            ' On a Unix file system a backslash is an ordinary character, so Path.Combine yields
            ' one file in the working folder whose name is the whole path. The script touches
            ' 'started' in its current directory, and the test waits for that file in WorkDir.
            Dim sProgram As String = Path.Combine(h.WorkDir, "\Windows\StartUp\HdConfigS.exe")
            File.WriteAllText(sProgram, "#!/bin/sh" & vbLf & "touch started" & vbLf)
            Process.Start("chmod", "+x """ & sProgram & """").WaitForExit()
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            f.cmdGPSStartStop.PerformClick()
            Assert.True(Harness.WaitFor(Function() File.Exists(Path.Combine(h.WorkDir, "started"))))
        End Using
    End Sub

End Class
