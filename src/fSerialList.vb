' Form where the user picks a serial port from a list box. On load, and again on refresh, the
' list's items are handed to SerialDetector.ListPortsOpenNetCF. The select button closes the form
' with OK only once a row is chosen, and cancel closes it with Cancel. The caller then reads
' SelectedPort.
Partial Public Class fSerialList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub fSerialList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SerialDetector.ListPortsOpenNetCF(lstPorts.Items)
    End Sub

    Public ReadOnly Property SelectedPort() As String
        Get
            ' Each item is cast to SerialDetector.PortItem, so the list must hold only that type.
            ' With no row chosen, the result is "COM1:".
            If lstPorts.SelectedIndex >= 0 Then
                Return CType(lstPorts.SelectedItem, SerialDetector.PortItem).Port
            Else
                Return "COM1:"
            End If
        End Get
    End Property

    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        If lstPorts.SelectedIndex < 0 Then
            MsgBox("Please select a valid port.", MsgBoxStyle.Exclamation)
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        ' The list is cleared first so a refresh replaces the entries instead of adding to them.
        lstPorts.Items.Clear()
        SerialDetector.ListPortsOpenNetCF(lstPorts.Items)
    End Sub
End Class
