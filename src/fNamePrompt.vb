Partial Public Class fNamePrompt

    Public Sub New(ByVal i_sMarker As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        txtMarker.Text = i_sMarker
    End Sub

    ''' <summary>
    ''' The marker as typed; the caller reads it after OK.
    ''' </summary>
    Public ReadOnly Property MarkerValue() As String
        Get
            Return txtMarker.Text
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
