' Stand-in for the OpenNETCF serial library (OpenNETCF.IO.Serial), which can't be had: the members
' this program uses, over System.IO.Ports.SerialPort. A port "COMn:" or "\$device\COMn" opens the
' device named by the environment variable COMn (e.g. COM3=/dev/ttyUSB0).
Namespace OpenNETCF.IO.Serial

    Public Enum BaudRates As Integer
        CBR_110 = 110
        CBR_300 = 300
        CBR_600 = 600
        CBR_1200 = 1200
        CBR_2400 = 2400
        CBR_4800 = 4800
        CBR_9600 = 9600
        CBR_14400 = 14400
        CBR_19200 = 19200
        CBR_38400 = 38400
        CBR_56000 = 56000
        CBR_57600 = 57600
        CBR_115200 = 115200
        CBR_128000 = 128000
        CBR_230400 = 230400
        CBR_256000 = 256000
        CBR_460800 = 460800
        CBR_921600 = 921600
    End Enum

    Public Enum Parity As Integer
        None = 0
        Odd = 1
        Even = 2
        Mark = 3
        Space = 4
    End Enum

    Public Enum StopBits As Integer
        One = 0
        OnePointFive = 1
        Two = 2
    End Enum

    Public Class PortSettings
        Public BaudRate As BaudRates = BaudRates.CBR_9600
        Public ByteSize As Byte = 8
        Public Parity As Parity = Parity.None
        Public StopBits As StopBits = StopBits.One
    End Class

    Public Class Port
        Implements System.IDisposable

        Public Settings As New PortSettings
        Private msPortName As String
        Private moSerial As System.IO.Ports.SerialPort

        Public Sub New(ByVal i_sPortName As String)
            msPortName = i_sPortName
        End Sub

        Public Function Open() As Boolean
            moSerial = OpenSerialPort(msPortName, Settings)
            Return True
        End Function

        Public ReadOnly Property InBufferCount() As Integer
            Get
                Return moSerial.BytesToRead
            End Get
        End Property

        Public ReadOnly Property Input() As Byte()
            Get
                Dim laBytes(moSerial.BytesToRead - 1) As Byte
                Dim lnRead As Integer = moSerial.Read(laBytes, 0, laBytes.Length)
                If lnRead < laBytes.Length Then ReDim Preserve laBytes(lnRead - 1)
                Return laBytes
            End Get
        End Property

        Public Sub Close()
            If moSerial IsNot Nothing Then moSerial.Close()
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            Close()
            moSerial = Nothing
        End Sub

        ''' <summary>
        ''' "COM3:" and "\$device\COM3" both name the device held in the environment variable COM3;
        ''' without it the name is tried as it stands.
        ''' </summary>
        Friend Shared Function DeviceName(ByVal i_sPortName As String) As String
            Dim lsName As String = i_sPortName.Replace("\$device\", "").TrimEnd(":"c).ToUpperInvariant()
            Dim lsDevice As String = System.Environment.GetEnvironmentVariable(lsName)
            If String.IsNullOrEmpty(lsDevice) Then Return i_sPortName
            Return lsDevice
        End Function

        Friend Shared Function OpenSerialPort(ByVal i_sPortName As String, ByVal i_oSettings As PortSettings) As System.IO.Ports.SerialPort
            Dim loSerial As New System.IO.Ports.SerialPort(DeviceName(i_sPortName))
            loSerial.BaudRate = i_oSettings.BaudRate
            loSerial.DataBits = i_oSettings.ByteSize
            ' The cast works because System.IO.Ports.Parity numbers None, Odd, Even, Mark and
            ' Space 0 to 4, the same values this enum uses.
            loSerial.Parity = CType(i_oSettings.Parity, System.IO.Ports.Parity)
            ' System.IO.Ports.StopBits numbers its members differently (One is 1, Two is 2,
            ' OnePointFive is 3), so these values are matched by name rather than cast.
            Select Case i_oSettings.StopBits
                Case StopBits.OnePointFive : loSerial.StopBits = System.IO.Ports.StopBits.OnePointFive
                Case StopBits.Two : loSerial.StopBits = System.IO.Ports.StopBits.Two
                Case Else : loSerial.StopBits = System.IO.Ports.StopBits.One
            End Select
            loSerial.ReadTimeout = 200
            loSerial.Open()
            Return loSerial
        End Function

    End Class

    ''' <summary>
    ''' The receiver's line, as the GPS reads it. Mono's SerialPort sets the modem lines when it opens
    ''' and fails on a pseudo-terminal, which has none; such a device is set raw and read and written
    ''' through libc instead.
    ''' </summary>
    Friend Class SerialDevice

        Private Structure PollFd
            Public fd As Integer
            Public events As Short
            Public revents As Short
        End Structure

        Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer) As Integer
        Private Declare Function poll Lib "libc" (ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer
        Private Declare Function read Lib "libc" (ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As System.IntPtr) As System.IntPtr
        Private Declare Function write Lib "libc" (ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As System.IntPtr) As System.IntPtr
        Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer
        Private Declare Function ioctl Lib "libc" (ByVal fd As Integer, ByVal request As Integer, ByRef value As Integer) As Integer
        Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios() As Byte) As Integer
        Private Declare Sub cfmakeraw Lib "libc" (ByVal termios() As Byte)
        Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal action As Integer, ByVal termios() As Byte) As Integer

        Private Const O_RDWR As Integer = 2
        Private Const O_NOCTTY As Integer = &H100
        Private Const O_NONBLOCK As Integer = &H800
        Private Const TIOCMGET As Integer = &H5415
        Private Const POLLIN As Short = 1
        Private Const EINTR As Integer = 4
        Private Const EAGAIN As Integer = 11

        Private moSerial As System.IO.Ports.SerialPort
        Private mnTerminal As Integer = -1

        Public Sub New(ByVal i_sPortName As String, ByVal i_oSettings As PortSettings)
            Dim lsDevice As String = Port.DeviceName(i_sPortName)
            Dim lnModemLines As Integer
            If System.IO.File.Exists(lsDevice) Then mnTerminal = open(lsDevice, O_RDWR Or O_NOCTTY Or O_NONBLOCK)
            ' A device that reports its modem lines is a serial line, for SerialPort.
            If mnTerminal >= 0 AndAlso ioctl(mnTerminal, TIOCMGET, lnModemLines) = 0 Then
                close(mnTerminal)
                mnTerminal = -1
            End If
            If mnTerminal < 0 Then
                moSerial = Port.OpenSerialPort(i_sPortName, i_oSettings)
            Else
                ' Raw, as SerialPort would set a serial line: no line editing, echo or translation.
                Dim laTermios(255) As Byte
                tcgetattr(mnTerminal, laTermios)
                cfmakeraw(laTermios)
                tcsetattr(mnTerminal, 0, laTermios)
            End If
        End Sub

        ''' <summary>
        ''' Waits up to 200 ms for bytes; TimeoutException when none came.
        ''' </summary>
        Public Function Read(ByVal i_aBuffer() As Byte) As Integer
            If moSerial IsNot Nothing Then Return moSerial.Read(i_aBuffer, 0, i_aBuffer.Length)
            Dim loPoll As New PollFd With {.fd = mnTerminal, .events = POLLIN}
            ' Nothing within 200 ms, or the wait was cut short by a signal: the caller tries again.
            If poll(loPoll, 1, 200) < 1 Then Throw New System.TimeoutException()
            Dim lnRead As Integer = read(mnTerminal, i_aBuffer, New System.IntPtr(i_aBuffer.Length)).ToInt32()
            Dim lnError As Integer = System.Runtime.InteropServices.Marshal.GetLastWin32Error()
            If lnRead < 0 AndAlso (lnError = EINTR OrElse lnError = EAGAIN) Then Throw New System.TimeoutException()
            If lnRead <= 0 Then Throw New System.IO.IOException("The device was closed.")
            Return lnRead
        End Function

        Public Sub Write(ByVal i_aBytes() As Byte)
            If moSerial IsNot Nothing Then
                moSerial.Write(i_aBytes, 0, i_aBytes.Length)
            ElseIf mnTerminal >= 0 Then
                write(mnTerminal, i_aBytes, New System.IntPtr(i_aBytes.Length))
            End If
        End Sub

        Public Sub Close()
            If moSerial IsNot Nothing Then moSerial.Close()
            If mnTerminal >= 0 Then close(mnTerminal)
            mnTerminal = -1
        End Sub

    End Class

End Namespace

' Stand-in for the OpenNETCF registry classes (OpenNETCF.Win32), handing on to Microsoft.Win32.
Namespace OpenNETCF.Win32

    Public Class Registry
        Public Shared ReadOnly LocalMachine As New RegistryKey(Microsoft.Win32.Registry.LocalMachine)
    End Class

    Public Class RegistryKey
        Implements System.IDisposable

        Private moKey As Microsoft.Win32.RegistryKey

        Friend Sub New(ByVal i_oKey As Microsoft.Win32.RegistryKey)
            moKey = i_oKey
        End Sub

        Public Function OpenSubKey(ByVal i_sName As String) As RegistryKey
            Dim loKey As Microsoft.Win32.RegistryKey = moKey.OpenSubKey(i_sName)
            If loKey Is Nothing Then Return Nothing
            Return New RegistryKey(loKey)
        End Function

        Public Function GetSubKeyNames() As String()
            Return moKey.GetSubKeyNames()
        End Function

        Public Function GetValue(ByVal i_sName As String) As Object
            Return moKey.GetValue(i_sName)
        End Function

        Public Sub Close()
            moKey.Close()
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
