''' <summary>
''' Measures elapsed time in milliseconds with the device's high-resolution performance counter. The
''' constructor reads the counter frequency and divides it by 1000, so m_frequency holds ticks per
''' millisecond; a 3,686,400 Hz counter gives 3686 after rounding to Long. It then calls Reset,
''' which stores the current count in m_start. GetElapseTime divides the tick difference by that
''' rate, and HasTimeElapsed compares the milliseconds times that rate with it. Both sleep routines
''' reset the start and spin on HasTimeElapsed, and every failed counter query throws
''' ApplicationException.
''' </summary>
Public Class FreqTimer

    Private m_frequency As Long
    Private m_start As Long

    'API's for timing

    Public Declare Function QueryPerformanceCounter Lib "coredll.dll" _
    (ByRef perfCounter As Long) As Int32
    Public Declare Function QueryPerformanceFrequency Lib "coredll.dll" _
    (ByRef frequency As Long) As Int32

    Public Sub New()
        'get frequency
        If QueryPerformanceFrequency(m_frequency) = 0 Then
            Throw New ApplicationException()
        End If

        m_frequency = m_frequency / 1000
        Reset()
    End Sub
    'Re-initialize the timer
    Public Sub Reset()
        If QueryPerformanceCounter(m_start) = 0 Then
            Throw New ApplicationException()
        End If
    End Sub

    'Return the elapse time in milli-seconds
    Public Function GetElapseTime() As Long
        Dim finish As Long = 0

        If QueryPerformanceCounter(finish) = 0 Then
            Throw New ApplicationException()
        End If

        GetElapseTime = (finish - m_start) / m_frequency
    End Function

    'Return True if the time has elapsed
    Public Function HasTimeElapsed(ByVal i_nMilliSecs As Long) As Boolean
        Dim finish As Long = 0

        If QueryPerformanceCounter(finish) = 0 Then
            Throw New ApplicationException()
        End If

        Return (i_nMilliSecs * m_frequency <= finish - m_start)
    End Function

    'Sleep
    Public Sub SleepNoInterupts(ByVal i_nMilliSecs As Long)
        Reset()

        While Not HasTimeElapsed(i_nMilliSecs)

        End While
    End Sub

    'Sleep
    Public Shared Sub SleepNoInteruptsStatic(ByVal i_nMilliSecs As Long)
        Dim ftTimer As New FreqTimer()

        ftTimer.Reset()
        Application.DoEvents()
        While Not ftTimer.HasTimeElapsed(i_nMilliSecs)

        End While
    End Sub

End Class
