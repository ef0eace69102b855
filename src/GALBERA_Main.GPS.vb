' Runs a serial GPS receiver from the main form: starts and stops it, passes its background-thread
' events to the UI thread, and shows position, movement and satellite data. Each library event
' handler wraps its data in an EventArgs object and sends it through moInvoker to a matching
' EventUpdate or debug method. menuFormState is shared by both threads: GPSStop sets it to
' Stopping and waits until the GpsCommState handler sets it to Stopped. GPSStart resets
' mbolHaveSetWAAS and the satellite collection, so each session starts fresh.
Imports System.IO
Imports System.Runtime.InteropServices
Imports OpenNETCF.IO.Serial
Imports System.Text


Partial Public Class GALBERA_Main
    Inherits System.Windows.Forms.Form

#Region "Variables"

    'Array of Satelites

    'The GPS device

#End Region

#Region "GPS"


#Region "Events"

    'Automatic GPS Port Findng - State Update
    Private Sub moGPS_GpsAutoDiscovery(ByVal sender As Object, ByVal state As OpenNETCF.IO.Serial.GPS.AutoDiscoverStates, ByVal port As String, ByVal bauds As OpenNETCF.IO.Serial.BaudRates) Handles moGPS.GpsAutoDiscovery
        ' The state is only written to the debug log, on the UI thread; if moInvoker is Nothing
        ' the message is dropped.
        Dim oDDebug = New System.EventHandler(AddressOf AddDebug)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(oDDebug, Me, New UpdateDebug("GpsAutoDiscovery:" & state.ToString))
    End Sub

    'Event from GPS thread when its State has Changed
    Private Sub moGPS_GpsCommState(ByVal sender As Object, ByVal e As OpenNETCF.IO.Serial.GPS.GpsCommStateEventArgs) Handles moGPS.GpsCommState
        ' Runs on the GPS thread. Closed invokes GPSStop on the UI thread. Closing invokes cleanup
        ' only when GPSStop is not already running. Every other state marks the form Running.
        Select Case e.State
            Case OpenNETCF.IO.Serial.GPS.States.Closed
                Dim dDelegate = New System.EventHandler(AddressOf GPSStop)
                If moInvoker IsNot Nothing Then moInvoker.Invoke(dDelegate)
            Case OpenNETCF.IO.Serial.GPS.States.Closing
                If menuFormState <> eFormState.eFormState_Stopping Then
                    '"Wait for GPS to Close and then Close"
                    Dim dDelegate = New System.EventHandler(AddressOf GPSStopCleanup)
                    If moInvoker IsNot Nothing Then moInvoker.Invoke(dDelegate)
                End If
                ' Setting Stopped ends the wait loop in GPSStop, which then runs GPSStopCleanup
                ' itself.
                menuFormState = eFormState.eFormState_Stopped
            Case Else
                menuFormState = eFormState.eFormState_Running
        End Select
        Dim oDDebug = New System.EventHandler(AddressOf AddDebug)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(oDDebug, Me, New UpdateDebug("GpsCommState:" & e.State.ToString))
    End Sub

    'Event from GPS Thread 
    Private Sub moGPS_GpsSentence(ByVal sender As Object, ByVal e As OpenNETCF.IO.Serial.GPS.GpsSentenceEventArgs) Handles moGPS.GpsSentence
        Dim oDDebug = New System.EventHandler(AddressOf AddDebug)
        ' Every raw sentence passes through here, so it is logged only when pbolShowGPSData is on.
        If moInvoker IsNot Nothing AndAlso moOptions.pbolShowGPSData Then moInvoker.Invoke(oDDebug, Me, New UpdateDebug(e.Sentence))
    End Sub


    Private Sub moGPS_Movement(ByVal sender As Object, ByVal mov As OpenNETCF.IO.Serial.GPS.Movement) Handles moGPS.Movement
        Dim oDUpdate = New System.EventHandler(AddressOf EventUpdateMovement)
        ' The Movement is wrapped in UpdateMovement so it fits the EventHandler signature;
        ' EventUpdateMovement casts it back.
        If moInvoker IsNot Nothing Then moInvoker.Invoke(oDUpdate, Me, New UpdateMovement(mov))

    End Sub

    Private Sub moGPS_Position(ByVal sender As Object, ByVal pos As OpenNETCF.IO.Serial.GPS.Position) Handles moGPS.Position
        'Fire to Main Thread
        'OpenNETCF Object Thats implemented is Not Thread Safe
        Dim oDUpdate = New System.EventHandler(AddressOf EventUpdatePosition)
        ' An exception from the marshalled call is discarded here, so it does not reach the GPS
        ' thread that raised the event.
        Try
            If moInvoker IsNot Nothing Then moInvoker.Invoke(oDUpdate, Me, New UpdatePosition(pos))
        Catch ex As Exception

        End Try
    End Sub


    Private Sub moGPS_Satellite(ByVal sender As Object, ByVal satellites() As OpenNETCF.IO.Serial.GPS.Satellite) Handles moGPS.Satellite
        'Fire to Main Thread
        'OpenNETCF Object Thats implemented is Not Thread Safe
        Dim oDUpdate = New System.EventHandler(AddressOf EventUpdateSatellite)
        If moInvoker IsNot Nothing Then moInvoker.Invoke(oDUpdate, Me, New UpdateSatellite(satellites))
    End Sub

    Private Sub moGPS_Error(ByVal sender As Object, ByVal exception As System.Exception, ByVal message As String, ByVal gps_data As String) Handles moGPS.Error
        Dim oDDebug = New System.EventHandler(AddressOf AddDebug)
        ' The current form state is added to the message, which shows whether the error came
        ' during start, run or stop.
        If moInvoker IsNot Nothing Then moInvoker.Invoke(oDDebug, Me, New UpdateDebug("Error:" & message.ToString & ":" & menuFormState.ToString))

    End Sub


