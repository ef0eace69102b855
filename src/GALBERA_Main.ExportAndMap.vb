' Exports position fixes and runs the form's map display and device housekeeping. Each new fix
' reaches ExportData, which stores it in the pdCurrentExport fields and, in distance mode, starts
' ExportDataThread. The manual export button starts the same thread, which writes one record as a
' CSV row, a KML placemark, a TCP message or a satellite snapshot, depending on the
' penuCurrentExportType chosen by ExportStart. moExportThread is the shared guard: a thread starts
' only while it is Nothing, and the thread clears it when it finishes or gives up on an open or
' connect error. Worker-thread messages and map events reach the form through moInvoker, and
' AddDebug feeds both the on-screen log and the optional log file opened by ExportStartLog.
Option Explicit On

Imports System.Diagnostics
Imports PsionTeklogix.Power
Imports PsionTeklogix.Beeper
Imports System.Threading
Imports System.Text

Partial Class GALBERA_Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


#Region " Exporting "

    ''' <summary>
    ''' Lets the user retag the record before a manual export. mbHasChangedMarker keeps the new
    ''' marker, so ExportStart does not reload psExportPeriodMarker over it.
    ''' </summary>
    Private Sub cmdExportManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportManual.Click
        If Me.moOptions.pbExportManualPromptMarker Then
            'Prompt user for marker
            Dim oForm As New fNamePrompt(msCurrentMarker)
            If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                msCurrentMarker = oForm.MarkerValue
                mbHasChangedMarker = True
            End If
            oForm.Close()
            oForm.Dispose()
        End If

        ' Only one export runs at a time. If a previous export thread is still running, the click
        ' starts nothing.
        If Me.moOptions.penuExportPeriod = GALBERA_Options.eExportPeriod.eExportPeriod_Manual AndAlso moExportThread Is Nothing Then
            moExportThread = New Thread(AddressOf ExportDataThread)
            moExportThread.Start()
        End If

        ' This is only a warning, and it is checked after the thread-start test above.
        If Me.moOptions.penuExportPeriod = GALBERA_Options.eExportPeriod.eExportPeriod_Manual AndAlso moOptions.penuExportType = GALBERA_Options.eExportType.eExportType_Disabled Then
            MsgBox("Manual export for export type disabled is not supported.")
        End If
    End Sub

    ''' <summary>
    ''' Resets the export state and chooses the output for the current export type. Each file type
    ''' gets a new name stamped to the second, so a restart writes a fresh file instead of appending
    ''' to the last one. If an export is already active, ExportStop runs first so that a KML file in
    ''' progress gets its closing tags.
    ''' </summary>
    Private Sub ExportStart()
        If mbHasChangedMarker = False Then
            msCurrentMarker = Me.moOptions.psExportPeriodMarker
        End If

        If mbolIsExporting Then
            ' exporting is already active!
            ' no need to restart the export but
            ' if user changes the files we need to handle
            ExportStop()
        End If
        mbolIsExporting = True
        mdLastExport = Now
        ' The type is captured here, so changing the options does not affect a running export
        ' until ExportStart is called again.
        Me.penuCurrentExportType = moOptions.penuExportType
        ' handle start up of various types
        Select Case Me.penuCurrentExportType
            Case GALBERA_Options.eExportType.eExportType_File
                ' If no storage folder is found, GetExportLocation returns "" and the path falls
                ' at the root, as "\GPS-<stamp>.txt". ExportDataThread creates the file on the
                ' first write.
                msExportFile = Me.GetExportLocation & "\GPS-" & Format(Now, "yyyyMMddHHmmss") & ".txt"

            ' For TCP this only drops any old connection. ExportDataThread creates and connects a
            ' new SimpleTCP on its first send.
            Case GALBERA_Options.eExportType.eExportType_TCP
                ' handle startup

                If moServer IsNot Nothing Then
                    moServer.Disconnect()
                    moServer = Nothing
                End If
                moServer = Nothing
            Case GALBERA_Options.eExportType.eExportType_FileKML
                ' Cleared so that a new KML file does not carry description text from the previous
                ' run.
                Me.msKMLSatteliteInformation = ""
                msExportFile = Me.GetExportLocation & "\GPS-" & Format(Now, "yyyyMMddHHmmss") & ".kml"
            Case GALBERA_Options.eExportType.eExportType_Satellite
                msExportFile = Me.GetExportLocation & "\GPS-Satellite-" & Format(Now, "yyyyMMddHHmmss") & ".csv"
        End Select

    End Sub

    ''' <summary>
    ''' Closes any open log, then, when logging is enabled, opens the single fixed GPS-LOG.txt in
    ''' the export folder for appending. Logs from several sessions therefore pile up in one file.
    ''' </summary>
    Private Sub ExportStartLog()
        ' close existing
        ExportStopLog()
        ' ExportStopLog has already run at this point, so turning the option off leaves no log
        ' writer open.
        If moOptions.pbExportLog = False Then
            Exit Sub
        End If

        msExportFileLog = GetExportLocation() & "\GPS-LOG.txt"
        If moFileLog IsNot Nothing Then
            moFileLog.Close()
        End If
        If IO.File.Exists(msExportFileLog) = False Then
            moFileLog = New System.IO.StreamWriter(msExportFileLog)
        Else
            moFileLog = New IO.StreamWriter(msExportFileLog, True)
        End If
        AddDebug("Log Started")
    End Sub


    ''' <summary>
    ''' Prefers "\Flash Disk", then "\Storage". An empty result makes callers build paths rooted at
    ''' "\".
    ''' </summary>
    Private Function GetExportLocation() As String
        If System.IO.Directory.Exists("\Flash Disk") = True Then
            Return "\Flash Disk"
        ElseIf System.IO.Directory.Exists("\Storage") = True Then
            Return "\Storage"
        Else
            Return ""
        End If


    End Function

    ''' <summary>
    ''' Returns at once when not exporting, so repeated calls are harmless. For KML it reopens the
    ''' file to append the closing Document and kml tags. If no placemark was ever written, the file
    ''' does not exist and nothing is added.
    ''' </summary>
    Private Sub ExportStop()

        If mbolIsExporting = False Then Exit Sub
        mbolIsExporting = False


        ' handle stop
        If penuCurrentExportType = GALBERA_Options.eExportType.eExportType_FileKML Then
            Dim oFile As System.IO.TextWriter = Nothing
            Try
                If msExportFile <> "" AndAlso System.IO.File.Exists(msExportFile) Then
                    oFile = New IO.StreamWriter(msExportFile, True)
                End If
            Catch ex As Exception

                If moInvoker IsNot Nothing Then
                    ' This can run on whichever thread calls ExportStop, so the error goes through
                    ' moInvoker like worker-thread messages do.
                    moInvoker.Invoke(AddressOf AddDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                End If
            End Try

            If oFile IsNot Nothing Then
                oFile.WriteLine("</Document>")
                oFile.WriteLine("</kml>")
                oFile.Close()
            End If
            ' With the name cleared, a later KML write finds msExportFile empty and skips writing,
            ' so nothing lands after the closing tags.
            msExportFile = ""

        End If

        If moFile IsNot Nothing Then
            moFile.Close()
        End If
        moFile = Nothing

        ' Disconnect errors are swallowed, so stopping always completes and moServer always ends
        ' up Nothing.
        Try
            If moServer IsNot Nothing Then
                moServer.Disconnect()
                moServer = Nothing
            End If
        Catch ex As Exception
        End Try
        moServer = Nothing

    End Sub

    ''' <summary>
    ''' "Log Stopped" goes through AddDebug before the writer is closed, so it still reaches the
    ''' file when logging is on.
    ''' </summary>
    Private Sub ExportStopLog()
        AddDebug("Log Stopped")
        If moFileLog IsNot Nothing Then
            moFileLog.Close()
        End If
        moFileLog = Nothing
    End Sub

    ''' <summary>
    ''' Called with each new fix. If the type is Disabled, or if not exporting, the fix is ignored.
    ''' In distance mode an export starts only when longitude or latitude has moved more than its
    ''' threshold from the last exported point. The other modes just record the latest fix for the
    ''' next export.
    ''' </summary>
    Private Sub ExportData(ByVal i_dLongitude As Decimal, ByVal i_dLatitude As Decimal, ByVal i_dAlt As Decimal)

        ' test export period
        If penuCurrentExportType = GALBERA_Options.eExportType.eExportType_Disabled Then
            Exit Sub
        End If
        ' test if it is time to export
        If mbolIsExporting = False Then
            GoTo CleanUp
        End If

        Select Case moOptions.penuExportPeriod
            Case GALBERA_Options.eExportPeriod.eExportPeriod_Distance
                ' Each axis is tested on its own. Example: last exported longitude 10.000, new
                ' 10.003, threshold 0.002; since 0.003 > 0.002 the point is exported even if
                ' latitude is unchanged. The stored point only moves when the test passes, so slow
                ' drift builds up until it crosses a threshold.
                If System.Math.Abs(Me.pdCurrentExportLong - i_dLongitude) > moOptions.pdExportPerionLogitude _
                Or System.Math.Abs(Me.pdCurrentExportLat - i_dLatitude) > moOptions.pdExportPerionLatitude Then
                    ' time for a new export
                    Me.pdCurrentExportLong = i_dLongitude
                    Me.pdCurrentExportLat = i_dLatitude
                    Me.pdCurrentExportAlt = i_dAlt
                    ' If a thread is still running, the point is stored but no second thread
                    ' starts. That thread reads the fields only when it writes, so it may export
                    ' these newer values.
                    If moExportThread Is Nothing Then
                        moExportThread = New Thread(AddressOf ExportDataThread)
                        moExportThread.Start()
                    End If

                End If

            Case GALBERA_Options.eExportPeriod.eExportPeriod_Time
                ' Use current value here, we don't want to skip GPS updates due to speed
                Me.pdCurrentExportLong = i_dLongitude
                Me.pdCurrentExportLat = i_dLatitude
                Me.pdCurrentExportAlt = i_dAlt


            Case Else  'GALBERA_Options.eExportPeriod.eExportPeriod_Manual

                ' Use current value here, we don't want to skip GPS updates due to speed
                Me.pdCurrentExportLong = i_dLongitude
                Me.pdCurrentExportLat = i_dLatitude
                Me.pdCurrentExportAlt = i_dAlt

                ' no need to start a thread
        End Select

CleanUp:

    End Sub

    ''' <summary>
    ''' Runs on a worker thread and writes one record built from the pdCurrentExport fields and
    ''' msCurrentMarker. Messages for the UI go through moInvoker.
    ''' </summary>
    Private Sub ExportDataThread()
        mdLastExport = Now
        Select Case Me.penuCurrentExportType
            Case GALBERA_Options.eExportType.eExportType_File
                Dim oFile As System.IO.TextWriter
                Try
                    ' The header row is written only when the file is created, so appended runs do
                    ' not repeat it. The column order matches the row written below.
                    If System.IO.File.Exists(msExportFile) = False Then
                        oFile = New System.IO.StreamWriter(msExportFile)
                        oFile.WriteLine("Marker,Time,Longitude,Latitude,Alt")
                    Else
                        oFile = New IO.StreamWriter(msExportFile, True)
                    End If

                Catch ex As Exception
                    If moInvoker IsNot Nothing Then
                        moInvoker.Invoke(AddressOf AddDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                    End If
                    moExportThread = Nothing
                    Exit Sub
                End Try

                oFile.WriteLine(Me.msCurrentMarker _
                & "," & Format(Now, "yyyyMMddHHmmss") _
                & "," & Me.pdCurrentExportLong _
                & "," & Me.pdCurrentExportLat _
                & "," & pdCurrentExportAlt)
                ' The file is opened and closed for each record, so no handle stays open between
                ' exports.
                oFile.Close()

            Case GALBERA_Options.eExportType.eExportType_TCP

                ' The connection is created lazily and kept in moServer across exports. It is
                ' reused for as long as its state is not Disconnected.
                If moServer Is Nothing Then moServer = New SimpleTCP()

                If moServer.State = SimpleTCP.eSimpleTCPState.SimpleTCPState_Disconnected Then

                    ' try to conect
                    Dim sMessage As String = ""
                    If moServer.Connect(moOptions.psExportIP, moOptions.pnExportPort, sMessage) = False Then
                        If moInvoker IsNot Nothing Then
                            moInvoker.Invoke(AddressOf AddDebug, Me, New UpdateDebug(sMessage))
                        End If

                        ' fail connect while running 
                        moServer = Nothing


                        moExportThread = Nothing
                        'discard this frame
                        Exit Sub
                    End If

                End If
                Try
                    Dim sID As String

                    ' An ID without a comma gets one added. "T7" sends "T7,,<stamp>,...", while
                    ' "T7,A" sends "T7,A,<stamp>,...". A send error is logged and the fix dropped,
                    ' but the connection is kept.
                    If InStr(moOptions.psExportIPID, ",") > 0 Then
                        sID = moOptions.psExportIPID

                    Else
                        sID = moOptions.psExportIPID & ","
                    End If


                    moServer.Send(sID _
                     & "," & Format(Now, "yyyyMMddHHmmss") _
                     & "," & pdCurrentExportLong _
                     & "," & pdCurrentExportLat _
                     & "," & pdCurrentExportAlt _
                     & "," & msCurrentMarker)

                Catch ex As Exception
                    If moInvoker IsNot Nothing Then
                        moInvoker.Invoke(AddressOf AddDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                    End If
                End Try


            Case GALBERA_Options.eExportType.eExportType_FileKML
                Dim oFile As System.IO.TextWriter
                Try
                    oFile = Nothing
                    ' Format the file
                    If msExportFile <> "" Then
                        ' A new file gets the XML declaration and the opening Document tag. The
                        ' closing tags are added only by ExportStop, so the file stays open-ended
                        ' while exporting.
                        If System.IO.File.Exists(msExportFile) = False Then
                            oFile = New IO.StreamWriter(msExportFile)
                            oFile.WriteLine("<?xml version='1.0' encoding='UTF-8'?>")
                            oFile.WriteLine("<kml xmlns='http://earth.google.com/kml/2.0'>")
                            oFile.WriteLine("<Document>")

                        Else
                            oFile = New System.IO.StreamWriter(msExportFile, True)

                        End If
                    End If
                Catch ex As Exception
                    If moInvoker IsNot Nothing Then
                        moInvoker.Invoke(AddressOf AddDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                    End If
                    moExportThread = Nothing
                    Exit Sub
                End Try
                If oFile IsNot Nothing Then
                    oFile.WriteLine("<Placemark>")
                    If Me.msCurrentMarker <> "" Then
                        ' The marker is the user's text, so it is escaped for XML.
                        oFile.WriteLine("<name>" & System.Security.SecurityElement.Escape(msCurrentMarker) & "-" & Format(Now, "yyyyMMddHHmmss") & "</name>")
                    Else
                        oFile.WriteLine("<name>" & Format(Now, "yyyyMMddHHmmss") & "</name>")
                    End If
                    ' Added only when the option is on. It holds whatever text is stored in
                    ' msKMLSatteliteInformation, which ExportStart empties.
                    If moOptions.pbExportKMLSatelliteInformation = True Then
                        oFile.WriteLine( _
                        "<description>" _
                        & msKMLSatteliteInformation _
                        & "</description>")
                    End If

                    oFile.WriteLine("<Point>")
                    oFile.WriteLine("<coordinates>")
                    ' Coordinates are written as longitude, latitude, altitude, the order KML
                    ' expects.
                    oFile.WriteLine(pdCurrentExportLong _
                    & "," & pdCurrentExportLat _
                    & "," & pdCurrentExportAlt)
                    oFile.WriteLine("</coordinates>")
                    oFile.WriteLine("</Point>")
                    oFile.WriteLine("</Placemark>")
                    oFile.Close()
                End If

            ' A snapshot is written only once moLastSatUpdate has been set, but its rows come from
            ' moSatelites. Each snapshot holds timestamp and marker lines, four count lines, an
            ' ID,ACTIVE,SNR table and a blank line, all appended to the same file.
            Case GALBERA_Options.eExportType.eExportType_Satellite
                ' export last satilite data
                Dim sCSV As String = ""
                Dim sHead As String = ""

                ' export all in the satelite collection

                Dim nCurrentActiveSats As Integer = 0
                Dim nTotalSats As Integer = 0


                Dim nTotalSatsWithValidIDs As Integer = 0

                Dim nTotalSatsSNR As Integer = 0
                Dim oLast As UpdateSatellite = moLastSatUpdate

                If oLast IsNot Nothing Then
                    sHead = "Time Stamp," & Format(Now, "MMMM dd yyyy HH:mm:ss") & vbNewLine
                    sHead = sHead & "Marker," & Me.msCurrentMarker & vbNewLine


                    ' Example: three satellites with ID/Active/SNR of 5/True/30, 0/False/0 and
                    ' 12/True/0 give a total of 3, 2 with valid IDs, 2 active and 1 with SNR > 0.
                    For Each oSat As OpenNETCF.IO.Serial.GPS.Satellite In moSatelites
                        If oSat.Active = True Then
                            nCurrentActiveSats += 1
                        End If
                        If oSat.SNR > 0 Then
                            nTotalSatsSNR += 1
                        End If
                        If oSat.ID > 0 Then
                            nTotalSatsWithValidIDs += 1

                        End If

                        sCSV = sCSV & oSat.ID & "," & oSat.Active & "," & oSat.SNR & vbNewLine
                    Next

                    sHead = sHead & "Total Satellites," & moSatelites.Count & vbNewLine
                    sHead = sHead & "Total Satellites with Valid IDs," & nTotalSatsWithValidIDs & vbNewLine
                    sHead = sHead & "Total Active Satellites," & nCurrentActiveSats & vbNewLine
                    sHead = sHead & "Total Satellites with SNR > 0," & nTotalSatsSNR & vbNewLine

                    ' The table header is added in front after the loop. The trailing vbNewLine
                    ' leaves a blank line between snapshots.
                    sCSV = "ID,ACTIVE,SNR" & vbNewLine & sCSV & vbNewLine
                    Dim oCSVFile As System.IO.TextWriter
                    Try
                        Debug.WriteLine("At File Write")
                        If System.IO.File.Exists(msExportFile) = False Then
                            oCSVFile = New System.IO.StreamWriter(msExportFile)
                        Else
                            oCSVFile = New System.IO.StreamWriter(msExportFile, True)
                        End If

                    Catch ex As Exception
                        If moInvoker IsNot Nothing Then
                            moInvoker.Invoke(AddressOf AddDebug, Me, New UpdateDebug("ERR:" & ex.Message))
                        End If
                        moExportThread = Nothing
                        Exit Sub
                    End Try

                    oCSVFile.Write(sHead)
                    oCSVFile.Write(sCSV)
                    oCSVFile.Close()


                    Debug.WriteLine("Done with File Write")
                End If

        End Select


        moExportThread = Nothing
CleanUp:

        Exit Sub
    End Sub

#End Region

    ''' <summary>
    ''' Joins the on-screen satellite count with the HDOP, VDOP and PDOP text into four lines, with
    ''' no trailing newline.
    ''' </summary>
    Public Function UpdateKMLSatelliteInfo() As String
        Dim sText As String = txtNumSat.Text & vbNewLine
        sText = sText & "HDOP: " & txtHDOP.Text & vbNewLine
        sText = sText & "VDOP: " & txtVDOP.Text & vbNewLine
        sText = sText & "PDOP: " & txtPDOP.Text

        Return sText
    End Function

    ''' <summary>
    ''' This overload has the event-handler signature, so moInvoker can deliver an UpdateDebug from
    ''' another thread. It unwraps psMessage.
    ''' </summary>
    Private Sub AddDebug(ByVal sender As Object, ByVal e As EventArgs)
        Me.AddDebug(CType(e, UpdateDebug).psMessage)
    End Sub

    ''' <summary>
    ''' The newest message goes on top. Once the list passes 1000 entries the bottom, oldest item is
    ''' removed, holding it at 1000. Any exception is swallowed, so logging never breaks its caller.
    ''' </summary>
    Private Sub AddDebug(ByVal i_sMessage As String)
        Try
            Me.lstLog.Items.Insert(0, i_sMessage)
            If lstLog.Items.Count > 1000 Then
                lstLog.Items.RemoveAt(lstLog.Items.Count - 1)
            End If
            If moOptions.pbExportLog AndAlso moFileLog IsNot Nothing Then
                ' Lines in the file are prefixed with a "<yyyyMMddHHmmss>" stamp.
                moFileLog.WriteLine("<" & Format(Now, "yyyyMMddHHmmss") & ">" & i_sMessage)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each map event is forwarded through moInvoker to a form method. If moInvoker is Nothing, the
    ''' event is dropped.
    ''' </summary>
    Private Sub moMap_MapLoaded(ByVal sMapLoc As String) Handles moMap.MapLoaded
        If Me.moInvoker IsNot Nothing Then
            Me.moInvoker.Invoke(AddressOf Me.RefreshMap, Me, New UpdateMap(sMapLoc))
        End If

    End Sub
    Private Sub moMap_MapLoadError(ByVal sError As String) Handles moMap.MapLoadError
        If Me.moInvoker IsNot Nothing Then
            Me.moInvoker.Invoke(AddressOf Me.AddDebug, Me, New UpdateDebug("Error:" & sError))
        End If
    End Sub

    Private Sub moMap_MapRetrieveStart() Handles moMap.MapRetrieveStart
        If Me.moInvoker IsNot Nothing Then
            Me.moInvoker.Invoke(AddressOf Me.EventMapRetrieveStart)
        End If
    End Sub

    Private Sub moMap_MapRetrieveStop() Handles moMap.MapRetrieveStop
        If Me.moInvoker IsNot Nothing Then
            Me.moInvoker.Invoke(AddressOf Me.EventMapRetrieveStop)
        End If
    End Sub

    Private Sub moMap_MapUpdatePing() Handles moMap.MapUpdatePing
        If Me.moInvoker IsNot Nothing Then
            Me.moInvoker.Invoke(AddressOf Me.EventMapUpdatePing)
        End If
    End Sub

    ''' <summary>
    ''' A fresh FreqTimer times the download, and the progress bar is reset and shown above the map.
    ''' </summary>
    Private Sub EventMapRetrieveStart(ByVal sender As Object, ByVal obj As EventArgs)
        Me.moMapTiming = New FreqTimer
        moMapTiming.Reset()
        Me.atxMapStatus.Value = atxMapStatus.Minimum
        Me.atxMapStatus.Visible = True

        Me.atxMapStatus.BringToFront()

    End Sub

    ''' <summary>
    ''' moMapTiming must have been set by EventMapRetrieveStart. Clearing moMap here is what allows
    ''' ManualRefreshMap to start the next request.
    ''' </summary>
    Private Sub EventMapRetrieveStop(ByVal sender As Object, ByVal obj As EventArgs)
        Me.atxMapStatus.Visible = False
        Me.AddDebug("Map Load Time: " & moMapTiming.GetElapseTime)
        atxMapStatus.Visible = False
        Me.moMapTiming = Nothing

        Me.moMap = Nothing
    End Sub

    ''' <summary>
    ''' The bar shows activity, not a percentage. Each ping adds one, and it wraps to Minimum after
    ''' Maximum.
    ''' </summary>
    Private Sub EventMapUpdatePing(ByVal sender As Object, ByVal obj As EventArgs)
        If Me.atxMapStatus.Value >= atxMapStatus.Maximum Then
            atxMapStatus.Value = atxMapStatus.Minimum
        Else
            Me.atxMapStatus.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Loads the downloaded image, works out the per-step zoom sizes, recentres and swaps in the
    ''' new bitmap, then deletes the temporary file. Reading the bytes into a MemoryStream means the
    ''' Bitmap holds no file handle, so the Delete can succeed. If the load fails, it exits quietly
    ''' and leaves the old map and the file in place.
    ''' </summary>
    Private Sub RefreshMap(ByVal sender As Object, ByVal map As EventArgs)
        Dim omapBMP As Bitmap
        Dim oMap As UpdateMap
        oMap = CType(map, UpdateMap)
        Try
            omapBMP = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(oMap.psMapLoc)))
        Catch ex As Exception
            Exit Sub
        End Try


        ' The crop shrinks by a fixed step per zoom index, from the whole image at index 0 down to
        ' the picture box size at kMaxZoomIndex. Example: an 800x600 map, a 240x180 box and
        ' kMaxZoomIndex of 4 give steps of 140 and 105 pixels.
        Me.mdZoomDeltaX = (omapBMP.Width - Me.picMap.Width) / kMaxZoomIndex
        Me.mdZoomDeltaY = (omapBMP.Height - Me.picMap.Height) / kMaxZoomIndex
        Me.ResetOffsets(omapBMP)

        ' The picture box shows moBmpZoom, so the map it replaces can be released.
        If moLargeMapBitmap IsNot Nothing Then moLargeMapBitmap.Dispose()
        moLargeMapBitmap = omapBMP
        DrawMapImage()

        Try
            IO.File.Delete(oMap.psMapLoc)
        Catch ex As Exception
            If Me.moInvoker IsNot Nothing Then
                Me.moInvoker.Invoke(AddressOf Me.AddDebug, Me, New UpdateDebug("Error:" & ex.Message))
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Allows one request at a time: moMap stays set while a download runs and is cleared in
    ''' EventMapRetrieveStop. Both position text boxes must hold text, and a request that fails to
    ''' start is logged.
    ''' </summary>
    Private Sub ManualRefreshMap()

        If Me.moMap IsNot Nothing Then
            If Me.moInvoker IsNot Nothing Then
                Me.moInvoker.Invoke(AddressOf Me.AddDebug, Me, New UpdateDebug("Map Already Loading"))
            End If
            Exit Sub
        End If

        If Me.txtLongitude.Text = "" _
        Or Me.txtLatitude.Text = "" Then
            If Me.moInvoker IsNot Nothing Then
                Me.moInvoker.Invoke(AddressOf Me.AddDebug, Me, New UpdateDebug("No data to load to map"))
            End If
            Exit Sub
        End If

        moMap = New YahooMap
        ' The text boxes show the position in the device's culture; it is read back as numbers so
        ' the map service gets decimal points.
        Dim olExists As Boolean = _
            moMap.RequestNewMapASync(CDbl(Me.txtLongitude.Text), CDbl(Me.txtLatitude.Text), _
                Me.moOptions.pnMapZoomLevel, Me.moOptions.pnMapWidth, Me.moOptions.pnMapHeight)
        If olExists = False AndAlso Me.moInvoker IsNot Nothing Then
            Me.moInvoker.Invoke(AddressOf Me.AddDebug, Me, New UpdateDebug("Error refreshing map"))
        End If


    End Sub


    ''' <summary>
    ''' Clamps the offsets, then scales the visible part of the large map into moBmpZoom. That
    ''' bitmap is sized to picMap once and reused for every draw.
    ''' </summary>
    Private Sub DrawMapImage()
        If moLargeMapBitmap Is Nothing Then
            Return
        End If

        If Me.mnOffsetX < 0 Then Me.mnOffsetX = 0
        ' The upper bound works out to mdZoomDeltaX * mnZoomIndex, exactly the room left beside
        ' the crop. In the example above at zoom 2, the crop is 520 wide and the offset is kept
        ' within 0..280.
        If Me.mnOffsetX > (moLargeMapBitmap.Width - (mdZoomDeltaX * (kMaxZoomIndex - mnZoomIndex)) - picMap.Width) Then _
            Me.mnOffsetX = (moLargeMapBitmap.Width - (mdZoomDeltaX * (kMaxZoomIndex - mnZoomIndex)) - picMap.Width)
        If Me.mnOffsetY < 0 Then Me.mnOffsetY = 0
        If Me.mnOffsetY > (moLargeMapBitmap.Height - (mdZoomDeltaY * (kMaxZoomIndex - mnZoomIndex)) - picMap.Height) Then _
            Me.mnOffsetY = (moLargeMapBitmap.Height - (mdZoomDeltaY * (kMaxZoomIndex - mnZoomIndex)) - picMap.Height)

        If moBmpZoom Is Nothing Then
            moBmpZoom = New Bitmap(picMap.Width, picMap.Height)
        End If
        Dim g As Graphics = Graphics.FromImage(moBmpZoom)
        ' The crop width is the map width less one step per zoom index. At index 0 the whole map
        ' is squeezed into the box; at kMaxZoomIndex it is drawn 1:1.
        Dim rectSource As New Rectangle(Me.mnOffsetX, Me.mnOffsetY, moLargeMapBitmap.Width - (mdZoomDeltaX * Me.mnZoomIndex), moLargeMapBitmap.Height - (mdZoomDeltaY * Me.mnZoomIndex))
        Dim rectDest As New Rectangle(0, 0, moBmpZoom.Width, moBmpZoom.Height)
        g.DrawImage(moLargeMapBitmap, rectDest, rectSource, GraphicsUnit.Pixel)
        g.Dispose()

        Me.picMap.Image = moBmpZoom
        picMap.Update()

    End Sub

    ''' <summary>
    ''' Ends any drag and centres the crop by setting the offset to half the spare room, such as 140
    ''' for the zoom-2 example. With no map loaded, the offsets are left unchanged.
    ''' </summary>
    Private Sub ResetOffsets(ByVal i_oLargeBitmap As Bitmap)
        Me.mbolIsDragging = False
        If i_oLargeBitmap Is Nothing Then Return
        Me.mnOffsetX = (i_oLargeBitmap.Width - (Me.mdZoomDeltaX * (kMaxZoomIndex - Me.mnZoomIndex)) - Me.picMap.Width) / 2
        Me.mnOffsetY = (i_oLargeBitmap.Height - (Me.mdZoomDeltaY * (kMaxZoomIndex - Me.mnZoomIndex)) - Me.picMap.Height) / 2
    End Sub

    Private Sub ResetOffsets()
        ResetOffsets(Me.moLargeMapBitmap)
    End Sub

    ''' <summary>
    ''' The zoom index is clamped to 0..kMaxZoomIndex. Every zoom change recentres the view instead
    ''' of keeping the previous position.
    ''' </summary>
    Private Sub ZoomIn()
        Me.mnZoomIndex += 1
        If mnZoomIndex > kMaxZoomIndex Then mnZoomIndex = kMaxZoomIndex
        ResetOffsets()
        DrawMapImage()
    End Sub

    Private Sub ZoomOut()
        Me.mnZoomIndex -= 1
        If mnZoomIndex < 0 Then mnZoomIndex = 0
        ResetOffsets()
        DrawMapImage()
    End Sub

    ''' <summary>
    ''' Event names are uppercased, stripped of NUL characters and trimmed. A wakeup is handled
    ''' once, on the first RESUMING or ON after a SUSPEND. Any other state clears the flag, so a
    ''' later ON without a suspend does nothing.
    ''' </summary>
    Private Sub moPower_PowerTransitionEvent(ByVal sender As Object, ByVal e As PsionTeklogix.Power.PowerTransitionEventArgs) Handles moPower.PowerTransitionEvent
        Dim sState As String = e.Name.ToUpper().Replace(Chr(0), "").Trim
        Select Case sState
            Case "SUSPEND"

                mbolJustSuspended = True

            Case "RESUMING"


                If mbolJustSuspended = True Then
                    moInvoker.Invoke(AddressOf EventHandleWakeup)
                End If

                mbolJustSuspended = False

            Case "ON"
                If mbolJustSuspended = True Then
                    moInvoker.Invoke(AddressOf EventHandleWakeup)
                End If

                mbolJustSuspended = False
            Case Else
                mbolJustSuspended = False

        End Select
    End Sub

    ''' <summary>
    ''' Acts only while the GPS is running. It stops the GPS, shows Restart, then waits
    ''' pnTotalWaitTime on the UI thread, pumping events every 250 ms so the form stays usable, and
    ''' finally restarts the GPS. If menuFormState leaves Restart during the wait, it returns
    ''' without restarting.
    ''' </summary>
    Private Sub EventHandleWakeup(ByVal sender As Object, ByVal sat As EventArgs)

        Dim nTotalWaitTime As Integer = moOptions.pnTotalWaitTime
        Dim oFreq As New FreqTimer
        Dim nStageTime As Integer = 1000
        Dim nTiming As Long = 0
        If menuFormState = eFormState.eFormState_Running Then
            SetFormBackColor(Color.Blue)
            GPSStop()
            Me.cmdGPSStartStop.Text = "Restart"
            Me.cmdGPSStartStop.Invalidate()
            Me.menuFormState = eFormState.eFormState_Restart

            oFreq.Reset()
            Do
                nTiming = oFreq.GetElapseTime
                If nTiming > nStageTime Then
                    ' Logs a countdown once per 1000 elapsed units. With pnTotalWaitTime 5000, it
                    ' logs 5000 just after 1000, then 4000 after 2000, and so on.
                    AddDebug("Restarting:" & nTotalWaitTime - (nStageTime - 1000))
                    nStageTime += 1000

                End If
                Application.DoEvents()
                Threading.Thread.Sleep(250)

                If menuFormState <> eFormState.eFormState_Restart Then
                    Exit Sub

                End If
            Loop While nTiming <= nTotalWaitTime
            GPSStart()
        End If

    End Sub







    ''' <summary>
    ''' Commucation with GPS for setting and commands
    ''' </summary>
    Private Sub GPSComThread()


    End Sub

    Private Sub mnuColdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColdReset.Click
        If moGPS Is Nothing Then
            Exit Sub
        End If
        'need to reset buad first - you can not send a power cycle commend on the new baud rate
        moGPS.SendGpsMessage(vbNewLine)
        ' BuildGPSSentence adds the checksum and newline. The configured baud rate and channel
        ' count are inserted, and the other fields are sent as written.
        Dim sCommand As String = BuildGPSSentence("$PSRF104,0,0,0," & moOptions.pnBuadRate & ",237759,1946," & moOptions.pnNumberOfChannels & ",4")
        AddDebug("<<" & sCommand)
        moGPS.SendGpsMessage(sCommand)

        'Send power clycle command
        'http://www.trimble.com/support/gps/gps_sw_proto_v25.pdf

        'Send: BOOTREQ
        Dim package(11) As Byte
        package(0) = &HB5
        package(1) = &H62
        package(2) = &H6
        package(3) = &H4
        package(4) = &H4
        package(5) = &H0
        package(6) = &HFF
        package(7) = &H7
        package(8) = &H2
        package(9) = &H0
        package(10) = &H16
        package(11) = &H79

        ' The fixed 12-byte packet goes through the byte-array overload, after the text sentence.
        moGPS.SendGpsMessage(package)
    End Sub

    ''' <summary>
    ''' A leading "$" in i_sCommand is kept in the output, but GetChecksum skips it.
    ''' </summary>
    Public Function BuildGPSSentence(ByVal i_sCommand As String) As String
        'Checksums do not include $ or *
        ' The result has the form "<command>*<two hex digits>" plus a newline.
        Return i_sCommand & "*" & Me.GetChecksum(i_sCommand) & vbNewLine
    End Function

    ''' <summary>
    ''' XORs every character, skipping "$" and stopping at the first "*". The first-character branch
    ''' gives the same result as XOR with 0. Example: "AB" gives 0x41 Xor 0x42 = 3, returned as
    ''' "03"; an empty string gives "00".
    ''' </summary>
    Public Function GetChecksum(ByVal sentence As String) As String
        Dim checksum As Int32
        Dim cur As Char
        For Each cur In sentence
            Select Case cur
                Case "$"
                Case "*"
                    Exit For
                Case Else
                    If checksum = 0 Then
                        checksum = Convert.ToByte(cur)
                    Else
                        checksum = checksum Xor Convert.ToByte(cur)
                    End If
            End Select
        Next

        ' X2 pads the result to two uppercase hex digits.
        Return checksum.ToString("X2")
    End Function

    ''' <summary>
    ''' mnSatOffset never drops below 0 here, while cmdSatMinus raises it without limit. Both
    ''' buttons redraw from the last satellite update.
    ''' </summary>
    Private Sub cmdSatAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSatAdd.Click
        If Me.mnSatOffset > 0 Then
            Me.mnSatOffset -= 1
        End If
        UpdateSatPos(Me.moLastSatUpdate)
    End Sub

    Private Sub cmdSatMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSatMinus.Click
        Me.mnSatOffset += 1
        UpdateSatPos(Me.moLastSatUpdate)
    End Sub

End Class
