' Runs a GPS receiver over a serial port and shows its data on a form with three switchable views:
' a log list, a downloaded map and a bar chart of satellites. Library events for position,
' movement, satellites, raw sentences and errors are wrapped in small EventArgs classes and passed
' through moInvoker, so controls are changed only by the delegates it runs. Each fix colours the
' form, fills the text boxes, may send a one-time WAAS command, may start an asynchronous map
' download and may hand the position to a background export thread that writes CSV or KML files or
' sends over TCP. menuFormState coordinates start, stop and the delayed restart after a resume
' from suspend. GPSStop waits for the library's Stopped event before it cleans up.
Imports OpenNETCF.IO.Serial.GPS
Imports System.Text
Imports System.IO
Imports IxroVex
Imports System.Runtime.InteropServices
Imports CALROVIO.Utils
Imports Microsoft.WindowsCE.Forms
Imports System.Threading

Public Class GALBERA_Main

    ''' <summary>
    ''' Created anew by GPSStart and set to Nothing by GPSStopCleanup, so a Nothing value means no
    ''' GPS session is open.
    ''' </summary>
    Private WithEvents moGPS As OpenNETCF.IO.Serial.GPS.GPS
    ''' <summary>
    ''' Raises the power transitions that drive the stop-and-restart sequence after the device wakes
    ''' from suspend.
    ''' </summary>
    Private WithEvents moPower As IxroVex.Power.PowerManagement
    ''' <summary>
    ''' Holds only the map request in progress. It is Nothing when idle, and both automatic and
    ''' manual refreshes test it to decide whether a download is already running.
    ''' </summary>
    Private WithEvents moMapquest As MapquestMap = Nothing
    ''' <summary>
    ''' Hot keys registered at load and unregistered on closing. Its KeyPressed event drives zoom,
    ''' pan and refresh in map view.
    ''' </summary>
    Private WithEvents moKeyboard As Utility.HotKeys

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Index into the satellite array of the entry shown in the first of the ten bars. The other
    ''' bars show the entries that follow it.
    ''' </summary>
    Private mnSatOffset As Integer = 0
    ''' <summary>
    ''' Kept so the scroll buttons can redraw the bars at a new offset without waiting for fresh
    ''' satellite data.
    ''' </summary>
    Private moLastSatUpdate As UpdateSatellite
    Private moInvoker As UISafeInvoker
    ''' <summary>
    ''' Stopping blocks re-entry into start and stop while the library shuts down. Restart marks the
    ''' wait after a resume before the GPS is started again.
    ''' </summary>
    Public Enum eFormState
        eFormState_Stopped
        eFormState_Running
        eFormState_Stopping
        eFormState_Restart
    End Enum
    ''' <summary>
    ''' Written both by the GPS state handler and by the form's own methods. The wait loop in
    ''' GPSStop ends only when this leaves Stopping.
    ''' </summary>
    Private menuFormState As eFormState = eFormState.eFormState_Stopped
    ''' <summary>
    ''' Set by a SUSPEND transition and consumed by the next power event, so a wakeup restart
    ''' happens only directly after a suspend.
    ''' </summary>
    Private mbolJustSuspended As Boolean
    ''' <summary>
    ''' Centre of the last accepted automatic map request. A new request is made only when a fix
    ''' differs from it by more than 0.0001 in either axis.
    ''' </summary>
    Private pdCurrentMapLong As Decimal
    Private pdCurrentMapLat As Decimal
    ''' <summary>
    ''' One value per panel. SetFormView shows the matching panel and ticks its menu item.
    ''' </summary>
    Public Enum eFormDisplayMode
        eFormDisplayMode_Log = 0
        eFormDisplayMode_Map = 1
        eFormDisplayMode_Satalite = 2
    End Enum
    ''' <summary>
    ''' The export type captured when ExportStart ran. It can differ from moOptions after the
    ''' options dialog, and that difference is how mnuOptions_Click detects a change of type.
    ''' </summary>
    Private penuCurrentExportType As GALBERA_Options.eExportType = GALBERA_Options.eExportType.eExportType_Disabled
    ''' <summary>
    ''' Last position handed to the export thread. The thread reads these fields rather than
    ''' parameters, so a later fix can overwrite them before the thread writes them.
    ''' </summary>
    Private pdCurrentExportLong As Decimal
    Private pdCurrentExportLat As Decimal
    Private pdCurrentExportAlt As Decimal
    Private moOptions As GALBERA_Options
    ''' <summary>
    ''' Path of the current export file, built by ExportStart and cleared by ExportStop for KML.
    ''' </summary>
    Private msExportFile As String
    Private moServer As SimpleTCP
    ''' <summary>
    ''' Stylus point where a drag began. Together with mnOffsetXOrig and mnOffsetYOrig, it lets each
    ''' move compute the offset from the drag start instead of accumulating small steps.
    ''' </summary>
    Private moDraggingStart As New Point
    Private mbolIsDragging As Boolean
    ''' <summary>
    ''' The whole downloaded map. DrawMapImage copies a cropped part of it into moBmpZoom.
    ''' </summary>
    Private moLargeMapBitmap As Bitmap = Nothing
    ''' <summary>
    ''' Top-left corner of the source rectangle in map pixels. DrawMapImage clamps it so the
    ''' rectangle stays inside the bitmap.
    ''' </summary>
    Private mnOffsetX As Integer
    Private mnOffsetY As Integer
    Private mnOffsetXOrig As Integer
    Private mnOffsetYOrig As Integer
    ''' <summary>
    ''' Number of zoom steps. At this index the source rectangle equals the picture box size, so the
    ''' map is drawn one to one; at index 0 the whole bitmap is squeezed into the box.
    ''' </summary>
    Private Const kMaxZoomIndex As Integer = 4
    ''' <summary>
    ''' Pixels by which the source rectangle's width changes per zoom step. It is computed from the
    ''' first map loaded only.
    ''' </summary>
    Private mdZoomDeltaX As Double
    Private mdZoomDeltaY As Double
    ''' <summary>
    ''' Starts at the maximum index, so a new map first appears unscaled.
    ''' </summary>
    Private mnZoomIndex As Integer = kMaxZoomIndex
    ''' <summary>
    ''' Created once at the picture box size and reused for every redraw.
    ''' </summary>
    Private moBmpZoom As Bitmap
    Private moMapTiming As FreqTimer
    ''' <summary>
    ''' Makes ExportStop return early when nothing is open, and makes ExportData ignore fixes until
    ''' ExportStart has run.
    ''' </summary>
    Private mbolIsExporting As Boolean = False
    ''' <summary>
    ''' The form colour captured at load, restored when the GPS stops.
    ''' </summary>
    Private meFormStartColor As Color
    ''' <summary>
    ''' Ensures the WAAS command is sent once per GPS session. GPSStart clears it.
    ''' </summary>
    Private mbolHaveSetWAAS As Boolean = False

    ''' <summary>
    ''' Carries one position through the invoker. The constructor keeps the result of clone rather
    ''' than the instance passed in.
    ''' </summary>
    Private Class UpdatePosition
        Inherits EventArgs
        Private moPos As Position
        Public Sub New(ByVal i_oPos As Position)
            moPos = i_oPos.clone
        End Sub
        Public ReadOnly Property Pos() As Position
            Get
                Return Me.moPos
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Carries one movement through the invoker, keeping the reference it was given.
    ''' </summary>
    Private Class UpdateMovement
        Inherits EventArgs
        Private moMov As Movement
        Public Sub New(ByVal i_oMov As Movement)
            moMov = i_oMov
        End Sub
        Public ReadOnly Property Movement() As Movement
            Get
                Return Me.moMov
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Carries the satellite array. The same array is later kept in moLastSatUpdate and redrawn by
    ''' the scroll buttons.
    ''' </summary>
    Private Class UpdateSatellite
        Inherits EventArgs
        Public poSat() As Satellite
        Public Sub New(ByVal i_oSat() As Satellite)
            Me.poSat = i_oSat
        End Sub
    End Class
    ''' <summary>
    ''' Carries one log line to AddDebug through the invoker.
    ''' </summary>
    Private Class UpdateDebug
        Inherits EventArgs
        Public psMessage As String
        Public Sub New(ByVal i_sMessage As String)
            Me.psMessage = i_sMessage
        End Sub
    End Class
    ''' <summary>
    ''' Carries the path of a downloaded map file. RefreshMap loads that file and then deletes it.
    ''' </summary>
    Private Class UpdateMap
        Inherits EventArgs
        Public psMapLoc As String
        Public Sub New(ByVal i_sMapLoc As String)
            Me.psMapLoc = i_sMapLoc
        End Sub
    End Class

    ''' <summary>
    ''' Auto-discovery progress is only logged.
    ''' </summary>
    Private Sub moGPS_GpsAutoDiscovery(ByVal sender As Object, ByVal state As AutoDiscoverStates, ByVal port As String, ByVal bauds As OpenNETCF.IO.Serial.BaudRates) Handles moGPS.GpsAutoDiscovery
        Dim updateDebug As New EventHandler(AddressOf AddDebug)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("GpsAutoDiscovery:" & state.ToString))
    End Sub
    ''' <summary>
    ''' A Stopping report from the library runs GPSStop through the invoker. A Stopped report
    ''' finishes the shutdown. Any other state marks the form as Running.
    ''' </summary>
    Private Sub moGPS_GpsCommState(ByVal sender As Object, ByVal e As OpenNETCF.IO.Serial.GPS.GpsCommStateEventArgs) Handles moGPS.GpsCommState
        Select Case e.State
            Case OpenNETCF.IO.Serial.GPS.States.Stopping
                Dim watchStop As New EventHandler(AddressOf Me.GPSStop)
                If moInvoker IsNot Nothing Then moInvoker.Invoke(watchStop)
            Case OpenNETCF.IO.Serial.GPS.States.Stopped
                ' When GPSStop is already waiting in Stopping, it runs the cleanup itself once
                ' this handler sets Stopped below. Otherwise the library stopped on its own, and
                ' the cleanup is queued here.
                If Me.menuFormState <> eFormState.eFormState_Stopping Then
                    Dim watchStopCleanup As New EventHandler(AddressOf Me.GPSStopCleanup)
                    If moInvoker IsNot Nothing Then moInvoker.Invoke(watchStopCleanup)
                End If
                ' This assignment is what releases the wait loop in GPSStop.
                Me.menuFormState = eFormState.eFormState_Stopped
            Case Else
                Me.menuFormState = eFormState.eFormState_Running
        End Select

        Dim updateDebug As New EventHandler(AddressOf AddDebug)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("GpsCommState:" & e.State.ToString))
    End Sub
    Private Sub moGPS_GpsSentence(ByVal sender As Object, ByVal e As OpenNETCF.IO.Serial.GPS.GpsSentenceEventArgs) Handles moGPS.GpsSentence
        Dim updateDebug As EventHandler
        updateDebug = New EventHandler(AddressOf AddDebug)
        ' Raw sentences are logged only when the ShowGPSData option is set, since they arrive far
        ' more often than other messages.
        If moInvoker IsNot Nothing AndAlso moOptions.pbolShowGPSData Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug(e.Sentence))
    End Sub
    Private Sub moGPS_Movement(ByVal sender As Object, ByVal mov As Movement) Handles moGPS.Movement
        Dim updateMove As EventHandler
        updateMove = New EventHandler(AddressOf EventUpdateMovement)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateMove, Me, New UpdateMovement(mov))
    End Sub
    Private Sub moGPS_Position(ByVal sender As Object, ByVal pos As Position) Handles moGPS.Position
        Dim updatePos As EventHandler
        updatePos = New EventHandler(AddressOf EventUpdatePosition)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updatePos, Me, New UpdatePosition(pos))
    End Sub
    Private Sub moGPS_Satellite(ByVal sender As Object, ByVal satellites() As Satellite) Handles moGPS.Satellite
        Dim updateSat As New EventHandler(AddressOf EventUpdateSatellite)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateSat, Me, New UpdateSatellite(satellites))
    End Sub
    Private Sub moGPS_Error(ByVal sender As Object, ByVal exception As System.Exception, ByVal message As String, ByVal gps_data As String) Handles moGPS.Error
        Dim updateDebug As New EventHandler(AddressOf AddDebug)
        ' The log line includes the form state, to show whether the error came during start, run
        ' or stop.
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("Error:" & message.ToString & ":" & Me.menuFormState.ToString))
    End Sub

    ''' <summary>
    ''' Opens a new session. The export is started before the port is opened, so the first fix
    ''' already has a target. The WAAS flag is cleared after Start, so SetWAAS sends once for this
    ''' session.
    ''' </summary>
    Private Sub GPSStart()
        ' Returns while an earlier stop is still under way. The caller gets no message.
        If Me.menuFormState = eFormState.eFormState_Stopping Then
            Exit Sub
        End If
        ' An open session is stopped and cleaned up before a new instance is made, so two
        ' instances do not hold the port.
        If moGPS IsNot Nothing Then GPSStop()

        CheckForModuleStartup()

        Me.cmdGPSStartStop.Text = "Stop"

        SetFormBackColor(Color.Blue)

        moGPS = New OpenNETCF.IO.Serial.GPS.GPS()
        ExportStart()

        ' The port name comes from the spinner, not from the options. For example, a value of 4
        ' gives "COM4:".
        moGPS.ComPort = "COM" & NumericUpDown1.Value & ":"
        moGPS.BaudRate = moOptions.pnBuadRate
        moGPS.ByteSize = moOptions.pnByteSize
        moGPS.StopBits = moOptions.peStop
        moGPS.Parity = moOptions.peParity

        moGPS.Start()

        mbolHaveSetWAAS = False
    End Sub
    ''' <summary>
    ''' Launches each of the four named programs that exists in \Windows\StartUp\. If at least one
    ''' was launched, it sleeps 500 ms before GPSStart opens the port; when none is found there is
    ''' no delay.
    ''' </summary>
    Private Sub CheckForModuleStartup()
        Dim bolStarted As Boolean = False
        Dim sPath As String = "\Windows\StartUp\"
        Dim sFile As String = ""

        sFile = "HdConfig.exe"
        If System.IO.File.Exists(sPath & sFile) Then
            bolStarted = True
            ExecuteFile(sPath & sFile, "")
        End If

        sFile = "HdConfigS.exe"
        If System.IO.File.Exists(sPath & sFile) Then
            bolStarted = True
            ExecuteFile(sPath & sFile, "")
        End If

        sFile = "HdConfigU.exe"
        If System.IO.File.Exists(sPath & sFile) Then
            bolStarted = True
            ExecuteFile(sPath & sFile, "")
        End If

        sFile = "HdConfigX.exe"
        If System.IO.File.Exists(sPath & sFile) Then
            bolStarted = True
            ExecuteFile(sPath & sFile, "")
        End If


        If bolStarted Then Threading.Thread.Sleep(500)
    End Sub
    ''' <summary>
    ''' Builds the unmanaged UTF-16 strings that ShellExecuteEx needs, fills the structure and calls
    ''' it. The return value is ignored, and both buffers are freed after the call.
    ''' </summary>
    Private Sub ExecuteFile(ByVal i_sFile As String, ByVal i_sArg As String)
        ' The buffer size is the UTF-16 text plus two bytes. For example, a 10-character path
        ' gives 22 bytes; 20 are copied and the last two are left for the terminator.
        Dim nLengthFile As Integer = i_sFile.Length * 2 + 2
        Dim ptrsFile As IntPtr = LocalAlloc(&H40, nLengthFile)
        Marshal.Copy(Encoding.Unicode.GetBytes(i_sFile), 0, ptrsFile, nLengthFile - 2)

        Dim nLengthArg As Integer = i_sArg.Length * 2 + 2
        Dim ptrsArg As IntPtr = LocalAlloc(&H40, nLengthArg)
        Marshal.Copy(Encoding.Unicode.GetBytes(i_sArg), 0, ptrsArg, nLengthArg - 2)

        Dim ei As ShellExecuteInfo = New ShellExecuteInfo
        ei.cbSize = 60
        ei.dwHotKey = 0
        ei.fMask = 0
        ei.hIcon = IntPtr.Zero
        ei.hInstApp = IntPtr.Zero
        ei.hProcess = IntPtr.Zero
        ei.lpClass = IntPtr.Zero
        ei.lpDirectory = IntPtr.Zero
        ei.lpIDList = IntPtr.Zero
        ' An empty argument passes a zero pointer instead. The argument buffer is still allocated
        ' and freed below.
        If i_sArg = "" Then
            ei.lpParameters = IntPtr.Zero
        Else
            ei.lpParameters = ptrsArg
        End If
        ei.lpVerb = IntPtr.Zero
        ei.nShow = 0

        ei.lpFile = ptrsFile

        ShellExecuteEx(ei)

        LocalFree(ptrsFile)
        LocalFree(ptrsArg)
    End Sub
    ''' <summary>
    ''' EventHandler-shaped overload, so the invoker can call GPSStop from GpsCommState.
    ''' </summary>
    Private Sub GPSStop(ByVal sender As Object, ByVal e As EventArgs)
        GPSStop()
    End Sub
    ''' <summary>
    ''' The Stopping guard makes repeat calls return at once, which matters because DoEvents in the
    ''' loop can dispatch clicks and events that call this again. The loop pumps messages every 10
    ''' ms until GpsCommState moves the state off Stopping. With no GPS instance, it goes straight
    ''' to cleanup.
    ''' </summary>
    Private Sub GPSStop()
        If Me.menuFormState = eFormState.eFormState_Stopping Then
            Exit Sub
        End If

        Me.menuFormState = eFormState.eFormState_Stopping
        cmdGPSStartStop.Text = "Stopping"

        ' Repaints the button now so "Stopping" is visible before the wait loop starts.
        cmdGPSStartStop.Refresh()
        If moGPS IsNot Nothing Then
            moGPS.Stop()
            While Me.menuFormState = eFormState.eFormState_Stopping
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        End If

        GPSStopCleanup()
    End Sub
    Private Sub GPSStopCleanup(ByVal sender As Object, ByVal e As EventArgs)
        GPSStopCleanup()
    End Sub
    ''' <summary>
    ''' Drops the GPS instance, restores the button text and start colour, marks the form Stopped
    ''' and closes any export. The next GPSStart creates everything again.
    ''' </summary>
    Private Sub GPSStopCleanup()
        moGPS = Nothing
        cmdGPSStartStop.Text = "Start"

        SetFormBackColor(Me.meFormStartColor)

        menuFormState = eFormState.eFormState_Stopped

        ExportStop()
    End Sub

    ''' <summary>
    ''' Reads the receiver status from moGPS, defaulting to Normal when there is none. No signal
    ''' turns the form red and no fix turns it yellow, with both clearing the position boxes. Only a
    ''' Normal fix turns it green and fills the boxes, exports the point and may request a map.
    ''' </summary>
    Private Sub EventUpdatePosition(ByVal sender As Object, ByVal pos As EventArgs)
        Dim oUpdatePos As UpdatePosition = pos
        Dim peStatus As StatusType = StatusType.Normal

        If moGPS IsNot Nothing Then
            peStatus = moGPS.GpsState
        End If

        Select Case peStatus
            Case StatusType.No_Signal
                Me.txtLongitude.Text = ""
                Me.txtLatitude.Text = ""
                Me.txtAltitude.Text = ""

                SetFormBackColor(Color.Red)
            Case StatusType.No_Fix
                Me.txtLongitude.Text = ""
                Me.txtLatitude.Text = ""
                Me.txtAltitude.Text = ""

                SetFormBackColor(Color.Yellow)

                ' WAAS is sent once the receiver reports no-fix or a fix, that is, once it is
                ' answering.
                SetWAAS()
            Case StatusType.Normal
                Dim tmpPos As Position

                SetFormBackColor(Color.Green)

                SetWAAS()

                If oUpdatePos.Pos.Longitude_Decimal < 0 Then
                    tmpPos = oUpdatePos.Pos
                    tmpPos.Longitude_Decimal = tmpPos.Longitude_Decimal * -1
                End If
                tmpPos = oUpdatePos.Pos
                tmpPos.Longitude_Decimal = tmpPos.Longitude_Decimal * moOptions.pnLongitudeFactor

                ' The text boxes, the export and the map request all use the longitude as
                ' delivered in Pos.
                Me.txtLongitude.Text = oUpdatePos.Pos.Longitude_Decimal
                Me.txtLatitude.Text = oUpdatePos.Pos.Latitude_Decimal
                Me.txtAltitude.Text = oUpdatePos.Pos.Altitude

                ExportData(oUpdatePos.Pos.Longitude_Decimal, oUpdatePos.Pos.Latitude_Decimal, oUpdatePos.Pos.Altitude)

                ' Requests a map only when AutoMap is on, the fix has moved more than 0.0001 from
                ' the last map centre, and no download is running. For example, with a last centre
                ' at latitude 10.00000, a fix at 10.00008 is ignored while 10.00020 triggers a
                ' request.
                If moOptions.pbolAutoMap Then
                    If (Math.Abs(pdCurrentMapLong - oUpdatePos.Pos.Longitude_Decimal) > 0.0001) Or (Math.Abs(pdCurrentMapLat - oUpdatePos.Pos.Latitude_Decimal) > 0.0001) Then
                        If moMapquest Is Nothing Then
                            moMapquest = New MapquestMap()
                            ' The centre is recorded only if the request was accepted, so a
                            ' refused request is cleared and tried again on the next fix.
                            If moMapquest.RequestNewMapASync(oUpdatePos.Pos.Longitude_Decimal, oUpdatePos.Pos.Latitude_Decimal, moOptions.pnMapZoomLevel) Then
                                pdCurrentMapLong = oUpdatePos.Pos.Longitude_Decimal
                                pdCurrentMapLat = oUpdatePos.Pos.Latitude_Decimal
                            Else
                                moMapquest = Nothing
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Sends, according to the WAAS option, two commands of different sentence families. One is a
    ''' literal with its checksum already attached; the other gets its checksum appended by
    ''' BuildGPSSentence. Default sends nothing but still sets the flag, so the option is not
    ''' re-checked on every fix.
    ''' </summary>
    Private Sub SetWAAS()
        If Not mbolHaveSetWAAS Then
            Select Case moOptions.penuWAAS
                Case GALBERA_Options.eWAASState.eWAASState_Default
                Case GALBERA_Options.eWAASState.eWAASState_Disable
                    AddDebug("Sending WAAS OFF")
                    moGPS.SendGpsMessage("$PSRF151,00*0e")
                    moGPS.SendGpsMessage(BuildGPSSentence("$PNMRX114,0,0"))
                Case GALBERA_Options.eWAASState.eWAASState_Enable
                    AddDebug("Sending WAAS ON")
                    moGPS.SendGpsMessage("$PSRF151,01*0f")
                    moGPS.SendGpsMessage(BuildGPSSentence("$PNMRX114,1,1"))
            End Select
            mbolHaveSetWAAS = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the position handler, this defaults to No_Signal when there is no GPS instance, so a
    ''' movement arriving after stop clears the direction and speed boxes.
    ''' </summary>
    Private Sub EventUpdateMovement(ByVal sender As Object, ByVal mov As EventArgs)
        Dim oUpdateMove As UpdateMovement = mov
        Dim peStatus As StatusType = StatusType.No_Signal

        If moGPS IsNot Nothing Then
            peStatus = moGPS.GpsState
        End If

        Select Case peStatus
            Case StatusType.No_Signal
                Me.txtDirection.Text = ""
                Me.txtSpeed.Text = ""
            Case StatusType.No_Fix
                Me.txtDirection.Text = ""
                Me.txtSpeed.Text = ""

            Case StatusType.Normal
                Me.txtDirection.Text = oUpdateMove.Movement.Compass.ToString
                Me.txtSpeed.Text = oUpdateMove.Movement.SpeedMph
        End Select
    End Sub
    Private Sub EventUpdateSatellite(ByVal sender As Object, ByVal sat As EventArgs)
        Dim oUpdateSat As UpdateSatellite = sat

        UpdateSatPos(oUpdateSat)
    End Sub
    ''' <summary>
    ''' Counts the satellites, then fills ten fixed slots. Slot n shows array entry n-1 plus
    ''' mnSatOffset when it exists; otherwise it shows "XX" and a 1-pixel bar in the panel colour.
    ''' Each bar grows upward from its number label (top = label top minus height minus 2), and the
    ''' SNR label sits 2 pixels above the bar.
    ''' </summary>
    Private Sub UpdateSatPos(ByVal oUpdateSat As UpdateSatellite)
        Dim nActive As Integer = 0
        Dim nSNR As Integer = 0
        Dim nID As Integer = 0
        Dim nMaxSat As Integer = 0

        moLastSatUpdate = oUpdateSat
        ' Stores Nothing too, then exits, for example when the scroll buttons are pressed before
        ' any satellite data has arrived.
        If moLastSatUpdate Is Nothing Then Exit Sub

        'Active
        nMaxSat = oUpdateSat.poSat.GetLength(0)

        For Each oSat As Satellite In oUpdateSat.poSat
            If oSat.Active = True Then nActive += 1
            If oSat.SNR > 0 Then nSNR += 1
            If oSat.ID > 0 Then nID += 1
        Next
        ' Shown as active:with-SNR:with-ID. For example, "3:5:8" means 3 active, 5 with SNR above
        ' 0 and 8 with an ID above 0.
        Me.txtNumSat.Text = nActive.ToString & ":" & nSNR.ToString & ":" & nID.ToString

        ' Example: with 12 satellites and offset 3, slot 1 shows entry 3 and slot 9 shows entry
        ' 11. Slot 10 would need 13 entries, so it shows "XX".
        If nMaxSat >= 1 + mnSatOffset Then
            Me.lblSatNum1.Text = oUpdateSat.poSat(0 + mnSatOffset).ID
            Me.pnStrength1.BackColor = SatBackColor(oUpdateSat.poSat(0 + mnSatOffset).Active)
            Me.pnStrength1.Height = SatHeight(oUpdateSat.poSat(0 + mnSatOffset).SNR)
            Me.pnStrength1.Top = Me.lblSatNum1.Top - pnStrength1.Height - 2
            Me.lblSatSNR1.Text = oUpdateSat.poSat(0 + mnSatOffset).SNR
            Me.lblSatSNR1.Top = Me.pnStrength1.Top - Me.lblSatSNR1.Height - 2
        Else
            Me.lblSatNum1.Text = "XX"
            Me.pnStrength1.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength1.Height = 1
            Me.pnStrength1.Top = Me.lblSatNum1.Top - pnStrength1.Height - 2
            Me.lblSatSNR1.Text = ""
            Me.lblSatSNR1.Top = Me.pnStrength1.Top - Me.lblSatSNR1.Height - 2
        End If

        If nMaxSat >= 2 + mnSatOffset Then
            Me.lblSatNum2.Text = oUpdateSat.poSat(1 + mnSatOffset).ID
            Me.pnStrength2.BackColor = SatBackColor(oUpdateSat.poSat(1 + mnSatOffset).Active)
            Me.pnStrength2.Height = SatHeight(oUpdateSat.poSat(1 + mnSatOffset).SNR)
            Me.pnStrength2.Top = Me.lblSatNum2.Top - pnStrength2.Height - 2
            Me.lblSatSNR2.Text = oUpdateSat.poSat(1 + mnSatOffset).SNR
            Me.lblSatSNR2.Top = Me.pnStrength2.Top - Me.lblSatSNR2.Height - 2
        Else
            Me.lblSatNum2.Text = "XX"
            Me.pnStrength2.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength2.Height = 1
            Me.pnStrength2.Top = Me.lblSatNum2.Top - pnStrength2.Height - 2
            Me.lblSatSNR2.Text = ""
            Me.lblSatSNR2.Top = Me.pnStrength2.Top - Me.lblSatSNR2.Height - 2
        End If

        If nMaxSat >= 3 + mnSatOffset Then
            Me.lblSatNum3.Text = oUpdateSat.poSat(2 + mnSatOffset).ID
            Me.pnStrength3.BackColor = SatBackColor(oUpdateSat.poSat(2 + mnSatOffset).Active)
            Me.pnStrength3.Height = SatHeight(oUpdateSat.poSat(2 + mnSatOffset).SNR)
            Me.pnStrength3.Top = Me.lblSatNum3.Top - pnStrength3.Height - 2
            Me.lblSatSNR3.Text = oUpdateSat.poSat(2 + mnSatOffset).SNR
            Me.lblSatSNR3.Top = Me.pnStrength3.Top - Me.lblSatSNR3.Height - 2
        Else
            Me.lblSatNum3.Text = "XX"
            Me.pnStrength3.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength3.Height = 1
            Me.pnStrength3.Top = Me.lblSatNum3.Top - pnStrength3.Height - 2
            Me.lblSatSNR3.Text = ""
            Me.lblSatSNR3.Top = Me.pnStrength3.Top - Me.lblSatSNR3.Height - 2
        End If

        If nMaxSat >= 4 + mnSatOffset Then
            Me.lblSatNum4.Text = oUpdateSat.poSat(3 + mnSatOffset).ID
            Me.pnStrength4.BackColor = SatBackColor(oUpdateSat.poSat(3 + mnSatOffset).Active)
            Me.pnStrength4.Height = SatHeight(oUpdateSat.poSat(3 + mnSatOffset).SNR)
            Me.pnStrength4.Top = Me.lblSatNum4.Top - pnStrength4.Height - 2
            Me.lblSatSNR4.Text = oUpdateSat.poSat(3 + mnSatOffset).SNR
            Me.lblSatSNR4.Top = Me.pnStrength4.Top - Me.lblSatSNR4.Height - 2
        Else
            Me.lblSatNum4.Text = "XX"
            Me.pnStrength4.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength4.Height = 1
            Me.pnStrength4.Top = Me.lblSatNum4.Top - pnStrength4.Height - 2
            Me.lblSatSNR4.Text = ""
            Me.lblSatSNR4.Top = Me.pnStrength4.Top - Me.lblSatSNR4.Height - 2
        End If

        If nMaxSat >= 5 + mnSatOffset Then
            Me.lblSatNum5.Text = oUpdateSat.poSat(4 + mnSatOffset).ID
            Me.pnStrength5.BackColor = SatBackColor(oUpdateSat.poSat(4 + mnSatOffset).Active)
            Me.pnStrength5.Height = SatHeight(oUpdateSat.poSat(4 + mnSatOffset).SNR)
            Me.pnStrength5.Top = Me.lblSatNum5.Top - pnStrength5.Height - 2
            Me.lblSatSNR5.Text = oUpdateSat.poSat(4 + mnSatOffset).SNR
            Me.lblSatSNR5.Top = Me.pnStrength5.Top - Me.lblSatSNR5.Height - 2
        Else
            Me.lblSatNum5.Text = "XX"
            Me.pnStrength5.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength5.Height = 1
            Me.pnStrength5.Top = Me.lblSatNum5.Top - pnStrength5.Height - 2
            Me.lblSatSNR5.Text = ""
            Me.lblSatSNR5.Top = Me.pnStrength5.Top - Me.lblSatSNR5.Height - 2
        End If

        If nMaxSat >= 6 + mnSatOffset Then
            Me.lblSatNum6.Text = oUpdateSat.poSat(5 + mnSatOffset).ID
            Me.pnStrength6.BackColor = SatBackColor(oUpdateSat.poSat(5 + mnSatOffset).Active)
            Me.pnStrength6.Height = SatHeight(oUpdateSat.poSat(5 + mnSatOffset).SNR)
            Me.pnStrength6.Top = Me.lblSatNum6.Top - pnStrength6.Height - 2
            Me.lblSatSNR6.Text = oUpdateSat.poSat(5 + mnSatOffset).SNR
            Me.lblSatSNR6.Top = Me.pnStrength6.Top - Me.lblSatSNR6.Height - 2
        Else
            Me.lblSatNum6.Text = "XX"
            Me.pnStrength6.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength6.Height = 1
            Me.pnStrength6.Top = Me.lblSatNum6.Top - pnStrength6.Height - 2
            Me.lblSatSNR6.Text = ""
            Me.lblSatSNR6.Top = Me.pnStrength6.Top - Me.lblSatSNR6.Height - 2
        End If

        If nMaxSat >= 7 + mnSatOffset Then
            Me.lblSatNum7.Text = oUpdateSat.poSat(6 + mnSatOffset).ID
            Me.pnStrength7.BackColor = SatBackColor(oUpdateSat.poSat(6 + mnSatOffset).Active)
            Me.pnStrength7.Height = SatHeight(oUpdateSat.poSat(6 + mnSatOffset).SNR)
            Me.pnStrength7.Top = Me.lblSatNum7.Top - pnStrength7.Height - 2
            Me.lblSatSNR7.Text = oUpdateSat.poSat(6 + mnSatOffset).SNR
            Me.lblSatSNR7.Top = Me.pnStrength7.Top - Me.lblSatSNR7.Height - 2
        Else
            Me.lblSatNum7.Text = "XX"
            Me.pnStrength7.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength7.Height = 1
            Me.pnStrength7.Top = Me.lblSatNum7.Top - pnStrength7.Height - 2
            Me.lblSatSNR7.Text = ""
            Me.lblSatSNR7.Top = Me.pnStrength7.Top - Me.lblSatSNR7.Height - 2
        End If


        If nMaxSat >= 8 + mnSatOffset Then
            Me.lblSatNum8.Text = oUpdateSat.poSat(7 + mnSatOffset).ID
            Me.pnStrength8.BackColor = SatBackColor(oUpdateSat.poSat(7 + mnSatOffset).Active)
            Me.pnStrength8.Height = SatHeight(oUpdateSat.poSat(7 + mnSatOffset).SNR)
            Me.pnStrength8.Top = Me.lblSatNum8.Top - pnStrength8.Height - 2
            Me.lblSatSNR8.Text = oUpdateSat.poSat(7 + mnSatOffset).SNR
            Me.lblSatSNR8.Top = Me.pnStrength8.Top - Me.lblSatSNR8.Height - 2
        Else
            Me.lblSatNum8.Text = "XX"
            Me.pnStrength8.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength8.Height = 1
            Me.pnStrength8.Top = Me.lblSatNum8.Top - pnStrength8.Height - 2
            Me.lblSatSNR8.Text = ""
            Me.lblSatSNR8.Top = Me.pnStrength8.Top - Me.lblSatSNR8.Height - 2
        End If

        If nMaxSat >= 9 + mnSatOffset Then
            Me.lblSatNum9.Text = oUpdateSat.poSat(8 + mnSatOffset).ID
            Me.pnStrength9.BackColor = SatBackColor(oUpdateSat.poSat(8 + mnSatOffset).Active)
            Me.pnStrength9.Height = SatHeight(oUpdateSat.poSat(8 + mnSatOffset).SNR)
            Me.pnStrength9.Top = Me.lblSatNum9.Top - pnStrength9.Height - 2
            Me.lblSatSNR9.Text = oUpdateSat.poSat(8 + mnSatOffset).SNR
            Me.lblSatSNR9.Top = Me.pnStrength9.Top - Me.lblSatSNR9.Height - 2
        Else
            Me.lblSatNum9.Text = "XX"
            Me.pnStrength9.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength9.Height = 1
            Me.pnStrength9.Top = Me.lblSatNum9.Top - pnStrength9.Height - 2
            Me.lblSatSNR9.Text = ""
            Me.lblSatSNR9.Top = Me.pnStrength9.Top - Me.lblSatSNR9.Height - 2
        End If

        If nMaxSat >= 10 + mnSatOffset Then
            Me.lblSatNum10.Text = oUpdateSat.poSat(9 + mnSatOffset).ID
            Me.pnStrength10.BackColor = SatBackColor(oUpdateSat.poSat(9 + mnSatOffset).Active)
            Me.pnStrength10.Height = SatHeight(oUpdateSat.poSat(9 + mnSatOffset).SNR)
            Me.pnStrength10.Top = Me.lblSatNum10.Top - pnStrength10.Height - 2
            Me.lblSatSNR10.Text = oUpdateSat.poSat(9 + mnSatOffset).SNR
            Me.lblSatSNR10.Top = Me.pnStrength10.Top - Me.lblSatSNR10.Height - 2
        Else
            Me.lblSatNum10.Text = "XX"
            Me.pnStrength10.BackColor = Me.pnSatalite.BackColor
            Me.pnStrength10.Height = 1
            Me.pnStrength10.Top = Me.lblSatNum10.Top - pnStrength10.Height - 2
            Me.lblSatSNR10.Text = ""
            Me.lblSatSNR10.Top = Me.pnStrength10.Top - Me.lblSatSNR10.Height - 2
        End If
    End Sub
    ''' <summary>
    ''' Green for a satellite marked active, blue for any other.
    ''' </summary>
    Function SatBackColor(ByVal i_bolActive As Boolean) As Color
        If i_bolActive Then
            Return Color.Green
        Else
            Return Color.Blue
        End If
    End Function
    ''' <summary>
    ''' Turns an SNR into a bar height. SNR 0 or below gives 1 pixel. The usable height is the panel
    ''' height minus two label heights minus 5, scaled by SNR/99 and capped at full height. Example:
    ''' panel 200 and label 20 give 155; SNR 45 gives 0.4545 × 155 ≈ 70.45, returned as 70.
    ''' </summary>
    Function SatHeight(ByVal i_nSNR As Integer) As Integer
        Dim nActualHeight As Integer

        If i_nSNR <= 0 Then
            Return 1
        End If

        nActualHeight = Me.pnSatalite.Height - Me.lblSatNum1.Height * 2 - 5
        Dim nGain As Double = i_nSNR / 99.0
        If nGain > 1 Then nGain = 1

        Return nActualHeight * nGain

    End Function
    ''' <summary>
    ''' The start colour is captured before anything recolours the form. The options are loaded
    ''' before the port spinner is set from them. moPower is created after moInvoker, because its
    ''' transition handler calls moInvoker without a null check.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.meFormStartColor = Me.BackColor

        Me.moOptions = New GALBERA_Options()

        Me.NumericUpDown1.Value = Me.moOptions.pnComPort

        Me.moKeyboard = New Utility.HotKeys()

        ' Arrow keys pan, F1 and F3 zoom, and F5 refreshes. moKeyboard_KeyPressed acts on them
        ' only in map view.
        moKeyboard.Register(Keys.Up)
        moKeyboard.Register(Keys.Down)
        moKeyboard.Register(Keys.Left)
        moKeyboard.Register(Keys.Right)

        moKeyboard.Register(Keys.F1)
        moKeyboard.Register(Keys.F3)
        moKeyboard.Register(Keys.F5)

        Me.moInvoker = New UISafeInvoker()

        Me.Text = "GALBERA v" & GeneralLib.AppVersionNumber(2)

        Me.moPower = New IxroVex.Power.PowerManagement

        PlaceFormObjects()

        SetFormView(eFormDisplayMode.eFormDisplayMode_Log)
    End Sub
    ''' <summary>
    ''' The GPS is stopped first, which can pump messages while it waits. Then any map download is
    ''' aborted, the hot keys are released and the components are disposed. The port number on the
    ''' spinner is saved to the options before they are released.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        GPSStop()

        If moMapquest IsNot Nothing Then moMapquest.Abort()
        moMapquest = Nothing

        If moKeyboard IsNot Nothing Then
            moKeyboard.UnRegister(Keys.Up)
            moKeyboard.UnRegister(Keys.Down)
            moKeyboard.UnRegister(Keys.Left)
            moKeyboard.UnRegister(Keys.Right)

            moKeyboard.UnRegister(Keys.F1)
            moKeyboard.UnRegister(Keys.F3)
            moKeyboard.UnRegister(Keys.F5)
        End If
        moKeyboard = Nothing

        If moPower IsNot Nothing Then moPower.Dispose()
        moPower = Nothing

        If moInvoker IsNot Nothing Then moInvoker.Dispose()
        moInvoker = Nothing

        If moOptions IsNot Nothing Then
            moOptions.pnComPort = NumericUpDown1.Value
            moOptions.Save()
        End If
        moOptions = Nothing

        If moBmpZoom IsNot Nothing Then moBmpZoom.Dispose()
        moBmpZoom = Nothing

        If moLargeMapBitmap IsNot Nothing Then moLargeMapBitmap.Dispose()
        moLargeMapBitmap = Nothing

        moLastSatUpdate = Nothing

    End Sub

    ''' <summary>
    ''' Starts when Stopped and stops when Running. In Stopping or Restart, it only asks the user to
    ''' wait.
    ''' </summary>
    Private Sub cmdGPSStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGPSStartStop.Click
        Select Case Me.menuFormState
            Case eFormState.eFormState_Stopped
                GPSStart()
            Case eFormState.eFormState_Running
                GPSStop()
            Case Else
                MsgBox("Please Wait")
        End Select
    End Sub

    ''' <summary>
    ''' Opens COM5 directly with the options' baud rate and shows each chunk of received bytes as
    ''' two-digit hex in a message box. For example, bytes 36 and 10 appear as "24 0A ".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim comm As OpenNETCF.IO.Serial.Port
        Dim b As Byte

        comm = New OpenNETCF.IO.Serial.Port("COM5:")
        comm.Settings.BaudRate = moOptions.pnBuadRate
        comm.Settings.ByteSize = NumericUpDown1.Value
        comm.Settings.Parity = OpenNETCF.IO.Serial.Parity.None
        comm.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.One
        comm.Open()

        ' Polls the input buffer and leaves only when Cancel is chosen on one of the dumps.
        While True
            If comm.InBufferCount > 0 Then
                Dim bytes() As Byte
                Dim sOut As String = ""
                bytes = comm.Input
                For Each b In bytes
                    sOut = sOut & Hex(b).PadLeft(2, "0") & " "
                Next
                If MsgBox(sOut, MsgBoxStyle.OKCancel) = MsgBoxResult.Cancel Then
                    Exit While
                End If
                Me.Refresh()
            End If
        End While

        comm.Close()
        comm.Dispose()
        comm = Nothing
    End Sub
    ''' <summary>
    ''' Records the start point and the offsets at that moment, so MouseMove can compute absolute
    ''' offsets.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        mbolIsDragging = True
        moDraggingStart.X = e.X
        moDraggingStart.Y = e.Y
        mnOffsetXOrig = mnOffsetX
        mnOffsetYOrig = mnOffsetY
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If mbolIsDragging Then
            ' The offset moves opposite to the stylus so the map follows it. Dragging 20 pixels
            ' right from offset 100 gives 80. DrawMapImage clamps the result.
            mnOffsetX = mnOffsetXOrig - (e.X - moDraggingStart.X)
            mnOffsetY = mnOffsetYOrig - (e.Y - moDraggingStart.Y)
            DrawMapImage()
        End If
    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        mbolIsDragging = False
        moDraggingStart.X = 0
        moDraggingStart.Y = 0
    End Sub
    ''' <summary>
    ''' The sender carries the key code. Keys are ignored unless map view is selected, which
    ''' SetFormView marks through mnuMap.Checked. Arrow keys move the source rectangle by 5 map
    ''' pixels.
    ''' </summary>
    Private Sub moKeyboard_KeyPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles moKeyboard.KeyPressed
        If Me.mnuMap.Checked = False Then Exit Sub

        Select Case CType(sender, Int32)
            Case Keys.F1
                ZoomIn()
            Case Keys.F3
                ZoomOut()
            Case Keys.Up
                mnOffsetY -= 5
                DrawMapImage()
            Case Keys.Down
                mnOffsetY += 5
                DrawMapImage()
            Case Keys.Left
                mnOffsetX -= 5
                DrawMapImage()
            Case Keys.Right
                mnOffsetX += 5
                DrawMapImage()
            Case Keys.F5
                ManualRefreshMap()
        End Select
    End Sub
    Private Sub mnuRefreshMap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefreshMap.Click
        ManualRefreshMap()
    End Sub
    Private Sub mnuAbortLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbortLoad.Click
        If moMapquest IsNot Nothing Then moMapquest.Abort()
    End Sub
    Private Sub mnuZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZoomIn.Click
        ZoomIn()
    End Sub
    Private Sub mnuZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZoomOut.Click
        ZoomOut()
    End Sub
    ''' <summary>
    ''' Enter on a log line shows the selected entry in full in a message box.
    ''' </summary>
    Private Sub ListBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        If e.KeyData = Keys.Enter AndAlso Me.ListBox1.SelectedIndex >= 0 Then
            MsgBox(Me.ListBox1.SelectedItem)
        End If
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' moOptions is passed to the dialog. After OK, the export is restarted only when the export
    ''' type differs from the one in use; other settings are read when next used, such as the serial
    ''' settings in GPSStart.
    ''' </summary>
    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        Dim oOptions As New fGALBERA_Options(Me.moOptions)
        If oOptions.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If Me.penuCurrentExportType <> Me.moOptions.penuExportType Then
                ExportStop()
                ExportStart()
            End If
        End If
        oOptions.Dispose()
        oOptions = Nothing
    End Sub
    Private Sub mnuMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMap.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_Map)
    End Sub
    Private Sub mnuDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDebug.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_Log)
    End Sub
    Private Sub mnuSatalite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSatalite.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_Satalite)
    End Sub
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim oAbout As New fAbout()
        oAbout.ShowDialog()
        oAbout.Dispose()
        oAbout = Nothing
    End Sub
    Private Sub mnuShowHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowHelp.Click
        Dim oHelp As New fGALBERA_Help()
        oHelp.ShowDialog()
        oHelp.Dispose()
        oHelp = Nothing
    End Sub

    ''' <summary>
    ''' Windows CE shell and memory functions from coredll, used by ExecuteFile.
    ''' </summary>
    Private Declare Function ShellExecuteEx Lib "coredll" (ByRef ex As ShellExecuteInfo) As Integer
    Private Declare Sub LocalFree Lib "coredll" (ByVal ptr As IntPtr)
    Private Declare Function LocalAlloc Lib "coredll" (ByVal flags As Int32, ByVal size As Int32) As IntPtr
    ''' <summary>
    ''' The fields follow the order of the native SHELLEXECUTEINFO structure, which ShellExecuteEx
    ''' reads by position, so they must not be reordered.
    ''' </summary>
    Public Structure ShellExecuteInfo
        Public cbSize As UInt32
        Public fMask As UInt32
        Public hwnd As IntPtr
        Public lpVerb As IntPtr
        Public lpFile As IntPtr
        Public lpParameters As IntPtr
        Public lpDirectory As IntPtr
        Public nShow As Int32
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        Public lpClass As IntPtr
        Public hkeyClass As IntPtr
        Public dwHotKey As UInt32
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

    ''' <summary>
    ''' Colours the form and its main panels together. Blue means starting or restarting, red no
    ''' signal, yellow no fix, green a fix, and the start colour stopped.
    ''' </summary>
    Private Sub SetFormBackColor(ByVal i_eColor As Color)
        Me.pnGPSControls.BackColor = i_eColor
        Me.pnStartStop.BackColor = i_eColor
        Me.pnDebug.BackColor = i_eColor
        Me.pnMap.BackColor = i_eColor

        Me.BackColor = i_eColor
    End Sub

    ''' <summary>
    ''' Stacks the panels top to bottom, each placed from the one above. The map and satellite
    ''' panels take exactly the debug panel's rectangle, so switching views swaps panels in place.
    ''' Children are sized from their parents, so the parents must be sized first.
    ''' </summary>
    Private Sub PlaceFormObjects()
        If GeneralLib.IsWinCE() Then
            Me.pnStartStop.Top = 24
        Else
            Me.WindowState = FormWindowState.Normal
            Me.MinimizeBox = False
            Me.pnStartStop.Top = 0
        End If
        Me.pnStartStop.Left = 0
        Me.pnStartStop.Width = Me.Width

        Me.pnGPSControls.Top = Me.pnStartStop.Top + Me.pnStartStop.Height
        Me.pnGPSControls.Left = (Me.Width - Me.pnGPSControls.Width) / 2

        Me.pnDebug.Left = 0
        Me.pnDebug.Top = Me.pnGPSControls.Top + Me.pnGPSControls.Height
        Me.pnDebug.Width = Me.ClientSize.Width - 2 * Me.pnDebug.Left
        If GeneralLib.IsWinCE() Then
            Me.pnDebug.Height = Me.Height - Me.pnDebug.Top - 25
        Else
            Me.pnDebug.Height = Me.ClientSize.Height - Me.pnDebug.Top
        End If


        Me.ListBox1.Left = 5
        Me.ListBox1.Top = 0
        Me.ListBox1.Height = Me.ListBox1.Parent.Height - 2 * Me.ListBox1.Top
        Me.ListBox1.Width = Me.ListBox1.Parent.Width - 2 * Me.ListBox1.Left

        Me.pnMap.Width = pnDebug.Width
        Me.pnMap.Height = pnDebug.Height
        Me.pnMap.Top = pnDebug.Top
        Me.pnMap.Left = pnDebug.Left

        Me.pnSatalite.Width = pnDebug.Width
        Me.pnSatalite.Height = pnDebug.Height
        Me.pnSatalite.Top = pnDebug.Top
        Me.pnSatalite.Left = pnDebug.Left

        Me.PictureBox1.Top = 0
        Me.PictureBox1.Left = 0
        Me.PictureBox1.Width = PictureBox1.Parent.Width
        Me.PictureBox1.Height = PictureBox1.Parent.Height

        Me.prgMapStatus.Left = 0
        Me.prgMapStatus.Top = Me.prgMapStatus.Parent.Height - Me.prgMapStatus.Height
        Me.prgMapStatus.Width = Me.prgMapStatus.Parent.Width

    End Sub
    ''' <summary>
    ''' Hides every panel and unticks every view item, then shows the chosen one. mnuMainMap is
    ''' enabled only in map view, and mnuMap.Checked also gates the hot keys.
    ''' </summary>
    Private Sub SetFormView(ByVal i_eDisplaymode As eFormDisplayMode)
        Me.pnMap.Visible = False
        Me.pnDebug.Visible = False
        Me.pnSatalite.Visible = False
        Me.mnuDebug.Checked = False
        Me.mnuMap.Checked = False
        Me.mnuSatalite.Checked = False
        Me.mnuMainMap.Enabled = False

        Select Case i_eDisplaymode
            Case eFormDisplayMode.eFormDisplayMode_Log
                Me.pnDebug.Visible = True
                Me.mnuDebug.Checked = True
            Case eFormDisplayMode.eFormDisplayMode_Map
                Me.pnMap.Visible = True
                Me.mnuMap.Checked = True
                Me.mnuMainMap.Enabled = True
            Case eFormDisplayMode.eFormDisplayMode_Satalite
                Me.pnSatalite.Visible = True
                Me.mnuSatalite.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Stops any active export first and then captures the export type. File types get a new name,
    ''' "GPS-" plus a yyyyMMddHHmmss stamp, under \Flash Disk\ on Windows CE or \Storage\ otherwise.
    ''' The file itself is created only when the first point is written. For TCP, any old connection
    ''' is dropped, and the thread connects when needed.
    ''' </summary>
    Private Sub ExportStart()
        If Me.mbolIsExporting Then
            ExportStop()
        End If

        Me.mbolIsExporting = True
        Me.penuCurrentExportType = Me.moOptions.penuExportType
        Select Case Me.penuCurrentExportType
            Case GALBERA_Options.eExportType.eExportType_File
                If GeneralLib.IsWinCE() Then
                    msExportFile = "\Flash Disk\" & "GPS-" & Format(Now, "yyyyMMddHHmmss") & ".txt"
                Else
                    msExportFile = "\Storage\" & "GPS-" & Format(Now, "yyyyMMddHHmmss") & ".txt"
                End If
            Case GALBERA_Options.eExportType.eExportType_TCP
                If Me.moServer IsNot Nothing Then
                    Me.moServer.Disconnect()
                    Me.moServer = Nothing
                End If
                Me.moServer = Nothing
            Case GALBERA_Options.eExportType.eExportType_FileKML
                If GeneralLib.IsWinCE() Then
                    msExportFile = "\Flash Disk\" & "GPS-" & Format(Now, "yyyyMMddHHmmss") & ".kml"
                Else
                    msExportFile = "\Storage\" & "GPS-" & Format(Now, "yyyyMMddHHmmss") & ".kml"
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Only KML needs closing tags, and they are appended only when the file exists, meaning at
    ''' least one point was written. Any TCP connection is disconnected, and errors from that are
    ''' ignored.
    ''' </summary>
    Private Sub ExportStop()
        Dim oFileWriter As TextWriter
        If Me.mbolIsExporting = False Then Exit Sub

        Me.mbolIsExporting = False
        If Me.penuCurrentExportType = GALBERA_Options.eExportType.eExportType_FileKML Then
            Try
                oFileWriter = Nothing
                If Me.msExportFile <> "" Then
                    If File.Exists(Me.msExportFile) Then
                        oFileWriter = New StreamWriter(Me.msExportFile, True)
                    End If
                End If
            Catch ex As Exception
                Dim updateDebug As New EventHandler(AddressOf AddDebug)
                If Me.moInvoker IsNot Nothing Then Me.moInvoker.Invoke(updateDebug, Me, New UpdateDebug("ERR:" & ex.Message))
            End Try

            If oFileWriter IsNot Nothing Then
                oFileWriter.WriteLine("</Document>")
                oFileWriter.WriteLine("</kml>")
                oFileWriter.Close()
            End If
            Me.msExportFile = ""
        End If
        Try
            If Me.moServer IsNot Nothing Then
                Me.moServer.Disconnect()
                Me.moServer = Nothing
            End If
        Catch ex As Exception

        End Try
        Me.moServer = Nothing
    End Sub
    ''' <summary>
    ''' Positions within 0.0001 of the last exported one in both axes are dropped. Only one export
    ''' thread runs at a time. If one is running, the new values still overwrite the shared fields
    ''' but no new thread starts, so this fix is written only if the running thread has not yet read
    ''' them.
    ''' </summary>
    Private Sub ExportData(ByVal i_dLongitude As Decimal, ByVal i_dLatitude As Decimal, ByVal i_dAlt As Decimal)
        If Me.penuCurrentExportType = GALBERA_Options.eExportType.eExportType_Disabled Then
            Exit Sub
        End If
        If Not Me.mbolIsExporting Then Exit Sub

        If (Math.Abs(pdCurrentExportLong - i_dLongitude) > 0.0001) Or (Math.Abs(pdCurrentExportLat - i_dLatitude) > 0.0001) Then
            pdCurrentExportLong = i_dLongitude
            pdCurrentExportLat = i_dLatitude
            pdCurrentExportAlt = i_dAlt
            If moExportThread Is Nothing Then
                moExportThread = New Thread(AddressOf ExportDataThread)
                moExportThread.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Non-Nothing while an export thread runs. Every exit path of ExportDataThread resets it, so
    ''' the next fix can start another.
    ''' </summary>
    Private moExportThread As Threading.Thread
    ''' <summary>
    ''' Writes one record for the captured export type and then clears moExportThread. Files are
    ''' opened and closed for each record, so the data written so far stays on disk between fixes.
    ''' </summary>
    Private Sub ExportDataThread()
        Dim oFileWriter As TextWriter
        Dim sMsg As String
        ' A CSV header is written only when the file is first created. Each record is the
        ' timestamp, longitude, latitude and altitude.
        If Me.penuCurrentExportType = GALBERA_Options.eExportType.eExportType_File Then
            Try
                If Not File.Exists(msExportFile) Then
                    oFileWriter = New StreamWriter(msExportFile)
                    oFileWriter.WriteLine("Time,Longitude,Latitude,Alt")
                Else
                    oFileWriter = New StreamWriter(msExportFile, True)
                End If
            Catch ex As Exception
                Dim updateDebug As New EventHandler(AddressOf AddDebug)
                If Me.moInvoker IsNot Nothing Then Me.moInvoker.Invoke(updateDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                Me.moExportThread = Nothing
                Exit Sub
            End Try
            oFileWriter.WriteLine(Format(Now, "yyyyMMddHHmmss") & "," & Me.pdCurrentExportLong & "," & Me.pdCurrentExportLat & "," & Me.pdCurrentExportAlt)
            oFileWriter.Close()
        ElseIf Me.penuCurrentExportType = GALBERA_Options.eExportType.eExportType_TCP Then
            ' The TCP client is created lazily and connects whenever it is disconnected. On a
            ' failed connect, the message is logged and the client dropped, so the next fix tries
            ' again.
            If Me.moServer Is Nothing Then
                Me.moServer = New SimpleTCP()
            End If

            If Me.moServer.State = SimpleTCP.eSimpleTCPState.SimpleTCPState_Disconnected Then
                If Me.moServer.Connect(moOptions.psExportIP, moOptions.pnExportPort, sMsg) = False Then
                    Dim updateDebug As New EventHandler(AddressOf AddDebug)
                    If Me.moInvoker IsNot Nothing Then Me.moInvoker.Invoke(updateDebug, Me, New UpdateDebug(sMsg))
                    Me.moServer = Nothing
                    Me.moExportThread = Nothing
                    Exit Sub
                End If
            End If
            ' A send error is logged, but the connection is kept for the next record.
            Try
                Me.moServer.Send(Format(Now, "yyyyMMddHHmmss") & "," & Me.pdCurrentExportLong & "," & Me.pdCurrentExportLat & "," & Me.pdCurrentExportAlt)
            Catch ex As Exception
                Dim updateDebug As New EventHandler(AddressOf AddDebug)
                If Me.moInvoker IsNot Nothing Then Me.moInvoker.Invoke(updateDebug, Me, New UpdateDebug("ERR:" & ex.Message))
            End Try
        ElseIf Me.penuCurrentExportType = GALBERA_Options.eExportType.eExportType_FileKML Then
            ' The XML header and opening Document are written only when the file is created. Each
            ' record is a Placemark named by its timestamp, with coordinates in longitude,
            ' latitude, altitude order as KML expects. ExportStop appends the closing tags.
            Dim oFileWriterKML As TextWriter
            Try
                oFileWriterKML = Nothing
                If Me.msExportFile <> "" Then
                    If Not File.Exists(Me.msExportFile) Then
                        oFileWriterKML = New StreamWriter(Me.msExportFile)
                        oFileWriterKML.WriteLine("<?xml version='1.0' encoding='UTF-8'?>")
                        oFileWriterKML.WriteLine("<kml xmlns='http://earth.google.com/kml/2.0'>")
                        oFileWriterKML.WriteLine("<Document>")
                    Else
                        oFileWriterKML = New StreamWriter(Me.msExportFile, True)
                    End If
                End If
            Catch ex As Exception
                Dim updateDebug As New EventHandler(AddressOf AddDebug)
                If Me.moInvoker IsNot Nothing Then Me.moInvoker.Invoke(updateDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                Me.moExportThread = Nothing
                Exit Sub
            End Try
            If oFileWriterKML IsNot Nothing Then
                oFileWriterKML.WriteLine("<Placemark>")
                oFileWriterKML.WriteLine("<name>" & Format(Now, "yyyyMMddHHmmss") & "</name>")
                oFileWriterKML.WriteLine("<Point>")
                oFileWriterKML.WriteLine("<coordinates>")
                oFileWriterKML.WriteLine(Me.pdCurrentExportLong & "," & Me.pdCurrentExportLat & "," & Me.pdCurrentExportAlt)
                oFileWriterKML.WriteLine("</coordinates>")
                oFileWriterKML.WriteLine("</Point>")
                oFileWriterKML.WriteLine("</Placemark>")
                oFileWriterKML.Close()
            End If
        End If
        Me.moExportThread = Nothing
    End Sub

    ''' <summary>
    ''' EventHandler-shaped overload used through the invoker. It unwraps UpdateDebug.
    ''' </summary>
    Private Sub AddDebug(ByVal sender As Object, ByVal e As EventArgs)
        Dim osendmsg As UpdateDebug = e
        AddDebug(osendmsg.psMessage)
    End Sub
    ''' <summary>
    ''' Inserts at index 0, so the newest message is on top. Any exception from the list box is
    ''' swallowed.
    ''' </summary>
    Private Sub AddDebug(ByVal i_sMessage As String)
        Try
            Me.ListBox1.Items.Insert(0, i_sMessage)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The map events are forwarded through the invoker, so progress and drawing touch controls
    ''' only from there.
    ''' </summary>
    Private Sub moMapquest_MapLoaded(ByVal sMapLoc As String) Handles moMapquest.MapLoaded
        Dim updateMap As New EventHandler(AddressOf RefreshMap)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateMap, Me, New UpdateMap(sMapLoc))
    End Sub
    Private Sub moMapquest_MapLoadError(ByVal sError As String) Handles moMapquest.MapLoadError
        Dim updateDebug As New EventHandler(AddressOf AddDebug)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("Error:" & sError))
    End Sub
    Private Sub moMapquest_MapRetrieveStart() Handles moMapquest.MapRetrieveStart
        Dim mapStart As New EventHandler(AddressOf EventMapRetrieveStart)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(mapStart)
    End Sub
    Private Sub moMapquest_MapRetrieveStop() Handles moMapquest.MapRetrieveStop
        Dim mapStop As New EventHandler(AddressOf EventMapRetrieveStop)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(mapStop)
    End Sub
    Private Sub moMapquest_MapUpdatePing() Handles moMapquest.MapUpdatePing
        Dim mapping As New EventHandler(AddressOf EventMapUpdatePing)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(mapping)
    End Sub
    ''' <summary>
    ''' Starts timing the download, then resets the progress bar and shows it over the map.
    ''' </summary>
    Private Sub EventMapRetrieveStart(ByVal sender As Object, ByVal obj As EventArgs)
        Me.moMapTiming = New FreqTimer()
        Me.moMapTiming.Reset()

        Me.prgMapStatus.Value = Me.prgMapStatus.Minimum
        Me.prgMapStatus.Visible = True
        Me.prgMapStatus.BringToFront()
    End Sub
    ''' <summary>
    ''' Logs the load time. Clearing moMapquest is what allows the next automatic or manual request.
    ''' </summary>
    Private Sub EventMapRetrieveStop(ByVal sender As Object, ByVal obj As EventArgs)
        Me.prgMapStatus.Visible = False
        AddDebug("Map Load Time: " & Me.moMapTiming.GetElapseTime)
        Me.prgMapStatus.Visible = False
        Me.moMapTiming = Nothing
        Me.moMapquest = Nothing
    End Sub
    ''' <summary>
    ''' Advances the progress bar by one and wraps to the minimum at the maximum, so it cycles
    ''' rather than measuring completion.
    ''' </summary>
    Private Sub EventMapUpdatePing(ByVal sender As Object, ByVal obj As EventArgs)
        If Me.prgMapStatus.Value >= Me.prgMapStatus.Maximum Then
            Me.prgMapStatus.Value = Me.prgMapStatus.Minimum
        Else
            Me.prgMapStatus.Value += 1
        End If
    End Sub
    ''' <summary>
    ''' Loads the downloaded file and returns silently on failure, leaving the file in place. The
    ''' zoom steps and offsets are computed only for the first map; later maps keep the current zoom
    ''' and pan. The file is deleted after loading.
    ''' </summary>
    Private Sub RefreshMap(ByVal sender As Object, ByVal map As EventArgs)
        Dim bmpNew As Bitmap
        Dim oMap As UpdateMap = map

        Try
            bmpNew = New Bitmap(oMap.psMapLoc)
        Catch ex As Exception
            Exit Sub
        End Try


        If Me.moLargeMapBitmap Is Nothing Then
            ' Example: a bitmap 800 wide in a picture box 240 wide gives (800 − 240) / 4 = 140
            ' pixels per step.
            mdZoomDeltaX = (bmpNew.Width - Me.PictureBox1.Width) / kMaxZoomIndex
            mdZoomDeltaY = (bmpNew.Height - Me.PictureBox1.Height) / kMaxZoomIndex
            ResetOffsets(bmpNew)
        End If

        ' The picture box shows moBmpZoom, not this bitmap, so the old map can be disposed before
        ' the redraw.
        If moLargeMapBitmap IsNot Nothing Then moLargeMapBitmap.Dispose()
        moLargeMapBitmap = bmpNew
        DrawMapImage()

        Try
            File.Delete(oMap.psMapLoc)
        Catch ex As Exception
            Dim updateDebug As New EventHandler(AddressOf AddDebug)
            If moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("Error:" & ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Uses the values shown in the text boxes. It refuses when a download is running or no fix is
    ''' shown. It does not update the automatic map centre.
    ''' </summary>
    Private Sub ManualRefreshMap()
        If moMapquest IsNot Nothing Then
            Dim updateDebug As New EventHandler(AddressOf AddDebug)
            If Me.moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("Map Already Loading"))
            Exit Sub
        End If
        If Me.txtLongitude.Text = "" Or Me.txtLatitude.Text = "" Then
            Dim updateDebug As New EventHandler(AddressOf AddDebug)
            If Me.moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("No data to load to map"))
            Exit Sub
        End If

        moMapquest = New MapquestMap()
        If moMapquest.RequestNewMapASync(txtLongitude.Text, txtLatitude.Text, CStr(moOptions.pnMapZoomLevel)) = False Then
            moMapquest = Nothing
            Dim updateDebug As New EventHandler(AddressOf AddDebug)
            If moInvoker IsNot Nothing Then moInvoker.Invoke(updateDebug, Me, New UpdateDebug("Error refreshing map"))
        End If
    End Sub
    ''' <summary>
    ''' Clamps the offsets, crops the source rectangle and scales it into the reused moBmpZoom.
    ''' Example: bitmap 800, box 240, step 140 and index 2 give a selection 800 − 280 = 520 wide,
    ''' drawn into 240 pixels, with the offset limited to 0..280.
    ''' </summary>
    Private Sub DrawMapImage()
        If Me.moLargeMapBitmap Is Nothing Then Exit Sub

        If mnOffsetX < 0 Then mnOffsetX = 0
        Dim nMaxX As Integer = CInt(moLargeMapBitmap.Width - mdZoomDeltaX * (kMaxZoomIndex - mnZoomIndex) - PictureBox1.Width)
        If mnOffsetX > nMaxX Then mnOffsetX = nMaxX

        If mnOffsetY < 0 Then mnOffsetY = 0
        Dim nMaxY As Integer = CInt(moLargeMapBitmap.Height - mdZoomDeltaY * (kMaxZoomIndex - mnZoomIndex) - PictureBox1.Height)
        If mnOffsetY > nMaxY Then mnOffsetY = nMaxY

        If Me.moBmpZoom Is Nothing Then Me.moBmpZoom = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        Dim oGC As Graphics = Graphics.FromImage(moBmpZoom)

        Dim oSelect As Rectangle = New Rectangle(mnOffsetX, mnOffsetY, CInt(moLargeMapBitmap.Width - mdZoomDeltaX * mnZoomIndex), CInt(moLargeMapBitmap.Height - mdZoomDeltaY * mnZoomIndex))
        Dim oTarget As Rectangle = New Rectangle(0, 0, moBmpZoom.Width, moBmpZoom.Height)

        oGC.DrawImage(moLargeMapBitmap, oTarget, oSelect, GraphicsUnit.Pixel)

        oGC.Dispose()

        PictureBox1.Image = moBmpZoom
        PictureBox1.Update()
    End Sub
    ''' <summary>
    ''' Centres the selection in the bitmap. With the same figures at index 2, the X offset is (800
    ''' − 280 − 240) / 2 = 140. Any drag in progress is cancelled.
    ''' </summary>
    Private Sub ResetOffsets(ByVal i_oLargeBitmap As Bitmap)
        mbolIsDragging = False
        mnOffsetX = CInt((i_oLargeBitmap.Width - mdZoomDeltaX * (kMaxZoomIndex - mnZoomIndex) - PictureBox1.Width) / 2)
        mnOffsetY = CInt((i_oLargeBitmap.Height - mdZoomDeltaY * (kMaxZoomIndex - mnZoomIndex) - PictureBox1.Height) / 2)
    End Sub
    Private Sub ResetOffsets()
        If Me.moLargeMapBitmap Is Nothing Then Exit Sub
        ResetOffsets(Me.moLargeMapBitmap)
    End Sub
    ''' <summary>
    ''' A higher index means a smaller selection and so a larger image, capped at the maximum. The
    ''' view is recentred, discarding any pan.
    ''' </summary>
    Private Sub ZoomIn()
        mnZoomIndex += 1
        If mnZoomIndex > kMaxZoomIndex Then mnZoomIndex = kMaxZoomIndex

        ResetOffsets()

        DrawMapImage()
    End Sub
    ''' <summary>
    ''' A lower index means a larger selection and a smaller image, floored at 0. The view is
    ''' recentred.
    ''' </summary>
    Private Sub ZoomOut()
        mnZoomIndex -= 1
        If mnZoomIndex < 0 Then mnZoomIndex = 0

        ResetOffsets()

        DrawMapImage()
    End Sub

    ''' <summary>
    ''' Names are upper-cased, stripped of NUL characters and trimmed. A wakeup is queued only when
    ''' RESUMING or ON directly follows SUSPEND, and any other name clears the flag.
    ''' </summary>
    Private Sub moPower_PowerTransitionEvent(ByVal sender As Object, ByVal e As IxroVex.Power.PowerTransitionEventArgs) Handles moPower.PowerTransitionEvent
        Dim sState As String = e.Name.ToUpper.Replace(Chr(0), "").Trim

        Select Case sState
            Case "SUSPEND"
                mbolJustSuspended = True
            Case "RESUMING"
                If mbolJustSuspended Then
                    Dim Wakeup As New EventHandler(AddressOf EventHandleWakeup)
                    moInvoker.Invoke(Wakeup)
                End If
                mbolJustSuspended = False
            Case "ON"
                If mbolJustSuspended Then
                    Dim Wakeup As New EventHandler(AddressOf EventHandleWakeup)
                    moInvoker.Invoke(Wakeup)
                End If
                mbolJustSuspended = False
            Case Else
                mbolJustSuspended = False
        End Select
    End Sub
    ''' <summary>
    ''' Acts only when Running. It stops the GPS, marks Restart, waits pnTotalWaitTime by the
    ''' FreqTimer while polling every 250 ms, then starts again. Restart is set after GPSStop
    ''' because its cleanup sets Stopped. If anything moves the state off Restart during the wait,
    ''' it leaves without restarting.
    ''' </summary>
    Private Sub EventHandleWakeup(ByVal sender As Object, ByVal sat As EventArgs)
        Dim nRunningTime As Long
        Dim nTimeLeft As Integer
        Dim nTotalWaitTime As Integer
        Dim oElapseTime As FreqTimer

        nTotalWaitTime = moOptions.pnTotalWaitTime

        oElapseTime = New FreqTimer
        nTimeLeft = 1000
        nRunningTime = 0
        If Me.menuFormState = eFormState.eFormState_Running Then
            SetFormBackColor(Color.Blue)
            GPSStop()
            cmdGPSStartStop.Text = "Restart"
            cmdGPSStartStop.Invalidate()
            Me.menuFormState = eFormState.eFormState_Restart
            oElapseTime.Reset()
            Do
                nRunningTime = oElapseTime.GetElapseTime()
                If nRunningTime > nTimeLeft Then
                    ' A countdown is logged once per 1000 timer units. With a total of 5000, it
                    ' logs 5000, then 4000, and so on.
                    AddDebug("Restarting:" & nTotalWaitTime - (nTimeLeft - 1000))
                    nTimeLeft += 1000
                End If
                Application.DoEvents()
                Threading.Thread.Sleep(250)
                If Me.menuFormState <> eFormState.eFormState_Restart Then
                    Exit Sub
                End If
            Loop Until nRunningTime > nTotalWaitTime
            GPSStart()
        End If
    End Sub

    ''' <summary>
    ''' Sends the literal WAAS-on sentence and logs the Boolean returned by SendGpsMessage.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddDebug("Sending WAAS ON")
        Dim bolX As Boolean = moGPS.SendGpsMessage("$PSRF151,01*0f")
        AddDebug("Sent WAAS ON:" & bolX)

    End Sub
    ''' <summary>
    ''' Sends the literal WAAS-off sentence and logs the Boolean returned by SendGpsMessage.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddDebug("Sending WAAS OFF")
        Dim bolX As Boolean = moGPS.SendGpsMessage("$PSRF151,00*0e")
        AddDebug("Sent WAAS OFF:" & bolX)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click

    End Sub
    Private Sub GPSComThread()

    End Sub

    ''' <summary>
    ''' Does nothing without a session. The sentence is logged with a "&lt;&lt;" prefix before it is
    ''' sent.
    ''' </summary>
    Private Sub mnuColdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColdReset.Click
        If moGPS Is Nothing Then Exit Sub
        Dim sMsg As String = BuildGPSSentence("$PSRF104,,,,,,,,4")
        AddDebug("<<" & sMsg)
        moGPS.SendGpsMessage(sMsg)
    End Sub
    ''' <summary>
    ''' Appends "*" and the two-hex-digit checksum of the command.
    ''' </summary>
    Function BuildGPSSentence(ByVal i_sCommand As String) As String
        Return i_sCommand & "*" & GetChecksum(i_sCommand)
    End Function
    ''' <summary>
    ''' XORs the character codes after "$" up to the first "*". Example: "$AB" gives 0x41 xor 0x42 =
    ''' 0x03, returned as "03". The first-character branch equals an XOR with 0. A character above
    ''' code 255 makes Convert.ToByte throw.
    ''' </summary>
    Function GetChecksum(ByVal sentence As String) As String
        Dim Checksum As Byte
        Dim c As Char
        For Each c In sentence
            Select Case c
                Case "$"c
                    ' Ignore the dollar sign
                Case "*"c
                    ' Stop processing before the asterisk
                    Exit For
                Case Else
                    ' Is this the first value for the checksum?
                    If Checksum = 0 Then
                        ' Yes. Set the checksum to the value
                        Checksum = Convert.ToByte(c)
                    Else
                        ' No. XOR the checksum with this character's value
                        Checksum = Checksum Xor Convert.ToByte(c)
                    End If
            End Select
        Next
        Return Checksum.ToString("X2")
    End Function

    ''' <summary>
    ''' Moves the window toward earlier satellites, stopping at 0, and redraws from the stored data.
    ''' </summary>
    Private Sub cmdSatAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSatAdd.Click
        If mnSatOffset > 0 Then mnSatOffset -= 1
        UpdateSatPos(moLastSatUpdate)
    End Sub
    ''' <summary>
    ''' Moves the window toward later satellites with no upper limit. Slots past the end of the
    ''' array show "XX".
    ''' </summary>
    Private Sub cmdSatMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSatMinus.Click
        mnSatOffset += 1
        UpdateSatPos(moLastSatUpdate)
    End Sub
End Class
