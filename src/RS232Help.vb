''' <summary>
''' Provides item classes that fill a ComboBox or any IList with serial settings (port, baud rate,
''' parity, data bits, stop bits), plus a second module that lists active COM drivers from the
''' registry through OpenNETCF. Each settings class works the same way. Fill clears the list and
''' adds one object per allowed value, and its ComboBox overload also picks a default index.
''' GetIndexByValue scans the list for the item whose Value matches. FillAndSetIndexByValue runs
''' Fill and then the lookup, so a stored setting replaces the default. The combo shows each item's
''' ToString, while code reads the setting back through Value.
''' </summary>
Module RS232Help

    Public Class Port
        ''' <summary>
        ''' Port number; any negative value means no port, and then both Value and ToString return
        ''' "NONE".
        ''' </summary>
        Private pnPort As Integer
        Public pbolShowCOMInName As Boolean = False 'If true, then add COM; to name

        Public Sub New(ByVal i_nPort As Integer, Optional ByVal bolShowCom As Boolean = False)
            pnPort = i_nPort
            pbolShowCOMInName = bolShowCom

        End Sub

        ''' <summary>
        ''' Name used for matching, for example 3 gives "COM3:"; it ignores pbolShowCOMInName, so
        ''' GetIndexByValue compares in this form whatever the display setting.
        ''' </summary>
        Public ReadOnly Property Value As String
            Get
                If pnPort >= 0 Then
                    Value = "COM" & pnPort & ":"
                Else
                    Value = "NONE"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Text shown in a bound list: with the flag set port 3 shows "COM3:", otherwise just "3",
        ''' the Integer being converted to a string on assignment.
        ''' </summary>
        Public Overloads Overrides Function ToString() As String

            If pnPort >= 0 Then
                If pbolShowCOMInName Then
                    ToString = Me.Value
                Else
                    ToString = pnPort
                End If
            Else
                ToString = "NONE"
            End If

        End Function

        ''' <summary>
        ''' Clears the list, then adds in order the optional NONE entry (port -1), the optional COM0
        ''' entry and ports 1 to 30, so with both options on the list holds 32 items and index 0 is
        ''' NONE.
        ''' </summary>
        Public Shared Sub Fill(ByVal io_lPorts As IList, Optional ByVal i_bolShowCom As Boolean = False, Optional ByVal i_bolShowNone As Boolean = False, Optional ByVal i_bolAllowCom0 As Boolean = False)

            io_lPorts.Clear()
            If i_bolShowNone Then
                io_lPorts.Add(New Port(-1, i_bolShowCom))
            End If

            If i_bolAllowCom0 Then
                io_lPorts.Add(New Port(0, i_bolShowCom))
            End If

            For i = 1 To 30
                io_lPorts.Add(New Port(i, i_bolShowCom))
            Next
        End Sub

        ''' <summary>
        ''' Index 0 after filling is NONE when i_bolShowNone is set, COM0 when only i_bolAllowCom0
        ''' is set, and COM1 otherwise.
        ''' </summary>
        Public Shared Sub Fill(ByVal io_cboPorts As ComboBox, Optional ByVal i_bolShowCom As Boolean = False, Optional ByVal i_bolShowNone As Boolean = False, Optional ByVal i_bolAllowCom0 As Boolean = False)
            Fill(io_cboPorts.Items, i_bolShowCom, i_bolShowNone, i_bolAllowCom0)
            io_cboPorts.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Linear search by Value, so i_sValue must be in the "COM3:" form; returns the first match
        ''' or -1. Every item must be a Port, because each is converted to Port before comparing.
        ''' </summary>
        Public Shared Function GetIndexByValue(ByVal i_oList As IList, ByVal i_sValue As String) As Integer
            Dim oPort As Port
            Dim i As Integer

            For i = 0 To i_oList.Count - 1
                oPort = i_oList.Item(i)
                If oPort.Value = i_sValue Then Return i
            Next

            Return -1
        End Function

        ''' <summary>
        ''' A value not in the list yields -1, which leaves the combo with no selection.
        ''' </summary>
        Public Shared Sub SetIndexByValue(ByVal io_cboData As ComboBox, ByVal i_sValue As String)
            io_cboData.SelectedIndex = GetIndexByValue(io_cboData.Items, i_sValue)
        End Sub

        ''' <summary>
        ''' Fill must run first because it clears the items and selects index 0; the lookup then
        ''' replaces that default, or clears the selection when i_sValue is not found.
        ''' </summary>
        Public Shared Sub FillAndSetIndexByValue(ByVal io_cboData As ComboBox, ByVal i_sValue As String, Optional ByVal i_bolShouldShowCom As Boolean = False, Optional ByVal i_bolShowNONE As Boolean = False, Optional ByVal i_bolAllowCom0 As Boolean = False)
            Call Fill(io_cboData, i_bolShouldShowCom, i_bolShowNONE, i_bolAllowCom0)
            Call SetIndexByValue(io_cboData, i_sValue)
        End Sub

    End Class

    Partial Public Class Buad
        ''' <summary>
        ''' Rate held as Integer while the constructor and Value use Long; CInt narrows it on the
        ''' way in and Value widens it back.
        ''' </summary>
        Private pnBaud As Integer

        Public Sub New(ByVal i_nBaud As Long)
            pnBaud = CInt(i_nBaud)
        End Sub

        Public ReadOnly Property value() As Long
            Get
                Return pnBaud
            End Get
        End Property

        Public Overloads Overrides Function ToString() As String
            Return pnBaud
        End Function

        ''' <summary>
        ''' Clears the list and adds 18 fixed rates in ascending order, from 110 to 921600.
        ''' </summary>
        Public Shared Sub Fill(ByVal io_lBauds As IList)

            io_lBauds.Clear()
            io_lBauds.Add(New Buad(110))
            io_lBauds.Add(New Buad(300))
            io_lBauds.Add(New Buad(600))
            io_lBauds.Add(New Buad(1200))
            io_lBauds.Add(New Buad(2400))
            io_lBauds.Add(New Buad(4800))
            io_lBauds.Add(New Buad(9600))
            io_lBauds.Add(New Buad(14400))
            io_lBauds.Add(New Buad(19200))
            io_lBauds.Add(New Buad(38400))
            io_lBauds.Add(New Buad(56000))
            io_lBauds.Add(New Buad(57600))
            io_lBauds.Add(New Buad(115200))
            io_lBauds.Add(New Buad(128000))
            io_lBauds.Add(New Buad(230400))
            io_lBauds.Add(New Buad(256000))
            io_lBauds.Add(New Buad(460800))
            io_lBauds.Add(New Buad(921600))

        End Sub

        ''' <summary>
        ''' Index 6 is 9600, the seventh rate added by Fill, so that is the default selection.
        ''' </summary>
        Public Shared Sub Fill(ByVal io_cboBauds As ComboBox)
            Fill(io_cboBauds.Items)
            io_cboBauds.SelectedIndex = 6
        End Sub

        ''' <summary>
        ''' Returns the index of the first rate equal to i_nValue, or -1 for a rate not in the list,
        ''' such as 250000.
        ''' </summary>
        Public Shared Function GetIndexByValue(ByVal i_oList As IList, ByVal i_nValue As Long) As Integer
            Dim oBuad As Buad
            Dim i As Integer

            For i = 0 To i_oList.Count - 1
                oBuad = i_oList.Item(i)
                If oBuad.value = i_nValue Then Return i
            Next

            Return -1
        End Function

        Public Shared Sub SetIndexByValue(ByVal io_cboBaud As ComboBox, ByVal i_nValue As Long)
            io_cboBaud.SelectedIndex = GetIndexByValue(io_cboBaud.Items, i_nValue)
        End Sub

        ''' <summary>
        ''' Fill comes before the lookup, so a stored rate found in the list replaces the 9600
        ''' default and one not found clears the selection.
        ''' </summary>
        Public Shared Sub FillAndSetIndexByValue(ByVal io_cboBaud As ComboBox, ByVal i_lValue As Long)
            Call Fill(io_cboBaud)
            Call SetIndexByValue(io_cboBaud, i_lValue)
        End Sub

    End Class

    Public Class Parity
        ''' <summary>
        ''' Parity ID in the 0 to 4 range listed below; ToString turns it into the matching name.
        ''' </summary>
        Public peParity As Integer
        'Name  ID  Description 
        '------------------
        'None  0   No parity check.
        'Odd   1   Sets the parity bit so that the count of bits set is an odd number.
        'Even  2   Sets the parity bit so that the count of bits set is an even number.
        'Mark  3   Leaves the parity bit set to 1.
        'Space 4   Leaves the parity bit set to 0.
        Public Sub New(ByVal i_eParity As Integer)
            peParity = i_eParity
        End Sub

        ''' <summary>
        ''' An ID outside 0 to 4 displays as an empty string.
        ''' </summary>
        Public Overloads Overrides Function ToString() As String

            Select Case peParity
                Case 0
                    Return "None"
                Case 1
                    Return "Odd"
                Case 2
                    Return "Even"
                Case 3
                    Return "Mark"
                Case 4
                    Return "Space"
                Case Else
                    Return ""
            End Select

        End Function

        Public ReadOnly Property Value() As Integer
            Get
                Return peParity
            End Get
        End Property

        ''' <summary>
        ''' Adds one item per ID from 0 to 4, so after a plain Fill each item's list index equals
        ''' its parity ID.
        ''' </summary>
        Public Shared Sub Fill(ByVal io_lParity As IList)
            Dim i As Integer
            io_lParity.Clear()
            For i = 0 To 4
                io_lParity.Add(New Parity(i))
            Next
        End Sub

        Public Shared Sub Fill(ByVal io_cboParity As ComboBox)
            Fill(io_cboParity.Items)
            ' Default is ID 0, None.
            io_cboParity.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Matches on the numeric ID, not the shown name; for example 2 finds the "Even" item.
        ''' </summary>
        Public Shared Function GetIndexByValue(ByVal i_oList As IList, ByVal i_nValue As Integer) As Integer
            Dim oParity As Parity
            Dim i As Integer

            For i = 0 To i_oList.Count - 1
                oParity = i_oList.Item(i)
                If oParity.Value = i_nValue Then Return i
            Next

            Return -1
        End Function

        Public Shared Sub SetIndexByValue(ByVal io_cboStopBits As ComboBox, ByVal i_nValue As Integer)
            io_cboStopBits.SelectedIndex = GetIndexByValue(io_cboStopBits.Items, i_nValue)
        End Sub

        ''' <summary>
        ''' Fill then lookup, so an ID outside 0 to 4 leaves no selection rather than None.
        ''' </summary>
        Public Shared Sub FillAndSetIndexByValue(ByVal io_cboData As ComboBox, ByVal i_nValue As Integer)
            Call Fill(io_cboData)
            Call SetIndexByValue(io_cboData, i_nValue)
        End Sub

    End Class

    Public Class DataBits
        ''' <summary>
        ''' Actual number of data bits; unlike Parity and StopBits, the stored value is also the
        ''' displayed number.
        ''' </summary>
        Public pnDataBits As Integer
        Public Sub New(ByVal i_nDataBits As Integer)

            pnDataBits = i_nDataBits

        End Sub

        Public Overloads Overrides Function ToString() As String
            Return pnDataBits
        End Function

        Public ReadOnly Property Value() As Integer
            Get
                Return pnDataBits
            End Get
        End Property

        Public Shared Sub Fill(ByVal io_lDataBits As IList)
            Dim i As Integer
            io_lDataBits.Clear()
            ' Adds 5, 6, 7 and 8, so an item's index is its bit count minus 5.
            For i = 5 To 8
                io_lDataBits.Add(New DataBits(i))
            Next

        End Sub

        Public Shared Sub Fill(ByVal io_cboDataBits As ComboBox)

            Fill(io_cboDataBits.Items)
            ' Index 3 holds 8 data bits, the default.
            io_cboDataBits.SelectedIndex = 3

        End Sub

        ''' <summary>
        ''' Returns -1 for a count outside 5 to 8.
        ''' </summary>
        Public Shared Function GetIndexByValue(ByVal i_oList As IList, ByVal i_nValue As Integer) As Integer
            Dim oDataBits As DataBits
            Dim i As Integer

            For i = 0 To i_oList.Count - 1
                oDataBits = i_oList.Item(i)
                If oDataBits.Value = i_nValue Then Return i
            Next

            Return -1
        End Function

        Public Shared Sub SetIndexByValue(ByVal io_cboStopBits As ComboBox, ByVal i_nValue As Integer)
            io_cboStopBits.SelectedIndex = GetIndexByValue(io_cboStopBits.Items, i_nValue)
        End Sub

        Public Shared Sub FillAndSetIndexByValue(ByVal io_cboData As ComboBox, ByVal i_nValue As Integer)
            Call Fill(io_cboData)
            Call SetIndexByValue(io_cboData, i_nValue)
        End Sub

    End Class

    Public Class StopBits
        'Name  ID  Description 
        '------------------
        ' 1  0  
        ' 1.5  1  
        ' 2  2   

        Public peStopBits As Integer

        Public Sub New(ByVal i_eDataBits As Integer)

            peStopBits = i_eDataBits
        End Sub

        ''' <summary>
        ''' Turns the ID into the shown count; any other ID displays as an empty string.
        ''' </summary>
        Public Overloads Overrides Function ToString() As String
            Select Case peStopBits
                Case 0
                    Return "1"
                Case 1
                    Return "1.5"
                Case 2
                    Return "2"
                Case Else
                    Return ""
            End Select

        End Function

        Public ReadOnly Property Value() As Integer
            Get
                Return peStopBits
            End Get
        End Property

        Public Shared Sub Fill(ByVal io_lStopBits As IList)
            Dim i As Integer

            io_lStopBits.Clear()
            ' IDs 0 to 2 are added in order, so each item's index equals its ID.
            For i = 0 To 2
                io_lStopBits.Add(New StopBits(i))
            Next

        End Sub

        Public Shared Sub Fill(ByVal io_cboStopBits As ComboBox)
            Fill(io_cboStopBits.Items)
            ' Default is ID 0, one stop bit.
            io_cboStopBits.SelectedIndex = 0

        End Sub

        ''' <summary>
        ''' Looks up by ID, so a caller holding the count 1 gets index 1, the "1.5" item; a count
        ''' has to be turned into its ID before the call.
        ''' </summary>
        Public Shared Function GetIndexByValue(ByVal i_oList As IList, ByVal i_nValue As Integer) As Integer
            Dim oStopBits As StopBits
            Dim i As Integer

            For i = 0 To i_oList.Count - 1
                oStopBits = i_oList.Item(i)
                If oStopBits.Value = i_nValue Then Return i
            Next

            Return -1
        End Function

        Public Shared Sub SetIndexByValue(ByVal io_cboStopBits As ComboBox, ByVal i_nValue As Integer)
            io_cboStopBits.SelectedIndex = GetIndexByValue(io_cboStopBits.Items, i_nValue)
        End Sub

        ''' <summary>
        ''' Fill, then select the stored ID, which replaces the one-stop-bit default.
        ''' </summary>
        Public Shared Sub FillAndSetIndexByValue(ByVal io_cboData As ComboBox, ByVal i_nValue As Integer)
            Call Fill(io_cboData)
            Call SetIndexByValue(io_cboData, i_nValue)
        End Sub
    End Class

End Module
'Code to find com port
Public Module SerialDetector
    ''' <summary>
    ''' Pairs a port name with a display name and orders items by port name, so ArrayList.Sort can
    ''' arrange the detected ports.
    ''' </summary>
    Public Class PortItem
        Implements IComparable
        Private msPort As String
        Private msFriendly As String

        Public Sub New(ByVal i_sPort As String, ByVal i_sFriendly As String)
            msPort = i_sPort

            ' Case-insensitive match on known driver key paths in angle brackets, the form
            ' ListPortsOpenNetCF passes when it finds no FriendlyName; these get a generic
            ' description and any other text is kept as given.
            Select Case i_sFriendly.ToUpper
                Case "<Drivers\PCMCIA\Serial>".ToUpper
                    msFriendly = "Standard Serial Device"

                Case "<Drivers\BuiltIn\IrCOMM>".ToUpper
                    msFriendly = "IR Device"

                Case "<Drivers\PCCARD\PCMCIA\INSTANCE\COM_CARDA1>".ToUpper
                    msFriendly = "Standard Serial Device"

                Case "<Drivers\BuiltIn\VUART>".ToUpper
                    msFriendly = "VUART Device"
                Case Else
                    msFriendly = i_sFriendly
            End Select
        End Sub

        Public ReadOnly Property Port() As String
            Get
                Return msPort
            End Get
        End Property

        Public ReadOnly Property Friendly() As String
            Get
                Return msFriendly
            End Get
        End Property

        Public Overloads Overrides Function ToString() As String
            ' Drops the last character of the port name, so port "COM3:" with friendly name "IR
            ' Device" shows as "COM3 - IR Device".
            Return msPort.Substring(0, msPort.Length - 1) & " - " & msFriendly
        End Function

        ''' <summary>
        ''' Plain string ordering of port names, so "COM10:" sorts before "COM2:"; obj must be a
        ''' PortItem for the conversion to succeed.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If msPort > CType(obj, PortItem).msPort Then
                Return 1
            ElseIf msPort < CType(obj, PortItem).msPort Then
                Return -1
            End If

            Return 0
        End Function

    End Class

    ''' <summary>
    ''' Removes one trailing NUL character only; two trailing NULs leave one behind, and the string
    ''' needs at least one character because its last one is read unconditionally.
    ''' </summary>
    Public Function StripZeroChar(ByVal i_sValue As String) As String
        If Asc(i_sValue.Substring(i_sValue.Length - 1, 1)) = 0 Then
            Return i_sValue.Substring(0, i_sValue.Length - 1)
        Else
            Return i_sValue
        End If

    End Function

    ''' <summary>
    ''' Integer form of the search: the string overload fills sPort, and the characters after the
    ''' first three and before the last are converted, so "COM12:" gives 12.
    ''' </summary>
    Public Function FindComPort(ByVal i_sPartName As String, ByRef o_nPort As Integer) As Boolean

        Dim sPort As String = ""

        If FindComPort(i_sPartName, sPort) Then
            Try
                ' A port text too short for Substring, or one whose middle is not a number, throws
                ' here and is reported as False.
                o_nPort = sPort.Substring(3, sPort.Length - 4)
            Catch exp As Exception
                Return False
            End Try
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Walks HKLM\Drivers\Active, keeps each driver whose Name starts with COM, resolves its
    ''' display name and appends the sorted PortItems to o_oItems without clearing it, so a caller
    ''' wanting a fresh list clears it first.
    ''' </summary>
    Public Sub ListPortsOpenNetCF(ByRef o_oItems As IList)

        Dim alPorts As New ArrayList
        Dim rk As OpenNETCF.Win32.RegistryKey
        Dim rkD As OpenNETCF.Win32.RegistryKey
        Dim rkFriendly As OpenNETCF.Win32.RegistryKey

        rk = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey("Drivers\Active")

        Dim sDriver As String
        Dim sName As String
        Dim sPath As String

        'enum all active drivers
        For Each sDriver In rk.GetSubKeyNames()
            rkD = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey("Drivers\Active\" & sDriver)

            ' Drivers lacking either a Name or a Key value are skipped; both values are read again
            ' below.
            If (Not rkD.GetValue("Name") Is Nothing) And (Not rkD.GetValue("Key") Is Nothing) Then

                sName = StripZeroChar(CType(rkD.GetValue("Name"), String)) 'for simple strings the registry returns extra chars. somwhat a hack may be a better way
                sPath = StripZeroChar(CType(rkD.GetValue("Key"), String))

                'only return com devices
                If sName.Substring(0, 3) = "COM" Then

                    ' Default display text is the driver key path in angle brackets, which
                    ' PortItem maps to a description for a few known drivers.
                    Dim name As String = "<" & sPath & ">"

                    If sPath <> "" Then
                        ' Key holds a path under HKLM to the device's own key, whose optional
                        ' FriendlyName replaces the default text.
                        rkFriendly = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(sPath)
                        If Not rkFriendly.GetValue("FriendlyName") Is Nothing Then

                            name = StripZeroChar(CType(rkFriendly.GetValue("FriendlyName"), String))

                        End If
                        rkFriendly.Close()
                        rkFriendly.Dispose()
                    End If

                    'this returns a custom structure that holds both the port name and friendly name 
                    alPorts.Add(New PortItem(sName, name))
                End If
            End If

            ' Closed inside the loop, so only one driver key is open at a time.
            rkD.Close()
            rkD.Dispose()
        Next
        rk.Close()
        rk.Dispose()
        rk = Nothing


        'sort the arraylist
        If alPorts.Count > 1 Then
            ' Sort relies on PortItem.CompareTo, ordering by port name.
            alPorts.Sort()
        End If
        For Each pi As PortItem In alPorts
            'this can then be bound to a combobox
            o_oItems.Add(pi)
        Next

    End Sub

End Module
