' Stand-in for the OpenNETCF GPS library (OpenNETCF.IO.Serial.GPS), which can't be had: opens the
' receiver's serial port, reads it on its own thread and parses NMEA 0183 (GGA, RMC, VTG, GSA, GSV,
' checksums checked) and UBX frames into the events and properties this program uses.
' A requested Stop reports Closing; a port that fails or cannot be opened reports Error, then
' Closing, then Closed.
Imports System.Globalization

Namespace OpenNETCF.IO.Serial.GPS

    Public Enum States As Integer
        AutoDiscovery = 0
        Opening = 1
        Running = 2
        Closed = 3
        Closing = 4
    End Enum

    Public Enum AutoDiscoverStates As Integer
        Testing = 0
        FailedToOpen = 1
        Opened = 2
        Failed = 3
        NoGPSDetected = 4
    End Enum

    Public Enum StatusType As Integer
        VOID = 0
        ACTIVE = 1
        WARNING = 2
    End Enum

    ''' <summary>
    ''' The fix quality of GGA: 0 none, 1 GPS, 2 differential.
    ''' </summary>
    Public Enum Fix_TypeMode As Integer
        Invalid = 0
        SPS = 1
        Differential = 2
    End Enum

    Public Enum CardinalDirection As Integer
        N
        NNE
        NE
        ENE
        E
        ESE
        SE
        SSE
        S
        SSW
        SW
        WSW
        W
        WNW
        NW
        NNW
    End Enum

    Public Class GpsCommStateEventArgs
        Inherits System.EventArgs

        Public ReadOnly State As States

        Public Sub New(ByVal i_eState As States)
            State = i_eState
        End Sub
    End Class

    Public Class GpsSentenceEventArgs
        Inherits System.EventArgs

        Public ReadOnly Sentence As String

        Public Sub New(ByVal i_sSentence As String)
            Sentence = i_sSentence
        End Sub
    End Class

    Public Class Position
        Public Latitude_Decimal As Decimal
        Public Longitude_Decimal As Decimal
        Public Altitude As Decimal

        Public Function clone() As Position
            Return CType(Me.MemberwiseClone(), Position)
        End Function
    End Class

    Public Class Movement
        Public SpeedKnots As Decimal
        Public SpeedKph As Decimal
        Public SpeedMph As Decimal
        Public Compass As CardinalDirection
    End Class

    Public Class Satellite
        Public ID As Integer
        Public SNR As Integer
        Public Azimuth As Integer
        Public Elevation As Integer
        Public Channel As Integer
        Public Active As Boolean
    End Class

    Public Class GPS

        ''' <summary>
        ''' GpsAutoDiscovery is declared but never raised in this stub, and the AutoDiscovery state
        ''' is never reported. The library uses both while it searches ports for a receiver.
        ''' </summary>
        Public Event GpsAutoDiscovery(ByVal sender As Object, ByVal state As AutoDiscoverStates, ByVal port As String, ByVal bauds As BaudRates)
        Public Event GpsCommState(ByVal sender As Object, ByVal e As GpsCommStateEventArgs)
        Public Event GpsSentence(ByVal sender As Object, ByVal e As GpsSentenceEventArgs)
        Public Event GpsSentenceNonNMEA(ByVal sender As Object, ByVal e As GpsSentenceEventArgs)
        Public Event Position(ByVal sender As Object, ByVal pos As Position)
        Public Event Movement(ByVal sender As Object, ByVal mov As Movement)
        Public Event Satellite(ByVal sender As Object, ByVal satellites() As Satellite)
        Public Event [Error](ByVal sender As Object, ByVal exception As System.Exception, ByVal message As String, ByVal gps_data As String)

        Public ComPort As String = "COM1:"
        Public BaudRate As BaudRates = BaudRates.CBR_4800
        Public ByteSize As Byte = 8
        Public StopBits As StopBits = StopBits.One
        Public Parity As Parity = Parity.None

        Private meGpsState As StatusType = StatusType.VOID
        Private meFixTypeMode As Fix_TypeMode = Fix_TypeMode.Invalid
        Private mdPdop As Decimal
        Private mdHdop As Decimal
        Private mdVdop As Decimal

        Private moSerial As SerialDevice
        Private moThread As System.Threading.Thread
        Private mbolStopping As Boolean

        ' Parser state: the sentence or UBX frame being collected.
        Private moNMEA As New System.Text.StringBuilder
        Private mbolInNMEA As Boolean
        Private moUBX As New System.Collections.Generic.List(Of Byte)
        Private moUsedIDs As New System.Collections.Generic.List(Of Integer)
        Private moSatellites As New System.Collections.Generic.List(Of Satellite)

        Public ReadOnly Property GpsState() As StatusType
            Get
                Return meGpsState
            End Get
        End Property

        Public ReadOnly Property FixTypeMode() As Fix_TypeMode
            Get
                Return meFixTypeMode
            End Get
        End Property

        Public ReadOnly Property Pdop() As Decimal
            Get
                Return mdPdop
            End Get
        End Property

        Public ReadOnly Property Hdop() As Decimal
            Get
                Return mdHdop
            End Get
        End Property

        Public ReadOnly Property Vdop() As Decimal
            Get
                Return mdVdop
            End Get
        End Property

        Public Sub Start()
            mbolStopping = False
            moThread = New System.Threading.Thread(AddressOf ReadThread)
            moThread.IsBackground = True
            moThread.Start()
        End Sub

        Public Sub [Stop]()
            mbolStopping = True
            If moThread IsNot Nothing Then moThread.Join(2000)
            moThread = Nothing
            ClosePort()
            SetState(States.Closing)
        End Sub

        Public Sub SendGpsMessage(ByVal i_sMessage As String)
            SendGpsMessage(System.Text.Encoding.ASCII.GetBytes(i_sMessage))
        End Sub

        Public Sub SendGpsMessage(ByVal i_aMessage() As Byte)
            Dim loSerial As SerialDevice = moSerial
            If loSerial IsNot Nothing Then loSerial.Write(i_aMessage)
        End Sub

        Private Sub SetState(ByVal i_eState As States)
            RaiseEvent GpsCommState(Me, New GpsCommStateEventArgs(i_eState))
        End Sub

        Private Sub ClosePort()
            Dim loSerial As SerialDevice = moSerial
            moSerial = Nothing
            If loSerial IsNot Nothing Then
                Try
                    loSerial.Close()
                Catch ex As System.Exception
                End Try
            End If
        End Sub

        Private Sub Fail(ByVal i_oException As System.Exception)
            RaiseEvent Error(Me, i_oException, i_oException.Message, "")
            ClosePort()
            SetState(States.Closing)
            SetState(States.Closed)
        End Sub

        Private Sub ReadThread()
            Dim laBuffer(1023) As Byte
            Dim lnRead As Integer

            SetState(States.Opening)
            Try
                moSerial = New SerialDevice(ComPort, New PortSettings With {.BaudRate = BaudRate, .ByteSize = ByteSize, .Parity = Parity, .StopBits = StopBits})
            Catch ex As System.Exception
                Fail(ex)
                Return
            End Try
            SetState(States.Running)

            Do Until mbolStopping
                Try
                    lnRead = moSerial.Read(laBuffer)
                Catch ex As System.TimeoutException
                    Continue Do
                Catch ex As System.Exception
                    If Not mbolStopping Then Fail(ex)
                    Return
                End Try
                For lnIndex As Integer = 0 To lnRead - 1
                    ParseByte(laBuffer(lnIndex))
                Next
            Loop
        End Sub

#Region "Parsing"

        Private Sub ParseByte(ByVal i_byByte As Byte)
            If moUBX.Count > 0 Then
                moUBX.Add(i_byByte)
                If moUBX.Count <> 2 OrElse i_byByte = &H62 Then
                    If moUBX.Count >= 6 AndAlso moUBX.Count = 8 + moUBX(4) + moUBX(5) * 256 Then
                        Dim lsFrame As New System.Text.StringBuilder
                        For Each lbyByte As Byte In moUBX
                            lsFrame.Append(ChrW(lbyByte))
                        Next
                        moUBX.Clear()
                        RaiseEvent GpsSentenceNonNMEA(Me, New GpsSentenceEventArgs(lsFrame.ToString()))
                    End If
                    Return
                End If
                ' Not a UBX frame after all: the byte is read afresh.
                moUBX.Clear()
            End If

            If i_byByte = &HB5 Then
                mbolInNMEA = False
                moUBX.Add(i_byByte)
            ElseIf i_byByte = Asc("$") Then
                mbolInNMEA = True
                moNMEA.Length = 0
                moNMEA.Append("$"c)
            ElseIf mbolInNMEA Then
                If i_byByte = 10 OrElse i_byByte = 13 Then
                    mbolInNMEA = False
                    ParseSentence(moNMEA.ToString())
                ElseIf moNMEA.Length > 200 Then
                    mbolInNMEA = False
                Else
                    moNMEA.Append(ChrW(i_byByte))
                End If
            End If
        End Sub

        Private Sub ParseSentence(ByVal i_sSentence As String)
            RaiseEvent GpsSentence(Me, New GpsSentenceEventArgs(i_sSentence))

            Dim lnStar As Integer = i_sSentence.LastIndexOf("*"c)
            Dim lnSum As Integer = 0
            For lnIndex As Integer = 1 To If(lnStar < 0, i_sSentence.Length, lnStar) - 1
                lnSum = lnSum Xor AscW(i_sSentence(lnIndex))
            Next
            If lnStar < 0 OrElse Not String.Equals(i_sSentence.Substring(lnStar + 1).Trim(), lnSum.ToString("X2"), System.StringComparison.OrdinalIgnoreCase) Then
                RaiseEvent Error(Me, New System.FormatException("Checksum error"), "Checksum error", i_sSentence)
                Return
            End If

            Dim laFields() As String = i_sSentence.Substring(1, lnStar - 1).Split(","c)
            If laFields(0).Length < 3 Then Return
            Try
                Select Case laFields(0).Substring(laFields(0).Length - 3)
                    Case "GGA" : ParseGGA(laFields)
                    Case "RMC" : ParseRMC(laFields)
                    Case "VTG" : ParseVTG(laFields)
                    Case "GSA" : ParseGSA(laFields)
                    Case "GSV" : ParseGSV(laFields)
                End Select
            Catch ex As System.Exception
                RaiseEvent Error(Me, ex, ex.Message, i_sSentence)
            End Try
        End Sub

        Private Shared Function ToDecimal(ByVal i_sValue As String) As Decimal
            If i_sValue = "" Then Return 0
            Return Decimal.Parse(i_sValue, NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ToInteger(ByVal i_sValue As String) As Integer
            If i_sValue = "" Then Return 0
            Return Integer.Parse(i_sValue, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' "4916.45","N" gives 49.274166...; south and west give negative degrees.
        ''' </summary>
        Private Shared Function ToDegrees(ByVal i_sValue As String, ByVal i_sHemisphere As String) As Decimal
            If i_sValue = "" Then Return 0
            Dim ldValue As Decimal = ToDecimal(i_sValue)
            Dim ldDegrees As Decimal = System.Math.Truncate(ldValue / 100)
            ldDegrees += (ldValue - ldDegrees * 100) / 60
            If i_sHemisphere = "S" OrElse i_sHemisphere = "W" Then ldDegrees = -ldDegrees
            Return ldDegrees
        End Function

        Private Sub ParseGGA(ByVal i_aFields() As String)
            Dim loPos As New Position
            loPos.Latitude_Decimal = ToDegrees(i_aFields(2), i_aFields(3))
            loPos.Longitude_Decimal = ToDegrees(i_aFields(4), i_aFields(5))
            loPos.Altitude = ToDecimal(i_aFields(9))
            Select Case ToInteger(i_aFields(6))
                Case 0 : meFixTypeMode = Fix_TypeMode.Invalid
                Case 2 : meFixTypeMode = Fix_TypeMode.Differential
                Case Else : meFixTypeMode = Fix_TypeMode.SPS
            End Select
            RaiseEvent Position(Me, loPos)
        End Sub

        Private Sub ParseRMC(ByVal i_aFields() As String)
            Select Case i_aFields(2)
                Case "A" : meGpsState = StatusType.ACTIVE
                Case "V" : meGpsState = StatusType.WARNING
            End Select
            RaiseMovement(ToDecimal(i_aFields(7)), ToDecimal(i_aFields(8)))
        End Sub

        Private Sub ParseVTG(ByVal i_aFields() As String)
            RaiseMovement(ToDecimal(i_aFields(5)), ToDecimal(i_aFields(1)))
        End Sub

        Private Sub RaiseMovement(ByVal i_dKnots As Decimal, ByVal i_dCourse As Decimal)
            Dim loMov As New Movement
            loMov.SpeedKnots = i_dKnots
            loMov.SpeedKph = i_dKnots * 1.852D
            loMov.SpeedMph = i_dKnots * 1.150779D
            loMov.Compass = CType(CInt(System.Math.Floor((i_dCourse + 11.25D) / 22.5D)) Mod 16, CardinalDirection)
            RaiseEvent Movement(Me, loMov)
        End Sub

        Private Sub ParseGSA(ByVal i_aFields() As String)
            moUsedIDs.Clear()
            For lnIndex As Integer = 3 To 14
                If i_aFields(lnIndex) <> "" Then moUsedIDs.Add(ToInteger(i_aFields(lnIndex)))
            Next
            mdPdop = ToDecimal(i_aFields(15))
            mdHdop = ToDecimal(i_aFields(16))
            mdVdop = ToDecimal(i_aFields(17))
        End Sub

        Private Sub ParseGSV(ByVal i_aFields() As String)
            If ToInteger(i_aFields(2)) = 1 Then moSatellites.Clear()
            For lnIndex As Integer = 4 To i_aFields.Length - 4 Step 4
                If i_aFields(lnIndex) <> "" Then
                    Dim loSat As New Satellite
                    loSat.ID = ToInteger(i_aFields(lnIndex))
                    loSat.Elevation = ToInteger(i_aFields(lnIndex + 1))
                    loSat.Azimuth = ToInteger(i_aFields(lnIndex + 2))
                    loSat.SNR = ToInteger(i_aFields(lnIndex + 3))
                    loSat.Channel = moSatellites.Count + 1
                    loSat.Active = moUsedIDs.Contains(loSat.ID)
                    moSatellites.Add(loSat)
                End If
            Next
            If i_aFields(1) = i_aFields(2) Then
                RaiseEvent Satellite(Me, moSatellites.ToArray())
                moSatellites = New System.Collections.Generic.List(Of Satellite)
            End If
        End Sub

#End Region

    End Class

End Namespace
