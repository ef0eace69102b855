''' <summary>
''' Centers the about window on the primary screen when it loads and fills its title and version
''' labels; the close button just closes it.
''' </summary>
Public Class fAbout

    Private Sub fAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x As Integer, y As Integer
        'Load the window at the center of the screen
        x = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
        y = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
        With Me
            .Location = New System.Drawing.Point(x, y)
            .lblTitle.Text = "TORVOTEC GPS"
            .lblVersion.Text = "Version: " & AppVersionNumber(2)
        End With

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