#End Region

#Region "Utility"
    ''' <summary>
    ''' Order matters: any old receiver is stopped first, then export files are opened and the port
    ''' is set before moGPS.Start, so the first events find everything ready.
    ''' </summary>
    Private Sub GPSStart()
        'Prevent starting if already started
        If menuFormState = eFormState.eFormState_Stopping Then Exit Sub

        'Close existing GPS Classes
        If moGPS IsNot Nothing Then
            ' GPSStop blocks until the old receiver reports it has closed, so the new object below
            ' is created only after that.
            GPSStop()
        End If

        ' A fresh collection, so satellites from an earlier session are not matched by ID in
        ' EventUpdateSatellite.
        moSatelites = New Collection

        'Start New GPS Classes
        Call CheckForModuleStartup()

        Dim oPort As String

        cmdGPSStartStop.Text = "Stop"
        SetFormBackColor(Color.Blue)

        'create new GPS object
        moGPS = New OpenNETCF.IO.Serial.GPS.GPS

        ' Export output is opened before moGPS.Start is called, ahead of any position event;
        ' GPSStopCleanup closes it.
        ExportStart()
        ExportStartLog()

        'Set GPS Properties
        If nudComPort.Value > 9 Then
            ' The short form takes one digit, so port numbers from 10 use the device path form:
            ' 12 gives "\$device\COM12" and 3 gives "COM3:".
            oPort = "\$device\COM" & nudComPort.Value
        Else
            oPort = "COM" & nudComPort.Value & ":"
        End If

        ' Port and serial settings take effect only if set before Start.
        moGPS.ComPort = oPort
        moGPS.BaudRate = moOptions.pnBuadRate
        moGPS.ByteSize = moOptions.pnByteSize
        moGPS.StopBits = moOptions.peStop
        moGPS.Parity = moOptions.peParity

        moGPS.Start()

        ' Cleared so SetWAAS sends its commands once in this new session.
        mbolHaveSetWAAS = False

        cmdExportManual.Visible = False

        ' With the marker prompt on, the button is shown and labelled "Marker" unless the export
        ' period is Manual. Otherwise it shows as "Export" only for Manual export, and it stays
        ' hidden in all other cases.
        If moOptions.pbExportManualPromptMarker Then
            cmdExportManual.Visible = True
            If moOptions.penuExportPeriod <> GALBERA_Options.eExportPeriod.eExportPeriod_Manual Then
                cmdExportManual.Text = "Marker"
            End If
        ElseIf moOptions.penuExportPeriod = GALBERA_Options.eExportPeriod.eExportPeriod_Manual Then
            cmdExportManual.Visible = True
            cmdExportManual.Text = "Export"
        End If
        ' The list button is hidden while the receiver runs; GPSStopCleanup shows it again.
        cmdList.Visible = False

        ' The export timer runs only for time-based export; GPSStop turns it off.
        If moOptions.penuExportPeriod = GALBERA_Options.eExportPeriod.eExportPeriod_Time Then tmrExport.Enabled = True
    End Sub

    ''' <summary>
    ''' Looks for four fixed executables in the device startup folder and launches each one it
    ''' finds. If at least one ran, it waits once before GPSStart opens the port.
    ''' </summary>
    Private Sub CheckForModuleStartup()
        Dim oDir As String
        Dim oFile As String
        Dim olBrightnessModuleInstalled As Boolean = False

        oDir = "\Windows\StartUp\"

        'Check for ZIRE
        oFile = "HdConfig.exe"
        If File.Exists(oDir & oFile) Then
            olBrightnessModuleInstalled = True
            ExecuteFile(oDir & oFile, "")
        End If

        'Old Dolphin
        oFile = "HdConfigS.exe"
        If File.Exists(oDir & oFile) Then
            olBrightnessModuleInstalled = True
            ExecuteFile(oDir & oFile, "")
        End If

        'New Dolphin
        oFile = "HdConfigU.exe"
        If File.Exists(oDir & oFile) Then
            olBrightnessModuleInstalled = True
            ExecuteFile(oDir & oFile, "")
        End If

        'The Spirit
        oFile = "HdConfigX.exe"
        If File.Exists(oDir & oFile) Then
            olBrightnessModuleInstalled = True
            ExecuteFile(oDir & oFile, "")
        End If

        If olBrightnessModuleInstalled Then
            ' A single 500 ms pause after all launches, not one per file.
            System.Threading.Thread.Sleep(500)
        End If
    End Sub


    ''' <summary>
    ''' Copies both strings into zero-filled unmanaged memory (&amp;H40 is LMEM_ZEROINIT) as UTF-16.
    ''' Each buffer gets two extra bytes that stay zero and end the string:
    ''' "\Windows\StartUp\HdConfig.exe" has 29 characters, so 60 bytes are allocated and 58 are
    ''' copied.
    ''' </summary>
    Private Sub ExecuteFile(ByVal i_sFile As String, ByVal i_sArg As String)
        ''<summary>
        ''Executes Any File on The system
        ''</summary>
        ''<param name="i_sFile">Name of file,including path, that will be launched</param>
        ''<param name="i_sArg">Arguments that will be passed by the function</param>
        Dim aSP, aSA As IntPtr
        Dim olen As Integer = (i_sFile.Length * 2) + 2
        aSP = LocalAlloc(&H40, olen)
        Marshal.Copy(Encoding.Unicode.GetBytes(i_sFile), 0, aSP, olen - 2)
        olen = ((i_sArg.Length) * 2) + 2
        aSA = LocalAlloc(&H40, olen)
        Marshal.Copy(Encoding.Unicode.GetBytes(i_sArg), 0, aSA, olen - 2)
        Dim sei As ShellExecuteInfo
        sei = New ShellExecuteInfo
        sei.cbSize = 60
        sei.dwHotKey = 0
        sei.fMask = 0
        sei.hIcon = IntPtr.Zero
        sei.hInstApp = IntPtr.Zero
        sei.hProcess = IntPtr.Zero
        sei.lpClass = IntPtr.Zero
        sei.lpDirectory = IntPtr.Zero
        sei.lpIDList = IntPtr.Zero
        ' An empty argument gives a null parameter pointer; its 2-byte buffer is still allocated
        ' and freed.
        If i_sArg = "" Then
            sei.lpParameters = IntPtr.Zero
        Else
            sei.lpParameters = aSA 'Replace with value for Arguments
        End If
        sei.lpVerb = IntPtr.Zero
        sei.nShow = 0
        sei.lpFile = aSP 'Replace with value for to_start
        ' fMask 0 requests no process handle, so nothing about the launched program is kept. Both
        ' buffers are freed as soon as the call returns.
        ShellExecuteEx(sei)
        LocalFree(aSP)
        LocalFree(aSA)
    End Sub

    ''' <summary>
    ''' EventHandler-shaped wrapper so moGPS_GpsCommState can invoke GPSStop through moInvoker.
    ''' </summary>
    Private Sub GPSStop(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GPSStop()
    End Sub

    Private Sub GPSStop()

        ' The export timer is turned off first, before the re-entrancy check, so it stops even on
        ' a repeated call.
        tmrExport.Enabled = False

        'Stop GPS
        If menuFormState = eFormState.eFormState_Stopping Then Exit Sub

        menuFormState = eFormState.eFormState_Stopping
        cmdGPSStartStop.Text = "Stopping"
        ' Refresh paints "Stopping" at once, because the UI thread is about to spin in the wait
        ' loop below.
        cmdGPSStartStop.Refresh()

        If Not moGPS Is Nothing Then
            moGPS.Stop()

            'Wait for GPS to close
            'Bit Of a Hack
            While menuFormState = eFormState.eFormState_Stopping
                ' DoEvents keeps processing messages, so calls marshalled by moInvoker can still
                ' run while the GPS thread finishes closing. If moGPS is already Nothing, the wait
                ' is skipped and only cleanup runs.
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            End While
        End If

        GPSStopCleanup()

    End Sub
    Private Sub GPSStopCleanup(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Wrapper For Invoke 
        GPSStopCleanup()
    End Sub

    ''' <summary>
    ''' Drops the receiver, restores the start colour and button labels, closes export output and
    ''' marks the form Stopped. It is reached either from GPSStop or, through moInvoker, when the
    ''' receiver closes on its own.
    ''' </summary>
    Private Sub GPSStopCleanup()
        moGPS = Nothing

        cmdGPSStartStop.Text = "Start"
        SetFormBackColor(meFormStartColor)
        ' Stopped also releases GPSStop's wait loop when cleanup came through the Closing event.
        menuFormState = eFormState.eFormState_Stopped

        ExportStop()
        ExportStopLog()

        'Set Manual Marker Visible And List
        cmdExportManual.Visible = False
        cmdList.Visible = True
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. With no receiver the state defaults to ACTIVE. The colour shows fix
    ''' quality: red for VOID, yellow for WARNING, lime for a differential fix and green otherwise.
    ''' Fields are filled and data exported only when the state is ACTIVE.
    ''' </summary>
    Private Sub EventUpdatePosition(ByVal sender As System.Object, ByVal pos As EventArgs)
        Dim oPos As UpdatePosition = pos

        Try
            '*********************************************************
            'Deals with Background Color Change of Form to Inform User
            '*********************************************************
            Dim ostate As OpenNETCF.IO.Serial.GPS.StatusType = OpenNETCF.IO.Serial.GPS.StatusType.ACTIVE
            If moGPS IsNot Nothing Then ostate = moGPS.GpsState

            Select Case ostate
                Case OpenNETCF.IO.Serial.GPS.StatusType.VOID
                    txtLongitude.Text = ""
                    txtLatitude.Text = ""
                    txtAltitude.Text = ""
                    SetFormBackColor(Color.Red)
                Case OpenNETCF.IO.Serial.GPS.StatusType.WARNING
                    txtLongitude.Text = ""
                    txtLatitude.Text = ""
                    txtAltitude.Text = ""
                    SetFormBackColor(Color.Yellow)

                    SetWAAS()
                Case OpenNETCF.IO.Serial.GPS.StatusType.ACTIVE
                    If moGPS.FixTypeMode = OpenNETCF.IO.Serial.GPS.Fix_TypeMode.Differential Then
                        SetFormBackColor(Color.Lime)
                    Else
                        SetFormBackColor(Color.Green)
                    End If

                    'Useful to put here as most devices will be up and running once I have a GPS lock and active signal, better than running immeditiely after the app starts on the start of the data stream
                    SetWAAS()

                    ' Longitude is first made positive and then multiplied by pnLongitudeFactor,
                    ' so its sign comes only from that option: -1.5 with a factor of -1 gives
                    ' -1.5. The changed value is written back into oPos and used for display,
                    ' export and the map check.
                    If oPos.Pos.Longitude_Decimal < 0 Then oPos.Pos.Longitude_Decimal = oPos.Pos.Longitude_Decimal * -1

                    oPos.Pos.Longitude_Decimal = oPos.Pos.Longitude_Decimal * moOptions.pnLongitudeFactor

                    txtLongitude.Text = oPos.Pos.Longitude_Decimal
                    txtLatitude.Text = oPos.Pos.Latitude_Decimal

                    If moOptions.pnAltitudeUnits = eAltitiudeUnits.eAltitiudeUnits_Metres Then
                        txtAltitude.Text = oPos.Pos.Altitude & " m"
                    Else
                        ' 3.2808399 feet per metre: 100 m shows as "328.08 ft".
                        txtAltitude.Text = Format(oPos.Pos.Altitude * 3.2808399, "0.0#") & " ft"
                    End If

                    ExportData(oPos.Pos.Longitude_Decimal, oPos.Pos.Latitude_Decimal, oPos.Pos.Altitude)

                    If moOptions.pbolAutoMap Then
                        ' A new map is requested only when no map object is held and the fix has
                        ' moved more than 0.0001 degrees on either axis from the last map centre.
                        ' For example, going from 1.2345 to 1.23465 is a move of 0.00015.
                        If (Math.Abs(pdCurrentMapLong - oPos.Pos.Longitude_Decimal) > 0.0001 Or Math.Abs(pdCurrentMapLat - oPos.Pos.Latitude_Decimal) > 0.0001) AndAlso moMap Is Nothing Then
                            moMap = New YahooMap
                            If moMap.RequestNewMapASync(oPos.Pos.Longitude_Decimal, oPos.Pos.Latitude_Decimal, moOptions.pnMapZoomLevel, moOptions.pnMapWidth, moOptions.pnMapHeight) Then
                                ' The stored centre changes only when RequestNewMapASync returns
                                ' True.
                                pdCurrentMapLong = oPos.Pos.Longitude_Decimal
                                pdCurrentMapLat = oPos.Pos.Latitude_Decimal
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Called on each WARNING or ACTIVE position but acts once per session. For Disable or Enable
    ''' it sends two text sentences built by BuildGPSSentence and one binary message, each followed
    ''' by a 250 ms pause. This holds up the UI thread for about 0.75 s.
    ''' </summary>
    Private Sub SetWAAS()
        'Set WAAS On or OFF if option is selected
        If mbolHaveSetWAAS Then Exit Sub
        Select Case moOptions.penuWAAS
            Case GALBERA_Options.eWAASState.eWAASState_Default
                'Add Nothing
            Case GALBERA_Options.eWAASState.eWAASState_Disable
                moGPS.SendGpsMessage(BuildGPSSentence("$PSRF151,00") & vbNewLine)
                Threading.Thread.Sleep(250)
                moGPS.SendGpsMessage(BuildGPSSentence("$PNMRX114,0,0") & vbNewLine)
                Threading.Thread.Sleep(250)
                moGPS.SendGpsMessage(New Byte() {&HB5, &H62, &H6, &H16, &H8, &H0, &H0, &H0, &H1, &H0, &H0, &H0, &H0, &H0, &H25, &H90})
                Threading.Thread.Sleep(250)

                SendDebugMSG("Sent WAAS OFF")

            Case GALBERA_Options.eWAASState.eWAASState_Enable
                moGPS.SendGpsMessage(BuildGPSSentence("$PSRF151,01") & vbNewLine)
                Threading.Thread.Sleep(250)
                moGPS.SendGpsMessage(BuildGPSSentence("$PNMRX114,1,1") & vbNewLine)
                Threading.Thread.Sleep(250)
                moGPS.SendGpsMessage(New Byte() {&HB5, &H62, &H6, &H16, &H8, &H0, &H1, &H6, &H1, &H0, &H0, &H0, &H0, &H0, &H2C, &HC2})
                Threading.Thread.Sleep(250)

                SendDebugMSG("Sent WAAS ON")
        End Select
        ' Set for Default too, so later calls return at once.
        mbolHaveSetWAAS = True
    End Sub

    ''' <summary>
    ''' With no receiver the state defaults to VOID, so direction and speed are cleared. Speed uses
    ''' the chosen unit: 5 km/h in KPH shows as "5.0 kph". If the unit matches no case, the old text
    ''' stays.
    ''' </summary>
    Private Sub EventUpdateMovement(ByVal sender As System.Object, ByVal mov As EventArgs)
        Dim oMovement As UpdateMovement = mov

        Try
            'Deals with Background Color Change of Form to Inform User
            Dim ostate As OpenNETCF.IO.Serial.GPS.StatusType = OpenNETCF.IO.Serial.GPS.StatusType.VOID
            If moGPS IsNot Nothing Then ostate = moGPS.GpsState

            Select Case ostate
                Case OpenNETCF.IO.Serial.GPS.StatusType.VOID
                    txtDirection.Text = ""
                    txtSpeed.Text = ""
                Case OpenNETCF.IO.Serial.GPS.StatusType.WARNING
                    txtDirection.Text = ""
                    txtSpeed.Text = ""
                Case OpenNETCF.IO.Serial.GPS.StatusType.ACTIVE
                    txtDirection.Text = oMovement.Movement.Compass.ToString

                    Select Case moOptions.pnSpeedUnits
                        Case eSpeedUnits.eSpeedUnits_MPH
                            txtSpeed.Text = Format(oMovement.Movement.SpeedMph, "0.0#") & " mph"
                        Case eSpeedUnits.eSpeedUnits_KPH
                            txtSpeed.Text = Format(oMovement.Movement.SpeedKph, "0.0#") & " kph"
                        Case eSpeedUnits.eSpeedUnits_Knots
                            txtSpeed.Text = Format(oMovement.Movement.SpeedKnots, "0.0#") & " knts"
                    End Select
            End Select
        Catch ex As Exception

        End Try
    End Sub



    Private Sub EventUpdateSatellite(ByVal sender As System.Object, ByVal sat As EventArgs)
        Dim oSat As UpdateSatellite = sat


        Try
            ' DOP values come straight from the receiver object rather than from the event data.
            txtHDOP.Text = moGPS.Hdop
            txtPDOP.Text = moGPS.Pdop
            txtVDOP.Text = moGPS.Vdop

            Dim olvFound As Boolean = False
#Region "Update Satellite Array"
            ' Merges the incoming satellites into moSatelites by ID, updating matches and adding
            ' new IDs; entries with ID 0 are skipped.
            For Each Satellite As OpenNETCF.IO.Serial.GPS.Satellite In oSat.poSat
                olvFound = False
                If Not Satellite.ID = 0 Then
                    'Copy Satellite Data across to existing array entry
                    'Only look for S_ID
                    'Checks Satellite arrays

                    For Each Sat_a As OpenNETCF.IO.Serial.GPS.Satellite In moSatelites
                        If Satellite.ID = Sat_a.ID Then
                            Call CopySatilteInformation(Satellite, Sat_a)
                            olvFound = True
                        End If
                    Next

                    'Add array entry if not found
                    If Not olvFound Then
                        ' A new Satellite is filled and stored rather than the incoming one, so
                        ' moSatelites keeps its own entries between events.
                        Dim Sat_a As OpenNETCF.IO.Serial.GPS.Satellite
                        Sat_a = New OpenNETCF.IO.Serial.GPS.Satellite
                        Call CopySatilteInformation(Satellite, Sat_a)
                        moSatelites.Add(Sat_a)
                    End If
                End If
            Next
            'Makes sure if dissapears from the sat array does not display on screen
            For Each Sat_a As OpenNETCF.IO.Serial.GPS.Satellite In moSatelites
                olvFound = False
                For Each Satellite As OpenNETCF.IO.Serial.GPS.Satellite In oSat.poSat
                    If Satellite.ID = Sat_a.ID Then olvFound = True
                Next
                If Not olvFound Then
                    Sat_a.Active = False
                    Sat_a.SNR = 0
                End If
            Next
#End Region


            ' UpdateSatPos runs first, then the KML satellite text and the display are refreshed,
            ' on every satellite event.
            UpdateSatPos(oSat)
            msKMLSatteliteInformation = UpdateKMLSatelliteInfo()
            DisplaySatellites(oSat)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies six fields, including ID, from the incoming satellite onto the stored one.
    ''' </summary>
    Private Sub CopySatilteInformation(ByVal i_oSatFrom As OpenNETCF.IO.Serial.GPS.Satellite, ByVal i_oSatTO As OpenNETCF.IO.Serial.GPS.Satellite)
        i_oSatTO.SNR = i_oSatFrom.SNR
        i_oSatTO.Active = i_oSatFrom.Active
        i_oSatTO.Azimuth = i_oSatFrom.Azimuth
        i_oSatTO.Channel = i_oSatFrom.Channel
        i_oSatTO.Elevation = i_oSatFrom.Elevation
        i_oSatTO.ID = i_oSatFrom.ID
    End Sub


#End Region


#End Region
End Class
