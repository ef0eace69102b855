Partial Public Class fGALBERA_Help
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblKeys As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblKeys = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblKeys
        '
        Me.lblKeys.Location = New System.Drawing.Point(6, 6)
        Me.lblKeys.Name = "lblKeys"
        Me.lblKeys.Size = New System.Drawing.Size(220, 110)
        Me.lblKeys.Text = "Map view keys:" & vbNewLine & _
            "F1 - Zoom In" & vbNewLine & _
            "F3 - Zoom Out" & vbNewLine & _
            "F5 - Refresh Map" & vbNewLine & _
            "Arrow Keys - Pan the map"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(80, 122)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(70, 26)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        '
        'fGALBERA_Help
        '
        Me.CancelButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(232, 156)
        Me.Controls.Add(Me.lblKeys)
        Me.Controls.Add(Me.cmdClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fGALBERA_Help"
        Me.Text = "Key Commands"
        Me.ResumeLayout(False)

    End Sub

End Class
