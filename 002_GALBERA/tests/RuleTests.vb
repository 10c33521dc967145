Imports System.IO
Imports System.Reflection
Imports OpenNETCF.IO.Serial.GPS

''' <summary>
''' The rules the main window's jobs rest on.
''' </summary>
Public Class RuleTests

    <Theory>
    <InlineData("$AB", "03")>
    <InlineData("$PSRF151,01*0f", "0F")>
    Public Sub ChecksumXorsTheCharactersBetweenDollarAndStar(ByVal i_sSentence As String, ByVal i_sChecksum As String)
        Using f As New GALBERA_Main()
            Assert.Equal(i_sChecksum, f.GetChecksum(i_sSentence))
            ' BuildGPSSentence appends "*" and the checksum.
            Assert.Equal("$PSRF104,,,,,,,,4*16", f.BuildGPSSentence("$PSRF104,,,,,,,,4"))
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceVariablePadsToTheFieldWidthAndReplacesEveryPlaceholder()
        ' A width after the name pads the value to that width with the given character ("7"
        ' becomes "007"); no width leaves it as is, and every occurrence is replaced.
        Assert.Equal("<007>", GeneralLib.ReplaceVariable("<[!N3]>", "N", "7", "0"c))
        Assert.Equal("0000000042|42", GeneralLib.ReplaceVariable("[!N10]|[!N]", "N", "42", "0"c))
        Assert.Equal("a,a", GeneralLib.ReplaceVariable("[!XY],[!XY]", "XY", "a", " "c))
    End Sub

    <Fact>
    Public Sub OptionsAreSavedAndLoadedWithDefaultsForWhatIsMissing()
        Using h As New Harness()
            Dim oDefaults As New GALBERA_Options()
            Assert.Equal(4800, CInt(oDefaults.pnBuadRate))
            Assert.Equal(8, oDefaults.pnByteSize)
            Assert.Equal(OpenNETCF.IO.Serial.Parity.None, oDefaults.peParity)
            Assert.Equal(OpenNETCF.IO.Serial.StopBits.One, oDefaults.peStop)
            Assert.Equal(5000, oDefaults.pnTotalWaitTime)

            ' Every field is set away from its default so the loop below can require that each
            ' public field survives saving and loading.
            Harness.SaveOptions(Sub(o)
                                    o.pnComPort = 2
                                    o.pnBuadRate = CType(9600, OpenNETCF.IO.Serial.BaudRates)
                                    o.pnByteSize = 7
                                    o.peParity = OpenNETCF.IO.Serial.Parity.Odd
                                    o.peStop = OpenNETCF.IO.Serial.StopBits.Two
                                    o.penuExportType = GALBERA_Options.eExportType.eExportType_FileKML
                                    o.psExportIP = "10.1.2.3"
                                    o.pnExportPort = 99
                                    o.pnMapZoomLevel = 4
                                    o.pbolShowGPSData = True
                                    o.pbolAutoMap = True
                                    o.pnTotalWaitTime = 1234
                                    o.penuWAAS = GALBERA_Options.eWAASState.eWAASState_Enable
                                    o.pnLongitudeFactor = -1
                                End Sub)
            Dim oLoaded As New GALBERA_Options()
            For Each oField As FieldInfo In GetType(GALBERA_Options).GetFields()
                Assert.NotEqual(oField.GetValue(oDefaults), oField.GetValue(oLoaded))
            Next

            ' An unparsable value falls back to its default without stopping the other keys, and
            ' keys that are absent keep their defaults.
            File.WriteAllLines(GALBERA_Options.SettingsFile(), {"ExportPort=many", "MapZoomLevel=3"})
            oLoaded = New GALBERA_Options()
            Assert.Equal(oDefaults.pnExportPort, oLoaded.pnExportPort)
            Assert.Equal(3, oLoaded.pnMapZoomLevel)
        End Using
    End Sub

    Private Shared Sub Export(ByVal h As Harness, ByVal i_dLongitude As Decimal)
        ' The arguments are longitude, latitude and altitude, as the CSV columns show; waiting for
        ' moExportThread to clear keeps exports from overlapping.
        h.CallForm("ExportData", i_dLongitude, 45.5D, 51D)
        Assert.True(Harness.WaitFor(Function() h.Field("moExportThread") Is Nothing))
    End Sub

    <Fact>
    Public Sub CsvGetsOneHeaderAndALineForEachMoveAndKmlIsOpenedAndClosed()
        Using h As New Harness()
            Harness.SaveOptions(Sub(o) o.penuExportType = GALBERA_Options.eExportType.eExportType_File)
            h.Open()
            h.CallForm("ExportStart")
            Export(h, -122.5D)
            Export(h, -122.50005D)
            Export(h, -122.5002D)
            h.CallForm("ExportStop")
            Dim aryCsv() As String = File.ReadAllLines(h.ExportFiles("*.txt")(0))
            ' Three exports give only two data lines under the header: one of the first two
            ' points, which differ by 0.00005 in longitude, writes no line.
            Assert.Equal(3, aryCsv.Length)
            Assert.Equal("Time,Longitude,Latitude,Alt", aryCsv(0))
            Assert.EndsWith(",-122.5002,45.5,51", aryCsv(2))

            ' Changed on the form's live options object, so the next start uses KML without
            ' reloading.
            CType(h.Field("moOptions"), GALBERA_Options).penuExportType = GALBERA_Options.eExportType.eExportType_FileKML
            h.CallForm("ExportStart")
            h.CallForm("ExportStop")
            ' A start and stop with no point written leaves no KML file.
            Assert.Empty(h.ExportFiles("*.kml"))
            h.CallForm("ExportStart")
            Export(h, -122.6D)
            h.CallForm("ExportStop")
            Dim aryKml() As String = File.ReadAllLines(h.ExportFiles("*.kml")(0))
            Assert.Equal("<?xml version='1.0' encoding='UTF-8'?>", aryKml(0))
            ' A point is written as longitude,latitude,altitude.
            Assert.Equal("-122.6,45.5,51", aryKml(7))
            Assert.Equal({"</Document>", "</kml>"}, aryKml.Skip(aryKml.Length - 2))
        End Using
    End Sub

    <Fact>
    Public Sub TcpExportThatCannotConnectIsLoggedAndTriedAgain()
        Using h As New Harness()
            Harness.SaveOptions(Sub(o)
                                    o.penuExportType = GALBERA_Options.eExportType.eExportType_TCP
                                    o.pnExportPort = 9
                                End Sub)
            h.Open()
            h.CallForm("ExportStart")
            Export(h, 1D)
            Export(h, 2D)
            Harness.Pump(100)
            Assert.Equal(2, h.Log().FindAll(Function(s) s.StartsWith("Could not connect to 127.0.0.1:9")).Count)
        End Using
    End Sub

    Private Shared Function MakeSatellite(ByVal i_nID As Integer, ByVal i_nSNR As Integer, ByVal i_bolActive As Boolean) As Satellite
        ' The constructor is non-public and the properties are set by reflection, as these tests
        ' do not set them directly.
        Dim oSat As Satellite = Activator.CreateInstance(GetType(Satellite), True)
        GetType(Satellite).GetProperty("ID").SetValue(oSat, i_nID)
        GetType(Satellite).GetProperty("SNR").SetValue(oSat, i_nSNR)
        GetType(Satellite).GetProperty("Active").SetValue(oSat, i_bolActive)
        Return oSat
    End Function

    <Fact>
    Public Sub SatelliteSlotsShowCountsColoursAndHeights()
        Using h As New Harness()
            Dim f As GALBERA_Main = h.Open()
            f.mnuSatalite.PerformClick()
            ' Full bar height is the panel height less two label heights and 5 pixels; SatHeight
            ' gives 1 for zero or less, the full height from 99 up, and in between a share of it
            ' rounded by CInt.
            Dim nFull As Integer = f.pnSatalite.Height - f.lblSatNum1.Height * 2 - 5
            Assert.Equal(1, f.SatHeight(0))
            Assert.Equal(1, f.SatHeight(-3))
            Assert.Equal(nFull, f.SatHeight(99))
            Assert.Equal(nFull, f.SatHeight(150))
            Assert.Equal(CInt(nFull * 45 / 99), f.SatHeight(45))

            h.CallForm("moGPS_Satellite", Nothing, New Satellite() {MakeSatellite(5, 40, True), MakeSatellite(7, 0, False), MakeSatellite(9, 20, False)})
            Assert.True(Harness.WaitFor(Function() f.txtNumSat.Text = "1:2:3"))
            Assert.Equal(Color.Green, f.pnStrength1.BackColor)
            Assert.Equal(Color.Blue, f.pnStrength2.BackColor)
            Assert.Equal(f.SatHeight(40), f.pnStrength1.Height)
            ' Each bar ends 2 pixels above its label and grows upward from there.
            Assert.Equal(f.lblSatNum1.Top - f.pnStrength1.Height - 2, f.pnStrength1.Top)
            ' Slots without a satellite show "XX" and blend into the panel's colour.
            Assert.Equal("XX", f.lblSatNum4.Text)
            Assert.Equal(f.pnSatalite.BackColor, f.pnStrength4.BackColor)

            f.cmdSatAdd.PerformClick()
            Assert.Equal("5", f.lblSatNum1.Text)
            f.cmdSatMinus.PerformClick()
            ' After cmdSatMinus the first slot shows the second satellite and the third slot is
            ' empty, so the slots move by one through the list.
            Assert.Equal("7", f.lblSatNum1.Text)
            Assert.Equal("XX", f.lblSatNum3.Text)
        End Using
    End Sub

End Class
