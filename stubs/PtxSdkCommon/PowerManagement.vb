' Stand-in for the Psion Teklogix SDK (PtxSdkCommon.dll): PsionTeklogix.Power.PowerManagement.
' On a device the SDK reports power transitions; here ReportTransition plays the device's part.
Namespace PsionTeklogix.Power

    Public Class PowerTransitionEventArgs
        Inherits System.EventArgs

        Private msName As String

        Public Sub New(ByVal i_sName As String)
            msName = i_sName
        End Sub

        ''' <summary>
        ''' The power state the device moves to, e.g. "SUSPEND", "RESUMING" or "ON".
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property
    End Class

    Public Class PowerManagement
        Implements System.IDisposable

        Public Event PowerTransitionEvent(ByVal sender As Object, ByVal e As PowerTransitionEventArgs)

        Private Shared moLive As New System.Collections.Generic.List(Of PowerManagement)

        Public Sub New()
            SyncLock moLive
                moLive.Add(Me)
            End SyncLock
        End Sub

        ''' <summary>
        ''' The device's part: reports a transition to every live PowerManagement, on the caller's thread.
        ''' </summary>
        Public Shared Sub ReportTransition(ByVal i_sName As String)
            Dim laLive() As PowerManagement
            SyncLock moLive
                laLive = moLive.ToArray()
            End SyncLock
            For Each loPower As PowerManagement In laLive
                loPower.OnPowerTransition(i_sName)
            Next
        End Sub

        Private Sub OnPowerTransition(ByVal i_sName As String)
            RaiseEvent PowerTransitionEvent(Me, New PowerTransitionEventArgs(i_sName))
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            SyncLock moLive
                moLive.Remove(Me)
            End SyncLock
        End Sub
    End Class

End Namespace
