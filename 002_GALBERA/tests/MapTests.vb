Imports System.IO

''' <summary>
''' The map site stand-in (stubs/mapserver, images after 2 s) as http_proxy for the whole class:
''' Mono reads http_proxy once per process. Requests holds the lines it logs.
''' </summary>
Public Class MapSite
    Implements IDisposable

    ''' <summary>
    ''' The python3 process currently serving; each Start call replaces it, so Dispose and the tests
    ''' always act on the latest one.
    ''' </summary>
    Public Server As Process
    ''' <summary>
    ''' Every stderr line the server prints, added on the reader thread, so every read and write
    ''' locks the list itself; Start and each test's constructor clear it so Got counts only the
    ''' current traffic.
    ''' </summary>
    Public Requests As New List(Of String)
    ''' <summary>
    ''' Random.Next excludes its upper bound, so ports fall in 20000 to 29999; Start draws a new one
    ''' whenever the server exits during startup.
    ''' </summary>
    Private mnPort As Integer = New Random().Next(20000, 30000)

    Public Sub New()
        Start()
        ' Set only after Start returns, because Start may have moved to another port before a
        ' server stayed up.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & mnPort)
    End Sub

    Public Sub Start()
        Dim sServer As String = Path.Combine(Harness.FindRoot(), "stubs", "mapserver")
        ' Repeats until a started server is still alive after its startup wait, for example when
        ' the first port was already taken.
        Do
            SyncLock Requests : Requests.Clear() : End SyncLock
            ' The script path is quoted so a root containing spaces stays one argument.
            Dim oInfo As New ProcessStartInfo("python3", """" & sServer & """ --delay 2 --port " & mnPort)
            oInfo.UseShellExecute = False
            oInfo.RedirectStandardError = True
            Server = Process.Start(oInfo)
            ' A null Data marks the end of the stream and is not logged.
            AddHandler Server.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock Requests : Requests.Add(e.Data) : End SyncLock
            Server.BeginErrorReadLine()
            ' Stops waiting as soon as the server exits or has printed a line containing
            ' "listening".
            Harness.WaitFor(Function() Server.HasExited OrElse Got("listening") > 0, 5000)
            ' A server that is still running counts as started even if the wait ran out without
            ' "listening".
            If Not Server.HasExited Then Exit Sub
            mnPort = New Random().Next(20000, 30000)
        Loop
    End Sub

    ''' <summary>
    ''' Counts logged lines containing the text as a case-sensitive substring; two logged "GET
    ''' .../map.gif" lines give 2 for "map.gif".
    ''' </summary>
    Public Function Got(ByVal i_sText As String) As Integer
        SyncLock Requests
            Return Requests.FindAll(Function(s) s.Contains(i_sText)).Count
        End SyncLock
    End Function

    ''' <summary>
    ''' Process.Kill on an exited process throws, hence the check.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Server.HasExited Then Server.Kill()
    End Sub

End Class

''' <summary>
''' One test a map job of the main window, used as a new user would, then the map rules.
''' </summary>
Public Class MapTests
    Implements IClassFixture(Of MapSite)

    ''' <summary>
    ''' One fixture instance is shared by every test in the class, so one test killing the server
    ''' affects the next.
    ''' </summary>
    Private ReadOnly moSite As MapSite

    Public Sub New(ByVal i_oSite As MapSite)
        moSite = i_oSite
        ' A test that killed the server and failed before restarting it would leave it dead, so
        ' the server is started again here.
        If moSite.Server.HasExited Then moSite.Start()
        SyncLock moSite.Requests : moSite.Requests.Clear() : End SyncLock
    End Sub

    ''' <summary>
    ''' Sends a WM_KEYDOWN (&amp;H100) with the key as wParam through the application's message
    ''' filters and no window handle, so the form sees the key only through a filter it installed.
    ''' </summary>
    Private Shared Sub Press(ByVal i_eKey As Keys)
        Application.FilterMessage(Message.Create(IntPtr.Zero, &H100, New IntPtr(i_eKey), IntPtr.Zero))
    End Sub

    ' View > Map with the receiver running and a position shown; a map loaded if asked.
    Private Shared Function OpenMapView(ByVal h As Harness, Optional ByVal i_bolLoad As Boolean = False) As GALBERA_Main
        h.StartReceiver()
        Dim f As GALBERA_Main = h.Open()
        ' Opens the map view, then starts the GPS; a non-empty latitude proves a position has
        ' arrived.
        f.mnuMap.PerformClick()
        f.cmdGPSStartStop.PerformClick()
        Assert.True(Harness.WaitFor(Function() f.txtLatitude.Text <> ""))
        If i_bolLoad Then Press(Keys.F5) : WaitForMap(h)
        Return f
    End Function

    Private Shared Sub WaitForMap(ByVal h As Harness)
        ' A load is finished only when an image is shown and the form's _moMapquest field has been
        ' cleared again.
        Assert.True(Harness.WaitFor(Function() h.Form.PictureBox1.Image IsNot Nothing AndAlso h.Field("_moMapquest") Is Nothing))
    End Sub

    ' What the picture box shows at a point: the map's red centre mark, its dark border, or map.
    Private Shared Function Shows(ByVal f As GALBERA_Main, ByVal i_nX As Integer, ByVal i_nY As Integer) As String
        Dim c As Color = CType(f.PictureBox1.Image, Bitmap).GetPixel(i_nX, i_nY)
        ' Blue is ignored: (200,50,50) gives "red", (40,40,40) gives "dark", (120,200,120) gives
        ' "map"; GetPixel throws for points outside the image.
        Return If(c.R > 150 AndAlso c.G < 100, "red", If(c.R < 100, "dark", "map"))
    End Function

    Private Shared Function Offset(ByVal h As Harness) As Point
        Return New Point(CInt(h.Field("mnOffsetX")), CInt(h.Field("mnOffsetY")))
    End Function

    Private Shared Sub Drag(ByVal h As Harness, ByVal i_nX As Integer, ByVal i_nY As Integer)
        ' The press is at (0,0) and the move and release are at the target, so the whole drag
        ' vector is applied in one move.
        h.CallForm("PictureBox1_MouseDown", h.Form.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        For Each sEvent As String In {"Move", "Up"}
            h.CallForm("PictureBox1_Mouse" & sEvent, h.Form.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, i_nX, i_nY, 0))
        Next
    End Sub

    <Fact>
    Public Sub AutoUpdateLoadsMapsByItselfAsThePositionMoves()
        Using h As New Harness()
            ' Saved before the form opens so the form starts with automatic maps on.
            Harness.SaveOptions(Sub(o) o.pbolAutoMap = True)
            Dim f As GALBERA_Main = OpenMapView(h)
            Assert.True(Harness.WaitFor(Function() f.prgMapStatus.Visible))
            ' The progress bar's screen rectangle, mapped back into form coordinates, must lie
            ' inside the visible client area.
            Assert.True(f.ClientRectangle.Contains(f.RectangleToClient(f.prgMapStatus.RectangleToScreen(f.prgMapStatus.ClientRectangle))))
            f.prgMapStatus.Value = f.prgMapStatus.Maximum
            ' Pushing the bar to its maximum and then waiting for its minimum shows that the form
            ' itself resets it.
            Assert.True(Harness.WaitFor(Function() f.prgMapStatus.Value = f.prgMapStatus.Minimum))
            Assert.True(Harness.WaitFor(Function() h.LogHas("Map Load Time") AndAlso Not f.prgMapStatus.Visible))
            Assert.NotNull(f.PictureBox1.Image)
            ' Two or more image requests show that a further map was fetched without any key or
            ' menu.
            Assert.True(Harness.WaitFor(Function() moSite.Got("map.gif") >= 2))
        End Using
    End Sub

    <Fact>
    Public Sub RefreshMapAndF5LoadTheShownPosition()
        Using h As New Harness()
            h.StartReceiver()
            Dim f As GALBERA_Main = h.Open()
            f.mnuMap.PerformClick()
            f.mnuRefreshMap.PerformClick()
            ' Asking for a map before the GPS runs logs that there is no data.
            Assert.True(Harness.WaitFor(Function() h.LogHas("No data to load to map")))
            f.cmdGPSStartStop.PerformClick()
            ' Runs the same checks once for F5 and once for the Refresh Map menu.
            For Each oRefresh As Action In New Action() {Sub() Press(Keys.F5), Sub() f.mnuRefreshMap.PerformClick()}
                Assert.True(Harness.WaitFor(Function() f.txtLatitude.Text <> "" AndAlso h.Field("_moMapquest") Is Nothing))
                ' The trailing "&" stops a shorter number matching a longer one: "latitude=45.52&"
                ' is not found in "latitude=45.523&".
                Dim sAt As String = "latitude=" & f.txtLatitude.Text & "&longitude=" & f.txtLongitude.Text & "&"
                ' Kept so the test can prove the load replaced the shown bitmap with a new object.
                Dim oShown As Object = h.Field("moLargeMapBitmap")
                oRefresh()
                ' A second F5 while a load runs must be refused with a log line instead of
                ' starting another load.
                Press(Keys.F5)
                Assert.True(Harness.WaitFor(Function() h.LogHas("Map Already Loading")))
                f.ListBox1.Items.Clear()
                Assert.True(Harness.WaitFor(Function() moSite.Got(sAt) > 0))
                WaitForMap(h)
                Assert.NotSame(oShown, h.Field("moLargeMapBitmap"))
                ' A finished load must leave no files matching map_ in the export folder.
                Assert.Empty(h.ExportFiles("*map_*"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ZoomStepsBetweenWholeMapAndOneToOneCentred()
        Using h As New Harness()
            Dim f As GALBERA_Main = OpenMapView(h)
            Press(Keys.F3)
            Assert.Equal(3, h.Field("mnZoomIndex"))
            Press(Keys.F5) : WaitForMap(h)
            Assert.Equal("red", Shows(f, f.PictureBox1.Width \ 2, f.PictureBox1.Height \ 2))
            For nStep As Integer = 0 To 10
                If nStep > 5 Then
                    If nStep Mod 2 = 0 Then Press(Keys.F1) Else f.mnuZoomIn.PerformClick()
                ElseIf nStep > 0 Then
                    If nStep Mod 2 = 0 Then Press(Keys.F3) Else f.mnuZoomOut.PerformClick()
                Else
                    Press(Keys.F1)
                End If
                ' Traced expected index: steps 0 to 5 zoom out from 4 and stop at 0 (4,3,2,1,0,0);
                ' steps 6 to 10 zoom in and stop at 4 (1,2,3,4,4).
                Dim nIndex As Integer = If(nStep <= 5, Math.Max(0, 4 - nStep), Math.Min(4, nStep - 5))
                Assert.Equal(nIndex, h.Field("mnZoomIndex"))
                Assert.Equal("red", Shows(f, f.PictureBox1.Width \ 2, f.PictureBox1.Height \ 2))
                ' Only at index 0, the whole map, does the left edge at mid-height show the dark
                ' border.
                Assert.Equal(nIndex = 0, Shows(f, 0, f.PictureBox1.Height \ 2) = "dark")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ArrowKeysAndDraggingPanWithinTheMap()
        Using h As New Harness()
            Dim f As GALBERA_Main = OpenMapView(h, True)
            Dim oMid As Point = Offset(h)
            ' The largest offset is the map's 800 pixels minus the picture box size in each
            ' direction.
            Dim oMax As New Point(800 - f.PictureBox1.Width, 800 - f.PictureBox1.Height)
            Press(Keys.Right) : Press(Keys.Down)
            ' Each arrow key moves the offset by 5 pixels.
            Assert.Equal(oMid + New Size(5, 5), Offset(h))
            Press(Keys.Left) : Press(Keys.Left) : Press(Keys.Up) : Press(Keys.Up)
            Assert.Equal(oMid - New Size(5, 5), Offset(h))
            Drag(h, 30, -20)
            ' The drag moves the map with the mouse, so the offset changes by the negated drag:
            ' (oMid-5,-5) plus (-30,+20) gives oMid-(35,-15).
            Assert.Equal(oMid - New Size(35, -15), Offset(h))
            Drag(h, 2000, 2000)
            Press(Keys.Up)
            ' An oversized drag followed by Up leaves the offset at zero, the top-left edge, where
            ' the border shows.
            Assert.Equal(Point.Empty, Offset(h))
            Assert.Equal("dark", Shows(f, 0, 0))
            Drag(h, -2000, -2000)
            Press(Keys.Right)
            Assert.Equal(oMax, Offset(h))
            Assert.Equal("dark", Shows(f, f.PictureBox1.Width - 1, f.PictureBox1.Height - 1))
            f.mnuDebug.PerformClick()
            Press(Keys.Left)
            ' After the Debug menu is clicked, Left no longer moves the offset away from oMax.
            Assert.Equal(oMax, Offset(h))
        End Using
    End Sub

    <Fact>
    Public Sub AbortStopsALoadAndAFailedLoadLetsTheNextStart()
        Using h As New Harness()
            Dim f As GALBERA_Main = OpenMapView(h)
            f.mnuRefreshMap.PerformClick()
            Assert.True(Harness.WaitFor(Function() moSite.Got("map.adp") > 0))
            f.mnuAbortLoad.PerformClick()
            ' Pumping for three seconds, longer than the server's two-second image delay, gives an
            ' aborted load time to have delivered anything.
            Harness.Pump(3000)
            Assert.True(h.Field("_moMapquest") Is Nothing)
            Assert.False(f.prgMapStatus.Visible)
            Assert.Null(f.PictureBox1.Image)

            moSite.Server.Kill()
            ' Waiting for exit makes sure the next F5 cannot reach the server.
            moSite.Server.WaitForExit()
            f.ListBox1.Items.Clear()
            Press(Keys.F5)
            ' A failed load logs "Error:" and clears _moMapquest, which the next F5 needs before
            ' it can start.
            Assert.True(Harness.WaitFor(Function() h.LogHas("Error:") AndAlso h.Field("_moMapquest") Is Nothing))
            Assert.False(f.prgMapStatus.Visible)
            moSite.Start()
            Press(Keys.F5)
            WaitForMap(h)
        End Using
    End Sub

    <Fact>
    Public Sub MapquestMapRoundsLoadsOneAtATimeAndTakesTheLinkUpToItsQuote()
        Using h As New Harness()
            Dim oMap As New MapquestMap()
            Dim sLoaded As String = Nothing
            AddHandler oMap.MapLoaded, Sub(s) sLoaded = s
            ' The first argument is the longitude: the request shows lat=45.5232 and
            ' lon=-122.6765, both rounded to four decimals.
            Assert.True(oMap.RequestNewMapASync(-122.67654321, 45.52316666, 3))
            ' A request made while one is still loading is refused with False.
            Assert.False(oMap.RequestNewMapASync(1.0, 2.0, 3))
            Assert.True(Harness.WaitFor(Function() sLoaded IsNot Nothing))
            Assert.True(moSite.Got("GET http://map.web.mapquest.com/mq/map.gif?lat=45.5232&lon=-122.6765&zoom=3 HTTP") > 0)
            ' MapLoaded passes the path of the saved image, which must be 800 by 800 as the pan
            ' limits assume.
            Using oImage As New Bitmap(sLoaded)
                Assert.Equal(New Size(800, 800), oImage.Size)
            End Using
        End Using
    End Sub

End Class
