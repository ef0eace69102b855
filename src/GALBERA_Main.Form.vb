' Drives the main GPS form: it lays out and switches between the log, map, satellite bar, sky-plot
' and DOP panels, turns satellite data into bar heights and a polar sky plot, and handles map
' panning, zooming and refresh from the mouse, hot keys and menus. Load builds the options, hot
' keys, invoker and power objects, and Closing releases them, saving the COM port first.
' PlaceFormObjects must size the panels before the bars are scaled, because SatHeight measures its
' space from the laid-out labels. Satellite updates are kept in fields, and the bars and sky plot
' are drawn from the shared moSatelites collection.
Option Strict On


Partial Public Class GALBERA_Main
    Inherits System.Windows.Forms.Form


#Region "Satellites"
    ''' <summary>
    ''' Refreshes the ten bar slots of the satellite view. The argument is only stored and checked
    ''' for Nothing; the counts and bars come from moSatelites. Slot n shows the element at index n
    ''' + mnSatOffset, so raising mnSatOffset scrolls the ten slots along the list. A slot is filled
    ''' only when the count is at least n + mnSatOffset; otherwise it shows "XX", a 1 pixel bar in
    ''' the panel color and no SNR text.
    ''' </summary>
    Private Sub UpdateSatPos(ByVal oUpdateSat As UpdateSatellite)

        Dim lnActiveCount As Integer = 0
        Dim lnSatelliteCount As Integer
        Dim lnSNRCount As Integer = 0
        Dim lnFixCount As Integer = 0

        ' Stored before the Nothing test, so a Nothing update also clears the last one kept.
        moLastSatUpdate = oUpdateSat
        If moLastSatUpdate Is Nothing Then Return

        ' Read once; every slot test below compares against this count.
        lnSatelliteCount = moSatelites.Count

        Dim SAT As OpenNETCF.IO.Serial.GPS.Satellite

        'Build up some numbers.
        For Each SAT In moSatelites
            ' These are three separate tallies, so a satellite may count in any of them and the
            ' numbers need not add up. Example: two active satellites with SNR 40 and 0, both with
            ' IDs above 0, give "2:1:2".
            If SAT.Active Then lnActiveCount += 1
            If SAT.SNR > 0 Then lnSNRCount += 1
            If SAT.ID > 0 Then lnFixCount += 1
        Next SAT

        'Lable text should be: #Active:#Strength:#Fix
        txtNumSat.Text = CStr(lnActiveCount) & ":" & CStr(lnSNRCount) & ":" & CStr(lnFixCount)

        '------------------Now Display what we have.

        'Satellate 1
        If lnSatelliteCount >= (1 + mnSatOffset) Then
            ' Slots 2 to 10 below repeat these same steps with their own controls, so any change
            ' here must be made in all ten blocks.
            SAT = CType(moSatelites(1 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum1.Text = CStr(SAT.ID)
            pnStrength1.BackColor = SatBackColor(SAT.Active)
            ' The height is scaled by SatHeight, which uses slot 1's labels for every slot; this
            ' works because PlaceFormObjects puts all ID labels at the same Top.
            pnStrength1.Height = SatHeight(SAT.SNR)
            ' The bar grows upward, with its bottom kept 2 pixels above the ID label. Example:
            ' label Top 200 and bar height 69 give bar Top 129, and a 14 pixel SNR label then sits
            ' at Top 113.
            pnStrength1.Top = lblSatNum1.Top - pnStrength1.Height - 2
            lblSatSNR1.Text = CStr(SAT.SNR)
            lblSatSNR1.Top = pnStrength1.Top - lblSatSNR1.Height - 2
        Else
            lblSatNum1.Text = "XX"
            ' In an empty slot the bar takes the panel color and a 1 pixel height, so it
            ' disappears, but the labels are still placed the same way as in a filled slot.
            pnStrength1.BackColor = pnSatalite.BackColor
            pnStrength1.Height = 1
            pnStrength1.Top = lblSatNum1.Top - pnStrength1.Height - 2
            lblSatSNR1.Text = ""
            lblSatSNR1.Top = pnStrength1.Top - lblSatSNR1.Height - 2
        End If

        'Satellate 2
        If lnSatelliteCount >= (2 + mnSatOffset) Then
            SAT = CType(moSatelites(2 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum2.Text = CStr(SAT.ID)
            pnStrength2.BackColor = SatBackColor(SAT.Active)
            pnStrength2.Height = SatHeight(SAT.SNR)
            pnStrength2.Top = lblSatNum2.Top - pnStrength2.Height - 2
            lblSatSNR2.Text = CStr(SAT.SNR)
            lblSatSNR2.Top = pnStrength2.Top - lblSatSNR2.Height - 2
        Else
            lblSatNum2.Text = "XX"
            pnStrength2.BackColor = pnSatalite.BackColor
            pnStrength2.Height = 1
            pnStrength2.Top = lblSatNum2.Top - pnStrength2.Height - 2
            lblSatSNR2.Text = ""
            lblSatSNR2.Top = pnStrength2.Top - lblSatSNR2.Height - 2
        End If

        'Satellate 3
        If lnSatelliteCount >= (3 + mnSatOffset) Then
            SAT = CType(moSatelites(3 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum3.Text = CStr(SAT.ID)
            pnStrength3.BackColor = SatBackColor(SAT.Active)
            pnStrength3.Height = SatHeight(SAT.SNR)
            pnStrength3.Top = lblSatNum3.Top - pnStrength3.Height - 2
            lblSatSNR3.Text = CStr(SAT.SNR)
            lblSatSNR3.Top = pnStrength3.Top - lblSatSNR3.Height - 2
        Else
            lblSatNum3.Text = "XX"
            pnStrength3.BackColor = pnSatalite.BackColor
            pnStrength3.Height = 1
            pnStrength3.Top = lblSatNum3.Top - pnStrength3.Height - 2
            lblSatSNR3.Text = ""
            lblSatSNR3.Top = pnStrength3.Top - lblSatSNR3.Height - 2
        End If

        'Satellate 4
        If lnSatelliteCount >= (4 + mnSatOffset) Then
            SAT = CType(moSatelites(4 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum4.Text = CStr(SAT.ID)
            pnStrength4.BackColor = SatBackColor(SAT.Active)
            pnStrength4.Height = SatHeight(SAT.SNR)
            pnStrength4.Top = lblSatNum4.Top - pnStrength4.Height - 2
            lblSatSNR4.Text = CStr(SAT.SNR)
            lblSatSNR4.Top = pnStrength4.Top - lblSatSNR4.Height - 2
        Else
            lblSatNum4.Text = "XX"
            pnStrength4.BackColor = pnSatalite.BackColor
            pnStrength4.Height = 1
            pnStrength4.Top = lblSatNum4.Top - pnStrength4.Height - 2
            lblSatSNR4.Text = ""
            lblSatSNR4.Top = pnStrength4.Top - lblSatSNR4.Height - 2
        End If

        'Satellate 5
        If lnSatelliteCount >= (5 + mnSatOffset) Then
            SAT = CType(moSatelites(5 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum5.Text = CStr(SAT.ID)
            pnStrength5.BackColor = SatBackColor(SAT.Active)
            pnStrength5.Height = SatHeight(SAT.SNR)
            pnStrength5.Top = lblSatNum5.Top - pnStrength5.Height - 2
            lblSatSNR5.Text = CStr(SAT.SNR)
            lblSatSNR5.Top = pnStrength5.Top - lblSatSNR5.Height - 2
        Else
            lblSatNum5.Text = "XX"
            pnStrength5.BackColor = pnSatalite.BackColor
            pnStrength5.Height = 1
            pnStrength5.Top = lblSatNum5.Top - pnStrength5.Height - 2
            lblSatSNR5.Text = ""
            lblSatSNR5.Top = pnStrength5.Top - lblSatSNR5.Height - 2
        End If

        'Satellate 6
        If lnSatelliteCount >= (6 + mnSatOffset) Then
            SAT = CType(moSatelites(6 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum6.Text = CStr(SAT.ID)
            pnStrength6.BackColor = SatBackColor(SAT.Active)
            pnStrength6.Height = SatHeight(SAT.SNR)
            pnStrength6.Top = lblSatNum6.Top - pnStrength6.Height - 2
            lblSatSNR6.Text = CStr(SAT.SNR)
            lblSatSNR6.Top = pnStrength6.Top - lblSatSNR6.Height - 2
        Else
            lblSatNum6.Text = "XX"
            pnStrength6.BackColor = pnSatalite.BackColor
            pnStrength6.Height = 1
            pnStrength6.Top = lblSatNum6.Top - pnStrength6.Height - 2
            lblSatSNR6.Text = ""
            lblSatSNR6.Top = pnStrength6.Top - lblSatSNR6.Height - 2
        End If

        'Satellate 7
        If lnSatelliteCount >= (7 + mnSatOffset) Then
            SAT = CType(moSatelites(7 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum7.Text = CStr(SAT.ID)
            pnStrength7.BackColor = SatBackColor(SAT.Active)
            pnStrength7.Height = SatHeight(SAT.SNR)
            pnStrength7.Top = lblSatNum7.Top - pnStrength7.Height - 2
            lblSatSNR7.Text = CStr(SAT.SNR)
            lblSatSNR7.Top = pnStrength7.Top - lblSatSNR7.Height - 2
        Else
            lblSatNum7.Text = "XX"
            pnStrength7.BackColor = pnSatalite.BackColor
            pnStrength7.Height = 1
            pnStrength7.Top = lblSatNum7.Top - pnStrength7.Height - 2
            lblSatSNR7.Text = ""
            lblSatSNR7.Top = pnStrength7.Top - lblSatSNR7.Height - 2
        End If

        'Satellate 8
        If lnSatelliteCount >= (8 + mnSatOffset) Then
            SAT = CType(moSatelites(8 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum8.Text = CStr(SAT.ID)
            pnStrength8.BackColor = SatBackColor(SAT.Active)
            pnStrength8.Height = SatHeight(SAT.SNR)
            pnStrength8.Top = lblSatNum8.Top - pnStrength8.Height - 2
            lblSatSNR8.Text = CStr(SAT.SNR)
            lblSatSNR8.Top = pnStrength8.Top - lblSatSNR8.Height - 2
        Else
            lblSatNum8.Text = "XX"
            pnStrength8.BackColor = pnSatalite.BackColor
            pnStrength8.Height = 1
            pnStrength8.Top = lblSatNum8.Top - pnStrength8.Height - 2
            lblSatSNR8.Text = ""
            lblSatSNR8.Top = pnStrength8.Top - lblSatSNR8.Height - 2
        End If

        'Satellate 9
        If lnSatelliteCount >= (9 + mnSatOffset) Then
            SAT = CType(moSatelites(9 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum9.Text = CStr(SAT.ID)
            pnStrength9.BackColor = SatBackColor(SAT.Active)
            pnStrength9.Height = SatHeight(SAT.SNR)
            pnStrength9.Top = lblSatNum9.Top - pnStrength9.Height - 2
            lblSatSNR9.Text = CStr(SAT.SNR)
            lblSatSNR9.Top = pnStrength9.Top - lblSatSNR9.Height - 2
        Else
            lblSatNum9.Text = "XX"
            pnStrength9.BackColor = pnSatalite.BackColor
            pnStrength9.Height = 1
            pnStrength9.Top = lblSatNum9.Top - pnStrength9.Height - 2
            lblSatSNR9.Text = ""
            lblSatSNR9.Top = pnStrength9.Top - lblSatSNR9.Height - 2
        End If

        'Satellate 10
        If lnSatelliteCount >= (10 + mnSatOffset) Then
            SAT = CType(moSatelites(10 + mnSatOffset), OpenNETCF.IO.Serial.GPS.Satellite)

            lblSatNum10.Text = CStr(SAT.ID)
            pnStrength10.BackColor = SatBackColor(SAT.Active)
            pnStrength10.Height = SatHeight(SAT.SNR)
            pnStrength10.Top = lblSatNum10.Top - pnStrength10.Height - 2
            lblSatSNR10.Text = CStr(SAT.SNR)
            lblSatSNR10.Top = pnStrength10.Top - lblSatSNR10.Height - 2
        Else
            lblSatNum10.Text = "XX"
            pnStrength10.BackColor = pnSatalite.BackColor
            pnStrength10.Height = 1
            pnStrength10.Top = lblSatNum10.Top - pnStrength10.Height - 2
            lblSatSNR10.Text = ""
            lblSatSNR10.Top = pnStrength10.Top - lblSatSNR10.Height - 2
        End If

    End Sub
    ''' <summary>
    ''' Bar color for one satellite: green when it is active and blue otherwise, so the green bars
    ''' match the first number in txtNumSat.
    ''' </summary>
    Public Function SatBackColor(ByVal i_bolActive As Boolean) As System.Drawing.Color
        If i_bolActive = True Then
            Return Color.Green
        Else
            Return Color.Blue
        End If
    End Function
    ''' <summary>
    ''' Maps an SNR to a bar height in pixels. The height is scaled against the free space between
    ''' the arrow buttons and the slot 1 ID label, less the SNR label and its two 2 pixel gaps.
    ''' </summary>
    Public Function SatHeight(ByVal i_nSNR As Integer) As Integer
        Dim lnDiffheight As Integer
        Dim lnDiffPercent As Double

        ' A zero or negative SNR gives a 1 pixel bar, the same height used for an empty slot.
        If i_nSNR <= 0 Then Return 1

        'Figure out how big the available area now is: between the <- and -> buttons and the ID
        ' labels, less the SNR label and the 2 pixel gaps above and below the bar.
        lnDiffheight = lblSatNum1.Top - (cmdSatAdd.Top + cmdSatAdd.Height) - (lblSatSNR1.Height + 4)

        'Figure out the Pixel number per scale % (Scale is out of 100)
        lnDiffPercent = i_nSNR / 99

        ' An SNR of 99 or more fills the whole space. Example: Top 200, button Top 10 and height
        ' 20, and SNR label height 14 give 200 - 30 - 18 = 152 pixels. SNR 45 gives 45/99 ≈ 0.4545
        ' and 152 × 0.4545 ≈ 69.09. SNR 120 is clamped to 1 and gives 152.
        If lnDiffPercent > 1 Then lnDiffPercent = 1

        ' CInt rounds to the nearest integer, so 69.09 becomes 69.
        Return CInt(lnDiffheight * lnDiffPercent)

    End Function

#End Region 'Satellites

#Region "Form Levet Stuff"

    '************************************************************************************************************
    '************************************************************************************************************
    Private Sub GALBERA_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' If the common file cannot be copied, the form closes at once and none of the objects
        ' below are created. Closing then runs with these fields still Nothing, which is why it
        ' tests each one before use.
        If CopyCommonPTSDKCommonFile() = False Then
            Me.Close()
            Return
        End If

        ' Records the designer back color before anything else changes it.
        meFormStartColor = Me.BackColor

        ' The default map size is the screen's working area, which the map picture, laid out later
        ' by PlaceFormObjects, never exceeds.
        moOptions = New GALBERA_Options(Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)
        ' The saved COM port number appears in the up-down control, and Closing copies it back
        ' into the options before saving.
        nudComPort.Value = CDec(moOptions.pnComPort)

        UpdateSpeedLabel()

        ' Every key registered here must also be unregistered in GALBERA_Main_Closing. Keep the two
        ' lists the same.
        moKeyboard = New Utility.HotKeys()
        moKeyboard.Register(System.Windows.Forms.Keys.Up)
        moKeyboard.Register(System.Windows.Forms.Keys.Down)
        moKeyboard.Register(System.Windows.Forms.Keys.Left)
        moKeyboard.Register(System.Windows.Forms.Keys.Right)

        moKeyboard.Register(System.Windows.Forms.Keys.F1) 'Zoom In
        moKeyboard.Register(System.Windows.Forms.Keys.F3) 'Zoom Out
        moKeyboard.Register(System.Windows.Forms.Keys.F5) 'Refresh

        moInvoker = New JWHH.Utils.UISafeInvoker 'Required to update the map form a differnt thread.

        'Set the Title
        Me.Text = "GALBERA v" & AppVersionNumber(2)

        'Get Power Interface
        moPower = New PsionTeklogix.Power.PowerManagement()

        'Start 1/2 second timer
        tmrLayout.Enabled = True

    End Sub
    '************************************************************************************************************
    '************************************************************************************************************
    Private Sub GALBERA_Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Shutdown runs roughly in reverse of Load. GPS and any map load are stopped first, then
        ' the hot keys, power object, invoker, options and bitmaps are released.
        GPSStop()
        If moMap IsNot Nothing Then moMap.Abort()
        moMap = Nothing

        If moKeyboard IsNot Nothing Then
            moKeyboard.UnRegister(System.Windows.Forms.Keys.Up)
            moKeyboard.UnRegister(System.Windows.Forms.Keys.Down)
            moKeyboard.UnRegister(System.Windows.Forms.Keys.Left)
            moKeyboard.UnRegister(System.Windows.Forms.Keys.Right)

            moKeyboard.UnRegister(System.Windows.Forms.Keys.F1)
            moKeyboard.UnRegister(System.Windows.Forms.Keys.F3)
            moKeyboard.UnRegister(System.Windows.Forms.Keys.F5)
        End If
        moKeyboard = Nothing

        If moPower IsNot Nothing Then moPower.Dispose()
        moPower = Nothing
        If moInvoker IsNot Nothing Then moInvoker.Dispose()
        moInvoker = Nothing

        If moOptions IsNot Nothing Then
            ' The up-down value is copied in before Save, so the last chosen port is stored even
            ' if the Options dialog was never opened.
            moOptions.pnComPort = CInt(nudComPort.Value)
            moOptions.Save()
        End If

        moOptions = Nothing
        If moBmpZoom IsNot Nothing Then moBmpZoom.Dispose()
        moBmpZoom = Nothing
        If moLargeMapBitmap IsNot Nothing Then moLargeMapBitmap.Dispose()
        moLargeMapBitmap = Nothing
        moLastSatUpdate = Nothing

    End Sub

    Private Sub cmdGPSStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGPSStartStop.Click

        ' Start and stop are allowed only from the stopped and running states. Any other state
        ' shows a wait message and does nothing.
        Select Case menuFormState

            Case eFormState.eFormState_Stopped : GPSStart()
            Case eFormState.eFormState_Running : GPSStop()

            Case Else : MsgBox("Please Wait")
        End Select

    End Sub

    ''' <summary>
    ''' Opens the chosen port with the saved baud rate and byte size, no parity and one stop bit,
    ''' then shows each batch of received bytes as two-digit hex. Example: port 3 gives "COM3:", and
    ''' bytes 10 and 255 show as "0A FF ".
    ''' </summary>
    Private Sub cmdDebugSerial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDebugSerial.Click

        'Debug Test Form for seriel port. 
        Dim loSerial As OpenNETCF.IO.Serial.Port
        Dim lbyByte As Byte
        Dim lbyBytes() As Byte

        Dim lstBytes As String
        Dim lnRet As Integer

        loSerial = New OpenNETCF.IO.Serial.Port("COM" & nudComPort.Value & ":")
        loSerial.Settings.BaudRate = CType(moOptions.pnBuadRate, OpenNETCF.IO.Serial.BaudRates)
        loSerial.Settings.ByteSize = CByte(moOptions.pnByteSize)
        loSerial.Settings.Parity = OpenNETCF.IO.Serial.Parity.None
        loSerial.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.One
        loSerial.Open()


        ' Polls until a batch is dismissed with Cancel. That is the only way out of the loop, and
        ' the port is closed only after it.
        Do
            If loSerial.InBufferCount > 0 Then

                lbyBytes = loSerial.Input

                lstBytes = ""

                For Each lbyByte In lbyBytes
                    lstBytes &= Hex(lbyByte).PadLeft(2, "0"c) & " "
                Next

                lnRet = MsgBox(lstBytes, MsgBoxStyle.OkCancel)
                If lnRet = MsgBoxResult.Cancel Then Exit Do
                ' Repaints the form after each message box closes.
                Me.Refresh()
            End If
        Loop
        loSerial.Close()
        loSerial.Dispose()
        loSerial = Nothing

    End Sub

