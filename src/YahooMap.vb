Public Class YahooMap
    'event triggered when the yahoo map is loaded
    Public Event MapLoaded(ByVal sMapLoc As String)
    Public Event MapLoadError(ByVal sError As String)
    Public Event MapRetrieveStart()
    Public Event MapRetrieveStop()
    Public Event MapUpdatePing()

    'Used to determine if the map is still loading
    Private mbolIsLoading As Boolean = False
    'Store off the opening address
    Private pstrOpeningAddress As String = ""
    'Thread handles and web requests
    Private moThread As Threading.Thread
    Private mowr As System.Net.WebRequest
    Private mbolAbort As Boolean = False
    'handle to a thread to send off an event to let the caller know that 
    'the map retrieve is still operating
    Private moThreadPing As Threading.Thread

    'allows the user to abort the current map retrieve
    Public Sub Abort()
        ' Both worker threads read this flag; failures from aborting the request are ignored.
        mbolAbort = True
        If mowr IsNot Nothing Then
            Try
                mowr.Abort()
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Function RequestNewMapASync(ByVal i_dblLong As Double, _
                                       ByVal i_dblLat As Double, _
                                       ByVal i_nZoom As Integer, _
                                       ByVal i_nWidth As Integer, _
                                       ByVal i_nHeight As Integer) As Boolean

        ' Coordinates are rounded to 4 decimals, so 12.345678 is sent as "12.3457", with a decimal
        ' point whatever the device's culture.
        Return RequestNewMapASync(Math.Round(i_dblLong, 4).ToString(Globalization.CultureInfo.InvariantCulture), _
                                  Math.Round(i_dblLat, 4).ToString(Globalization.CultureInfo.InvariantCulture), _
                                  CStr(i_nZoom), _
                                  CStr(i_nWidth), _
                                  CStr(i_nHeight))

    End Function
    Public Function RequestNewMapASync(ByVal i_sLong As String, _
                                       ByVal i_sLat As String, _
                                       ByVal i_sZoom As String, _
                                       ByVal i_sWidth As String, _
                                       ByVal i_sHeight As String) As Boolean
        'If the app is currently loading then return false, 
        ' because you cannot have two loads happening at the same time
        If mbolIsLoading = True Then
            Return False
        End If

        mbolIsLoading = True
        mbolAbort = False
        'The first step is to get the 'real' web query to yahoo, 
        ' it will return a url with the actual data
        'The following is the opening query
        pstrOpeningAddress = "http://api.local.yahoo.com/MapsService/V1/mapImage?"

        pstrOpeningAddress += "appid=YOUR_APP_ID"
        pstrOpeningAddress += "&longitude=" & i_sLong
        pstrOpeningAddress += "&latitude=" & i_sLat
        pstrOpeningAddress += "&zoom=" & i_sZoom
        pstrOpeningAddress += "&image_type=gif"
        pstrOpeningAddress += "&image_height=" & i_sHeight
        pstrOpeningAddress += "&image_width=" & i_sWidth

        'Start the ping thread
        moThreadPing = New Threading.Thread(AddressOf ExecuteMapPing)
        moThreadPing.Start()
        moThread = New Threading.Thread(AddressOf ExecuteGetMap)
        moThread.Start()

        Return True
    End Function

    'Execute the map ping thread
    Private Sub ExecuteMapPing()
        RaiseEvent MapRetrieveStart()
        ' Pings about once a second, and stops within a second of loading ending or Abort.
        While mbolIsLoading = True And mbolAbort = False
            System.Threading.Thread.Sleep(1000)
            RaiseEvent MapUpdatePing()
        End While
        RaiseEvent MapRetrieveStop()
        moThreadPing = Nothing
    End Sub

    'Execute the get map thread
    Private Sub ExecuteGetMap()
        Dim sLoc As String = "\map.gif"
        Dim mowrsp As System.Net.WebResponse = Nothing

        Try
            sLoc = "\map_" & Format(Now(), "yyyyMMddhhmmss") & ".gif"
            Dim nCount As Integer = 0
            Do While IO.File.Exists(sLoc) = True
                nCount += 1
                ' The time is read again on each pass; a counter of 2 gives "\map_<stamp>_2.gif".
                sLoc = "\map_" & Format(Now(), "yyyyMMddhhmmss") & "_" & nCount & ".gif"
            Loop
            mowr = System.Net.WebRequest.Create(pstrOpeningAddress)
            mowrsp = mowr.GetResponse
            ' If Abort was set while waiting for the reply, leave without raising either map
            ' event.
            If mbolAbort = True Then Exit Try
            Dim oXML As New Xml.XmlDocument
            ' With no resolver, no external resources are fetched while parsing.
            oXML.XmlResolver = Nothing
            oXML.Load(mowrsp.GetResponseStream)
            ' The first reply is XML whose whole text is taken as the address of the image itself.
            Dim sAdd As String = oXML.InnerText
            mowrsp.Close()


            'The second is to collect the actual .gif and then parse it to the screen
            mowr = System.Net.WebRequest.Create(sAdd)
            mowrsp = mowr.GetResponse
            If mbolAbort = True Then Exit Try
            Dim brin As New IO.BinaryReader(mowrsp.GetResponseStream)
            Dim brout As New IO.BinaryWriter(IO.File.Create(sLoc))
            Try
                ' The copy ends when ReadByte throws at the end of the stream, and the file is then
                ' closed and reported as loaded.
                While 1 = 1
                    brout.Write(brin.ReadByte)
                End While
            Catch ex As IO.EndOfStreamException
                'do nothing
            Catch ex As Exception
                ' A connection lost partway leaves part of a picture: it is removed and the load fails.
                brout.Close()
                IO.File.Delete(sLoc)
                Throw
            End Try

            brout.Flush()
            brout.Close()
            brin.Close()
            mowrsp.Close()

            RaiseEvent MapLoaded(sLoc)

        Catch ex As Exception

            RaiseEvent MapLoadError(ex.Message)

        End Try
        ' The last reply is closed however the load ended, aborted or failed.
        If mowrsp IsNot Nothing Then mowrsp.Close()

        mowr = Nothing
        moThread = Nothing
        ' Cleared last, so a new request is refused until this thread is done, and the ping loop
        ' stops.
        mbolIsLoading = False
    End Sub


End Class
