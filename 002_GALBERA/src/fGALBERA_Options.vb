''' <summary>
''' Options dialog that shows the GALBERA_Options object passed to its constructor and writes edits
''' back into it. On Load it copies each option into its control, then shows the IP panel only when
''' TCP export is chosen. OK copies the controls back into that same object and returns OK. Cancel
''' returns Cancel and leaves the object unchanged. The caller reads DialogResult to tell the two
''' apart.
''' </summary>
Public Class fGALBERA_Options
    Private moOptions As GALBERA_Options
    Public Sub New(ByVal i_oOptions As GALBERA_Options)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        moOptions = i_oOptions
        ' Cancel is the default, so any close other than through OK reports Cancel.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cboExport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboExport.SelectedIndexChanged
        SetOptionExportPanel()
    End Sub
    Private Sub SetOptionExportPanel()
        pnIP.Visible = False
        ' The cast works only if the combo's item order matches the eExportType values. An index
        ' of -1, meaning nothing is selected, matches no case, so the panel stays hidden.
        Select Case CType(cboExport.SelectedIndex, GALBERA_Options.eExportType)
            Case GALBERA_Options.eExportType.eExportType_TCP
                pnIP.Visible = True
        End Select
    End Sub
    Private Sub LoadOptions()
        'export
        cboExport.SelectedIndex = moOptions.penuExportType
        txtExportIP.Text = moOptions.psExportIP
        txtExportPort.Value = moOptions.pnExportPort
        'map
        txtMapZoom.Value = moOptions.pnMapZoomLevel
        chkShowGPS.Checked = moOptions.pbolShowGPSData
        chkEnableMap.Checked = moOptions.pbolAutoMap
        'port
        RS232Help.Buad.FillAndSetIndexByValue(cboBaud, moOptions.pnBuadRate)
        RS232Help.DataBits.FillAndSetIndexByValue(cboDatabit, moOptions.pnByteSize)
        RS232Help.Parity.FillAndSetIndexByValue(cboParity, moOptions.peParity)
        RS232Help.StopBits.FillAndSetIndexByValue(cboStopBit, moOptions.peStop)
        'other
        txtWaitTime.Value = moOptions.pnTotalWaitTime
        cboWAAS.SelectedIndex = moOptions.penuWAAS
        ' The sign of the factor picks the hemisphere. A negative factor selects index 0, and zero
        ' or positive selects index 1. SaveOptions maps these back to -1 or 1, so a factor of 0.5
        ' comes back as 1.
        If moOptions.pnLongitudeFactor < 0 Then
            cboHemispere.SelectedIndex = 0
        Else
            cboHemispere.SelectedIndex = 1
        End If
    End Sub
    Private Sub SaveOptions()
        'export
        moOptions.penuExportType = cboExport.SelectedIndex
        moOptions.psExportIP = txtExportIP.Text
        moOptions.pnExportPort = txtExportPort.Value
        'map
        moOptions.pnMapZoomLevel = txtMapZoom.Value
        moOptions.pbolShowGPSData = chkShowGPS.Checked
        moOptions.pbolAutoMap = chkEnableMap.Checked
        'port
        moOptions.pnBuadRate = RS232Help.Buad.Value(cboBaud.SelectedItem)
        moOptions.pnByteSize = RS232Help.DataBits.Value(cboDatabit.SelectedItem)
        moOptions.peParity = RS232Help.Parity.Value(cboParity.SelectedItem)
        moOptions.peStop = RS232Help.StopBits.Value(cboStopBit.SelectedItem)
        'other
        moOptions.pnTotalWaitTime = CLng(txtWaitTime.Value)
        moOptions.penuWAAS = cboWAAS.SelectedIndex
        If cboHemispere.SelectedIndex = 0 Then
            moOptions.pnLongitudeFactor = -1
        Else
            moOptions.pnLongitudeFactor = 1
        End If
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The options are saved before DialogResult is set, so the caller sees OK only after the
        ' values are written.
        SaveOptions()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub fGALBERA_Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadOptions()
        ' This call keeps the panel correct even if setting the index in LoadOptions raised no
        ' change event.
        SetOptionExportPanel()
    End Sub
End Class
