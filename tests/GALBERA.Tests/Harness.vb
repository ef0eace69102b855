Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Shared helpers: settings file, waiting, and the export folder.
''' </summary>
Public Module Harness

    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(GALBERA_Main).Assembly.Location)
    Public ReadOnly SettingsFile As String = Path.Combine(AppDir, "GALBERA.txt")
    ' GetExportLocation picks \Flash Disk when it exists; MONO_IOMAP maps it to /Flash Disk.
    Public ReadOnly ExportDir As String = "/Flash Disk"

    Public Sub WriteSettings(ByVal ParamArray i_aLines() As String)
        File.WriteAllLines(SettingsFile, {"[Settings]"}.Concat(i_aLines))
    End Sub

    Public Function WaitFor(ByVal i_fCondition As Func(Of Boolean), Optional ByVal i_nSeconds As Integer = 10) As Boolean
        Dim ldEnd As Date = Now.AddSeconds(i_nSeconds)
        Do Until i_fCondition()
            If Now > ldEnd Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' An empty export folder, so each test sees only the files it made.
    ''' </summary>
    Public Sub ClearExportDir()
        Directory.CreateDirectory(ExportDir)
        For Each lsFile As String In Directory.GetFiles(ExportDir)
            File.Delete(lsFile)
        Next
    End Sub

    Public Function ExportFiles(ByVal i_sPattern As String) As String()
        Return Directory.GetFiles(ExportDir, i_sPattern)
    End Function

    ''' <summary>
    ''' Reads a file the program may be writing: Mono keeps Windows' sharing rules within a process,
    ''' so a plain read would make the program's next write fail.
    ''' </summary>
    Public Function ReadLines(ByVal i_sFile As String) As String()
        Using loReader As New StreamReader(New FileStream(i_sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete))
            Return loReader.ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.None).Reverse().SkipWhile(Function(l) l = "").Reverse().ToArray()
        End Using
    End Function

    Public Function GetField(ByVal i_oObject As Object, ByVal i_sName As String) As Object
        Return i_oObject.GetType().GetField(i_sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(i_oObject)
    End Function

End Module

''' <summary>
''' The program's main form on a UI thread of its own, driven as a user would.
''' </summary>
Public Class AppHost
    Implements IDisposable

    Public Form As GALBERA_Main
    Private moThread As Thread
    Private moPosted As New List(Of IAsyncResult)

    Public Sub New()
        moThread = New Thread(Sub()
                                  Form = New GALBERA_Main()
                                  Application.Run(Form)
                              End Sub)
        moThread.SetApartmentState(ApartmentState.STA)
        moThread.Start()
        Assert.True(WaitFor(Function() Form IsNot Nothing AndAlso Form.IsHandleCreated))
        ' GALBERA_Main_Load sets the title and starts tmrLayout, which lays out the form and sets the
        ' default view once, then turns itself off.
        Assert.True(WaitFor(Function() UI(Function() Form.Text <> "" AndAlso Not Form.tmrLayout.Enabled)))
    End Sub

    Public Function UI(Of T)(ByVal i_fFunction As Func(Of T)) As T
        Return CType(Form.Invoke(i_fFunction), T)
    End Function

    Public Sub UI(ByVal i_oAction As Action)
        Form.Invoke(i_oAction)
    End Sub

    ''' <summary>
    ''' For a click that opens a modal dialog: queued, so the test thread goes on.
    ''' </summary>
    Public Sub Post(ByVal i_oAction As Action)
        moPosted.Add(Form.BeginInvoke(i_oAction))
    End Sub

    Public Function Dialog(Of T As Form)() As T
        Dim loForm As T = Nothing
        Assert.True(WaitFor(Function()
                                ' A dialog closed just before may linger in OpenForms until it is destroyed.
                                loForm = UI(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) Not f.IsDisposed AndAlso f.Visible))
                                Return loForm IsNot Nothing
                            End Function), "no " & GetType(T).Name)
        Return loForm
    End Function

    ''' <summary>
    ''' Waits until every click posted has returned, dialogs and all.
    ''' </summary>
    Public Sub WaitClosed()
        Assert.True(WaitFor(Function() moPosted.All(Function(r) r.IsCompleted)))
        moPosted.Clear()
    End Sub

    ''' <summary>
    ''' Waits for a message box, closes it and returns its text.
    ''' </summary>
    Public Function MessageBoxText() As String
        Dim loBox As Form = Nothing
        Assert.True(WaitFor(Function()
                                loBox = UI(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm"))
                                Return loBox IsNot Nothing
                            End Function), "no message box")
        Dim lsText As String = CStr(GetField(loBox, "msgbox_text"))
        Dim laButtons() As Button = CType(GetField(loBox, "buttons"), Button())
        UI(Sub() laButtons.First(Function(b) b IsNot Nothing).PerformClick())
        Return lsText
    End Function

    Public Function Log() As String()
        Return UI(Function() Form.lstLog.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
    End Function

    Public Function WaitLog(ByVal i_sText As String, Optional ByVal i_nSeconds As Integer = 10) As Boolean
        Return WaitFor(Function() Log().Any(Function(l) l.Contains(i_sText)), i_nSeconds)
    End Function

    Public Function WaitText(ByVal i_oControl As Control, ByVal i_sText As String, Optional ByVal i_nSeconds As Integer = 10) As Boolean
        Return WaitFor(Function() UI(Function() i_oControl.Text) = i_sText, i_nSeconds)
    End Function

    ''' <summary>
    ''' Start, once the port is open and read.
    ''' </summary>
    Public Function StartGps() As Boolean
        Dim lnRunning As Integer = Log().Count(Function(l) l = "GpsCommState:Running")
        UI(Sub() Form.cmdGPSStartStop.PerformClick())
        Return WaitFor(Function() Log().Count(Function(l) l = "GpsCommState:Running") > lnRunning)
    End Function

    ''' <summary>
    ''' File > Exit, as a user closes the program.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If moThread.IsAlive Then
            WaitFor(Function() moPosted.All(Function(r) r.IsCompleted))
            Post(Sub() Form.mnuExit.PerformClick())
            Assert.True(moThread.Join(20000), "the program did not close")
        End If
    End Sub

End Class

''' <summary>
''' A GPS receiver stand-in: a socat pseudo-terminal pair, one end handed to the program as COMn,
''' the other written and read here as the receiver would.
''' </summary>
Public Class Receiver
    Implements IDisposable

    Private moSocat As Process
    Private moOut As FileStream
    Private moReceived As New Concurrent.BlockingCollection(Of Byte)

    Public Sub New(ByVal i_nPort As Integer)
        Dim lsApp As String = "/tmp/galbera-com" & i_nPort
        Dim lsDevice As String = "/tmp/galbera-gps" & i_nPort
        File.Delete(lsApp)
        File.Delete(lsDevice)
        moSocat = Process.Start("socat", "pty,raw,echo=0,link=" & lsApp & " pty,raw,echo=0,link=" & lsDevice)
        Assert.True(WaitFor(Function() File.Exists(lsApp) AndAlso File.Exists(lsDevice)))
        Environment.SetEnvironmentVariable("COM" & i_nPort, lsApp)
        ' A pseudo-terminal has no modem lines, which Mono's SerialPort needs: it is used as a file.
        moOut = New FileStream(lsDevice, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim loIn As New FileStream(lsDevice, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim loReader As New Thread(Sub()
                                       Try
                                           Dim lnByte As Integer = loIn.ReadByte()
                                           Do While lnByte >= 0
                                               moReceived.Add(CByte(lnByte))
                                               lnByte = loIn.ReadByte()
                                           Loop
                                       Catch ex As Exception
                                       End Try
                                   End Sub)
        loReader.IsBackground = True
        loReader.Start()
    End Sub

    ''' <summary>
    ''' Sends "$BODY*hh" with its checksum.
    ''' </summary>
    Public Sub Send(ByVal i_sBody As String)
        SendBytes(System.Text.Encoding.ASCII.GetBytes("$" & i_sBody & "*" & Checksum(i_sBody) & vbCrLf))
    End Sub

    Public Shared Function Checksum(ByVal i_sBody As String) As String
        Dim lnSum As Integer = 0
        For Each lcChar As Char In i_sBody
            lnSum = lnSum Xor AscW(lcChar)
        Next
        Return lnSum.ToString("X2")
    End Function

    Public Sub SendBytes(ByVal i_aBytes() As Byte)
        moOut.Write(i_aBytes, 0, i_aBytes.Length)
        moOut.Flush()
    End Sub

    Public Shared Function ToNmea(ByVal i_dDegrees As Double, ByVal i_bolLatitude As Boolean) As String
        Dim ldAbs As Double = Math.Abs(i_dDegrees)
        Dim lnDeg As Integer = CInt(Math.Floor(ldAbs))
        Dim lsHemi As String = If(i_bolLatitude, If(i_dDegrees < 0, "S", "N"), If(i_dDegrees < 0, "W", "E"))
        Return lnDeg.ToString(If(i_bolLatitude, "00", "000")) & ((ldAbs - lnDeg) * 60).ToString("00.0000", Globalization.CultureInfo.InvariantCulture) & "," & lsHemi
    End Function

    ''' <summary>
    ''' One cycle of a receiver with a fix: RMC, GGA, GSA, GSV (satellites 5, 12 and 20, the first
    ''' two used) and VTG.
    ''' </summary>
    Public Sub Fix(ByVal i_dLat As Double, ByVal i_dLong As Double, Optional ByVal i_dAlt As Double = 100, Optional ByVal i_nQuality As Integer = 1, _
                   Optional ByVal i_sStatus As String = "A", Optional ByVal i_dKnots As Double = 10, Optional ByVal i_dCourse As Double = 90)
        Dim lsPos As String = ToNmea(i_dLat, True) & "," & ToNmea(i_dLong, False)
        Dim loInv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Send("GPRMC,123519," & i_sStatus & "," & lsPos & "," & i_dKnots.ToString(loInv) & "," & i_dCourse.ToString(loInv) & ",230394,003.1,W")
        Send("GPGGA,123519," & lsPos & "," & i_nQuality & ",08,0.9," & i_dAlt.ToString(loInv) & ",M,46.9,M,,")
        Send("GPGSA,A,3,05,12,,,,,,,,,,,2.5,1.3,2.1")
        Send("GPGSV,1,1,03,05,45,090,42,12,10,180,30,20,80,270,00")
        Send("GPVTG," & i_dCourse.ToString(loInv) & ",T,,M," & i_dKnots.ToString(loInv) & ",N,0,K")
    End Sub

    ''' <summary>
    ''' Everything the program has written to the receiver within the time given.
    ''' </summary>
    Public Function Received(Optional ByVal i_nMilliseconds As Integer = 1500) As Byte()
        Dim loBytes As New List(Of Byte)
        Dim lbyByte As Byte
        Dim ldEnd As Date = Now.AddMilliseconds(i_nMilliseconds)
        Do While moReceived.TryTake(lbyByte, CInt(Math.Max(0, (ldEnd - Now).TotalMilliseconds)))
            loBytes.Add(lbyByte)
        Loop
        Return loBytes.ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moOut.Close()
        If Not moSocat.HasExited Then moSocat.Kill()
        moSocat.WaitForExit()
    End Sub

End Class
