' Stand-in for JWHH.Utils.UISafeInvoker, a helper library that can't be had.
' Made on the UI thread; Invoke queues the handler to run on that thread and returns at once.
Namespace JWHH.Utils

    Public Class UISafeInvoker
        Implements System.IDisposable

        Private moControl As Control
        Private mbolDisposed As Boolean = False

        Public Sub New()
            moControl = New Control()
            moControl.CreateControl()
            ' The handle ties the queue to the thread that made this object.
            Dim loHandle As System.IntPtr = moControl.Handle
        End Sub

        Public Sub Invoke(ByVal i_oHandler As System.EventHandler)
            Invoke(i_oHandler, Nothing, System.EventArgs.Empty)
        End Sub

        Public Sub Invoke(ByVal i_oHandler As System.EventHandler, ByVal sender As Object, ByVal e As System.EventArgs)
            If mbolDisposed Then Return
            Try
                moControl.BeginInvoke(New MethodInvoker(Sub()
                                                            If Not mbolDisposed Then i_oHandler(sender, e)
                                                        End Sub))
            Catch ex As System.InvalidOperationException
                ' Disposed meanwhile: the call is dropped.
            End Try
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            mbolDisposed = True
            moControl.Dispose()
        End Sub

    End Class

End Namespace