#End Region 'Form Levet Stuff

#Region "Map Mouse Commands"
    ''' <summary>
    ''' Records where the press began and what the offsets were at that moment; MouseMove measures
    ''' from these values, not from the previous move.
    ''' </summary>
    Private Sub picMap_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseDown

        mbolIsDragging = True
        moDraggingStart.X = e.X
        moDraggingStart.Y = e.Y
        mnOffsetXOrig = mnOffsetX
        mnOffsetYOrig = mnOffsetY

    End Sub
    Private Sub picMap_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseMove

        If mbolIsDragging = True Then
            ' The offsets move opposite to the drag, measured from the press point. Example:
            ' offset X 100, press at X 50, move to X 80 gives 100 - 30 = 70.
            mnOffsetX = mnOffsetXOrig - (e.X - moDraggingStart.X)
            mnOffsetY = mnOffsetYOrig - (e.Y - moDraggingStart.Y)
            DrawMapImage()
        End If

    End Sub
    Private Sub picMap_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseUp

        ' Only the drag flag and start point are reset, so the offsets keep the dragged position.
        mbolIsDragging = False
        moDraggingStart.X = 0
        moDraggingStart.Y = 0

    End Sub
    Private Sub moKeyboard_KeyPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles moKeyboard.KeyPressed

        ' Hot keys act only while the map view is shown, because SetFormView checks mnuMap only in
        ' that mode.
        If mnuMap.Checked = False Then Return

        ' The sender carries the key code, so it is cast to Integer and compared with Keys values.
        ' Each arrow press shifts the offset by 5 pixels and redraws the map.
        Select Case CInt(sender)
            Case Keys.F3 : ZoomOut()
            Case Keys.F1 : ZoomIn()
            Case Keys.Down : mnOffsetY += 5 : DrawMapImage()
            Case Keys.Up : mnOffsetY -= 5 : DrawMapImage()
            Case Keys.Right : mnOffsetX += 5 : DrawMapImage()
            Case Keys.Left : mnOffsetX -= 5 : DrawMapImage()

            Case Keys.F5
                ManualRefreshMap()

        End Select

    End Sub

    ''' <summary>
    ''' The menu item and the F5 hot key share ManualRefreshMap.
    ''' </summary>
    Private Sub mnuRefreshMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshMap.Click

        ManualRefreshMap()

    End Sub

    Private Sub mnuAbortLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbortLoad.Click

        ' Does nothing when no map object exists.
        If moMap IsNot Nothing Then moMap.Abort()

    End Sub

    Private Sub mnuZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuZoomIn.Click

        ZoomIn()

    End Sub

    Private Sub mnuZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuZoomOut.Click

        ZoomOut()


    End Sub

#End Region 'Map Mouse Commands

    Private Sub lstLog_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstLog.KeyUp

        ' Enter on a log line shows the full entry in a message box; nothing happens when no line
        ' is selected.
        If e.KeyData = Keys.Enter Then
            If lstLog.SelectedIndex >= 0 Then
                MsgBox(lstLog.SelectedItem)
            End If
        End If

    End Sub

#Region "Menu Stuff"

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click

        Dim loForm As fGALBERA_Options

        ' The dialog receives moOptions. After OK, the speed label is redrawn, and if the export
        ' type no longer matches the running one, export is stopped and restarted so the new type
        ' takes effect.
        loForm = New fGALBERA_Options(moOptions)
        If loForm.ShowDialog() = DialogResult.OK Then
            UpdateSpeedLabel()
            'Check if we should stop export/start over. 
            If penuCurrentExportType <> moOptions.penuExportType Then
                ExportStop()
                ExportStart()
            End If
        End If

        ' Disposed whether or not the dialog was confirmed.
        loForm.Dispose()
        loForm = Nothing

    End Sub

    Private Sub mnuMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMap.Click
        ' Each view menu item only calls SetFormView with its own mode.
        SetFormView(eFormDisplayMode.eFormDisplayMode_Map)
    End Sub

    Private Sub mnuDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDebug.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_Log)
    End Sub
    Private Sub mnuSatalite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSatalite.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_Satalite)
    End Sub
    Private Sub mnuSatalitePOS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSatalitePOS.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_SatalitePOS)
    End Sub
    Private Sub mnuSataliteDOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSataliteDOP.Click
        SetFormView(eFormDisplayMode.eFormDisplayMode_SataliteDOP)
    End Sub


    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        Dim loForm As fAbout
        loForm = New fAbout
        ' Shown modally and disposed as soon as it closes; the help dialog below works the same
        ' way.
        loForm.ShowDialog()
        loForm.Dispose()
        loForm = Nothing

    End Sub

    Private Sub mnuShowHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowHelp.Click

        Dim loForm As fGALBERA_Help
        loForm = New fGALBERA_Help
        loForm.ShowDialog()
        loForm.Dispose()
        loForm = Nothing

    End Sub

#End Region 'Menu Stuff

#Region "Moving Between Forms"

    ''' <summary>
    ''' Paints the form and its main panels in a single color.
    ''' </summary>
    Private Sub SetFormBackColor(ByVal i_eColor As System.Drawing.Color)

        pnGPSControls.BackColor = i_eColor
        pnStartStop.BackColor = i_eColor
        pnDebug.BackColor = i_eColor
        pnMap.BackColor = i_eColor
        pnSatalitePOS.BackColor = i_eColor
        pnSatelliteDOP.BackColor = i_eColor

        Me.BackColor = i_eColor

    End Sub
    ''' <summary>
    ''' Gives every view panel the same rectangle below the start/stop and GPS control panels, so
    ''' SetFormView can switch views by changing visibility alone.
    ''' </summary>
    Private Sub PlaceFormObjects()

        ' The views fill the client area on a desktop and the whole form on Windows CE.
        Dim loArea As System.Drawing.Size = Me.ClientSize
        'Determin if we are in Maximized mode,
        If IsWinCE() Then
            ' On Windows CE the form is maximized, the start/stop panel sits 24 pixels down, and
            ' the full form size is used. The debug panel also leaves 25 pixels free at the
            ' bottom.
            Me.WindowState = FormWindowState.Maximized
            pnStartStop.Top = 24
            loArea = Me.Size

        Else
            Me.WindowState = FormWindowState.Normal
            Me.MinimizeBox = False
            pnStartStop.Top = 0
        End If
        pnStartStop.Left = 0
        pnStartStop.Width = loArea.Width
        pnGPSControls.Top = pnStartStop.Top + pnStartStop.Height
        ' Centered horizontally. Example: area width 240 and panel width 200 give Left 20.
        pnGPSControls.Left = CInt((loArea.Width - pnGPSControls.Width) / 2)

        pnDebug.Left = 0
        pnDebug.Top = pnGPSControls.Top + pnGPSControls.Height
        pnDebug.Width = loArea.Width - (2 * pnDebug.Left)
        If IsWinCE() Then
            pnDebug.Height = loArea.Height - pnDebug.Top - 25
        Else
            pnDebug.Height = loArea.Height - pnDebug.Top
        End If

        'Take up the entire debug form
        lstLog.Left = 5
        lstLog.Top = 0
        ' Top is 0, so the list takes the full parent height, and its width leaves 5 pixels free
        ' on each side.
        lstLog.Height = lstLog.Parent.Height - (2 * lstLog.Top)
        lstLog.Width = lstLog.Parent.Width - (2 * lstLog.Left)


        'Map form is same as debug form.
        pnMap.Width = pnDebug.Width
        pnMap.Height = pnDebug.Height
        pnMap.Top = pnDebug.Top
        pnMap.Left = pnDebug.Left

        pnSatalite.Width = pnDebug.Width
        pnSatalite.Height = pnDebug.Height
        pnSatalite.Top = pnDebug.Top
        pnSatalite.Left = pnDebug.Left
        ' The ID labels go to the bottom of the panel, 4 pixels clear as in the designer, and
        ' the bars grow upward from them.
        For Each loControl As Control In pnSatalite.Controls
            ' Example: panel height 250 and label height 16 give Top 230. SatHeight and the bar
            ' positions in UpdateSatPos both depend on this step.
            If loControl.Name.StartsWith("lblSatNum") Then loControl.Top = pnSatalite.Height - loControl.Height - 4
        Next

        '***************************************************
        pnSatalitePOS.BackColor = Me.BackColor
        pnSatalitePOS.Width = pnDebug.Width
        pnSatalitePOS.Height = pnDebug.Height
        pnSatalitePOS.Top = pnDebug.Top
        pnSatalitePOS.Left = pnDebug.Left

        pnSatelliteDOP.BackColor = Me.BackColor
        pnSatelliteDOP.Width = pnDebug.Width
        pnSatelliteDOP.Height = pnDebug.Height
        pnSatelliteDOP.Top = pnDebug.Top
        pnSatelliteDOP.Left = pnDebug.Left

        ' Both sides use the panel height, which makes the sky plot square; it is then centered
        ' horizontally.
        pnStats.Height = pnSatalitePOS.Height - 2
        pnStats.Width = pnSatalitePOS.Height - 2
        pnStats.Top = 0
        pnStats.Left = CInt((pnSatalitePOS.Width - pnStats.Width) / 2)

        picSats.Top = 0
        picSats.Left = 0
        picSats.Width = pnStats.Width
        picSats.Height = pnStats.Height


        ' The map picture fills its panel, and the status box is laid along its bottom edge on top
        ' of it.
        picMap.Top = 0
        picMap.Left = 0
        picMap.Width = picMap.Parent.Width
        picMap.Height = picMap.Parent.Height

        atxMapStatus.Left = 0
        atxMapStatus.Top = atxMapStatus.Parent.Height - atxMapStatus.Height
        atxMapStatus.Width = atxMapStatus.Parent.Width


    End Sub

    ''' <summary>
    ''' Hides and unchecks every view and disables the map menu, then shows and checks only the
    ''' chosen view. mnuMainMap is enabled only in map view, and a mode not listed in the Select
    ''' leaves all views hidden.
    ''' </summary>
    Private Sub SetFormView(ByVal i_eDisplaymode As eFormDisplayMode)

        pnMap.Visible = False
        pnDebug.Visible = False
        pnSatalite.Visible = False
        pnSatalitePOS.Visible = False

        mnuDebug.Checked = False
        mnuMap.Checked = False
        mnuSatalite.Checked = False
        mnuMainMap.Enabled = False

        'Now Set the appropriate visibilty flag and checked status

        mnuSatalitePOS.Checked = False
        pnSatelliteDOP.Visible = False
        mnuSataliteDOP.Checked = False

        Select Case i_eDisplaymode

            Case eFormDisplayMode.eFormDisplayMode_Log
                pnDebug.Visible = True
                mnuDebug.Checked = True

            Case eFormDisplayMode.eFormDisplayMode_Map
                pnMap.Visible = True
                mnuMap.Checked = True
                mnuMainMap.Enabled = True

            Case eFormDisplayMode.eFormDisplayMode_Satalite
                pnSatalite.Visible = True
                mnuSatalite.Checked = True

            Case eFormDisplayMode.eFormDisplayMode_SatalitePOS
                pnSatalitePOS.Visible = True
                mnuSatalitePOS.Checked = True

            Case eFormDisplayMode.eFormDisplayMode_SataliteDOP
                pnSatelliteDOP.Visible = True
                mnuSataliteDOP.Checked = True

        End Select

    End Sub

    ''' <summary>
    ''' Only stores the update and invalidates the picture; the drawing is done in picSats_Paint
    ''' when the control repaints.
    ''' </summary>
    Private Sub DisplaySatellites(ByVal oUpdateSat As UpdateSatellite)

        moUpdateSat = oUpdateSat
        picSats.Invalidate()

    End Sub
    ''' <summary>
    ''' Draws a sky plot. Elevation sets the distance from the center through cos, so 90 degrees is
    ''' at the center and 0 is on the outer ring. Azimuth 0 points up and 90 points right. Nothing
    ''' is drawn until an update has been stored.
    ''' </summary>
    Private Sub picSats_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picSats.Paint

        Dim center_x As Integer
        Dim center_y As Integer
        Dim OuterRedius As Double

        Dim loGraythings As System.Drawing.Pen
        Dim lnRadius As Double = 0

        Dim i As Double
        Dim arr() As Double

        Dim ctr As System.Drawing.Graphics
        Dim loSAT As OpenNETCF.IO.Serial.GPS.Satellite
        Dim PDSat As Pen
        Dim PDSatActive As Pen
        Dim lnX As Integer
        Dim lnY As Integer
        If moUpdateSat Is Nothing Then Return


        loGraythings = New System.Drawing.Pen(System.Drawing.Color.DarkBlue)

        ctr = e.Graphics
        center_x = CInt(picSats.Width / 2)
        center_y = CInt(picSats.Height / 2)
        ' Example: a 220 by 220 picture gives center 110 and outer radius (220 - 20) / 2 = 100.
        OuterRedius = Math.Min(picSats.Height, picSats.Width) - 20 'We give some drawing space
        OuterRedius = OuterRedius / 2 'Take 1/2 the width becuase we draw from the center point
        '===================================================================================

        '--Draw the circles
        arr = New Double() {0, Math.PI / 2, Math.PI / 3, (Math.PI / 6)} '0, 90, 60, 30 degrees
        ' Each ring radius is cos of 0, 90, 60 or 30 degrees times the outer radius. With radius
        ' 100 this gives 100, 0, 50 and about 86 pixels, marking 0, 90, 60 and 30 degrees of
        ' elevation.
        For Each i In arr

            ' get the ray for the current degree of rotation
            lnRadius = Math.Cos(i) * OuterRedius

            ' Fix truncates before CInt, so ring bounds round toward zero.
            ctr.DrawEllipse(loGraythings, CInt(Fix(center_x - lnRadius)), CInt(Fix(center_y - lnRadius)), CInt(Fix(2 * lnRadius)), CInt(Fix(2 * lnRadius)))
        Next

        '***** Draw the center
        ctr.DrawLine(loGraythings, center_x - 3, center_y, center_x + 3, center_y)
        ctr.DrawLine(loGraythings, center_x, center_y - 3, center_x, center_y + 3)

        PDSat = New Pen(Color.LightGoldenrodYellow)
        PDSatActive = New Pen(Color.LightGreen)
        Dim loFont As New Font("Verdana", 8, FontStyle.Regular)
        Dim loBrush As New SolidBrush(Color.Black)

        For Each loSAT In moSatelites

            ' get the ray for the current degree of rotation
            lnRadius = Math.Cos(loSAT.Elevation * Math.PI / 180) * OuterRedius

            ' Example with radius 100 and center 110: elevation 60 and azimuth 90 give a ray of
            ' 50, X = 110 + 50 = 160 and Y = 110 - 0 = 110.
            lnX = CInt(Fix(center_x + (lnRadius * Math.Sin(loSAT.Azimuth * Math.PI / 180))))
            lnY = CInt(Fix(center_y - (lnRadius * Math.Cos(loSAT.Azimuth * Math.PI / 180))))

            If loSAT.Active Then
                'Draw a square at the satellite position, then draw the number beside it.
                ctr.DrawRectangle(PDSatActive, lnX, lnY, 4, 4)
            Else
                ctr.DrawRectangle(PDSat, lnX, lnY, 4, 4)
            End If

            ' The ID is drawn 5 pixels right of and below the square's top-left corner, just clear
            ' of the 4 pixel square.
            ctr.DrawString(loSAT.ID.ToString, loFont, loBrush, CSng(lnX + 5), CSng(lnY + 5))
        Next loSAT

        ' The drawing objects are made on each paint, so each paint releases them.
        loFont.Dispose()
        loBrush.Dispose()
        loGraythings.Dispose()
        PDSat.Dispose()
        PDSatActive.Dispose()

    End Sub
#End Region 'Moving Between Forms
End Class
