<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.SerialPort1 = New SerialPort()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.DGV = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.ComboBox11 = New System.Windows.Forms.ComboBox()
        Me.ComboBox12 = New System.Windows.Forms.ComboBox()
        Me.ComboBox14 = New System.Windows.Forms.ComboBox()
        Me.ComboBox15 = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.COMStatus = New System.Windows.Forms.Label()
        Me.ButtonPort = New System.Windows.Forms.Button()
        Me.ButtonRead = New System.Windows.Forms.Button()
        Me.ButtonWrite = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        '
        'DGV
        '
        Me.DGV.AllowUserToAddRows = False
        Me.DGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13})
        Me.DGV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV.Name = "DGV"
        Me.DGV.RowHeadersVisible = False
        Me.Column1.HeaderText = "CH"
        Me.Column1.Width = 40
        Me.Column2.HeaderText = "Frequency"
        Me.Column3.HeaderText = "Tone"
        Me.Column4.Width = 60
        Me.Column5.Width = 60
        ' Each option column shows one bit of the channel's byte 11.
        Me.Column6.HeaderText = "Bit 4"
        Me.Column7.HeaderText = "Bit 3"
        Me.Column8.HeaderText = "Bit 2"
        Me.Column9.HeaderText = "Bit 0"
        Me.Column10.HeaderText = "Bit 5"
        Me.Column11.HeaderText = "Bit 6"
        Me.Column12.HeaderText = "Bit 7"
        Me.Column13.HeaderText = "Bit 1"
        For Each C As System.Windows.Forms.DataGridViewComboBoxColumn In New Object() {Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13}
            C.Items.AddRange(New Object() {"OFF", "ON"})
            C.Width = 55
        Next
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ComboBox1, Me.ComboBox2, Me.ComboBox3, Me.ComboBox4, Me.ComboBox5, Me.ComboBox7, Me.ComboBox8, Me.ComboBox11, Me.ComboBox12, Me.ComboBox14, Me.ComboBox15, Me.CheckBox1, Me.CheckBox2, Me.TextBox1, Me.TextBox2, Me.COMStatus, Me.ButtonPort, Me.ButtonRead, Me.ButtonWrite, Me.ButtonSave})
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.Height = 70
        For Each C As System.Windows.Forms.ComboBox In New Object() {Me.ComboBox1, Me.ComboBox2, Me.ComboBox3, Me.ComboBox4, Me.ComboBox5, Me.ComboBox7, Me.ComboBox8, Me.ComboBox11, Me.ComboBox12, Me.ComboBox14, Me.ComboBox15}
            C.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            C.Width = 60
        Next
        Me.ComboBox1.Items.AddRange(New Object() {"400-470", "350-400", "470-520"})
        Me.ComboBox1.Width = 80
        Me.ComboBox7.Items.AddRange(New Object() {"OFF", "ON"})
        Me.ComboBox8.Items.AddRange(New Object() {"0", "1", "2", "3"})
        For Each C As System.Windows.Forms.ComboBox In New Object() {Me.ComboBox2, Me.ComboBox3, Me.ComboBox4, Me.ComboBox5, Me.ComboBox11, Me.ComboBox12, Me.ComboBox15}
            C.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Next
        Me.CheckBox1.Text = "Bit 1"
        Me.CheckBox1.Width = 60
        Me.CheckBox2.Text = "Bit 0"
        Me.CheckBox2.Width = 60
        Me.TextBox1.PasswordChar = "*"c
        Me.TextBox2.PasswordChar = "*"c
        Me.COMStatus.Text = "COM1"
        Me.COMStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ButtonPort.Text = "Port"
        Me.ButtonRead.Text = "Read"
        Me.ButtonWrite.Text = "Write"
        Me.ButtonSave.Text = "Save"
        Me.SaveFileDialog1.Filter = "Data files (*.dat)|*.dat"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(880, 480)
        Me.Controls.Add(Me.DGV)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "Form1"
        Me.Text = "Analog1"
    End Sub

    Friend WithEvents SerialPort1 As SerialPort
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents DGV As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox12 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox14 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox15 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents COMStatus As System.Windows.Forms.Label
    Friend WithEvents ButtonPort As System.Windows.Forms.Button
    Friend WithEvents ButtonRead As System.Windows.Forms.Button
    Friend WithEvents ButtonWrite As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
End Class
