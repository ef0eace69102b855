' Stand-in for Utility.HotKeys, a helper library that can't be had.
' Watches the program's key messages; a registered key raises KeyPressed on the UI thread with
' the key code as sender, whichever control has the focus. The key still reaches the control.
Namespace Utility

    Public Class HotKeys
        Implements IMessageFilter

        Private Const WM_KEYDOWN As Integer = &H100

        Public Event KeyPressed(ByVal sender As Object, ByVal e As System.EventArgs)

        Private moKeys As New System.Collections.Generic.List(Of Integer)

        Public Sub New()
            Application.AddMessageFilter(Me)
        End Sub

        Public Sub Register(ByVal i_eKey As Keys)
            If Not moKeys.Contains(i_eKey) Then moKeys.Add(i_eKey)
        End Sub

        Public Sub UnRegister(ByVal i_eKey As Keys)
            moKeys.Remove(i_eKey)
            If moKeys.Count = 0 Then Application.RemoveMessageFilter(Me)
        End Sub

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If m.Msg = WM_KEYDOWN Then
                Dim lnKey As Integer = m.WParam.ToInt32() And Keys.KeyCode
                If moKeys.Contains(lnKey) Then RaiseEvent KeyPressed(lnKey, System.EventArgs.Empty)
            End If
            Return False
        End Function

    End Class

End Namespace
