' The port dialog: one button for each serial port, enabled when the port opens.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class Form3
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Text = "Port"
        Me.ButtonOK.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonOK.Text = "OK"
        Me.AcceptButton = Me.ButtonOK
        Me.ClientSize = New System.Drawing.Size(220, 260)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonOK)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Analog1"
    End Sub

    ''' <summary>
    ''' GroupBox1 holds only the port buttons, which Get_PortName and Set_comport loop over as
    ''' RadioButtons.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GroupBox1.Controls.Clear()
        For Each PortName As String In System.IO.Ports.SerialPort.GetPortNames()
            ' Each button sits 25 pixels below the one before, because the count grows as buttons
            ' are added.
            GroupBox1.Controls.Add(New RadioButton With {.Text = PortName, .Width = 180, .Location = New System.Drawing.Point(10, 20 + 25 * GroupBox1.Controls.Count)})
        Next
        ' Ports that fail to open are disabled here.
        Get_PortName()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Copies the checked port into COMStatus before the dialog closes.
        Set_comport()
        Close()
    End Sub
End Class
