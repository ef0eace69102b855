Imports System.IO
Imports System.Drawing.Image
Imports System.Drawing
Imports System.Threading
Imports System.Net

Public Class MapquestMap

    Public Event MapLoaded(ByVal sMapLoc As String)
    Public Event MapLoadError(ByVal sError As String)
    Public Event MapRetrieveStart()
    Public Event MapRetrieveStop()
    Public Event MapUpdatePing()

    'do a http request for this image.
    Private mbolIsLoading As Boolean = False
    'str of what we are opening
    Private pstrOpeningAddress As String = ""

    Private moThread As Thread                                      'async thread
    Private mowr As WebRequest                                      'request from the mappy

    Private mbolAbort As Boolean = False                            

    ''' <summary>
    ''' A request that has already ended may throw on Abort; that is ignored.
    ''' </summary>
    Public Sub Abort()
        mbolAbort = True
        If Not mowr Is Nothing Then
            Try
                mowr.Abort()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Function RequestNewMapASync(ByVal i_dblLong As Double, ByVal i_dblLat As Double, ByVal i_nZoom As Integer) As Boolean
        ' Coordinates are rounded to 4 decimals before they become text with a decimal point
        ' whatever the device's culture, e.g. 12.345678 becomes "12.3457".
        Return RequestNewMapASync(Math.Round(i_dblLong, 4).ToString(Globalization.CultureInfo.InvariantCulture), _
                                  Math.Round(i_dblLat, 4).ToString(Globalization.CultureInfo.InvariantCulture), CStr(i_nZoom))
    End Function

    Private moThreadPing As Thread                                      'device updating thread 
    Public Function RequestNewMapASync(ByVal i_sLong As String, ByVal i_sLat As String, ByVal i_sZoom As String) As Boolean
        ' Only one load runs at a time; while one is active this starts nothing and returns False.
        If mbolIsLoading Then Return False

        'do the new address.
        mbolIsLoading = True
        ' The flag is reset so that an Abort from an earlier load does not cancel this one.
        mbolAbort = False

        Me.pstrOpeningAddress = _
        "http://www.mapquest.com/maps/map.adp?searchtype=address&formtype=address&latlongtype=decimal&latitude=" + _
        i_sLat + _
         "&longitude=" + _
         i_sLong + _
         "&zoom=" + _
         i_sZoom

        'start the ping thread
        moThreadPing = New Thread(AddressOf Me.ExecuteMapPing)
        ' All events come from these two worker threads, not the UI thread, so form handlers must
        ' marshal through Invoke.
        moThreadPing.Start()

        'start the new thread to do all the work
        moThread = New Thread(AddressOf Me.ExecuteGetMap)
        moThread.Start()
        Return True
    End Function

    Private Sub ExecuteMapPing()
        'raise the pinging that it starting to retrieve, if we have to do an event.
        'when we return, we will kill the thread.
        RaiseEvent MapRetrieveStart()

        'always get pinged while loading.
        While mbolIsLoading And Not mbolAbort
            ' This loop stops when the load ends or is aborted, so MapRetrieveStop follows within
            ' about a second.
            Thread.Sleep(1000)
            RaiseEvent MapUpdatePing()
        End While

        'raise the ping that we have stopped loading.
        RaiseEvent MapRetrieveStop()

        'and get rid of this thread.
        moThreadPing = Nothing
    End Sub

    Private Sub ExecuteGetMap()
        'main execution of getting a new map.
        Dim oBinRead As BinaryReader
        Dim nPos As Integer
        Dim nMapPos0 As Integer
        Dim nEndPrnt2 As Integer
        Dim sMapLoc As String = "\map.gif"
        Dim strWrk As String
        Dim strWrk2 As String
        Dim oWResp As WebResponse = Nothing

        Try
            'get the file instream and reader.
            sMapLoc = "\map_" + Format(Now, "yyyyMMddhhmmss") + ".gif"
            nMapPos0 = 0
            ' Names carry a stamp to the second, and _1, _2 and so on are added until the name is
            ' unused.
            While File.Exists(sMapLoc)
                nMapPos0 += 1
                sMapLoc = "\map_" + Format(Now, "yyyyMMddhhmmss") + "_" + CStr(nMapPos0) + ".gif"
            End While

            mowr = WebRequest.Create(Me.pstrOpeningAddress)
            oWResp = mowr.GetResponse()


            ' An abort skips both MapLoaded and MapLoadError.
            If mbolAbort Then GoTo breakout
            Dim oReader As StreamReader = New StreamReader(oWResp.GetResponseStream())
            strWrk = oReader.ReadToEnd()
            oReader.Close()
            oWResp.Close()

            'get link to the image. 
            nPos = InStr(strWrk, "http://map.web.mapquest.com")
            If nPos <= 0 Then RaiseEvent MapLoadError("Could not find map:" + sMapLoc) : GoTo breakout

            ' InStr is 1-based. If the quote is at 40 and nPos is 10, Substring(9, 30) takes the
            ' link without the quote.
            nEndPrnt2 = InStr(nPos, strWrk, Chr(34))
            strWrk2 = strWrk.Substring(nPos - 1, nEndPrnt2 - nPos)

            'Decode the image location.... Should be in link form
            mowr = WebRequest.Create(strWrk2)
            oWResp = mowr.GetResponse()


            If mbolAbort Then GoTo breakout
            oBinRead = New BinaryReader(oWResp.GetResponseStream())


            Dim imag As System.IO.BinaryWriter
            ' Exactly ContentLength bytes are read before the file is made. If the length is -1,
            ' ReadBytes throws, and the Catch handles it.
            Dim laImage() As Byte = oBinRead.ReadBytes(CType(oWResp.ContentLength, Integer))
            imag = New System.IO.BinaryWriter(System.IO.File.Create(sMapLoc))
            imag.Write(laImage)
            imag.Flush()
            imag.Close()
            oBinRead.Close()
            oWResp.Close()

            RaiseEvent MapLoaded(sMapLoc)
        Catch ex As Exception
            RaiseEvent MapLoadError(ex.Message)
        End Try

breakout:
        ' The last reply is closed however the load ended, aborted or failed.
        If oWResp IsNot Nothing Then oWResp.Close()
        mowr = Nothing
        moThread = Nothing
        ' Cleared last, after the request is released. This allows a new request and ends the ping
        ' loop.
        mbolIsLoading = False

    End Sub

End Class
