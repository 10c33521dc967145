Option Explicit On

Imports System.IO

''' <summary>
''' The program's saved options. New loads them from GALBERA.settings beside GALBERA.exe (the
''' defaults below stand for any missing or unreadable entry), and Save writes them back, one
''' Name=Value line each.
''' </summary>
Public Class GALBERA_Options

    ''' <summary>
    ''' Values follow the order of cboExport's items.
    ''' </summary>
    Public Enum eExportType
        eExportType_Disabled
        eExportType_File
        eExportType_TCP
        eExportType_FileKML
    End Enum
    ''' <summary>
    ''' Values follow the order of cboWAAS's items.
    ''' </summary>
    Public Enum eWAASState
        eWAASState_Default
        eWAASState_Enable
        eWAASState_Disable
    End Enum

    ''' <summary>
    ''' Each public field's initializer is its default, and New overwrites a field only when its
    ''' Name=Value line parses, so a missing, unknown or bad line leaves the value shown here.
    ''' </summary>
    Public pnComPort As Integer = 1
    ''' <summary>
    ''' The default is built by casting the number 4800, so the field holds the rate itself. Save
    ''' writes ToString, which is the member name if one has that value and the digits otherwise;
    ''' Enum.Parse reads either back.
    ''' </summary>
    Public pnBuadRate As OpenNETCF.IO.Serial.BaudRates = CType(4800, OpenNETCF.IO.Serial.BaudRates)
    Public pnByteSize As Integer = 8
    Public peParity As OpenNETCF.IO.Serial.Parity = OpenNETCF.IO.Serial.Parity.None
    Public peStop As OpenNETCF.IO.Serial.StopBits = OpenNETCF.IO.Serial.StopBits.One
    Public penuExportType As eExportType = eExportType.eExportType_Disabled
    Public psExportIP As String = "127.0.0.1"
    Public pnExportPort As Integer = 5000
    Public pnMapZoomLevel As Integer = 10
    Public pbolShowGPSData As Boolean = False
    Public pbolAutoMap As Boolean = False
    Public pnTotalWaitTime As Integer = 5000
    Public penuWAAS As eWAASState = eWAASState.eWAASState_Default
    Public pnLongitudeFactor As Integer = 1

    ''' <summary>
    ''' The path is built from the application's base directory, not the current directory, so the
    ''' file stays beside the executable whatever folder the process is started in.
    ''' </summary>
    Public Shared Function SettingsFile() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GALBERA.settings")
    End Function

    Public Sub New()
        ' With no file, every field keeps its initializer, and no file is created until Save.
        If Not File.Exists(SettingsFile()) Then Exit Sub

        For Each sLine As String In File.ReadAllLines(SettingsFile())
            Dim nPos As Integer = sLine.IndexOf("="c)
            If nPos > 0 Then
                Try
                    ' Each line is applied on its own, so a bad value costs only its own field. A
                    ' name that appears twice is applied in file order, so the last one wins.
                    SetValue(sLine.Substring(0, nPos), sLine.Substring(nPos + 1))
                Catch ex As Exception
                    ' An unreadable value keeps its default.
                End Try
            End If
        Next
    End Sub

    Private Sub SetValue(ByVal i_sName As String, ByVal i_sValue As String)
        ' An unknown name matches no Case and is ignored. The name is not trimmed, so a space
        ' before '=' stops the match.
        Select Case i_sName
            Case "ComPort" : pnComPort = CInt(i_sValue)
            ' Enum.Parse accepts a member name or its number and throws on anything else; the
            ' Catch in New then keeps the default.
            Case "BaudRate" : pnBuadRate = [Enum].Parse(GetType(OpenNETCF.IO.Serial.BaudRates), i_sValue)
            Case "ByteSize" : pnByteSize = CInt(i_sValue)
            Case "Parity" : peParity = [Enum].Parse(GetType(OpenNETCF.IO.Serial.Parity), i_sValue)
            Case "StopBits" : peStop = [Enum].Parse(GetType(OpenNETCF.IO.Serial.StopBits), i_sValue)
            Case "ExportType" : penuExportType = [Enum].Parse(GetType(eExportType), i_sValue)
            Case "ExportIP" : psExportIP = i_sValue
            Case "ExportPort" : pnExportPort = CInt(i_sValue)
            Case "MapZoomLevel" : pnMapZoomLevel = CInt(i_sValue)
            ' CBool reads the 'True'/'False' text that Save writes; any other text throws, and the
            ' default stays.
            Case "ShowGPSData" : pbolShowGPSData = CBool(i_sValue)
            Case "AutoMap" : pbolAutoMap = CBool(i_sValue)
            Case "TotalWaitTime" : pnTotalWaitTime = CInt(i_sValue)
            Case "WAAS" : penuWAAS = [Enum].Parse(GetType(eWAASState), i_sValue)
            Case "LongitudeFactor" : pnLongitudeFactor = CInt(i_sValue)
        End Select
    End Sub

    Public Sub Save()
        ' Every field is written on each call in one fixed order. The file is rewritten whole, so
        ' lines with unknown names are not kept.
        Dim aryLines() As String = { _
            "ComPort=" & pnComPort, _
            "BaudRate=" & pnBuadRate.ToString, _
            "ByteSize=" & pnByteSize, _
            "Parity=" & peParity.ToString, _
            "StopBits=" & peStop.ToString, _
            "ExportType=" & penuExportType.ToString, _
            "ExportIP=" & psExportIP, _
            "ExportPort=" & pnExportPort, _
            "MapZoomLevel=" & pnMapZoomLevel, _
            "ShowGPSData=" & pbolShowGPSData, _
            "AutoMap=" & pbolAutoMap, _
            "TotalWaitTime=" & pnTotalWaitTime, _
            "WAAS=" & penuWAAS.ToString, _
            "LongitudeFactor=" & pnLongitudeFactor}
        ' WriteAllLines replaces any existing file. An exception here reaches the caller, unlike a
        ' bad line while loading.
        File.WriteAllLines(SettingsFile(), aryLines)
    End Sub

End Class
