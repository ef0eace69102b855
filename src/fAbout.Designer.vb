Option Strict Off
Option Explicit On

Partial Public Class fAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fAbout))
        Me.lblVersion = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblTitle = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 96)
        Me.lblVersion.Size = New System.Drawing.Size(182, 20)
        Me.lblVersion.Text = "Version :"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(67, 124)
        Me.cmdClose.Text = "Close"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(12, 75)
        Me.lblTitle.Size = New System.Drawing.Size(182, 20)
        Me.lblTitle.Text = "Version :"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 10)
        Me.PictureBox1.Size = New System.Drawing.Size(182, 54)
        '
        'fAbout
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(204, 148)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "About"
    End Sub
End Class
