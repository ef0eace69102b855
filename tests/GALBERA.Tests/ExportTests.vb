Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Export jobs, fed by a receiver on a pseudo-terminal; files go to \Flash Disk.
''' </summary>
Public Class ExportTests

    ''' <summary>
    ''' Each test's settings file starts with three fixed lines (port 3, which matches the
    ''' Receiver(3) every test opens, marker prompt off, and marker M1) followed by the test's own
    ''' lines. The export folder is cleared first, so any file found afterwards came from this test.
    ''' </summary>
    Private Shared Sub Settings(ByVal ParamArray i_aLines() As String)
        ClearExportDir()
        WriteSettings({"ComPort = 3", "ExportManualPromptMarker = False", "ExportPeriodMarker = M1"}.Concat(i_aLines).ToArray())
    End Sub

    ''' <summary>
    ''' The click goes through the UI thread. The wait ends only when the button reads "Start"
    ''' again, so the next step sees a stopped GPS rather than one still shutting down.
    ''' </summary>
    Private Shared Sub StopGps(ByVal i_oApp As AppHost)
        i_oApp.UI(Sub() i_oApp.Form.cmdGPSStartStop.PerformClick())
        Assert.True(i_oApp.WaitText(i_oApp.Form.cmdGPSStartStop, "Start"))
    End Sub

    ''' <summary>
    ''' The lines of the one file matching the pattern, once it has at least the count asked.
    ''' </summary>
    Private Shared Function WaitLines(ByVal i_sPattern As String, ByVal i_nCount As Integer) As String()
        ' The lambda fills this variable and keeps it after each try. The caller therefore gets
        ' the last lines read, or none, whether or not WaitFor succeeded, and the caller's own
        ' assertion decides.
        Dim laLines() As String = {}
        WaitFor(Function()
                    Dim laFiles() As String = ExportFiles(i_sPattern)
                    ' Zero matching files, or more than one (for example, a restart that opened a
                    ' second file), never counts as ready.
                    If laFiles.Length <> 1 Then Return False
                    laLines = ReadLines(laFiles(0))
                    Return laLines.Length >= i_nCount
                End Function)
        Return laLines
    End Function

    ''' <summary>
    ''' Runs the action with the local time at about 15:00, as a program started with TZ set sees it.
    ''' </summary>
    Private Shared Sub AfterNoon(ByVal i_oAction As Action)
        ' The offset puts local time near 15:00. At 09:xx UTC it is 6, so "Etc/GMT-6". At 23:xx it
        ' is -8, so "Etc/GMT+8". At 00:xx it would be 15, which is past the 14 the Etc zones
        ' allow, so it becomes -9, which is 15:xx of the day before.
        Dim lnOffset As Integer = 15 - Date.UtcNow.Hour
        If lnOffset > 14 Then lnOffset -= 24
        ' Etc/GMT-n is n hours east of UTC.
        Environment.SetEnvironmentVariable("TZ", "Etc/GMT" & If(lnOffset > 0, "-", "+") & Math.Abs(lnOffset))
        ' The cached local zone is dropped so that Now in this process follows the new TZ rather
        ' than the zone read at start-up.
        TimeZoneInfo.ClearCachedData()
        Try
            i_oAction()
        Finally
            ' This runs even when the action's assertion throws, so a failing test does not leave
            ' later tests in the shifted zone.
            Environment.SetEnvironmentVariable("TZ", Nothing)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    ''' <summary>
    ''' A yyyyMMddHHmmss stamp written within the last minutes.
    ''' </summary>
    Private Shared Sub AssertRecent(ByVal i_sStamp As String)
        ' The stamp must lie 0 to 5 minutes in the past. At 15:00, a stamp written with a 12-hour
        ' hour would read 03 and parse as about 720 minutes old, which fails the range. A stamp
        ' that is not 14 digits makes ParseExact throw.
        Assert.InRange((Now - Date.ParseExact(i_sStamp, "yyyyMMddHHmmss", Nothing)).TotalMinutes, 0, 5)
    End Sub

    <Fact>
    Public Sub FileDistanceWritesHeaderOnceAndOneRowPerMove()
        ' With both thresholds at 0.001 degree, a row is written only for a larger move. The test
        ' runs inside AfterNoon so that the 24-hour checks below can tell 15 from 03.
        Settings("ExportType = 1", "ExportPeriod = 0", "ExportPerionLogitude = 0.001", "ExportPerionLatitude = 0.001")
        AfterNoon(Sub() FileDistanceExport())
    End Sub

    Private Shared Sub FileDistanceExport()
        ' The app is disposed before the receiver, the reverse of the order they are declared in.
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' The first fix gives the header plus one row.
            Assert.Equal(2, WaitLines("GPS-*.txt", 2).Length)
            ' Repeating the same fix, then moving 0.0005 degree, stays under the 0.001 threshold,
            ' so neither may add a row.
            loRcv.Fix(49.5, 84.25)
            loRcv.Fix(49.5005, 84.25)
            ' Waiting for the display to show 49.5005 proves the small move was handled before the
            ' 0.01-degree move that follows. The count of 3 lines then shows it added nothing.
            Assert.True(loApp.WaitText(loApp.Form.txtLatitude, "49.5005"))
            loRcv.Fix(49.51, 84.25, 120)
            Dim laLines() As String = WaitLines("GPS-*.txt", 3)
            Assert.Equal(3, laLines.Length)
            Assert.Equal("Marker,Time,Longitude,Latitude,Alt", laLines(0))
            ' The rows expect altitude 100 when Fix is given none, and 120 for the fix that passes
            ' it.
            Assert.Matches("^M1,\d{14},-84\.2500,49\.5000,100$", laLines(1))
            Assert.Matches("^M1,\d{14},-84\.2500,49\.5100,120$", laLines(2))
            ' The file name and the Time column carry the 24-hour hour.
            AssertRecent(Path.GetFileName(ExportFiles("GPS-*.txt").Single()).Substring(4, 14))
            AssertRecent(laLines(2).Split(","c)(1))
            StopGps(loApp)

            ' File names carry the stamp to the second. Waiting over a second keeps the second run
            ' from landing on the first run's name, which would prevent the count from reaching 2.
            Thread.Sleep(1100)
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.6, 84.25)
            ' A new start opens a new file rather than appending to the old one.
            Assert.True(WaitFor(Function() ExportFiles("GPS-*.txt").Length = 2))
        End Using
    End Sub

    <Fact>
    Public Sub TimePeriodWritesRowsWhileRunningAndNoneAfterStop()
        Settings("ExportType = 1", "ExportPeriod = 1", "ExportPeriodSeconds = 1")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' Four lines are the header plus at least three rows from a single fix. With a
            ' 1-second period, rows keep coming without new fixes.
            Assert.True(WaitLines("GPS-*.txt", 4).Length >= 4)
            StopGps(loApp)
            Dim lnRows As Integer = WaitLines("GPS-*.txt", 1).Length
            ' 2.5 s is more than two periods, so a timer still running after the stop would have
            ' added rows by now.
            Thread.Sleep(2500)
            Assert.Equal(lnRows, WaitLines("GPS-*.txt", 1).Length)
        End Using
    End Sub

    <Fact>
    Public Sub ManualExportWritesRowPerClickAndDisabledTypeSaysSo()
        Settings("ExportType = 1", "ExportPeriod = 2")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            Assert.True(loApp.UI(Function() loApp.Form.cmdExportManual.Visible AndAlso loApp.Form.cmdExportManual.Text = "Export"))
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitText(loApp.Form.txtLatitude, "49.5000"))
            ' Half a second after the fix is shown, there is still no file, which shows this
            ' period exports nothing without a click.
            Thread.Sleep(500)
            Assert.Empty(ExportFiles("GPS-*.txt"))
            loApp.UI(Sub() loApp.Form.cmdExportManual.PerformClick())
            ' The first click writes the header and one row. The second click, below, adds one row
            ' to the same file.
            Assert.Equal(2, WaitLines("GPS-*.txt", 2).Length)
            ' One export runs at a time: the button starts none while the last is still writing.
            Assert.True(WaitFor(Function() GetField(loApp.Form, "moExportThread") Is Nothing))
            loApp.UI(Sub() loApp.Form.cmdExportManual.PerformClick())
            Assert.Equal(3, WaitLines("GPS-*.txt", 3).Length)
        End Using

        Settings("ExportType = 0", "ExportPeriod = 2")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            ' Post is used here, as for the prompt and options dialog below, because the click
            ' opens a modal box that the test then reads and closes.
            loApp.Post(Sub() loApp.Form.cmdExportManual.PerformClick())
            Assert.Equal("Manual export for export type disabled is not supported.", loApp.MessageBoxText())
        End Using
    End Sub

    <Fact>
    Public Sub MarkerPromptSetsMarkerForRowsAndKeepsItAcrossRestart()
        Settings("ExportType = 1", "ExportPeriod = 0", "ExportManualPromptMarker = True")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loButton As Button = loApp.Form.cmdExportManual
            Assert.True(loApp.StartGps())
            ' With the prompt on, the button reads "Marker" instead of "Export".
            Assert.Equal("Marker", loApp.UI(Function() loButton.Text))

            loApp.Post(Sub() loButton.PerformClick())
            Dim loPrompt As fNamePrompt = loApp.Dialog(Of fNamePrompt)()
            ' The prompt opens with the configured marker M1.
            Assert.Equal("M1", loApp.UI(Function() loPrompt.txtMarker.Text))
            loApp.UI(Sub() loPrompt.txtMarker.Text = "Gate7")
            loApp.UI(Sub() loPrompt.cmdOK.PerformClick())
            ' OK stores the marker in the form's msCurrentMarker field, which is read by
            ' reflection.
            Assert.True(WaitFor(Function() CStr(GetField(loApp.Form, "msCurrentMarker")) = "Gate7"))

            loApp.Post(Sub() loButton.PerformClick())
            loPrompt = loApp.Dialog(Of fNamePrompt)()
            Assert.Equal("Gate7", loApp.UI(Function() loPrompt.txtMarker.Text))
            loApp.UI(Sub() loPrompt.txtMarker.Text = "Other")
            ' Cancel must leave "Gate7" in place even though the box was edited to "Other". The
            ' next row confirms this.
            loApp.UI(Sub() loPrompt.cmdCancel.PerformClick())
            loApp.WaitClosed()

            loRcv.Fix(49.5, 84.25)
            Assert.StartsWith("Gate7,", WaitLines("GPS-*.txt", 2).Last())
            StopGps(loApp)

            ' Only the files are cleared, in the same app instance. After the restart, the marker
            ' must still be the one set by the prompt.
            ClearExportDir()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.6, 84.25)
            Assert.StartsWith("Gate7,", WaitLines("GPS-*.txt", 2).Last())
        End Using
    End Sub

    <Fact>
    Public Sub KmlExportIsWellFormedWithPlacemarksAndSatelliteText()
        Settings("ExportType = 3", "ExportPeriod = 0", "ExportKMLSatelliteInformation = True")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(WaitLines("GPS-*.kml", 10).Length >= 10)
            loRcv.Fix(49.6, 84.25, 120)
            ' A second fix at a new position adds the second placemark.
            Assert.True(WaitFor(Function() WaitLines("GPS-*.kml", 1).Count(Function(l) l = "<Placemark>") = 2))
            StopGps(loApp)
        End Using
        ' The file is loaded after the app is disposed. Load throws unless the file was closed as
        ' well-formed XML.
        Dim loKml As New Xml.XmlDocument()
        loKml.Load(ExportFiles("GPS-*.kml").Single())
        Dim loPlacemarks As Xml.XmlNodeList = loKml.GetElementsByTagName("Placemark")
        Assert.Equal(2, loPlacemarks.Count)
        ' Coordinates are longitude, latitude, altitude, taken from the second fix.
        Assert.Equal("-84.2500,49.6000,120", loPlacemarks(1)("Point")("coordinates").InnerText.Trim())
        Assert.Matches("^M1-\d{14}$", loPlacemarks(1)("name").InnerText)
        Assert.Contains("HDOP: 1.3", loPlacemarks(1)("description").InnerText)
    End Sub

    <Fact>
    Public Sub SatelliteExportWritesTotalsAndOneRowPerSatellite()
        Settings("ExportType = 4", "ExportPeriod = 0")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' Waiting for the satellite field ensures the satellite data has been read before the
            ' fix that gets exported.
            Assert.True(loApp.WaitText(loApp.Form.txtNumSat, "2:2:3"))
            loRcv.Fix(49.6, 84.25)
            Dim laLines() As String = WaitLines("GPS-Satellite-*.csv", 10)
            Assert.StartsWith("Time Stamp,", laLines(0))
            ' Of the three satellites, 20 is inactive with SNR 0. That is why the active count and
            ' the SNR > 0 count are both 2, while the total is 3.
            Assert.Equal({"Marker,M1", "Total Satellites,3", "Total Satellites with Valid IDs,3", "Total Active Satellites,2", _
                          "Total Satellites with SNR > 0,2", "ID,ACTIVE,SNR", "5,True,42", "12,True,30", "20,False,0"}, laLines.Skip(1).Take(9).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TcpExportLogsRefusalDropsFrameAndSendsOnceListening()
        ' Binding port 0 and releasing it gives a port with no listener, so the first send is
        ' refused.
        Dim loFree As New TcpListener(IPAddress.Loopback, 0)
        loFree.Start()
        Dim lnPort As Integer = CType(loFree.LocalEndpoint, IPEndPoint).Port
        loFree.Stop()
        Settings("ExportType = 2", "ExportPeriod = 0", "ExportIP = 127.0.0.1", "ExportPort = " & lnPort, "ExportIPID = UNIT7")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            ' The refusal shows up in the log as a SocketException.
            Assert.True(loApp.WaitLog("SocketException"))

            Dim loListener As New TcpListener(IPAddress.Loopback, lnPort)
            loListener.Start()
            Try
                loRcv.Fix(49.6, 84.25, 120)
                Using loClient As TcpClient = loListener.AcceptTcpClient()
                    Dim laBuffer(255) As Byte
                    Dim lnRead As Integer = loClient.GetStream().Read(laBuffer, 0, laBuffer.Length)
                    ' The anchored pattern must match only the 49.6 frame, so the refused 49.5
                    ' frame must not be resent once the listener is up.
                    Assert.Matches("^UNIT7,,\d{14},-84\.2500,49\.6000,120,M1$", System.Text.Encoding.ASCII.GetString(laBuffer, 0, lnRead))
                End Using
            Finally
                loListener.Stop()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TcpConnectAgainKeepsTheNewConnection()
        Dim loListener As New TcpListener(IPAddress.Loopback, 0)
        loListener.Start()
        Dim lnPort As Integer = CType(loListener.LocalEndpoint, IPEndPoint).Port
        Dim loTcp As New SimpleTCP()
        Dim lsError As String = Nothing
        ' Any error text the client reports is captured here and must stay null.
        AddHandler loTcp.ErrorRecieved, Sub(s) lsError = s
        Try
            Assert.True(loTcp.Connect("127.0.0.1", lnPort, ""))
            Using loFirst As TcpClient = loListener.AcceptTcpClient()
                ' The first connection's receive is still pending.
                Assert.True(loTcp.Connect("127.0.0.1", lnPort, ""))
                Using loSecond As TcpClient = loListener.AcceptTcpClient()
                    ' The pause gives the abandoned first connection's receive time to report an
                    ' error or drop the new state, before both are checked.
                    Thread.Sleep(500)
                    Assert.Null(lsError)
                    Assert.Equal(SimpleTCP.eSimpleTCPState.SimpleTCPState_Connected, loTcp.State)
                    loTcp.Send("A7")
                    Dim laBuffer(15) As Byte
                    ' Both bytes of "A7" arrive on the second connection.
                    Assert.Equal(2, loSecond.GetStream().Read(laBuffer, 0, laBuffer.Length))
                End Using
            End Using
        Finally
            ' This runs in Finally so the client is closed even when an assertion fails.
            loTcp.Disconnect()
            loListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ExportLogRecordsDebugLinesAndAppendsOnNextStart()
        ' ExportType 0 shows that the log is written even with export disabled.
        Settings("ExportType = 0", "ExportLog = True")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitLog("$GPGGA"))
            StopGps(loApp)
            Assert.True(loApp.StartGps())
            ' The second start and stop must append to the same log, giving two "Log Started"
            ' lines.
            StopGps(loApp)
        End Using
        ' The log is read only after the app is disposed, so its "Log Stopped" line is the last
        ' one.
        Dim laLines() As String = File.ReadAllLines(ExportFiles("GPS-LOG.txt").Single())
        Assert.Matches("^<\d{14}>Log Started$", laLines(0))
        Assert.Contains(laLines, Function(l) l.StartsWith("<") AndAlso l.Contains(">$GPGGA,"))
        Assert.Equal(2, laLines.Count(Function(l) l.EndsWith(">Log Started")))
        Assert.Matches("^<\d{14}>Log Stopped$", laLines.Last())
    End Sub

    <Fact>
    Public Sub ChangingExportTypeWhileRunningClosesKmlAndStartsNewExport()
        Settings("ExportType = 3", "ExportPeriod = 0")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(WaitLines("GPS-*.kml", 10).Length >= 10)

            loApp.Post(Sub() loApp.Form.mnuOptions.PerformClick())
            Dim loOptions As fGALBERA_Options = loApp.Dialog(Of fGALBERA_Options)()
            ' Picking index 1 and pressing OK changes the export type while the GPS is running.
            loApp.UI(Sub() loOptions.cboExportType.SelectedIndex = 1)
            loApp.UI(Sub() loOptions.cmdOK.PerformClick())
            ' The old KML must be closed with "</kml>", and the Load below throws unless it is
            ' well-formed.
            Assert.True(WaitFor(Function() WaitLines("GPS-*.kml", 1).LastOrDefault() = "</kml>"))
            Call New Xml.XmlDocument().Load(ExportFiles("GPS-*.kml").Single())

            loRcv.Fix(49.6, 84.25)
            ' The next fix starts the new export, a text file with a header and one row.
            Assert.Equal(2, WaitLines("GPS-*.txt", 2).Length)
        End Using
    End Sub

End Class
