' Shown while a read or a write runs.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(300, 30)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Analog1"
    End Sub

    ''' <summary>
    ''' Stepped once per block by ReadFQData and WriteData.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
