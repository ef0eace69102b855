' Wraps a TCP client socket that connects synchronously and then receives through a chain of
' asynchronous reads. Each completed read raises either a string event or a byte-array event,
' chosen by pbolSendBinary, before the next read is started on the same buffer. State depends only
' on whether mobjClient is set, so Connect, Disconnect and the receive callback all coordinate
' through that field. Outgoing data goes either raw through Send or framed by SendCommand as
' version, two command characters, terminal, length and payload.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class SimpleTCP
    Private mobjClient As Socket = Nothing
    ''' <summary>
    ''' Receive buffer reused by every read; upper bound 8192 gives 8193 bytes, of which each read
    ''' fills at most 8192.
    ''' </summary>
    Private marData(8192) As Byte
    Public pbolSendBinary As Boolean = False
    Public Event DataReceived(ByVal Data As String, ByVal BytesReceived As Long)
    Public Event DataReceivedBytes(ByVal Data() As Byte, ByVal BytesReceived As Long)

    Public Event ErrorRecieved(ByVal sError As String)

    Public Enum eSimpleTCPState
        SimpleTCPState_Connected
        SimpleTCPState_Disconnected
    End Enum

    Public ReadOnly Property State() As eSimpleTCPState
        Get
            If mobjClient Is Nothing Then
                Return eSimpleTCPState.SimpleTCPState_Disconnected
            Else
                Return eSimpleTCPState.SimpleTCPState_Connected
            End If
        End Get

    End Property


    ''' <summary>
    ''' Drops any existing connection first; on failure returns False, puts the exception text in
    ''' o_strError and leaves the object disconnected. The address must be an IPv4 literal, since
    ''' Parse takes no host names and the socket is InterNetwork.
    ''' </summary>
    Public Function Connect(ByVal i_strIP As String, ByVal i_nPort As Integer, ByRef o_strError As String) As Boolean

        Call disconnect()

        Try

            Dim ipAddr As IPAddress = IPAddress.Parse(i_strIP)
            Dim ipEnd As New IPEndPoint(ipAddr, i_nPort)

            mobjClient = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

            mobjClient.Connect(ipEnd)

            mobjClient.BeginReceive(marData, 0, 8192, SocketFlags.None, AddressOf DoRead, mobjClient)

            Return True

        Catch exp As Exception

            o_strError = exp.ToString

            mobjClient = Nothing
            Return False

        End Try

    End Function

    Public Sub Disconnect()
        If Not mobjClient Is Nothing Then
            ' Cleared before the close, so the receive that the close ends no longer sees its
            ' socket as the current one.
            Dim loClient As Socket = mobjClient
            mobjClient = Nothing
            Try
                loClient.Shutdown(SocketShutdown.Both)
                loClient.Close()
            Catch exp As Exception

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Requires a connection; characters outside ASCII are sent as "?" by the ASCII encoding.
    ''' </summary>
    Public Sub Send(ByVal t As String)

        Dim bdata() As Byte = Encoding.ASCII.GetBytes(t)
        mobjClient.Send(bdata)

    End Sub

    Public Sub Send(ByVal t() As Byte)
        mobjClient.Send(t)
    End Sub

    Public Sub SendCommand(ByVal i_nTerminal As Integer, ByVal i_sCommand As String, ByVal i_sData As String)

        Dim barraDat(i_sData.Length - 1) As Byte
        For i = 0 To i_sData.Length - 1
            barraDat(i) = Asc((i_sData.Substring(i, 1)))
        Next

        SendCommand(i_nTerminal, i_sCommand, barraDat)

    End Sub

    ''' <summary>
    ''' For command "GP", terminal 3 and data "AB" the frame is 1, "G", "P", 3, 2, "A", "B". A
    ''' one-letter command gets "S" in front and an empty one becomes "SM"; terminal and payload
    ''' length must each fit in a byte or the conversion throws.
    ''' </summary>
    Public Sub SendCommand(ByVal i_nTerminal As Integer, ByVal i_sCommand As String, ByVal i_bData() As Byte)

        ' Upper bound 4 plus the length gives five header bytes followed by the payload.
        Dim barraDat(4 + i_bData.GetLength(0)) As Byte

        barraDat(0) = 1                       'Version

        Select Case Len(i_sCommand)           'Command
            Case Is <= 0
                barraDat(1) = Asc("S") : barraDat(2) = Asc("M")
            Case 1
                barraDat(1) = Asc("S") : barraDat(2) = Asc(i_sCommand)
            Case Is >= 2
                barraDat(1) = Asc(i_sCommand.Substring(0, 1))
                barraDat(2) = Asc(i_sCommand.Substring(1, 1))
        End Select

        barraDat(3) = i_nTerminal             'Terminal
        barraDat(4) = CByte(i_bData.GetLength(0))      'Length
        For i = 0 To i_bData.GetLength(0) - 1
            barraDat(i + 5) = i_bData(i)
        Next

        Send(barraDat)

    End Sub

    Private Sub DoRead(ByVal ar As IAsyncResult)

        ' The socket this receive was started on; a later Connect may have replaced mobjClient.
        Dim loClient As Socket = ar.AsyncState
        Dim nBytesRec As Integer
        Try


            nBytesRec = loClient.EndReceive(ar)
            If nBytesRec < 1 Then
                If loClient Is mobjClient Then Disconnect()
                Exit Sub
            End If

            If pbolSendBinary Then
                ' Handlers run inside the receive callback, before the next read reuses marData.
                BuildArray(marData, 0, nBytesRec)
            Else
                BuildString(marData, 0, nBytesRec)
            End If


            loClient.BeginReceive(marData, 0, 8192, SocketFlags.None, AddressOf DoRead, loClient)


        Catch exp As Exception
            ' A receive on a socket that is no longer current, closed by Disconnect or replaced by
            ' Connect, ends here and leaves the current one alone.
            If loClient IsNot mobjClient Then Exit Sub
            disconnect()
            RaiseEvent ErrorRecieved(exp.ToString)
        End Try

    End Sub

    Private Sub BuildString(ByVal Bytes() As Byte, ByVal offset As Integer, ByVal count As Integer)

        Dim i As Integer
        Dim str As String = ""
        For i = offset To offset + count - 1
            str &= Chr(Bytes(i))
        Next

        RaiseEvent DataReceived(str, str.Length)

    End Sub

    Private Sub BuildArray(ByVal Bytes() As Byte, ByVal offset As Integer, ByVal count As Integer)

        Dim i As Integer
        ' Copied so handlers keep their data after marData is overwritten by the next read.
        Dim baData(count - 1) As Byte
        For i = offset To offset + count - 1
            baData(i - offset) = Bytes(i)
        Next

        RaiseEvent DataReceivedBytes(baData, count)

    End Sub
End Class
