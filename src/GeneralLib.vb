' Provides device helpers for a Compact Framework application on Windows CE: platform detection,
' SDK library selection, reboots, a single-instance check, native window control of forms, colour
' and function-key translation, byte reading and placeholder substitution. GetOSPlatform combines
' the platform-type string from SystemParametersInfo with the OS major and minor version. IsWinCE
' and CopyCommonPTSDKCommonFile branch on its result. AppPath returns the assembly folder with a
' trailing backslash, and file names are appended to it directly. The three form helpers get a
' native handle from GetFormHandle and act only when it is non-zero.
Option Explicit On 
Option Compare Binary
Imports Microsoft.WindowsCE.Forms
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Module GeneralLib

    'Error codes
    Private Const ERROR_ALREADY_EXISTS As Integer = 183
    'Window message
    Private Const SW_MINIMIZE As Integer = 6
    Private Const SW_RESTORE As Integer = 9
    Private Const SW_SHOW As Integer = 5
    ' Message Reference for GetSystemMetrics
    'message flag for GetSystemMetrics function
    Private Const SPI_GETPLATFORMTYPE As Integer = 257
    'message reference for SetSystemPowerState
    Private Const POWER_STATE_RESET As Integer = &H800000

    'Notes:  MS restricts apps.  Messages like SetSystemPowerState can't be used.  Can use
    '--       functions like PowerPolicyNotify which maintain the integrety of the system.

    'Platform information
    '   Platform |Major |Minor | id
    ' WM2000     3      0       1
    ' WM2003     4      20      1
    ' WM2003SE   4      21      1

    Enum Platform
        ''' <summary>
        ''' Members take the values 0 upward in this order. GetOSPlatform returns Unknown whenever
        ''' the string and version pair is not mapped, and it returns PocketPC2000 only from its
        ''' fallback branch.
        ''' </summary>
        PocketPC2000
        PocketPC2002
        PocketPC2003
        WindowsMobile5
        WindowsMobile6
        WinCE3
        WinCE4
        WinCE5
        Unknown
    End Enum
    'Connection Enumerations to connect interface to the CCD1
    Public Declare Function hhpConnect Lib "hhpImgrSdk" (ByVal connectType As Integer, _
                                               ByVal pStruct As IntPtr) As Integer

    'External Access
    'For Dead Key Trapping
    '   - FindWindow
    '   - ShowWindow
    '   - SetForegroundWindow
    Private Declare Function FindWindow Lib "CoreDll" Alias "FindWindow" _
                      (ByVal className As String, _
                       ByVal WindowsName As String) As IntPtr
    'Display controle
    Private Declare Function ShowWindow Lib "CoreDll" Alias "ShowWindow" _
                      (ByVal hwnd As IntPtr, _
                       ByVal nCmdShow As Integer) As Boolean

    Private Declare Function SetForegroundWindow Lib "CoreDll" Alias "SetForegroundWindow" _
                      (ByVal hwnd As IntPtr) As Boolean

    Private Declare Sub SwitchToThisWindow Lib "CoreDll" Alias "SwitchToThisWindow" _
                      (ByVal hwnd As IntPtr, _
                       ByVal fAltTab As Boolean)

    'Get system metrics
    Private Declare Function SystemParametersInfo Lib "CoreDll" Alias "SystemParametersInfo" _
                    (ByVal uiAction As Int32, _
                     ByVal uiParam As Int32, _
                     ByVal pvParam As String, _
                     ByVal fWinIni As Int32) As Int32
    'Mutex
    Public Declare Function CreateMutex Lib "CoreDll" Alias "CreateMutex" _
                    (ByRef lpMutexAttributes As Integer, _
                     ByVal bInitiaOwner As Integer, _
                     ByVal lpName As String) As Integer
    Public Declare Function GetLastError Lib "CoreDll" Alias "GetLastError" _
                        () As Integer
    'Warm/Cold boots
    Private Declare Function SetSystemPowerState Lib "coredll.dll" _
    Alias "SetSystemPowerState" _
    (ByVal psState() As Char, _
    ByVal StateFlags As Integer, _
    ByVal Options As Integer) As Integer

    ''' <summary>
    ''' Returns True if PtxSdkCommon.dll is already in the application folder or was copied there
    ''' from the variant for the detected platform. Returns False after a message box when no
    ''' variant exists or the copy throws.
    ''' </summary>
    Public Function CopyCommonPTSDKCommonFile() As Boolean
        Dim lsSourceName As String = AppPath() & "PtxSdkCommon.dll"
        Dim lsFile As String = ""

        ' An existing file is left as it is, so a variant is copied at most once and never
        ' overwrites it.
        If IO.File.Exists(lsSourceName) Then
            Return True
        End If

        'Check for the operating system
        Select Case GetOSPlatform()
            Case Platform.PocketPC2003
                lsFile = GeneralLib.AppPath() & "PtxSdkCommonWM2003.dll"
            Case Platform.WinCE4
                lsFile = GeneralLib.AppPath() & "PtxSdkCommonWinCE4.dll"
            Case Platform.WinCE5
                lsFile = GeneralLib.AppPath() & "PtxSdkCommonWinCE5.dll"
            Case Platform.WindowsMobile5
                lsFile = GeneralLib.AppPath() & "PtxSdkCommonWM5.dll"
            Case Platform.WindowsMobile6
                lsFile = GeneralLib.AppPath() & "PtxSdkCommonWM6.dll"
        End Select
        'Verifly the file
        If Not IO.File.Exists(lsFile) Then
            MsgBox("OS not supported")
            Return False
        End If
        Try
            ' The copy does not overwrite, which is acceptable because the target was just found
            ' absent.
            IO.File.Copy(lsFile, lsSourceName)
        Catch ex As Exception
            MsgBox("Error coping SDK: " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    Public Sub ColdBoot()
        Dim lsBootType As String = "ResetCold" 'Could be "Hive", "ResetCold" (user prof), "ResetClean" (device type definition registry)

        ' The power-state name is passed as a character array with no flags, so the state is
        ' chosen by name. WarmBoot instead passes no name and selects the state by flag.
        Dim lacSystemState() As Char = lsBootType.ToCharArray()

        SetSystemPowerState(lacSystemState, 0, 0)
    End Sub

    Public Sub WarmBoot()
        SetSystemPowerState(Nothing, POWER_STATE_RESET, 0)
    End Sub

    ''' <summary>
    ''' True only for WinCE3, WinCE4 and WinCE5. Every PocketPC or Windows Mobile value and Unknown
    ''' give False.
    ''' </summary>
    Public Function IsWinCE() As Boolean
        Select Case GetOSPlatform()
            Case Platform.WinCE3, Platform.WinCE4, Platform.WinCE5
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Maps the platform-type string and the OS version to a Platform value. For example,
    ''' "PocketPC" with version 5.1 gives WindowsMobile5, and "PocketPC" with version 5.2 gives
    ''' WindowsMobile6. A failed query leaves the string empty, so only the fallback branch, keyed
    ''' on major version, can match.
    ''' </summary>
    Public Function GetOSPlatform() As Platform
        Dim loPlatFormID As OperatingSystem = System.Environment.OSVersion()
        Dim lnRet As Int32 'ret code from call to SystemParametersInfo
        Dim lcChar As Char
        ' The buffer of spaces gives SystemParametersInfo room for the name, and its length is
        ' passed as the capacity.
        Dim lsBuff As String = "                                   "
        Dim lsPlatForm As String = ""

        'Get the BuildString
        lnRet = SystemParametersInfo(SPI_GETPLATFORMTYPE, lsBuff.Length, lsBuff, 0)

        'The PocketPC and Windows CE for Emdedded OSs
        'both return PocketPC and WinCE.
        'Windows Desktop returns Win32NT.

        'make sure the call worked
        If lnRet Then
            ' Copies characters up to the first null so that the terminator and the spaces after
            ' it are not part of the compared name.
            For Each lcChar In lsBuff
                If lcChar = Chr(0) Then Exit For
                If Asc(lcChar) = 0 Then Exit For
                lsPlatForm = lsPlatForm & lcChar
            Next
        End If

        Select Case lsPlatForm
            Case "PocketPC"
                Select Case loPlatFormID.Version.Major
                    Case 3
                        Return Platform.PocketPC2002
                    Case 4
                        Return Platform.PocketPC2003
                    Case 5
                        Select Case loPlatFormID.Version.Minor
                            Case 1
                                Return Platform.WindowsMobile5
                            Case Else
                                Return Platform.WindowsMobile6
                        End Select
                    Case Else
                        ' The unmatched major version is shown to the user before Unknown is
                        ' returned.
                        MsgBox(loPlatFormID.Version.Major)
                        Return Platform.Unknown
                End Select
            Case "WinCE"
                Select Case loPlatFormID.Version.Major
                    Case 3
                        Return Platform.WinCE3
                    Case 4
                        Return Platform.WinCE4
                    Case 5
                        Return Platform.WinCE5
                    Case Else
                        Return Platform.Unknown
                End Select
            ' This platform string is treated like plain WinCE for major versions 3 and 4.
            Case "PXA255" 'Fix a bug in WM2000 SE-O2
                Select Case loPlatFormID.Version.Major
                    Case 3
                        Return Platform.WinCE3
                    Case 4
                        Return Platform.WinCE4
                    Case Else
                        Return Platform.Unknown
                End Select
            ' Only major version 5 is mapped for this string. Any other version leaves the Select
            ' and reaches the final Unknown.
            Case "BOHICA"
                Select Case loPlatFormID.Version.Major
                    Case 5
                        Return Platform.WinCE5
                    Case Else
                        'Do nothing
                End Select
            ' This branch covers an empty or unrecognised string. Major 3 gives PocketPC2000,
            ' major 5 gives WinCE5, and any other major falls through to Unknown.
            Case Else
                Select Case loPlatFormID.Version.Major
                    Case 3
                        Return Platform.PocketPC2000
                    Case 5
                        Return Platform.WinCE5
                    Case Else
                        'Do nothing
                End Select
        End Select

        'Di not recognise the OS
        Return Platform.Unknown
    End Function

    Public Function AppVersionNumber() As String
        Return Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Function

    Public Function AppVersionNumber(ByVal i_nNumberPlaces As Integer) As String
        Dim lsTemp As String = Assembly.GetExecutingAssembly().GetName().Version.ToString()
        Dim laWork() As String
        Dim lnCnt As Integer
        Dim lsRet As String

        laWork = lsTemp.Split(".")
        lsRet = laWork(0)
        For lnCnt = 1 To i_nNumberPlaces - 1
            lsRet &= "." & laWork(lnCnt)
        Next

        Return lsRet
    End Function

    Public Function AppPath() As String
        Dim lsPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        ' The trailing separator lets callers append a bare file name.
        If Not lsPath.EndsWith("\") Then lsPath &= "\"
        Return lsPath
    End Function

    ''' <summary>
    ''' Creates an initially owned named mutex and reports whether the name already existed, which
    ''' means another process holding the same ID created it first. The handle is not closed here,
    ''' so the name stays registered while this process runs.
    ''' </summary>
    Public Function AppIsAlreadyRunning(ByVal i_sUniqID As String) As Boolean
        Dim lnSecurity As Integer = 0
        'Create a MUTEX return if it already exists
        CreateMutex(lnSecurity, 1, i_sUniqID)
        ' The last error is the one the runtime kept from CreateMutex itself, as a separate call
        ' to GetLastError may see it replaced.
        If Marshal.GetLastWin32Error() = ERROR_ALREADY_EXISTS Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Briefly retitles the form to a distinctive caption so FindWindow can match it by window
    ''' name, then restores the old title. Returns whatever FindWindow gives, which is zero when no
    ''' window matches.
    ''' </summary>
    Public Function GetFormHandle(ByVal i_oForm As Form) As IntPtr
        Dim lsTemp As String = i_oForm.Text
        Dim lsFormHandle As IntPtr

        'Add a digest string to the begining of the title text
        i_oForm.Text = "jtk![MinimizeForm]abc123"
        'Get the windows handle of for for munipulation
        lsFormHandle = FindWindow(Nothing, i_oForm.Text)
        'Change the name back to what it was before we messed it up
        i_oForm.Text = lsTemp

        Return lsFormHandle
    End Function

    Public Sub FormMinimize(ByVal i_oForm As Form)
        Dim lsFormHandle As IntPtr = GetFormHandle(i_oForm)
        'Minimize the Application without disturbing the contents
        If lsFormHandle.ToInt32() <> 0 Then
            ' 0 is SW_HIDE in the Windows API, so the window is hidden rather than minimised to a
            ' button. FormRestore with SW_RESTORE shows it again.
            ShowWindow(lsFormHandle, 0)
        End If
    End Sub

    Public Sub FormRestore(ByVal i_oForm As Form)
        Dim lsFormHandle As IntPtr = GetFormHandle(i_oForm)
        'Restore the Application without disturbing the contents
        If lsFormHandle.ToInt32() <> 0 Then
            ShowWindow(lsFormHandle, SW_RESTORE)
        End If
    End Sub

    Public Sub FormToTop(ByVal i_oForm As Form)
        Dim lsFormHandle As IntPtr = GetFormHandle(i_oForm)
        'Bring the form to the top
        If lsFormHandle.ToInt32() <> 0 Then
            SetForegroundWindow(lsFormHandle)
        End If
    End Sub

    ''' <summary>
    ''' Matches seven colour names without regard to case. Any other six-character text is read as
    ''' RRGGBB hex, so "ff8000" gives (255, 128, 0). All other lengths give Silver. Six characters
    ''' that are not hex make CInt throw InvalidCastException.
    ''' </summary>
    Public Function TranslateColor(ByVal i_sColorName As String) As Color
        Dim lsAttributeName As String = i_sColorName.ToLower()

        Select Case lsAttributeName
            Case "white"
                Return Color.White
            Case "yellow"
                Return Color.Yellow
            Case "red"
                Return Color.Red
            Case "blue"
                Return Color.Blue
            Case "black"
                Return Color.Black
            Case "green"
                Return Color.Green
            Case "orange"
                Return Color.Orange
            Case Else
                If lsAttributeName.Length = 6 Then
                    Return Color.FromArgb(CInt("&h" & lsAttributeName.Substring(0, 2)), _
                                          CInt("&h" & lsAttributeName.Substring(2, 2)), _
                                          CInt("&h" & lsAttributeName.Substring(4, 2)))
                Else
                    Return Color.Silver
                End If

        End Select
    End Function

    ''' <summary>
    ''' Turns Keys.F1 to Keys.F24 (112 to 135) into 1 to 24, and codes 240 to 245 into 25 to 30. For
    ''' example, Keys.F5 (116) gives 5 and 242 gives 27. Anything else gives -1.
    ''' </summary>
    Public Function ConvertSystemKeyToFKey(ByVal i_nKeyValue As Integer) As Integer
        If i_nKeyValue >= Keys.F1 And i_nKeyValue <= Keys.F24 Then
            Return i_nKeyValue - Keys.F1 + 1
        ElseIf i_nKeyValue >= 240 And i_nKeyValue <= 245 Then
            Return i_nKeyValue - 240 + 25
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Inverse of ConvertSystemKeyToFKey, so 5 gives 116 and 27 gives 242. Out-of-range numbers
    ''' give Keys.F1 rather than a failure value.
    ''' </summary>
    Public Function ConvertSystemKeyFromFKey(ByVal i_nKeyValue As Integer) As Integer
        If i_nKeyValue >= 1 And i_nKeyValue <= 24 Then
            Return i_nKeyValue - 1 + Keys.F1
        ElseIf i_nKeyValue >= 25 And i_nKeyValue <= 30 Then
            Return i_nKeyValue - 25 + 240
        Else
            Return Keys.F1
        End If
    End Function

    ''' <summary>
    ''' Reads from the stream's current position to its end, one byte per character through Chr,
    ''' which uses the system ANSI code page for bytes above 127. Returns Nothing instead of an
    ''' empty string when no bytes remain.
    ''' </summary>
    Public Function ReadToEndBinaryReader(ByVal i_oFile As BinaryReader) As String
        Dim lsContent As String = ""
        Dim laContent As Byte

        While i_oFile.BaseStream.Position <> i_oFile.BaseStream.Length
            'Reading one character from file
            laContent = i_oFile.ReadByte()

            lsContent += Chr(laContent)
        End While

        'Get the content of file
        If lsContent = "" Then
            Return Nothing
        Else
            Return lsContent
        End If
    End Function

    ''' <summary>
    ''' Replaces every "[!name" tag, up to its next "]", with i_sValue. One character after the name
    ''' is skipped, and any number after it is a width that left-pads the value with i_cFiller. For
    ''' example, "ID:[!NUM%5]" with value "42" and filler "0" gives "ID:00042".
    ''' </summary>
    Public Function ReplaceVariable(ByVal i_sFile As String, ByVal i_sVariable As String, ByVal i_sValue As String, ByVal i_cFiller As Char) As String
        Dim lnLength As Integer 'Lenght of variable
        Dim lnSize As Integer
        Dim lsSize As String

        Dim lsTemp2 As String
        Dim lsTemp1 As String
        Dim lsVariable As String = "[!" & i_sVariable

        Dim lnStart As Integer = InStr(1, i_sFile, lsVariable)
        Dim lnEnd As Integer

        Dim lsReplacement As String

        While lnStart > 0
            lsReplacement = i_sValue

            'Computing the lenght of replacement string
            lnEnd = InStr(lnStart, i_sFile, "]")
            ' With no closing bracket, this tag and any later ones are left unchanged.
            If lnEnd <= 0 Then Exit While

            'Computing the length of string to be replaced
            lnLength = lnEnd - (lnStart + lsVariable.Length + 1) 'Size of variable [!%s%]
            ' InStr positions are 1-based and Substring is 0-based, so this start skips the one
            ' separator character after the name. For "[!NUM%5]" at position 4, it reads the
            ' single character "5".
            If lnLength > 0 Then
                lsSize = i_sFile.Substring(lnStart + lsVariable.Length(), lnLength)
                If IsNumeric(lsSize) Then
                    lnSize = CInt(lsSize)
                    ' A value already as long as the width, or longer, is inserted whole and is
                    ' not truncated. A non-numeric width leaves the value unpadded.
                    If (lnSize - lsReplacement.Length) > 0 Then
                        lsReplacement = New String(i_cFiller, lnSize - lsReplacement.Length) & lsReplacement
                    End If
                End If
            End If

            ' Text before the 1-based tag start is kept. The 0-based lnEnd drops everything
            ' through the closing bracket.
            lsTemp1 = i_sFile.Substring(0, lnStart - 1)
            lsTemp2 = i_sFile.Substring(lnEnd)
            i_sFile = lsTemp1 & lsReplacement & lsTemp2
            ' The search resumes just past the inserted value in the rewritten text.
            lnStart = InStr(lnStart + lsReplacement.Length, i_sFile, lsVariable)
        End While

        Return i_sFile
    End Function

End Module
