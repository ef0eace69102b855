Imports System.Drawing
Imports System.Threading
Imports PsionTeklogix.Power

''' <summary>
''' GPS jobs against a receiver on a pseudo-terminal: fix display, views, receiver commands, power resume.
''' </summary>
Public Class GpsTests

    ''' <summary>
    ''' BitConverter.ToString writes each byte as two uppercase hex digits joined by dashes, so the
    ''' expected byte strings in these tests are written in that form, and EndsWith on the result
    ''' checks the last bytes written.
    ''' </summary>
    Private Shared Function Hex(ByVal i_aBytes() As Byte) As String
        Return BitConverter.ToString(i_aBytes)
    End Function

    <Fact>
    Public Sub StartShowsFixInSettingsUnitsAndStopReturnsToStart()
        ' ComPort = 3 matches Receiver(3), which points the COM3 environment variable at its
        ' pseudo-terminal; with SpeedUnits = 1 and AltitudeUnits = 1 the fix below is expected in
        ' kph and feet.
        WriteSettings("ComPort = 3", "SpeedUnits = 1", "AltitudeUnits = 1")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            ' StartGps waits for a new "GpsCommState:Running" log line, so sentences sent after it
            ' reach a port that is already open and being read.
            Assert.True(loApp.StartGps())
            Assert.Equal("Stop", loApp.UI(Function() loForm.cmdGPSStartStop.Text))

            ' Fix(49.5, 84.25, 100) sends 4930.0000,N and 08415.0000,E, 10 knots on course 90; 100
            ' m is 328.08 ft (100 × 3.28084), 10 knots is 18.52 kph (10 × 1.852), and course 90
            ' shows as E.
            loRcv.Fix(49.5, 84.25, 100)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.5000"))
            ' LongitudeFactor -1 gives the longitude its sign whatever the hemisphere.
            Assert.Equal("-84.2500", loApp.UI(Function() loForm.txtLongitude.Text))
            Assert.Equal("328.08 ft", loApp.UI(Function() loForm.txtAltitude.Text))
            ' Speed and satellite count are awaited again rather than read at once, since they
            ' come from sentences later in the cycle than the latitude.
            Assert.True(loApp.WaitText(loForm.txtSpeed, "18.52 kph"))
            Assert.Equal("E", loApp.UI(Function() loForm.txtDirection.Text))
            Assert.True(loApp.WaitText(loForm.txtNumSat, "2:2:3"))
            ' Quality 1 with status A gives a green form; the next fix with quality 2 must turn it
            ' lime.
            Assert.Equal(Color.Green, loApp.UI(Function() loForm.BackColor))

            loRcv.Fix(49.6, 84.25, 120, i_nQuality:=2)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.6000"))
            Assert.Equal(Color.Lime, loApp.UI(Function() loForm.BackColor))

            ' Status V marks the RMC fix void: the background turns yellow and the latitude is
            ' cleared, so the colour is polled rather than a text.
            loRcv.Fix(49.6, 84.25, i_sStatus:="V")
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.BackColor) = Color.Yellow))
            Assert.Equal("", loApp.UI(Function() loForm.txtLatitude.Text))

            ' The button now reads Stop, so this click stops the GPS; its caption going back to
            ' Start shows the stop finished.
            loApp.UI(Sub() loForm.cmdGPSStartStop.PerformClick())
            Assert.True(loApp.WaitText(loForm.cmdGPSStartStop, "Start"))
        End Using
    End Sub

    <Fact>
    Public Sub StartOnPortWithNoDeviceLogsErrorAndComesBackToStart()
        ' With COM9 unset the program has no device for port 9, so opening it must fail.
        Environment.SetEnvironmentVariable("COM9", Nothing)
        WriteSettings("ComPort = 9")
        Using loApp As New AppHost()
            loApp.UI(Sub() loApp.Form.cmdGPSStartStop.PerformClick())
            ' The error line, the Start caption and the closed comm state are awaited in turn,
            ' each within the default ten seconds.
            Assert.True(loApp.WaitLog("Error:"))
            Assert.True(loApp.WaitText(loApp.Form.cmdGPSStartStop, "Start"))
            Assert.True(loApp.WaitLog("GpsCommState:Closed"))
        End Using
    End Sub

    <Fact>
    Public Sub GpsLogListsSentencesNewestFirstAndEnterShowsLine()
        WriteSettings("ComPort = 3", "ShowGPSData = True")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' $GPVTG is the last sentence Fix sends, so once it is logged every sentence of the
            ' cycle is in the list.
            Assert.True(loApp.WaitLog("$GPVTG"))
            Dim laLog() As String = loApp.Log()
            ' Newest first: VTG, sent after RMC, must sit at a lower index than RMC.
            Assert.True(Array.FindIndex(laLog, Function(l) l.StartsWith("$GPVTG")) < Array.FindIndex(laLog, Function(l) l.StartsWith("$GPRMC")))

            ' Index 0 is the newest line, the one Enter is pressed on.
            loApp.UI(Sub() loApp.Form.lstLog.SelectedIndex = 0)
            Dim lsLine As String = loApp.UI(Function() CStr(loApp.Form.lstLog.SelectedItem))
            ' OnKeyUp is protected, so it is reached by reflection; Post queues it because the
            ' message box it opens is modal and would block Invoke, and MessageBoxText then reads
            ' the box's text and closes it.
            loApp.Post(Sub() GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                            .Invoke(loApp.Form.lstLog, {New KeyEventArgs(Keys.Enter)}))
            Assert.Equal(lsLine, loApp.MessageBoxText())
        End Using

        WriteSettings("ComPort = 3", "ShowGPSData = False")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' Waiting for the latitude proves the cycle was handled, so the missing $GP lines are
            ' not just a read made too early.
            Assert.True(loApp.WaitText(loApp.Form.txtLatitude, "49.5000"))
            Assert.DoesNotContain(loApp.Log(), Function(l) l.StartsWith("$GP"))
        End Using
    End Sub

    <Fact>
    Public Sub SatelliteViewShowsBarsAndMovesWindow()
        ' DefaultView = 2 opens the satellite view, whose bars follow the GSV order 5, 12, 20.
        WriteSettings("ComPort = 3", "DefaultView = 2")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' The third slot showing 20 marks the whole GSV listing as handled; the fourth slot,
            ' with no satellite, must show XX.
            Assert.True(loApp.WaitText(loForm.lblSatNum3, "20"))
            Assert.Equal("5", loApp.UI(Function() loForm.lblSatNum1.Text))
            Assert.Equal("42", loApp.UI(Function() loForm.lblSatSNR1.Text))
            Assert.Equal(Color.Green, loApp.UI(Function() loForm.pnStrength1.BackColor))
            Assert.Equal(Color.Blue, loApp.UI(Function() loForm.pnStrength3.BackColor))
            Assert.Equal("XX", loApp.UI(Function() loForm.lblSatNum4.Text))
            ' Bar height follows SNR: satellite 5 at 42 against satellite 12 at 30.
            Assert.True(loApp.UI(Function() loForm.pnStrength1.Height > loForm.pnStrength2.Height))

            ' Minus moves the window so the first slot shows satellite 12; Add moves it back to 5.
            loApp.UI(Sub() loForm.cmdSatMinus.PerformClick())
            Assert.Equal("12", loApp.UI(Function() loForm.lblSatNum1.Text))
            loApp.UI(Sub() loForm.cmdSatAdd.PerformClick())
            Assert.Equal("5", loApp.UI(Function() loForm.lblSatNum1.Text))

            ' The tallest bar and its SNR lie in the panel below the buttons, the ID under the bar.
            loRcv.Send("GPGSV,1,1,01,05,45,090,99")
            ' A one-satellite GSV replaces the listing, and SNR 99 gives the tallest bar for the
            ' layout check.
            Assert.True(loApp.WaitText(loForm.lblSatSNR1, "99"))
            Assert.True(loApp.UI(Function() loForm.lblSatSNR1.Top >= loForm.cmdSatAdd.Bottom AndAlso loForm.lblSatSNR1.Bottom <= loForm.pnStrength1.Top _
                                     AndAlso loForm.pnStrength1.Bottom <= loForm.lblSatNum1.Top AndAlso loForm.lblSatNum1.Bottom <= loForm.pnSatalite.Height))
        End Using
    End Sub

    <Fact>
    Public Sub SatellitePosPlotsSkyAndDopShowsValues()
        WriteSettings("ComPort = 3")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitText(loForm.txtNumSat, "2:2:3"))

            loApp.UI(Sub() loForm.mnuSatalitePOS.PerformClick())
            Assert.True(loApp.UI(Function() loForm.pnSatalitePOS.Visible))
            Dim loPlot As Bitmap = loApp.UI(Function()
                                                Dim loBmp As New Bitmap(loForm.picSats.Width, loForm.picSats.Height)
                                                loForm.picSats.DrawToBitmap(loBmp, New Rectangle(0, 0, loBmp.Width, loBmp.Height))
                                                Return loBmp
                                            End Function)
            ' The radius leaves a 10-pixel margin on each side: (min(width, height) − 20) / 2.
            Dim ldRadius As Double = (Math.Min(loPlot.Width, loPlot.Height) - 20) / 2
            ' Satellite 5 (elevation 45, azimuth 90) is used in the fix, 20 (80, 270) is not.
            Dim lnX As Integer = CInt(Fix(CInt(loPlot.Width / 2) + Math.Cos(Math.PI / 4) * ldRadius))
            ' The satellite used in the fix is drawn LightGreen, the unused one below
            ' LightGoldenrodYellow.
            Assert.Equal(Color.LightGreen.ToArgb(), loPlot.GetPixel(lnX, CInt(loPlot.Height / 2) + 2).ToArgb())
            lnX = CInt(Fix(CInt(loPlot.Width / 2) - Math.Cos(80 * Math.PI / 180) * ldRadius))
            Assert.Equal(Color.LightGoldenrodYellow.ToArgb(), loPlot.GetPixel(lnX, CInt(loPlot.Height / 2) + 2).ToArgb())

            loApp.UI(Sub() loForm.mnuSataliteDOP.PerformClick())
            Assert.True(loApp.UI(Function() loForm.pnSatelliteDOP.Visible))
            ' The three values are the last three fields of the GSA sentence Fix sends, in PDOP,
            ' HDOP, VDOP order.
            Assert.Equal({"2.5", "1.3", "2.1"}, loApp.UI(Function() {loForm.txtPDOP.Text, loForm.txtHDOP.Text, loForm.txtVDOP.Text}))
        End Using
    End Sub

    <Fact>
    Public Sub ColdStartSendsSirfSentenceAndUbxReset()
        WriteSettings("ComPort = 3")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loApp.UI(Sub() loApp.Form.mnuColdReset.PerformClick())
            ' Received gathers what the program writes to the receiver during the next 1.5 s.
            Dim laSent() As Byte = loRcv.Received()
            Dim lsBody As String = "PSRF104,0,0,0,4800,237759,1946,12,4"
            ' The SiRF sentence must appear with its XOR checksum and CRLF anywhere in the output,
            ' while the UBX bytes must end it, so they are written after the sentence.
            Assert.Contains("$" & lsBody & "*" & Receiver.Checksum(lsBody) & vbCrLf, System.Text.Encoding.ASCII.GetString(laSent))
            Assert.EndsWith("-B5-62-06-04-04-00-FF-07-02-00-16-79", Hex(laSent))
        End Using
    End Sub

    <Fact>
    Public Sub QuerySbasSendsUbxQueryAndLogsReplies()
        WriteSettings("ComPort = 3")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            ' With the GPS stopped there is nothing to send to.
            loApp.UI(Sub() loApp.Form.mnuAntarisQuerySBAS.PerformClick())
            Assert.True(loApp.StartGps())
            loApp.UI(Sub() loApp.Form.mnuAntarisQuerySBAS.PerformClick())
            ' Equal on the whole buffer also shows that the click made before the start wrote
            ' nothing, since Received would have taken those bytes as well.
            Assert.Equal("B5-62-06-16-00-00-1C-5A", Hex(loRcv.Received()))

            ' Each reply is written raw to the receiver end; the program must log both a readable
            ' line and the reply's bytes in BitConverter form.
            loRcv.SendBytes({&HB5, &H62, &H6, &H16, &H8, &H0, &H1, &H7, &H3, &H0, &H0, &H0, &H0, &H0, &H31, &HE5})
            Assert.True(loApp.WaitLog("UBLOX: SBAS/WAAS ENABLED"))
            Assert.True(loApp.WaitLog("B5-62-06-16-08-00-01-07-03"))
            loRcv.SendBytes({&HB5, &H62, &H6, &H16, &H8, &H0, &H0, &H7, &H3, &H0, &H0, &H0, &H0, &H0, &H30, &HDD})
            Assert.True(loApp.WaitLog("UBLOX: SBAS/WAAS DISABLED"))
            loRcv.SendBytes({&HB5, &H62, &H5, &H1, &H2, &H0, &H6, &H16, &H24, &H4D})
            Assert.True(loApp.WaitLog("UBLOX: ACK"))
            loRcv.SendBytes({&HB5, &H62, &H5, &H0, &H2, &H0, &H6, &H16, &H23, &H48})
            Assert.True(loApp.WaitLog("UBLOX: NACK"))
        End Using
    End Sub

    <Fact>
    Public Sub WaasEnableSendsItsCommandsOnceAtFirstFix()
        WriteSettings("ComPort = 3", "WAAS = 1")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' The WAAS commands follow the first fix, which the program logs as Sent WAAS ON.
            Assert.True(loApp.WaitLog("Sent WAAS ON"))
            Dim laSent() As Byte = loRcv.Received()
            Dim lsSent As String = System.Text.Encoding.ASCII.GetString(laSent)
            Assert.Contains("$PSRF151,01*" & Receiver.Checksum("PSRF151,01") & vbCrLf, lsSent)
            ' The PNMRX114 sentence is checked only up to its checksum star, while the UBX bytes
            ' must come last.
            Assert.Contains("$PNMRX114,1,1*", lsSent)
            Assert.EndsWith("B5-62-06-16-08-00-01-06-01-00-00-00-00-00-2C-C2", Hex(laSent))

            ' A second fix must write nothing to the receiver and leave only the one Sent WAAS ON
            ' line.
            loRcv.Fix(49.6, 84.25)
            Assert.True(loApp.WaitText(loApp.Form.txtLatitude, "49.6000"))
            Assert.Empty(loRcv.Received())
            Assert.Single(loApp.Log(), Function(l) l = "Sent WAAS ON")
        End Using
    End Sub

    <Fact>
    Public Sub PowerResumeAfterSuspendRestartsGps()
        ' TotalWaitTime = 2000 sets the restart countdown, logged below as Restarting:2000 and
        ' then Restarting:1000.
        WriteSettings("ComPort = 3", "TotalWaitTime = 2000")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.True(loApp.StartGps())

            ' A suspend followed by backlight off and on, with no resume, must not restart: half a
            ' second later the button still reads Stop and no Restarting line exists.
            PowerManagement.ReportTransition("SUSPEND")
            PowerManagement.ReportTransition("BACKLIGHTOFF")
            PowerManagement.ReportTransition("ON")
            Thread.Sleep(500)
            Assert.Equal("Stop", loApp.UI(Function() loForm.cmdGPSStartStop.Text))
            Assert.DoesNotContain(loApp.Log(), Function(l) l.StartsWith("Restarting"))

            PowerManagement.ReportTransition("SUSPEND")
            ' A resume after a suspend, here with a trailing null character, turns the button to
            ' Restart and starts the countdown.
            PowerManagement.ReportTransition("RESUMING" & vbNullChar)
            Assert.True(loApp.WaitText(loForm.cmdGPSStartStop, "Restart"))
            Assert.True(loApp.WaitLog("Restarting:2000"))
            Assert.True(loApp.WaitLog("Restarting:1000"))
            ' After the countdown the button reads Stop again, and a new fix being displayed shows
            ' the port was reopened.
            Assert.True(loApp.WaitText(loForm.cmdGPSStartStop, "Stop"))
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.5000"))
        End Using
    End Sub

End Class
