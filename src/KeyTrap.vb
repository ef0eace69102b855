Imports System.Threading

''' <summary>
''' Trap keys pressed on a mobile device even if it is not the active form.
''' EX:
'''      Dim loKey As New KeyTrap()
'''
'''      AddHandler loKey.KeyDown, AddressOf KeyDown
'''      AddHandler loKey.KeyUp, AddressOf KeyUp
'''
'''      loKey.SleepTime = 100 'In milli-second
'''      loKey.AddKey(loKey.FindPressedKey()) 'Find pressedKey
'''      loKey.StartSearch()
''' </summary>
Class KeyTrap

    'I had to import GetAsyncKeyState - the function I use to determine if
    'the key is being pressed.
    Private Declare Function GetAsyncKeyState Lib "coredll" Alias "GetAsyncKeyState" _
        (ByVal nVirtKey As Integer) As Short


    'KeyState is a class with 2 members, 1 - The Key, 2 - Boolean if it is
    'pressed or not.  Used primarily to not continue to generate the event
    'if the key is held down.
    Private Class KeyState
        Private mnKey As Integer
        ''' <summary>
        ''' Latch for each key, so KeyDown fires once per press and KeyUp once per release, however
        ''' long the key is held.
        ''' </summary>
        Public pbIsKeyPressed As Boolean = False

        Public Sub New(ByVal i_nKeyValue As Integer)
            mnKey = i_nKeyValue
        End Sub

        Public ReadOnly Property Key() As Integer
            Get
                Return mnKey
            End Get
        End Property
    End Class

    'Define the delegates
    Public Delegate Sub KeyDownEventHandler(ByVal i_nKey As Integer)
    Public Delegate Sub KeyUpEventHandler(ByVal i_nKey As Integer)

    'Define events
    Public Event KeyDown As KeyDownEventHandler
    Public Event KeyUp As KeyUpEventHandler

    ''' <summary>
    ''' Read by the polling thread. Change keys only while the search is stopped, since For Each
    ''' over an ArrayList throws if the list changes meanwhile.
    ''' </summary>
    Private moKeys As New ArrayList()
    ''' <summary>
    ''' Zero by default, which makes the loop poll without pausing.
    ''' </summary>
    Private mnSleep As Integer
    Private moThread As Threading.Thread
    Private mbIsReading As Boolean = False


    Public Property SleepTime() As Integer
        Get
            Return mnSleep
        End Get
        Set(ByVal Value As Integer)
            mnSleep = Value
        End Set
    End Property

    ''' <summary>
    ''' action method to list what keys are currently assigned to be "caught"
    ''' </summary>
    ''' <param name="i_nIndex">
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    Default Public ReadOnly Property KeyValue(ByVal i_nIndex As Integer) As Integer
        Get
            If i_nIndex >= 0 And i_nIndex < moKeys.Count Then
                Return CType(moKeys(i_nIndex), KeyState).Key
            Else
                ' Zero is never stored because AddKey rejects it, so it marks an index out of
                ' range.
                Return 0
            End If
        End Get
    End Property


    ''' <summary>
    ''' action method to add a key to the list of keys we want to "catch"
    ''' </summary>
    ''' <param name="i_nKey">
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    Public Sub AddKey(ByVal i_nKey As Integer)
        ' Duplicates are kept, and each raises its own events.
        If i_nKey > 0 Then
            moKeys.Add(New KeyState(i_nKey))
        End If
    End Sub


    ''' <summary>
    ''' action method to clear our list of keys to look for
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ClearKeys()
        moKeys.Clear()
    End Sub

    ''' <summary>
    ''' action method to start looking for our specified keys
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub StartSearch()
        Me.mbIsReading = True
        ' Events are raised on this thread, not the UI thread, so handlers that touch controls
        ' must marshal with Invoke.
        moThread = New Threading.Thread(AddressOf SearchLoop)
        moThread.Start()
    End Sub

    ''' <summary>
    ''' action method to stop looking for the keys
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub StopSearch()
        mbIsReading = False
        If moThread IsNot Nothing Then

            ' Waits two polling intervals for the loop to see the cleared flag. The thread is not
            ' joined.
            System.Threading.Thread.Sleep(mnSleep * 2)
            moThread = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Internal function that is actually "looping" looking for our keys
    ''' </summary>
    ''' <remarks>
    ''' This would be started in a thread and loops until the thread
    ''' is killed
    ''' </remarks>
    Private Sub SearchLoop()
        Dim lnKeyState As Integer
        Do While mbIsReading
            For Each loKeyPressed As KeyState In moKeys
                'If GetAsyncKeystate function returns non-zero then the key has been pressed.
                lnKeyState = GetAsyncKeyState(loKeyPressed.Key)

                ' Any non-zero state counts as pressed.
                If loKeyPressed.pbIsKeyPressed And lnKeyState = 0 Then
                    loKeyPressed.pbIsKeyPressed = False
                    RaiseEvent KeyUp(loKeyPressed.Key)
                ElseIf Not loKeyPressed.pbIsKeyPressed And lnKeyState <> 0 Then
                    loKeyPressed.pbIsKeyPressed = True
                    RaiseEvent KeyDown(loKeyPressed.Key)
                End If
            Next
            ' Clearing moThread also ends the loop, after one more pass.
            If moThread Is Nothing Then
                Exit Do
            Else
                System.Threading.Thread.Sleep(mnSleep)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' action method to find the first key that is in a pressed state
    ''' </summary>
    ''' <returns>
    ''' value of the first key found in a pressed state
    ''' </returns>
    ''' <remarks>
    ''' This is primarily used to initialize the list of keys to be caught
    ''' This function will block and WAIT until a key is pressed
    ''' </remarks>
    Public Function FindPressedKey() As Integer
        Dim lnKeyState As Integer

        While True
            ' Scans every code from 1 to 255 without pausing and returns the lowest pressed one.
            ' It blocks and keeps the CPU busy until a key is down.
            For lnX As Integer = 1 To 255
                lnKeyState = GetAsyncKeyState(lnX)

                If (lnKeyState <> 0) Then
                    Return lnX
                End If
            Next
        End While
    End Function

End Class
