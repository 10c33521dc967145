Imports System.IO
Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs GALBERA_Main as the program does, in a working folder of its own, fed by the GPS
''' receiver stand-in through the OpenNETCF replacement.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "galbera-" & Guid.NewGuid().ToString("N"))
    Public Form As GALBERA_Main
    Public Receiver As Process
    Public ReceiverLines As New List(Of String)

    Public Shared Function FindRoot() As String
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(sDir, "stubs"))
            sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return sDir
    End Function

    Public Sub New()
        Directory.CreateDirectory(WorkDir)
        Environment.CurrentDirectory = WorkDir
        Environment.SetEnvironmentVariable("COREDLL_POWER", Path.Combine(WorkDir, "power"))
        File.Delete(GALBERA_Options.SettingsFile())
    End Sub

    ''' <summary>
    ''' Starts the receiver stand-in on COM1 with the sample track from its first fix with a
    ''' position on, after i_nNoFix seconds without one.
    ''' </summary>
    Public Sub StartReceiver(Optional ByVal i_nNoFix As Integer = 1)
        Dim oLines As New List(Of String)
        Dim nNoFix As Integer = 0
        Dim bolKeep As Boolean = True
        For Each sLine As String In File.ReadAllLines(Path.Combine(Root, "stubs", "gps-track.nmea"))
            If Not sLine.StartsWith("$") Then Continue For
            If sLine.StartsWith("$GPGGA") Then
                Dim bolFix As Boolean = sLine.Split(","c)(6) <> "0"
                If Not bolFix Then nNoFix += 1
                bolKeep = bolFix OrElse nNoFix <= i_nNoFix
            End If
            If bolKeep Then oLines.Add(sLine)
        Next
        Dim sTrack As String = Path.Combine(WorkDir, "track.nmea")
        File.WriteAllLines(sTrack, oLines.ToArray())
        Dim sLink As String = Path.Combine(WorkDir, "com1")
        Environment.SetEnvironmentVariable("COM1", sLink)
        Dim oInfo As New ProcessStartInfo("python3", """" & Path.Combine(Root, "stubs", "gps-receiver") & """ """ & sLink & """ """ & sTrack & """")
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        Receiver = Process.Start(oInfo)
        AddHandler Receiver.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock ReceiverLines : ReceiverLines.Add(e.Data) : End SyncLock
        Receiver.BeginOutputReadLine()
        Assert.True(WaitFor(Function() File.Exists(sLink), 5000))
    End Sub

    ''' <summary>
    ''' Opens the main window as Sub Main does, and waits until it has loaded.
    ''' </summary>
    Public Function Open() As GALBERA_Main
        Form = New GALBERA_Main()
        Form.Show()
        Pump(200)
        Return Form
    End Function

    ''' <summary>
    ''' Lets the window work (events posted to the UI thread) until the condition holds.
    ''' </summary>
    Public Shared Function WaitFor(ByVal i_oCondition As Func(Of Boolean), Optional ByVal i_nTimeout As Integer = 15000) As Boolean
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        Do Until i_oCondition()
            If oWatch.ElapsedMilliseconds > i_nTimeout Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Shared Sub Pump(ByVal i_nMilliseconds As Integer)
        WaitFor(Function() False, i_nMilliseconds)
    End Sub

    ''' <summary>
    ''' Calls one of the form's own methods or event handlers by name.
    ''' </summary>
    Public Function CallForm(ByVal i_sName As String, ByVal ParamArray i_aryArgs() As Object) As Object
        Dim oMethod As MethodInfo = Nothing
        For Each oCandidate As MethodInfo In GetType(GALBERA_Main).GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If oCandidate.Name = i_sName AndAlso oCandidate.GetParameters().Length = i_aryArgs.Length Then oMethod = oCandidate
        Next
        Return oMethod.Invoke(Form, i_aryArgs)
    End Function

    Public Function Field(ByVal i_sName As String) As Object
        Return GetType(GALBERA_Main).GetField(i_sName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Form)
    End Function

    ''' <summary>
    ''' The GPS log's entries, newest first.
    ''' </summary>
    Public Function Log() As List(Of String)
        Return Form.ListBox1.Items.Cast(Of String)().ToList()
    End Function

    Public Function LogHas(ByVal i_sText As String) As Boolean
        Return Log().Exists(Function(s) s.Contains(i_sText))
    End Function

    ''' <summary>
    ''' How often the receiver stand-in has printed i_sLine, i.e. been sent it.
    ''' </summary>
    Public Function ReceiverCount(ByVal i_sLine As String) As Integer
        SyncLock ReceiverLines
            Return ReceiverLines.FindAll(Function(s) s = i_sLine).Count
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs i_oAction on the next modal window once the message loop shows it (the caller then
    ''' opens it), e.g. to fill in a dialog or read a MsgBox; the window is closed afterwards if
    ''' the action left it open.
    ''' </summary>
    Public Shared Sub OnNextDialog(ByVal i_oAction As Action(Of Form))
        Dim oTimer As New System.Windows.Forms.Timer()
        oTimer.Interval = 200
        AddHandler oTimer.Tick, Sub()
                                    For Each oOpen As Form In Application.OpenForms
                                        If oOpen.Modal Then
                                            oTimer.Stop()
                                            Try
                                                i_oAction(oOpen)
                                            Finally
                                                If oOpen.Visible Then oOpen.Close()
                                            End Try
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>
    ''' The texts a window holds: its controls' and its own string fields (a MsgBox draws its text).
    ''' </summary>
    Public Shared Function TextsOf(ByVal i_oForm As Form) As String
        Dim sTexts As String = i_oForm.Text
        For Each oControl As Control In i_oForm.Controls
            sTexts &= "|" & oControl.Text
        Next
        For Each oField As FieldInfo In i_oForm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If oField.FieldType Is GetType(String) Then sTexts &= "|" & CStr(oField.GetValue(i_oForm))
        Next
        Return sTexts
    End Function

    Public Shared Sub SaveOptions(ByVal i_oChange As Action(Of GALBERA_Options))
        Dim oOptions As New GALBERA_Options()
        i_oChange(oOptions)
        oOptions.Save()
    End Sub

    Public Function ExportFiles(ByVal i_sPattern As String) As String()
        Return Directory.GetFiles(WorkDir, i_sPattern)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oOpen As Form In Application.OpenForms.Cast(Of Form)().ToList()
            oOpen.Close()
        Next
        Form = Nothing
        If Receiver IsNot Nothing AndAlso Not Receiver.HasExited Then Receiver.Kill()
        Pump(100)
        Environment.CurrentDirectory = Path.GetTempPath()
        Try
            Directory.Delete(WorkDir, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
