Imports System.Diagnostics
Imports System.Drawing
Imports System.Threading

''' <summary>
''' The map service stand-in, started once: the program reaches it through http_proxy, which Mono
''' reads at the first web request.
''' </summary>
Public Module MapService

    ''' <summary>
    ''' One server for the whole test run, so the server and the proxy setting are made only once.
    ''' </summary>
    Private moServer As MapServer

    ''' <summary>
    ''' The first call starts the server and points http_proxy at its port; every call then resets
    ''' the delay and the cut-image flag, so a setting one test left does not carry into the next.
    ''' </summary>
    Public Function Server() As MapServer
        If moServer Is Nothing Then
            moServer = New MapServer()
            moServer.Start()
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & moServer.Port)
        End If
        moServer.pnDelay = 0
        moServer.pbolCutImage = False
        Return moServer
    End Function

End Module

''' <summary>
''' Map jobs: refresh, abort, zoom, pan, auto map, and the map view's menu and keys.
''' </summary>
Public Class MapTests

    ''' <summary>
    ''' A picture as PNG bytes, to compare one with another.
    ''' </summary>
    Private Shared Function PngBytes(ByVal i_oApp As AppHost, ByVal i_fImage As Func(Of Image)) As Byte()
        ' Runs on the UI thread, where the form's images live; encoding as PNG turns two pictures
        ' into byte arrays that Assert.Equal can compare.
        Return i_oApp.UI(Function()
                             Using loStream As New MemoryStream()
                                 i_fImage().Save(loStream, Imaging.ImageFormat.Png)
                                 Return loStream.ToArray()
                             End Using
                         End Function)
    End Function

    ''' <summary>
    ''' The map as loaded, and the part of it shown.
    ''' </summary>
    Private Shared Function MapBytes(ByVal i_oApp As AppHost) As Byte()
        ' moLargeMapBitmap is private to the form, so it is read by reflection through GetField.
        Return PngBytes(i_oApp, Function() CType(GetField(i_oApp.Form, "moLargeMapBitmap"), Bitmap))
    End Function

    Private Shared Function Shown(ByVal i_oApp As AppHost) As Byte()
        Return PngBytes(i_oApp, Function() i_oApp.Form.picMap.Image)
    End Function

    ''' <summary>
    ''' Counts log lines by prefix; tests use it with "Map Load Time" to count finished loads,
    ''' failed ones included.
    ''' </summary>
    Private Shared Function LogCount(ByVal i_oApp As AppHost, ByVal i_sText As String) As Integer
        Return i_oApp.Log().Count(Function(l) l.StartsWith(i_sText))
    End Function

    ''' <summary>
    ''' A key pressed as a user does, on the X display the program runs on.
    ''' </summary>
    Private Shared Sub PressKey(ByVal i_oApp As AppHost, ByVal i_sKey As String)
        ' The handle is read on the UI thread; windowfocus --sync waits until the window has
        ' focus, so the key reaches the form.
        Dim lnWindow As Long = i_oApp.UI(Function() i_oApp.Form.Handle.ToInt64())
        Process.Start("xdotool", "windowfocus --sync " & lnWindow & " key " & i_sKey).WaitForExit()
    End Sub

    ''' <summary>
    ''' A mouse drag with the left button, in the window's own coordinates.
    ''' </summary>
    Private Shared Sub Drag(ByVal i_nWindow As Long, ByVal i_nX1 As Integer, ByVal i_nY1 As Integer, ByVal i_nX2 As Integer, ByVal i_nY2 As Integer)
        ' The short pauses between press, move and release let the program handle each mouse event
        ' before the next.
        Process.Start("xdotool", "mousemove --sync --window " & i_nWindow & " " & i_nX1 & " " & i_nY1 & " mousedown 1 sleep 0.2 mousemove --sync --window " _
                      & i_nWindow & " " & i_nX2 & " " & i_nY2 & " sleep 0.2 mouseup 1 sleep 0.2").WaitForExit()
    End Sub

    <Fact>
    Public Sub RefreshMapShowsMapAndChecksItsMistakes()
        Dim loServer As MapServer = Server()
        WriteSettings("ComPort = 3", "DefaultView = 1")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            ' Before any fix there is nothing to map, and that is logged instead of a request.
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(loApp.WaitLog("No data to load to map"))

            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.5000"))
            ' The map_*.gif files in the root before loading; compared after loads to show a load
            ' leaves no file behind.
            Dim laMapFiles() As String = Directory.GetFiles("/", "map_*.gif")
            ' A 2.5 s delay keeps the load running long enough to see the status and to click
            ' again while it runs.
            loServer.pnDelay = 2500
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.atxMapStatus.Visible)))
            ' A second refresh while one is loading only logs Map Already Loading.
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(loApp.WaitLog("Map Already Loading"))
            Assert.True(loApp.WaitLog("Map Load Time: "))
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.picMap.Image IsNot Nothing)))
            Assert.False(loApp.UI(Function() loForm.atxMapStatus.Visible))
            Assert.Equal(laMapFiles, Directory.GetFiles("/", "map_*.gif"))
            ' With the default map size the map covers the picture, its centre mark in the middle.
            Assert.True(loApp.UI(Function()
                                     Dim loPicture As Bitmap = CType(loForm.picMap.Image, Bitmap)
                                     Dim loCentre As Color = loPicture.GetPixel(loPicture.Width \ 2, loPicture.Height \ 2)
                                     ' Opaque corners mean the map fills the picture with no
                                     ' border; a strongly red centre with little green is the
                                     ' centre mark.
                                     Return loPicture.GetPixel(0, 0).A = 255 AndAlso loPicture.GetPixel(loPicture.Width - 1, loPicture.Height - 1).A = 255 _
                                         AndAlso loCentre.R > 200 AndAlso loCentre.G < 50
                                 End Function))
            ' Kept to show that the next load, for a moved fix, gives a different map.
            Dim laFirst() As Byte = MapBytes(loApp)

            loServer.pnDelay = 0
            ' A moved fix, then F5, the key that refreshes the map in map view; the load count
            ' reaches 2.
            loRcv.Fix(49.6, 84.35)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.6000"))
            PressKey(loApp, "F5")
            Assert.True(WaitFor(Function() LogCount(loApp, "Map Load Time") = 2))
            Assert.NotEqual(laFirst, MapBytes(loApp))

            ' With the server stopped the request is refused; Finally starts it again so later
            ' tests reach it even when an assert fails.
            loServer.Stop()
            Try
                loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
                Assert.True(loApp.WaitLog("Connection refused"))
                ' A failed load ends as a loaded one does.
                Assert.True(WaitFor(Function() LogCount(loApp, "Map Load Time") = 3))
                Assert.False(loApp.UI(Function() loForm.atxMapStatus.Visible))
            Finally
                loServer.Start()
            End Try
            ' The bitmap before this refresh; a different object afterwards shows a new map was
            ' loaded once the server was back.
            Dim loShown As Object = GetField(loForm, "moLargeMapBitmap")
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(WaitFor(Function() GetField(loForm, "moLargeMapBitmap") IsNot loShown))
            ' Only one error line, so the refused load was the only failure so far.
            Assert.Single(loApp.Log(), Function(l) l.StartsWith("Error:"))

            ' A picture cut off by the network is an error too: the map shown stays and no part
            ' of the picture is left behind.
            Assert.True(WaitFor(Function() GetField(loForm, "_moMap") Is Nothing))
            ' Taken once the previous load has ended, so this is the map the failing load below
            ' must leave in place.
            loShown = GetField(loForm, "moLargeMapBitmap")
            loServer.pbolCutImage = True
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(loApp.WaitLog("Connection reset"))
            ' Count 5: the refresh after the restart made the fourth load, the cut picture the
            ' fifth.
            Assert.True(WaitFor(Function() LogCount(loApp, "Map Load Time") = 5))
            Assert.Same(loShown, GetField(loForm, "moLargeMapBitmap"))
            Assert.Equal(laMapFiles, Directory.GetFiles("/", "map_*.gif"))
        End Using
    End Sub

    ''' <summary>
    ''' Starts the GPS, sends a fix and loads a map in map view.
    ''' </summary>
    Private Shared Sub LoadMap(ByVal i_oApp As AppHost, ByVal i_oRcv As Receiver)
        ' Callers set DefaultView = 1, so the refresh below acts in map view.
        Assert.True(i_oApp.StartGps())
        i_oRcv.Fix(49.5, 84.25)
        Assert.True(i_oApp.WaitText(i_oApp.Form.txtLatitude, "49.5000"))
        i_oApp.UI(Sub() i_oApp.Form.mnuRefreshMap.PerformClick())
        Assert.True(WaitFor(Function() i_oApp.UI(Function() i_oApp.Form.picMap.Image IsNot Nothing)))
    End Sub

    <Fact>
    Public Sub AbortLoadShowsNoMapAndLaterRefreshWorks()
        Dim loServer As MapServer = Server()
        WriteSettings("ComPort = 3", "DefaultView = 1")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.5000"))
            ' A 3 s delay gives time to abort while the load is running.
            loServer.pnDelay = 3000
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.atxMapStatus.Visible)))
            loApp.UI(Sub() loForm.mnuAbortLoad.PerformClick())
            ' _moMap going back to Nothing shows the load was dropped.
            Assert.True(WaitFor(Function() GetField(loForm, "_moMap") Is Nothing))
            Assert.False(loApp.UI(Function() loForm.atxMapStatus.Visible))
            ' 3.5 s outlasts the server's 3 s delay, so a late response would have been shown by
            ' now; the picture must still be empty.
            Thread.Sleep(3500)
            Assert.Null(loApp.UI(Function() loForm.picMap.Image))

            loServer.pnDelay = 0
            ' A refresh after an abort must load normally.
            loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.picMap.Image IsNot Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub ZoomStepsWithinRangeAndPanIsClampedToImage()
        Server()
        ' A 1600 × 1200 map is larger than the picture, which leaves room to pan.
        WriteSettings("ComPort = 3", "DefaultView = 1", "MapWidth = 1600", "MapHeight = 1200")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            LoadMap(loApp, loRcv)
            ' The view at zoom index 4, the index the loaded map starts at.
            Dim laZoom4() As Byte = Shown(loApp)
            ' F3 steps the zoom index from 4 to 3 and changes the view.
            PressKey(loApp, "F3")
            Assert.True(WaitFor(Function() CInt(GetField(loForm, "mnZoomIndex")) = 3))
            Assert.NotEqual(laZoom4, Shown(loApp))
            ' From 3, three zoom-outs reach 0 and the fourth leaves it at 0.
            For lnStep As Integer = 1 To 4
                loApp.UI(Sub() loForm.mnuZoomOut.PerformClick())
            Next
            Assert.Equal(0, CInt(GetField(loForm, "mnZoomIndex")))
            loApp.UI(Sub() loForm.mnuZoomIn.PerformClick())
            Assert.Equal(1, CInt(GetField(loForm, "mnZoomIndex")))
            ' From 1, three zoom-ins reach 4; F1 then leaves it at 4, and the view equals the one
            ' saved at that index.
            For lnStep As Integer = 1 To 3
                loApp.UI(Sub() loForm.mnuZoomIn.PerformClick())
            Next
            PressKey(loApp, "F1")
            Thread.Sleep(300)
            Assert.Equal(4, CInt(GetField(loForm, "mnZoomIndex")))
            Assert.Equal(laZoom4, Shown(loApp))

            Dim lnX As Integer = CInt(GetField(loForm, "mnOffsetX"))
            Dim lnY As Integer = CInt(GetField(loForm, "mnOffsetY"))
            ' Right adds 5 to the X offset and Up subtracts 5 from the Y offset.
            PressKey(loApp, "Right")
            PressKey(loApp, "Up")
            Assert.True(WaitFor(Function() CInt(GetField(loForm, "mnOffsetX")) = lnX + 5 AndAlso CInt(GetField(loForm, "mnOffsetY")) = lnY - 5))

            Dim lnPicture As Long = loApp.UI(Function() loForm.picMap.Handle.ToInt64())
            ' Dragging 20 left and 10 up moves the offsets the opposite way: X from lnX + 5 to lnX
            ' + 25, Y from lnY − 5 to lnY + 5.
            Drag(lnPicture, 100, 100, 80, 90)
            Assert.True(WaitFor(Function() CInt(GetField(loForm, "mnOffsetX")) = lnX + 25 AndAlso CInt(GetField(loForm, "mnOffsetY")) = lnY + 5))
            ' Three drags of 300 right and down each push both offsets below zero, so they must
            ' stop at 0.
            For lnDrag As Integer = 1 To 3
                Drag(lnPicture, 10, 10, 310, 310)
            Next
            Assert.True(WaitFor(Function() CInt(GetField(loForm, "mnOffsetX")) = 0 AndAlso CInt(GetField(loForm, "mnOffsetY")) = 0))
        End Using
    End Sub

    <Fact>
    Public Sub ZoomWithNoMapChangesOnlyTheStep()
        Server()
        WriteSettings("ComPort = 3", "DefaultView = 1")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            ' With no map, zoom out and then F3 each step the index down, to 2, and no picture is
            ' made.
            loApp.UI(Sub() loForm.mnuZoomOut.PerformClick())
            PressKey(loApp, "F3")
            Assert.True(WaitFor(Function() CInt(GetField(loForm, "mnZoomIndex")) = 2))
            Assert.Null(loApp.UI(Function() loForm.picMap.Image))
            LoadMap(loApp, loRcv)
            ' Loading a map afterwards keeps the index chosen beforehand.
            Assert.Equal(2, CInt(GetField(loForm, "mnZoomIndex")))
        End Using
    End Sub

    <Fact>
    Public Sub AutoMapLoadsMapOnlyForMovedFix()
        Dim loServer As MapServer = Server()
        ' AutoMap = True loads a map on a fix with no Refresh Map click.
        WriteSettings("ComPort = 3", "DefaultView = 1", "AutoMap = True")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.picMap.Image IsNot Nothing)))
            ' Waiting for the load to end before counting server requests keeps its request out of
            ' the count.
            Assert.True(WaitFor(Function() GetField(loForm, "_moMap") Is Nothing))
            Dim lnRequests As Integer = loServer.pnRequests
            ' The same position, then one 0.00005° north, must make no request.
            loRcv.Fix(49.5, 84.25)
            loRcv.Fix(49.50005, 84.25)
            ' The latitude is shown to five decimals here; waiting for it shows both fixes were
            ' handled.
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.50005"))
            ' A further second gives any unwanted load time to reach the server.
            Thread.Sleep(1000)
            Assert.Equal(lnRequests, loServer.pnRequests)
            ' A 0.1° move loads a new map, and the server count rises by two.
            loRcv.Fix(49.6, 84.25)
            Assert.True(WaitFor(Function() loServer.pnRequests = lnRequests + 2))
            Assert.True(WaitFor(Function() GetField(loForm, "_moMap") Is Nothing))
        End Using

        ' With a culture that writes decimal commas, the map service still gets decimal points,
        ' from a fix and from Refresh Map.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
        ' Finally puts the default culture back so later tests do not run under de-DE.
        Try
            ' The new UI thread takes DefaultThreadCurrentCulture, so the form writes the latitude
            ' with a decimal comma.
            Using loRcv As New Receiver(3), loApp As New AppHost()
                Dim loForm As GALBERA_Main = loApp.Form
                Assert.True(loApp.StartGps())
                loRcv.Fix(49.7, 84.25)
                Assert.True(WaitFor(Function() loApp.UI(Function() loForm.picMap.Image IsNot Nothing)))
                Assert.True(WaitFor(Function() GetField(loForm, "_moMap") Is Nothing))
                Assert.Equal("49,7000", loApp.UI(Function() loForm.txtLatitude.Text))
                Dim loShown As Object = GetField(loForm, "moLargeMapBitmap")
                loApp.UI(Sub() loForm.mnuRefreshMap.PerformClick())
                ' A Refresh Map under the same culture must still load a new map.
                Assert.True(WaitFor(Function() GetField(loForm, "moLargeMapBitmap") IsNot loShown))
            End Using
        Finally
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub MapMenuAndKeysActOnlyInMapView()
        Dim loServer As MapServer = Server()
        ' DefaultView = 0 starts outside map view, where the Map menu is disabled.
        WriteSettings("ComPort = 3", "DefaultView = 0")
        Using loRcv As New Receiver(3), loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.False(loApp.UI(Function() loForm.mnuMainMap.Enabled))
            Assert.True(loApp.StartGps())
            loRcv.Fix(49.5, 84.25)
            Assert.True(loApp.WaitText(loForm.txtLatitude, "49.5000"))
            Dim lnRequests As Integer = loServer.pnRequests
            ' F5 outside map view: a second later the server has no new request and no load object
            ' exists.
            PressKey(loApp, "F5")
            Thread.Sleep(1000)
            Assert.Equal(lnRequests, loServer.pnRequests)
            Assert.Null(GetField(loForm, "_moMap"))

            ' Switching to map view enables the menu and shows the map panel, and F5 then loads a
            ' map.
            loApp.UI(Sub() loForm.mnuMap.PerformClick())
            Assert.True(loApp.UI(Function() loForm.mnuMainMap.Enabled AndAlso loForm.pnMap.Visible))
            PressKey(loApp, "F5")
            Assert.True(WaitFor(Function() loApp.UI(Function() loForm.picMap.Image IsNot Nothing)))
        End Using
    End Sub

End Class
