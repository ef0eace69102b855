' Stand-in for the map web service (mapImage) that YahooMap asks, which can't be had here, and a
' renderer stand-in for its pictures. It listens on 127.0.0.1 as the HTTP proxy named in the
' environment variable http_proxy, so the program keeps its own address. The mapImage request is
' answered with XML whose text is the address of the image; the image is a GIF of the asked width
' and height: a grid placed by the request's longitude, latitude and zoom, with a centre mark.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class MapServer

    Private moListener As TcpListener
    Private mnPort As Integer
    ''' <summary>
    ''' Milliseconds each answer waits before it is sent, to stand in for a slow network.
    ''' </summary>
    Public pnDelay As Integer = 0
    ''' <summary>
    ''' When set, each image is cut off halfway by a reset connection, as a network that fails.
    ''' </summary>
    Public pbolCutImage As Boolean = False
    Public pnRequests As Integer = 0

    Public Sub New(Optional ByVal i_nPort As Integer = 0)
        mnPort = i_nPort
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return mnPort
        End Get
    End Property

    Public Sub Start()
        moListener = New TcpListener(IPAddress.Loopback, mnPort)
        moListener.Start()
        mnPort = CType(moListener.LocalEndpoint, IPEndPoint).Port
        Dim loThread As New Threading.Thread(AddressOf AcceptLoop)
        loThread.IsBackground = True
        loThread.Start(moListener)
    End Sub

    Public Sub [Stop]()
        moListener.Stop()
    End Sub

    Private Sub AcceptLoop(ByVal i_oListener As Object)
        Dim loListener As TcpListener = CType(i_oListener, TcpListener)
        Do
            Dim loClient As TcpClient
            Try
                loClient = loListener.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Dim loThread As New Threading.Thread(AddressOf Serve)
            loThread.IsBackground = True
            loThread.Start(loClient)
        Loop
    End Sub

    Private Sub Serve(ByVal i_oClient As Object)
        Using loClient As TcpClient = CType(i_oClient, TcpClient)
            Dim loStream As NetworkStream = loClient.GetStream()
            Dim loReader As New StreamReader(loStream, Encoding.ASCII)
            Dim laRequest() As String = loReader.ReadLine().Split(" "c)
            Do While loReader.ReadLine() <> ""
            Loop
            Threading.Interlocked.Increment(pnRequests)
            Threading.Thread.Sleep(pnDelay)

            Dim loUri As New Uri(laRequest(1))
            Dim loQuery As Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(loUri.Query)
            Dim lsType As String
            Dim laBody() As Byte
            Dim ldLong, ldLat As Double
            If loUri.AbsolutePath.EndsWith("/mapImage") Then
                Dim lsImage As String = "http://" & loUri.Authority & "/MapsService/V1/image.gif?longitude=" & loQuery("longitude") _
                    & "&latitude=" & loQuery("latitude") & "&zoom=" & loQuery("zoom") _
                    & "&width=" & loQuery("image_width") & "&height=" & loQuery("image_height")
                lsType = "text/xml"
                laBody = Encoding.UTF8.GetBytes("<?xml version=""1.0""?><Result>" & System.Security.SecurityElement.Escape(lsImage) & "</Result>")
            ElseIf loUri.AbsolutePath.EndsWith("/image.gif") _
                AndAlso Double.TryParse(loQuery("longitude"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, ldLong) _
                AndAlso Double.TryParse(loQuery("latitude"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, ldLat) Then
                lsType = "image/gif"
                laBody = DrawMap(ldLong, ldLat, CInt(loQuery("zoom")), CInt(loQuery("width")), CInt(loQuery("height")))
            Else
                ' Another address, or an image whose position is not two decimal numbers.
                Dim laNotFound() As Byte = Encoding.ASCII.GetBytes("HTTP/1.0 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
                loStream.Write(laNotFound, 0, laNotFound.Length)
                Return
            End If
            Dim laHead() As Byte = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: " & lsType & vbCrLf _
                & "Content-Length: " & laBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            loStream.Write(laHead, 0, laHead.Length)
            If pbolCutImage AndAlso lsType = "image/gif" Then
                loStream.Write(laBody, 0, laBody.Length \ 2)
                Threading.Thread.Sleep(200)
                loClient.Client.LingerState = New LingerOption(True, 0)
                loClient.Client.Close()
                Return
            End If
            loStream.Write(laBody, 0, laBody.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Grid lines every 1/2^zoom degree are drawn where they fall around the centre position, so
    ''' another position or zoom gives another picture.
    ''' </summary>
    Public Shared Function DrawMap(ByVal i_dLong As Double, ByVal i_dLat As Double, ByVal i_nZoom As Integer, ByVal i_nWidth As Integer, ByVal i_nHeight As Integer) As Byte()
        Dim ldStep As Double = 1 / Math.Pow(2, i_nZoom)
        Dim ldPixelsPerDegree As Double = 64 / ldStep
        Using loBitmap As New Bitmap(i_nWidth, i_nHeight)
            Using g As Graphics = Graphics.FromImage(loBitmap)
                g.Clear(Color.Beige)
                Dim lnX0 As Integer = CInt((Math.Ceiling(i_dLong / ldStep) * ldStep - i_dLong) * ldPixelsPerDegree) Mod 64
                Dim lnY0 As Integer = CInt((i_dLat - Math.Floor(i_dLat / ldStep) * ldStep) * ldPixelsPerDegree) Mod 64
                For lnX As Integer = i_nWidth \ 2 + lnX0 - 64 * (i_nWidth \ 128 + 1) To i_nWidth Step 64
                    g.DrawLine(Pens.Gray, lnX, 0, lnX, i_nHeight)
                Next
                For lnY As Integer = i_nHeight \ 2 + lnY0 - 64 * (i_nHeight \ 128 + 1) To i_nHeight Step 64
                    g.DrawLine(Pens.Gray, 0, lnY, i_nWidth, lnY)
                Next
                g.FillEllipse(Brushes.Red, i_nWidth \ 2 - 4, i_nHeight \ 2 - 4, 8, 8)
            End Using
            Using loOut As New MemoryStream
                loBitmap.Save(loOut, Imaging.ImageFormat.Gif)
                Return loOut.ToArray()
            End Using
        End Using
    End Function

End Class

Module MapServerProgram

    ''' <summary>
    ''' MapServer.exe [port]: serves until the process is ended.
    ''' </summary>
    Sub Main(ByVal i_aArgs() As String)
        Dim loServer As New MapServer(If(i_aArgs.Length > 0, CInt(i_aArgs(0)), 8080))
        loServer.Start()
        Console.WriteLine("Map service stand-in on http://127.0.0.1:" & loServer.Port & "/ (set http_proxy to it)")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
