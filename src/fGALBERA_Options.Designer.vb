Partial Public Class fGALBERA_Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnSettings As System.Windows.Forms.Panel
    Friend WithEvents lblBaudRate As System.Windows.Forms.Label
    Friend WithEvents cboBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataBits As System.Windows.Forms.Label
    Friend WithEvents cboDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblParity As System.Windows.Forms.Label
    Friend WithEvents cboParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblStopBits As System.Windows.Forms.Label
    Friend WithEvents cboStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblNumberOfChannels As System.Windows.Forms.Label
    Friend WithEvents nudNumberOfChannels As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblWAAS As System.Windows.Forms.Label
    Friend WithEvents cboWAAS As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowGPSData As System.Windows.Forms.CheckBox
    Friend WithEvents lblLongitudeFactor As System.Windows.Forms.Label
    Friend WithEvents cboLongitudeFactor As System.Windows.Forms.ComboBox
    Friend WithEvents lblSpeedUnits As System.Windows.Forms.Label
    Friend WithEvents cboSpeedUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblAltitudeUnits As System.Windows.Forms.Label
    Friend WithEvents cboAltitudeUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefaultView As System.Windows.Forms.Label
    Friend WithEvents cboDefaultView As System.Windows.Forms.ComboBox
    Friend WithEvents lblTotalWaitTime As System.Windows.Forms.Label
    Friend WithEvents nudTotalWaitTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAutoMap As System.Windows.Forms.CheckBox
    Friend WithEvents lblMapZoomLevel As System.Windows.Forms.Label
    Friend WithEvents nudMapZoomLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMapWidth As System.Windows.Forms.Label
    Friend WithEvents nudMapWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMapHeight As System.Windows.Forms.Label
    Friend WithEvents nudMapHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExportType As System.Windows.Forms.Label
    Friend WithEvents cboExportType As System.Windows.Forms.ComboBox
    Friend WithEvents lblExportPeriod As System.Windows.Forms.Label
    Friend WithEvents cboExportPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents lblExportPerionLogitude As System.Windows.Forms.Label
    Friend WithEvents nudExportPerionLogitude As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExportPerionLatitude As System.Windows.Forms.Label
    Friend WithEvents nudExportPerionLatitude As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExportPeriodSeconds As System.Windows.Forms.Label
    Friend WithEvents nudExportPeriodSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExportPeriodMarker As System.Windows.Forms.Label
    Friend WithEvents txtExportPeriodMarker As System.Windows.Forms.TextBox
    Friend WithEvents chkExportManualPromptMarker As System.Windows.Forms.CheckBox
    Friend WithEvents lblExportIP As System.Windows.Forms.Label
    Friend WithEvents txtExportIP As System.Windows.Forms.TextBox
    Friend WithEvents lblExportPort As System.Windows.Forms.Label
    Friend WithEvents nudExportPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExportIPID As System.Windows.Forms.Label
    Friend WithEvents txtExportIPID As System.Windows.Forms.TextBox
    Friend WithEvents chkExportLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportKMLSatelliteInformation As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnSettings = New System.Windows.Forms.Panel()
        Me.lblBaudRate = New System.Windows.Forms.Label()
        Me.cboBaudRate = New System.Windows.Forms.ComboBox()
        Me.lblDataBits = New System.Windows.Forms.Label()
        Me.cboDataBits = New System.Windows.Forms.ComboBox()
        Me.lblParity = New System.Windows.Forms.Label()
        Me.cboParity = New System.Windows.Forms.ComboBox()
        Me.lblStopBits = New System.Windows.Forms.Label()
        Me.cboStopBits = New System.Windows.Forms.ComboBox()
        Me.lblNumberOfChannels = New System.Windows.Forms.Label()
        Me.nudNumberOfChannels = New System.Windows.Forms.NumericUpDown()
        Me.lblWAAS = New System.Windows.Forms.Label()
        Me.cboWAAS = New System.Windows.Forms.ComboBox()
        Me.chkShowGPSData = New System.Windows.Forms.CheckBox()
        Me.lblLongitudeFactor = New System.Windows.Forms.Label()
        Me.cboLongitudeFactor = New System.Windows.Forms.ComboBox()
        Me.lblSpeedUnits = New System.Windows.Forms.Label()
        Me.cboSpeedUnits = New System.Windows.Forms.ComboBox()
        Me.lblAltitudeUnits = New System.Windows.Forms.Label()
        Me.cboAltitudeUnits = New System.Windows.Forms.ComboBox()
        Me.lblDefaultView = New System.Windows.Forms.Label()
        Me.cboDefaultView = New System.Windows.Forms.ComboBox()
        Me.lblTotalWaitTime = New System.Windows.Forms.Label()
        Me.nudTotalWaitTime = New System.Windows.Forms.NumericUpDown()
        Me.chkAutoMap = New System.Windows.Forms.CheckBox()
        Me.lblMapZoomLevel = New System.Windows.Forms.Label()
        Me.nudMapZoomLevel = New System.Windows.Forms.NumericUpDown()
        Me.lblMapWidth = New System.Windows.Forms.Label()
        Me.nudMapWidth = New System.Windows.Forms.NumericUpDown()
        Me.lblMapHeight = New System.Windows.Forms.Label()
        Me.nudMapHeight = New System.Windows.Forms.NumericUpDown()
        Me.lblExportType = New System.Windows.Forms.Label()
        Me.cboExportType = New System.Windows.Forms.ComboBox()
        Me.lblExportPeriod = New System.Windows.Forms.Label()
        Me.cboExportPeriod = New System.Windows.Forms.ComboBox()
        Me.lblExportPerionLogitude = New System.Windows.Forms.Label()
        Me.nudExportPerionLogitude = New System.Windows.Forms.NumericUpDown()
        Me.lblExportPerionLatitude = New System.Windows.Forms.Label()
        Me.nudExportPerionLatitude = New System.Windows.Forms.NumericUpDown()
        Me.lblExportPeriodSeconds = New System.Windows.Forms.Label()
        Me.nudExportPeriodSeconds = New System.Windows.Forms.NumericUpDown()
        Me.lblExportPeriodMarker = New System.Windows.Forms.Label()
        Me.txtExportPeriodMarker = New System.Windows.Forms.TextBox()
        Me.chkExportManualPromptMarker = New System.Windows.Forms.CheckBox()
        Me.lblExportIP = New System.Windows.Forms.Label()
        Me.txtExportIP = New System.Windows.Forms.TextBox()
        Me.lblExportPort = New System.Windows.Forms.Label()
        Me.nudExportPort = New System.Windows.Forms.NumericUpDown()
        Me.lblExportIPID = New System.Windows.Forms.Label()
        Me.txtExportIPID = New System.Windows.Forms.TextBox()
        Me.chkExportLog = New System.Windows.Forms.CheckBox()
        Me.chkExportKMLSatelliteInformation = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.pnSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnSettings
        '
        Me.pnSettings.AutoScroll = True
        Me.pnSettings.Controls.Add(Me.lblBaudRate)
        Me.pnSettings.Controls.Add(Me.cboBaudRate)
        Me.pnSettings.Controls.Add(Me.lblDataBits)
        Me.pnSettings.Controls.Add(Me.cboDataBits)
        Me.pnSettings.Controls.Add(Me.lblParity)
        Me.pnSettings.Controls.Add(Me.cboParity)
        Me.pnSettings.Controls.Add(Me.lblStopBits)
        Me.pnSettings.Controls.Add(Me.cboStopBits)
        Me.pnSettings.Controls.Add(Me.lblNumberOfChannels)
        Me.pnSettings.Controls.Add(Me.nudNumberOfChannels)
        Me.pnSettings.Controls.Add(Me.lblWAAS)
        Me.pnSettings.Controls.Add(Me.cboWAAS)
        Me.pnSettings.Controls.Add(Me.chkShowGPSData)
        Me.pnSettings.Controls.Add(Me.lblLongitudeFactor)
        Me.pnSettings.Controls.Add(Me.cboLongitudeFactor)
        Me.pnSettings.Controls.Add(Me.lblSpeedUnits)
        Me.pnSettings.Controls.Add(Me.cboSpeedUnits)
        Me.pnSettings.Controls.Add(Me.lblAltitudeUnits)
        Me.pnSettings.Controls.Add(Me.cboAltitudeUnits)
        Me.pnSettings.Controls.Add(Me.lblDefaultView)
        Me.pnSettings.Controls.Add(Me.cboDefaultView)
        Me.pnSettings.Controls.Add(Me.lblTotalWaitTime)
        Me.pnSettings.Controls.Add(Me.nudTotalWaitTime)
        Me.pnSettings.Controls.Add(Me.chkAutoMap)
        Me.pnSettings.Controls.Add(Me.lblMapZoomLevel)
        Me.pnSettings.Controls.Add(Me.nudMapZoomLevel)
        Me.pnSettings.Controls.Add(Me.lblMapWidth)
        Me.pnSettings.Controls.Add(Me.nudMapWidth)
        Me.pnSettings.Controls.Add(Me.lblMapHeight)
        Me.pnSettings.Controls.Add(Me.nudMapHeight)
        Me.pnSettings.Controls.Add(Me.lblExportType)
        Me.pnSettings.Controls.Add(Me.cboExportType)
        Me.pnSettings.Controls.Add(Me.lblExportPeriod)
        Me.pnSettings.Controls.Add(Me.cboExportPeriod)
        Me.pnSettings.Controls.Add(Me.lblExportPerionLogitude)
        Me.pnSettings.Controls.Add(Me.nudExportPerionLogitude)
        Me.pnSettings.Controls.Add(Me.lblExportPerionLatitude)
        Me.pnSettings.Controls.Add(Me.nudExportPerionLatitude)
        Me.pnSettings.Controls.Add(Me.lblExportPeriodSeconds)
        Me.pnSettings.Controls.Add(Me.nudExportPeriodSeconds)
        Me.pnSettings.Controls.Add(Me.lblExportPeriodMarker)
        Me.pnSettings.Controls.Add(Me.txtExportPeriodMarker)
        Me.pnSettings.Controls.Add(Me.chkExportManualPromptMarker)
        Me.pnSettings.Controls.Add(Me.lblExportIP)
        Me.pnSettings.Controls.Add(Me.txtExportIP)
        Me.pnSettings.Controls.Add(Me.lblExportPort)
        Me.pnSettings.Controls.Add(Me.nudExportPort)
        Me.pnSettings.Controls.Add(Me.lblExportIPID)
        Me.pnSettings.Controls.Add(Me.txtExportIPID)
        Me.pnSettings.Controls.Add(Me.chkExportLog)
        Me.pnSettings.Controls.Add(Me.chkExportKMLSatelliteInformation)
        Me.pnSettings.Location = New System.Drawing.Point(0, 0)
        Me.pnSettings.Name = "pnSettings"
        Me.pnSettings.Size = New System.Drawing.Size(240, 216)
        '
        'lblBaudRate
        '
        Me.lblBaudRate.Location = New System.Drawing.Point(4, 7)
        Me.lblBaudRate.Name = "lblBaudRate"
        Me.lblBaudRate.Size = New System.Drawing.Size(110, 16)
        Me.lblBaudRate.Text = "Baud Rate :"
        '
        'cboBaudRate
        '
        Me.cboBaudRate.Location = New System.Drawing.Point(116, 4)
        Me.cboBaudRate.Size = New System.Drawing.Size(100, 22)
        Me.cboBaudRate.Name = "cboBaudRate"
        Me.cboBaudRate.TabIndex = 0
        Me.cboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblDataBits
        '
        Me.lblDataBits.Location = New System.Drawing.Point(4, 33)
        Me.lblDataBits.Name = "lblDataBits"
        Me.lblDataBits.Size = New System.Drawing.Size(110, 16)
        Me.lblDataBits.Text = "Data Bits :"
        '
        'cboDataBits
        '
        Me.cboDataBits.Location = New System.Drawing.Point(116, 30)
        Me.cboDataBits.Size = New System.Drawing.Size(100, 22)
        Me.cboDataBits.Name = "cboDataBits"
        Me.cboDataBits.TabIndex = 1
        Me.cboDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblParity
        '
        Me.lblParity.Location = New System.Drawing.Point(4, 59)
        Me.lblParity.Name = "lblParity"
        Me.lblParity.Size = New System.Drawing.Size(110, 16)
        Me.lblParity.Text = "Parity :"
        '
        'cboParity
        '
        Me.cboParity.Location = New System.Drawing.Point(116, 56)
        Me.cboParity.Size = New System.Drawing.Size(100, 22)
        Me.cboParity.Name = "cboParity"
        Me.cboParity.TabIndex = 2
        Me.cboParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblStopBits
        '
        Me.lblStopBits.Location = New System.Drawing.Point(4, 85)
        Me.lblStopBits.Name = "lblStopBits"
        Me.lblStopBits.Size = New System.Drawing.Size(110, 16)
        Me.lblStopBits.Text = "Stop Bits :"
        '
        'cboStopBits
        '
        Me.cboStopBits.Location = New System.Drawing.Point(116, 82)
        Me.cboStopBits.Size = New System.Drawing.Size(100, 22)
        Me.cboStopBits.Name = "cboStopBits"
        Me.cboStopBits.TabIndex = 3
        Me.cboStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblNumberOfChannels
        '
        Me.lblNumberOfChannels.Location = New System.Drawing.Point(4, 111)
        Me.lblNumberOfChannels.Name = "lblNumberOfChannels"
        Me.lblNumberOfChannels.Size = New System.Drawing.Size(110, 16)
        Me.lblNumberOfChannels.Text = "Channels :"
        '
        'nudNumberOfChannels
        '
        Me.nudNumberOfChannels.Location = New System.Drawing.Point(116, 108)
        Me.nudNumberOfChannels.Size = New System.Drawing.Size(100, 22)
        Me.nudNumberOfChannels.Name = "nudNumberOfChannels"
        Me.nudNumberOfChannels.TabIndex = 4
        Me.nudNumberOfChannels.Minimum = New Decimal(1)
        Me.nudNumberOfChannels.Maximum = New Decimal(32)
        '
        'lblWAAS
        '
        Me.lblWAAS.Location = New System.Drawing.Point(4, 137)
        Me.lblWAAS.Name = "lblWAAS"
        Me.lblWAAS.Size = New System.Drawing.Size(110, 16)
        Me.lblWAAS.Text = "WAAS :"
        '
        'cboWAAS
        '
        Me.cboWAAS.Location = New System.Drawing.Point(116, 134)
        Me.cboWAAS.Size = New System.Drawing.Size(100, 22)
        Me.cboWAAS.Name = "cboWAAS"
        Me.cboWAAS.TabIndex = 5
        Me.cboWAAS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWAAS.Items.AddRange(New Object() {"Default", "Enable", "Disable"})
        '
        'chkShowGPSData
        '
        Me.chkShowGPSData.Location = New System.Drawing.Point(4, 160)
        Me.chkShowGPSData.Size = New System.Drawing.Size(210, 22)
        Me.chkShowGPSData.Text = "Show GPS Data"
        Me.chkShowGPSData.Name = "chkShowGPSData"
        Me.chkShowGPSData.TabIndex = 6
        '
        'lblLongitudeFactor
        '
        Me.lblLongitudeFactor.Location = New System.Drawing.Point(4, 189)
        Me.lblLongitudeFactor.Name = "lblLongitudeFactor"
        Me.lblLongitudeFactor.Size = New System.Drawing.Size(110, 16)
        Me.lblLongitudeFactor.Text = "Longitude Factor :"
        '
        'cboLongitudeFactor
        '
        Me.cboLongitudeFactor.Location = New System.Drawing.Point(116, 186)
        Me.cboLongitudeFactor.Size = New System.Drawing.Size(100, 22)
        Me.cboLongitudeFactor.Name = "cboLongitudeFactor"
        Me.cboLongitudeFactor.TabIndex = 7
        Me.cboLongitudeFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLongitudeFactor.Items.AddRange(New Object() {"-1", "1"})
        '
        'lblSpeedUnits
        '
        Me.lblSpeedUnits.Location = New System.Drawing.Point(4, 215)
        Me.lblSpeedUnits.Name = "lblSpeedUnits"
        Me.lblSpeedUnits.Size = New System.Drawing.Size(110, 16)
        Me.lblSpeedUnits.Text = "Speed Units :"
        '
        'cboSpeedUnits
        '
        Me.cboSpeedUnits.Location = New System.Drawing.Point(116, 212)
        Me.cboSpeedUnits.Size = New System.Drawing.Size(100, 22)
        Me.cboSpeedUnits.Name = "cboSpeedUnits"
        Me.cboSpeedUnits.TabIndex = 8
        Me.cboSpeedUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSpeedUnits.Items.AddRange(New Object() {"mph", "kph", "knots"})
        '
        'lblAltitudeUnits
        '
        Me.lblAltitudeUnits.Location = New System.Drawing.Point(4, 241)
        Me.lblAltitudeUnits.Name = "lblAltitudeUnits"
        Me.lblAltitudeUnits.Size = New System.Drawing.Size(110, 16)
        Me.lblAltitudeUnits.Text = "Altitude Units :"
        '
        'cboAltitudeUnits
        '
        Me.cboAltitudeUnits.Location = New System.Drawing.Point(116, 238)
        Me.cboAltitudeUnits.Size = New System.Drawing.Size(100, 22)
        Me.cboAltitudeUnits.Name = "cboAltitudeUnits"
        Me.cboAltitudeUnits.TabIndex = 9
        Me.cboAltitudeUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAltitudeUnits.Items.AddRange(New Object() {"Metres", "Feet"})
        '
        'lblDefaultView
        '
        Me.lblDefaultView.Location = New System.Drawing.Point(4, 267)
        Me.lblDefaultView.Name = "lblDefaultView"
        Me.lblDefaultView.Size = New System.Drawing.Size(110, 16)
        Me.lblDefaultView.Text = "Default View :"
        '
        'cboDefaultView
        '
        Me.cboDefaultView.Location = New System.Drawing.Point(116, 264)
        Me.cboDefaultView.Size = New System.Drawing.Size(100, 22)
        Me.cboDefaultView.Name = "cboDefaultView"
        Me.cboDefaultView.TabIndex = 10
        Me.cboDefaultView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultView.Items.AddRange(New Object() {"GPS Log", "Map", "Satellite", "Satellite POS", "Satellite DOP"})
        '
        'lblTotalWaitTime
        '
        Me.lblTotalWaitTime.Location = New System.Drawing.Point(4, 293)
        Me.lblTotalWaitTime.Name = "lblTotalWaitTime"
        Me.lblTotalWaitTime.Size = New System.Drawing.Size(110, 16)
        Me.lblTotalWaitTime.Text = "Restart Wait (ms) :"
        '
        'nudTotalWaitTime
        '
        Me.nudTotalWaitTime.Location = New System.Drawing.Point(116, 290)
        Me.nudTotalWaitTime.Size = New System.Drawing.Size(100, 22)
        Me.nudTotalWaitTime.Name = "nudTotalWaitTime"
        Me.nudTotalWaitTime.TabIndex = 11
        Me.nudTotalWaitTime.Minimum = New Decimal(0)
        Me.nudTotalWaitTime.Maximum = New Decimal(600000)
        '
        'chkAutoMap
        '
        Me.chkAutoMap.Location = New System.Drawing.Point(4, 316)
        Me.chkAutoMap.Size = New System.Drawing.Size(210, 22)
        Me.chkAutoMap.Text = "Auto Map"
        Me.chkAutoMap.Name = "chkAutoMap"
        Me.chkAutoMap.TabIndex = 12
        '
        'lblMapZoomLevel
        '
        Me.lblMapZoomLevel.Location = New System.Drawing.Point(4, 345)
        Me.lblMapZoomLevel.Name = "lblMapZoomLevel"
        Me.lblMapZoomLevel.Size = New System.Drawing.Size(110, 16)
        Me.lblMapZoomLevel.Text = "Map Zoom Level :"
        '
        'nudMapZoomLevel
        '
        Me.nudMapZoomLevel.Location = New System.Drawing.Point(116, 342)
        Me.nudMapZoomLevel.Size = New System.Drawing.Size(100, 22)
        Me.nudMapZoomLevel.Name = "nudMapZoomLevel"
        Me.nudMapZoomLevel.TabIndex = 13
        Me.nudMapZoomLevel.Minimum = New Decimal(1)
        Me.nudMapZoomLevel.Maximum = New Decimal(12)
        '
        'lblMapWidth
        '
        Me.lblMapWidth.Location = New System.Drawing.Point(4, 371)
        Me.lblMapWidth.Name = "lblMapWidth"
        Me.lblMapWidth.Size = New System.Drawing.Size(110, 16)
        Me.lblMapWidth.Text = "Map Width :"
        '
        'nudMapWidth
        '
        Me.nudMapWidth.Location = New System.Drawing.Point(116, 368)
        Me.nudMapWidth.Size = New System.Drawing.Size(100, 22)
        Me.nudMapWidth.Name = "nudMapWidth"
        Me.nudMapWidth.TabIndex = 14
        Me.nudMapWidth.Minimum = New Decimal(1)
        Me.nudMapWidth.Maximum = New Decimal(4000)
        '
        'lblMapHeight
        '
        Me.lblMapHeight.Location = New System.Drawing.Point(4, 397)
        Me.lblMapHeight.Name = "lblMapHeight"
        Me.lblMapHeight.Size = New System.Drawing.Size(110, 16)
        Me.lblMapHeight.Text = "Map Height :"
        '
        'nudMapHeight
        '
        Me.nudMapHeight.Location = New System.Drawing.Point(116, 394)
        Me.nudMapHeight.Size = New System.Drawing.Size(100, 22)
        Me.nudMapHeight.Name = "nudMapHeight"
        Me.nudMapHeight.TabIndex = 15
        Me.nudMapHeight.Minimum = New Decimal(1)
        Me.nudMapHeight.Maximum = New Decimal(4000)
        '
        'lblExportType
        '
        Me.lblExportType.Location = New System.Drawing.Point(4, 423)
        Me.lblExportType.Name = "lblExportType"
        Me.lblExportType.Size = New System.Drawing.Size(110, 16)
        Me.lblExportType.Text = "Export Type :"
        '
        'cboExportType
        '
        Me.cboExportType.Location = New System.Drawing.Point(116, 420)
        Me.cboExportType.Size = New System.Drawing.Size(100, 22)
        Me.cboExportType.Name = "cboExportType"
        Me.cboExportType.TabIndex = 16
        Me.cboExportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportType.Items.AddRange(New Object() {"Disabled", "File", "TCP", "KML File", "Satellite File"})
        '
        'lblExportPeriod
        '
        Me.lblExportPeriod.Location = New System.Drawing.Point(4, 449)
        Me.lblExportPeriod.Name = "lblExportPeriod"
        Me.lblExportPeriod.Size = New System.Drawing.Size(110, 16)
        Me.lblExportPeriod.Text = "Export Period :"
        '
        'cboExportPeriod
        '
        Me.cboExportPeriod.Location = New System.Drawing.Point(116, 446)
        Me.cboExportPeriod.Size = New System.Drawing.Size(100, 22)
        Me.cboExportPeriod.Name = "cboExportPeriod"
        Me.cboExportPeriod.TabIndex = 17
        Me.cboExportPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportPeriod.Items.AddRange(New Object() {"Distance", "Time", "Manual"})
        '
        'lblExportPerionLogitude
        '
        Me.lblExportPerionLogitude.Location = New System.Drawing.Point(4, 475)
        Me.lblExportPerionLogitude.Name = "lblExportPerionLogitude"
        Me.lblExportPerionLogitude.Size = New System.Drawing.Size(110, 16)
        Me.lblExportPerionLogitude.Text = "Longitude Step :"
        '
        'nudExportPerionLogitude
        '
        Me.nudExportPerionLogitude.Location = New System.Drawing.Point(116, 472)
        Me.nudExportPerionLogitude.Size = New System.Drawing.Size(100, 22)
        Me.nudExportPerionLogitude.Name = "nudExportPerionLogitude"
        Me.nudExportPerionLogitude.TabIndex = 18
        Me.nudExportPerionLogitude.Minimum = New Decimal(0)
        Me.nudExportPerionLogitude.Maximum = New Decimal(1)
        Me.nudExportPerionLogitude.DecimalPlaces = 6
        Me.nudExportPerionLogitude.Increment = New Decimal(0.0001)
        '
        'lblExportPerionLatitude
        '
        Me.lblExportPerionLatitude.Location = New System.Drawing.Point(4, 501)
        Me.lblExportPerionLatitude.Name = "lblExportPerionLatitude"
        Me.lblExportPerionLatitude.Size = New System.Drawing.Size(110, 16)
        Me.lblExportPerionLatitude.Text = "Latitude Step :"
        '
        'nudExportPerionLatitude
        '
        Me.nudExportPerionLatitude.Location = New System.Drawing.Point(116, 498)
        Me.nudExportPerionLatitude.Size = New System.Drawing.Size(100, 22)
        Me.nudExportPerionLatitude.Name = "nudExportPerionLatitude"
        Me.nudExportPerionLatitude.TabIndex = 19
        Me.nudExportPerionLatitude.Minimum = New Decimal(0)
        Me.nudExportPerionLatitude.Maximum = New Decimal(1)
        Me.nudExportPerionLatitude.DecimalPlaces = 6
        Me.nudExportPerionLatitude.Increment = New Decimal(0.0001)
        '
        'lblExportPeriodSeconds
        '
        Me.lblExportPeriodSeconds.Location = New System.Drawing.Point(4, 527)
        Me.lblExportPeriodSeconds.Name = "lblExportPeriodSeconds"
        Me.lblExportPeriodSeconds.Size = New System.Drawing.Size(110, 16)
        Me.lblExportPeriodSeconds.Text = "Period Seconds :"
        '
        'nudExportPeriodSeconds
        '
        Me.nudExportPeriodSeconds.Location = New System.Drawing.Point(116, 524)
        Me.nudExportPeriodSeconds.Size = New System.Drawing.Size(100, 22)
        Me.nudExportPeriodSeconds.Name = "nudExportPeriodSeconds"
        Me.nudExportPeriodSeconds.TabIndex = 20
        Me.nudExportPeriodSeconds.Minimum = New Decimal(0)
        Me.nudExportPeriodSeconds.Maximum = New Decimal(86400)
        Me.nudExportPeriodSeconds.DecimalPlaces = 1
        Me.nudExportPeriodSeconds.Increment = New Decimal(1)
        '
        'lblExportPeriodMarker
        '
        Me.lblExportPeriodMarker.Location = New System.Drawing.Point(4, 553)
        Me.lblExportPeriodMarker.Name = "lblExportPeriodMarker"
        Me.lblExportPeriodMarker.Size = New System.Drawing.Size(110, 16)
        Me.lblExportPeriodMarker.Text = "Marker :"
        '
        'txtExportPeriodMarker
        '
        Me.txtExportPeriodMarker.Location = New System.Drawing.Point(116, 550)
        Me.txtExportPeriodMarker.Size = New System.Drawing.Size(100, 22)
        Me.txtExportPeriodMarker.Name = "txtExportPeriodMarker"
        Me.txtExportPeriodMarker.TabIndex = 21
        '
        'chkExportManualPromptMarker
        '
        Me.chkExportManualPromptMarker.Location = New System.Drawing.Point(4, 576)
        Me.chkExportManualPromptMarker.Size = New System.Drawing.Size(210, 22)
        Me.chkExportManualPromptMarker.Text = "Prompt For Marker"
        Me.chkExportManualPromptMarker.Name = "chkExportManualPromptMarker"
        Me.chkExportManualPromptMarker.TabIndex = 22
        '
        'lblExportIP
        '
        Me.lblExportIP.Location = New System.Drawing.Point(4, 605)
        Me.lblExportIP.Name = "lblExportIP"
        Me.lblExportIP.Size = New System.Drawing.Size(110, 16)
        Me.lblExportIP.Text = "Export IP :"
        '
        'txtExportIP
        '
        Me.txtExportIP.Location = New System.Drawing.Point(116, 602)
        Me.txtExportIP.Size = New System.Drawing.Size(100, 22)
        Me.txtExportIP.Name = "txtExportIP"
        Me.txtExportIP.TabIndex = 23
        '
        'lblExportPort
        '
        Me.lblExportPort.Location = New System.Drawing.Point(4, 631)
        Me.lblExportPort.Name = "lblExportPort"
        Me.lblExportPort.Size = New System.Drawing.Size(110, 16)
        Me.lblExportPort.Text = "Export Port :"
        '
        'nudExportPort
        '
        Me.nudExportPort.Location = New System.Drawing.Point(116, 628)
        Me.nudExportPort.Size = New System.Drawing.Size(100, 22)
        Me.nudExportPort.Name = "nudExportPort"
        Me.nudExportPort.TabIndex = 24
        Me.nudExportPort.Minimum = New Decimal(0)
        Me.nudExportPort.Maximum = New Decimal(65535)
        '
        'lblExportIPID
        '
        Me.lblExportIPID.Location = New System.Drawing.Point(4, 657)
        Me.lblExportIPID.Name = "lblExportIPID"
        Me.lblExportIPID.Size = New System.Drawing.Size(110, 16)
        Me.lblExportIPID.Text = "Export ID :"
        '
        'txtExportIPID
        '
        Me.txtExportIPID.Location = New System.Drawing.Point(116, 654)
        Me.txtExportIPID.Size = New System.Drawing.Size(100, 22)
        Me.txtExportIPID.Name = "txtExportIPID"
        Me.txtExportIPID.TabIndex = 25
        '
        'chkExportLog
        '
        Me.chkExportLog.Location = New System.Drawing.Point(4, 680)
        Me.chkExportLog.Size = New System.Drawing.Size(210, 22)
        Me.chkExportLog.Text = "Export Log"
        Me.chkExportLog.Name = "chkExportLog"
        Me.chkExportLog.TabIndex = 26
        '
        'chkExportKMLSatelliteInformation
        '
        Me.chkExportKMLSatelliteInformation.Location = New System.Drawing.Point(4, 706)
        Me.chkExportKMLSatelliteInformation.Size = New System.Drawing.Size(210, 22)
        Me.chkExportKMLSatelliteInformation.Text = "KML Satellite Info"
        Me.chkExportKMLSatelliteInformation.Name = "chkExportKMLSatelliteInformation"
        Me.chkExportKMLSatelliteInformation.TabIndex = 27
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(44, 222)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(70, 26)
        Me.cmdOK.TabIndex = 28
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(126, 222)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(70, 26)
        Me.cmdCancel.TabIndex = 29
        Me.cmdCancel.Text = "Cancel"
        '
        'fGALBERA_Options
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 254)
        Me.Controls.Add(Me.pnSettings)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fGALBERA_Options"
        Me.Text = "Options"
        Me.pnSettings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
