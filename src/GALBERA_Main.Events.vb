' Handles the main form's button, menu and timer events and the GPS's non-NMEA sentences, and
' defines the event-argument classes, structure and enums these use. Debug text always goes the
' same way: an UpdateDebug argument is passed to AddDebug through moInvoker.Invoke, and it is
' dropped when moInvoker is Nothing. The map button uses moMap as a busy flag that it shares with
' the rest of the form. The export timer reads mdLastExport and moExportThread and starts
' ExportDataThread. The layout timer places the controls and then applies the saved default view.
Imports System.Threading
Imports OpenNETCF.IO.Serial.GPS

Partial Public Class GALBERA_Main
    Inherits System.Windows.Forms.Form

#Region "Data Members"

#End Region

#Region "Events Interface"

    Private Sub cmdDebugMap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDebugMap.Click
        Dim obUpdateDebugHandler As System.EventHandler = New System.EventHandler(AddressOf AddDebug)

        ' A non-Nothing moMap means a request is in progress. A new map is requested only
        ' while it is Nothing.
        If moMap IsNot Nothing Then
            'looks like the map object is already busy
            If moInvoker IsNot Nothing Then
                moInvoker.Invoke(obUpdateDebugHandler, Me, New UpdateDebug("Map Already Loading"))
            End If
        Else
            'create new map
            moMap = New YahooMap()
            ' The two fixed coordinate strings are passed along with the zoom level and map size
            ' from moOptions, each converted to a string; a False return only logs an error, and
            ' moMap stays assigned.
            Dim lbMapRetrieved As Boolean = moMap.RequestNewMapASync("-84", "40", CStr(moOptions.pnMapZoomLevel), CStr(moOptions.pnMapWidth), CStr(moOptions.pnMapHeight))
            If (lbMapRetrieved = False) Then
                If moInvoker IsNot Nothing Then
                    moInvoker.Invoke(obUpdateDebugHandler, Me, New UpdateDebug("Error refreshing map"))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' pnSpeedUnits is an Integer setting, so it is compared against the eSpeedUnits values 0, 1
    ''' and 2.
    ''' </summary>
    Private Sub UpdateSpeedLabel()
        ' Any other value leaves the label text unchanged.
        Select Case moOptions.pnSpeedUnits
            Case eSpeedUnits.eSpeedUnits_MPH
                lblSpeed.Text = "Speed(mph):"
            Case eSpeedUnits.eSpeedUnits_KPH
                lblSpeed.Text = "Speed(kph):"
            Case eSpeedUnits.eSpeedUnits_Knots
                lblSpeed.Text = "Speed(knots):"
        End Select
    End Sub

    Private Sub cmdList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdList.Click

        Dim frmGPSList As New fSerialList
        Dim lsSelected As String

        ' Any result other than Cancel is taken as a selection.
        If frmGPSList.ShowDialog <> DialogResult.Cancel Then

            lsSelected = frmGPSList.SelectedPort
            ' Drops the first three characters and the last one; for example "COM12:" (length 6)
            ' gives Substring(3, 2) = "12". The selected text must be at least four characters
            ' long for this call.
            lsSelected = lsSelected.Substring(3, lsSelected.Length - 4)
            ' Text that is not numeric leaves nudComPort unchanged.
            If IsNumeric(lsSelected) Then
                nudComPort.Value = CInt(lsSelected)
            End If

        End If

        frmGPSList.Dispose()
        frmGPSList = Nothing

    End Sub

    Private Sub tmrLayout_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrLayout.Tick

        ' Disabling the timer first makes this handler run once each time tmrLayout is enabled.
        tmrLayout.Enabled = False

        ' The whole window is placed on the screen's working area before the controls are placed
        ' and the default view is applied.
        Me.Bounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea

        ' The controls are placed against the new bounds before the saved pnDefaultView is
        ' applied.
        Me.PlaceFormObjects()
        Me.SetFormView(moOptions.pnDefaultView)

    End Sub

    Private Sub tmrExport_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrExport.Tick

        ' The timer is off while this tick runs, so a slow check cannot overlap the next tick.
        tmrExport.Enabled = False

        ' An export is due once mdLastExport plus pdExportPeriodSeconds is not later than now;
        ' with a period of 10 and a last export at time T, ticks before T+10 s do nothing.
        If DateTime.Compare(mdLastExport.AddSeconds(moOptions.pdExportPeriodSeconds), Now) <= 0 Then
            ' While moExportThread is still set, no second export thread is started from here,
            ' even if an export is due.
            If moExportThread Is Nothing Then

                ' Start a new thread for this export point
                moExportThread = New Thread(AddressOf ExportDataThread)
                moExportThread.Start()

            End If
        End If

        ' The timer resumes only while the form is in eFormState_Running; in Stopped, Stopping or
        ' Restart it stays off.
        tmrExport.Enabled = (menuFormState = eFormState.eFormState_Running)

    End Sub

    Private Sub moGPS_GpsSentenceNonNMEA(ByVal sender As Object, ByVal e As OpenNETCF.IO.Serial.GPS.GpsSentenceEventArgs) Handles moGPS.GpsSentenceNonNMEA

        Dim lnBuf As Byte()
        Dim lnLoopCounter As Integer

        ' The upper bound is Length - 1, so the buffer holds exactly one byte per character of the
        ' sentence.
        ReDim lnBuf(e.Sentence.Length - 1)
        For lnLoopCounter = 0 To e.Sentence.Length - 1
            lnBuf(lnLoopCounter) = Asc(e.Sentence(lnLoopCounter))
        Next

        ' Every non-NMEA sentence is logged in full as dash-separated hex, such as "B5-62-06-16",
        ' before any matching.
        SendDebugMSG(BitConverter.ToString(lnBuf, 0, lnBuf.GetLength(0)))

        'Something from the GPS
        If (lnBuf.GetLength(0) > 4 AndAlso ((lnBuf(0) = 181) And (lnBuf(1) = 98))) Then
            'something from the gps
            If ((lnBuf(2) = 6) And (lnBuf(3) = 22)) Then
                ' Index 6 is read only when the sentence has more than 11 bytes; zero there is
                ' reported as disabled and any other value as enabled.
                If (lnBuf.GetLength(0) > 11) Then
                    If (lnBuf(6) = 0) Then
                        SendDebugMSG("UBLOX: SBAS/WAAS DISABLED")
                    Else
                        SendDebugMSG("UBLOX: SBAS/WAAS ENABLED")
                    End If
                End If
            ElseIf (lnBuf(2) = 5) Then
                ' The outer length check of more than 4 bytes guarantees that index 3 exists; 1
                ' there is reported as ACK and any other value as NACK.
                If (lnBuf(3) = 1) Then
                    SendDebugMSG("UBLOX: ACK")
                Else
                    SendDebugMSG("UBLOX: NACK")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lets handlers that only have text reach the debug log through the same AddDebug path as the
    ''' rest of the form.
    ''' </summary>
    Private Sub SendDebugMSG(ByVal i_sMSG As String)

        Dim obUpdateDebugHandler As System.EventHandler = New System.EventHandler(AddressOf AddDebug)

        If moInvoker IsNot Nothing Then
            moInvoker.Invoke(obUpdateDebugHandler, Me, New UpdateDebug(i_sMSG))
        End If

    End Sub

    ''' <summary>
    ''' The first four bytes, 181, 98, 6 and 22, are the same values that moGPS_GpsSentenceNonNMEA
    ''' matches before it reports SBAS/WAAS state.
    ''' </summary>
    Private Sub mnuAntarisQuerySBAS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAntarisQuerySBAS.Click
        Dim lnResult() As Byte
        ReDim lnResult(7)
        lnResult(0) = 181   'B5
        lnResult(1) = 98    '62
        lnResult(2) = 6     '06
        lnResult(3) = 22    '16
        lnResult(4) = 0     '00
        lnResult(5) = 0     '00
        lnResult(6) = 28    '1C
        lnResult(7) = 90    '5A

        ' When there is no GPS object, the click does nothing.
        If moGPS Is Nothing Then Exit Sub
        moGPS.SendGpsMessage(lnResult)
    End Sub

    ''' <summary>
    ''' Sends a one-element satellite array, with ID 99, to EventUpdateSatellite through moInvoker,
    ''' the same way a satellite update is passed.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim obUpdateCountHandler As System.EventHandler = New System.EventHandler(AddressOf EventUpdateSatellite)

        Dim Sats(0) As Satellite
        Sats(0) = New Satellite
        Sats(0).ID = 99

        'for testing the export of a satellite node, which is normally handled by the gps data
        If moInvoker IsNot Nothing Then
            moInvoker.Invoke(obUpdateCountHandler, Me, New UpdateSatellite(Sats))
        End If

    End Sub

#End Region

#Region "Event Arguments"

    ''' <summary>
    ''' The position is stored from i_oPos.clone() rather than from the argument itself.
    ''' </summary>
    Private Class UpdatePosition
        Inherits System.EventArgs

        Private moPos As Position

        Public Sub New(ByVal i_oPos As Position)
            moPos = i_oPos.clone()
        End Sub

        Public ReadOnly Property Pos() As Position
            Get
                Return moPos
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike UpdatePosition, keeps the Movement argument as passed, without calling clone.
    ''' </summary>
    Private Class UpdateMovement
        Inherits System.EventArgs

        Private moMov As Movement

        Public Sub New(ByVal i_oMov As Movement)
            moMov = i_oMov
        End Sub

        Public ReadOnly Property Movement() As Movement
            Get
                Return moMov
            End Get
        End Property
    End Class

    Private Class UpdateSatellite
        Inherits System.EventArgs

        Public poSat() As Satellite

        Public Sub New(ByVal i_oSat() As Satellite)
            poSat = i_oSat
        End Sub
    End Class

    Private Class UpdateDebug
        Inherits System.EventArgs

        Public psMessage As String

        Public Sub New(ByVal i_sMessage As String)
            psMessage = i_sMessage
        End Sub
    End Class

    Private Class UpdateMap
        Inherits System.EventArgs

        Public psMapLoc As String

        Public Sub New(ByVal i_sMapLoc As String)
            psMapLoc = i_sMapLoc
        End Sub
    End Class

#End Region

#Region "Structures"

    ''' <summary>
    ''' Field order and types follow the native SHELLEXECUTEINFO layout, with the string and handle
    ''' members held as IntPtr, so the members must keep this order and these types if the structure
    ''' is marshaled.
    ''' </summary>
    Private Structure ShellExecuteInfo
        Public cbSize As UInteger
        Public fMask As UInteger
        Public hwnd As IntPtr
        Public lpVerb As IntPtr
        Public lpFile As IntPtr
        Public lpParameters As IntPtr
        Public lpDirectory As IntPtr
        Public nShow As Integer
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        Public lpClass As IntPtr
        Public hkeyClass As IntPtr
        Public dwHotKey As UInteger
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

#End Region

#Region "Enumerations"

    Public Enum eFormDisplayMode As Integer
        eFormDisplayMode_Log = 0
        eFormDisplayMode_Map = 1
        eFormDisplayMode_Satalite = 2
        eFormDisplayMode_SatalitePOS = 3
        eFormDisplayMode_SataliteDOP = 4
    End Enum

    Public Enum eFormState As Integer
        eFormState_Stopped = 0
        eFormState_Running = 1
        eFormState_Stopping = 2
        eFormState_Restart = 3
    End Enum

    ''' <summary>
    ''' These numbers are the values held in the Integer pnSpeedUnits and written to the options
    ''' file, so renumbering them would change the meaning of saved settings.
    ''' </summary>
    Public Enum eSpeedUnits As Integer
        eSpeedUnits_MPH = 0
        eSpeedUnits_KPH = 1
        eSpeedUnits_Knots = 2
    End Enum

    ''' <summary>
    ''' The numbers match the Integer pnAltitudeUnits that is stored in the options file.
    ''' </summary>
    Public Enum eAltitiudeUnits As Integer
        eAltitiudeUnits_Metres = 0
        eAltitiudeUnits_Feet = 1
    End Enum

#End Region

End Class
