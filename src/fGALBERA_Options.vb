Partial Public Class fGALBERA_Options

    ''' <summary>
    ''' The settings shown; OK copies the controls back into them, Cancel leaves them as they were.
    ''' The COM port is not shown here, because the main form's spinner owns it.
    ''' </summary>
    Private moOptions As GALBERA_Options

    ''' <summary>
    ''' Load and OK both read and write through the object passed here, so it must be supplied
    ''' before the form is shown; the form keeps no other copy of the settings.
    ''' </summary>
    Public Sub New(ByVal i_oOptions As GALBERA_Options)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        moOptions = i_oOptions
    End Sub

    ''' <summary>
    ''' Each setting is put into its control here and read back in cmdOK_Click in the same order, so
    ''' adding a setting means changing both methods.
    ''' </summary>
    Private Sub fGALBERA_Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With moOptions
            ' The four serial settings go through helper types that fill the list and select an
            ' item by value. All the other lists store a plain index.
            Buad.FillAndSetIndexByValue(cboBaudRate, .pnBuadRate)
            DataBits.FillAndSetIndexByValue(cboDataBits, .pnByteSize)
            Parity.FillAndSetIndexByValue(cboParity, .peParity)
            StopBits.FillAndSetIndexByValue(cboStopBits, .peStop)
            ' A NumericUpDown throws ArgumentOutOfRangeException when a stored value lies outside
            ' its Minimum to Maximum range, and a ComboBox does the same for an index below -1 or
            ' past its last item. So a bad saved setting stops the load here.
            nudNumberOfChannels.Value = .pnNumberOfChannels
            ' The item order of these lists is taken to match the stored numbers both ways: index
            ' n shows setting n and saves back as n.
            cboWAAS.SelectedIndex = .penuWAAS
            chkShowGPSData.Checked = .pbolShowGPSData
            ' Only the sign is shown. Any negative factor selects item 0, and zero or any positive
            ' factor selects item 1.
            cboLongitudeFactor.SelectedIndex = If(.pnLongitudeFactor < 0, 0, 1)
            cboSpeedUnits.SelectedIndex = .pnSpeedUnits
            cboAltitudeUnits.SelectedIndex = .pnAltitudeUnits
            cboDefaultView.SelectedIndex = .pnDefaultView
            nudTotalWaitTime.Value = .pnTotalWaitTime
            chkAutoMap.Checked = .pbolAutoMap
            nudMapZoomLevel.Value = .pnMapZoomLevel
            nudMapWidth.Value = .pnMapWidth
            nudMapHeight.Value = .pnMapHeight
            cboExportType.SelectedIndex = .penuExportType
            cboExportPeriod.SelectedIndex = .penuExportPeriod
            nudExportPerionLogitude.Value = .pdExportPerionLogitude
            nudExportPerionLatitude.Value = .pdExportPerionLatitude
            nudExportPeriodSeconds.Value = .pdExportPeriodSeconds
            txtExportPeriodMarker.Text = .psExportPeriodMarker
            chkExportManualPromptMarker.Checked = .pbExportManualPromptMarker
            txtExportIP.Text = .psExportIP
            nudExportPort.Value = .pnExportPort
            txtExportIPID.Text = .psExportIPID
            chkExportLog.Checked = .pbExportLog
            chkExportKMLSatelliteInformation.Checked = .pbExportKMLSatelliteInformation
        End With
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        With moOptions
            ' A rate the list does not hold shows no selection and keeps its setting.
            If cboBaudRate.SelectedIndex >= 0 Then .pnBuadRate = CType(cboBaudRate.SelectedItem, Buad).value
            ' The guard used for the baud rate also covers data bits, parity and stop bits: with
            ' no selection, the stored value is kept.
            If cboDataBits.SelectedIndex >= 0 Then .pnByteSize = CType(cboDataBits.SelectedItem, DataBits).Value
            If cboParity.SelectedIndex >= 0 Then .peParity = CType(cboParity.SelectedItem, Parity).Value
            If cboStopBits.SelectedIndex >= 0 Then .peStop = CType(cboStopBits.SelectedItem, StopBits).Value
            .pnNumberOfChannels = nudNumberOfChannels.Value
            .penuWAAS = cboWAAS.SelectedIndex
            .pbolShowGPSData = chkShowGPSData.Checked
            ' The factor is saved from the item text, not the index, so CInt throws
            ' InvalidCastException if that text is not a number. A stored -5 that displays as item
            ' 0 saves back as whatever number item 0 reads.
            .pnLongitudeFactor = CInt(cboLongitudeFactor.Text)
            .pnSpeedUnits = cboSpeedUnits.SelectedIndex
            .pnAltitudeUnits = cboAltitudeUnits.SelectedIndex
            .pnDefaultView = cboDefaultView.SelectedIndex
            .pnTotalWaitTime = nudTotalWaitTime.Value
            .pbolAutoMap = chkAutoMap.Checked
            .pnMapZoomLevel = nudMapZoomLevel.Value
            .pnMapWidth = nudMapWidth.Value
            .pnMapHeight = nudMapHeight.Value
            .penuExportType = cboExportType.SelectedIndex
            .penuExportPeriod = cboExportPeriod.SelectedIndex
            .pdExportPerionLogitude = nudExportPerionLogitude.Value
            .pdExportPerionLatitude = nudExportPerionLatitude.Value
            .pdExportPeriodSeconds = nudExportPeriodSeconds.Value
            .psExportPeriodMarker = txtExportPeriodMarker.Text
            .pbExportManualPromptMarker = chkExportManualPromptMarker.Checked
            .psExportIP = txtExportIP.Text
            .pnExportPort = nudExportPort.Value
            .psExportIPID = txtExportIPID.Text
            .pbExportLog = chkExportLog.Checked
            .pbExportKMLSatelliteInformation = chkExportKMLSatelliteInformation.Checked
        End With

        ' Setting DialogResult makes the caller's ShowDialog return OK. Closing the form any other
        ' way returns Cancel, and then nothing above has run.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
