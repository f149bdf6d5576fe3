<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class liveupdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(liveupdate))
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Lbl_Source = New System.Windows.Forms.Label
        Me.List_status = New System.Windows.Forms.ListView
        Me.btn_cancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(138, 199)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(379, 19)
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.Visible = False
        '
        'Lbl_Source
        '
        Me.Lbl_Source.AutoSize = True
        Me.Lbl_Source.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Source.ForeColor = System.Drawing.Color.DarkBlue
        Me.Lbl_Source.Location = New System.Drawing.Point(12, 227)
        Me.Lbl_Source.Name = "Lbl_Source"
        Me.Lbl_Source.Size = New System.Drawing.Size(117, 14)
        Me.Lbl_Source.TabIndex = 2
        Me.Lbl_Source.Text = "Updating From  :"
        '
        'List_status
        '
        Me.List_status.BackColor = System.Drawing.Color.AliceBlue
        Me.List_status.CheckBoxes = True
        Me.List_status.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.List_status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List_status.ForeColor = System.Drawing.Color.Blue
        Me.List_status.FullRowSelect = True
        Me.List_status.Location = New System.Drawing.Point(135, 56)
        Me.List_status.Name = "List_status"
        Me.List_status.Size = New System.Drawing.Size(382, 96)
        Me.List_status.TabIndex = 3
        Me.List_status.UseCompatibleStateImageBehavior = False
        Me.List_status.View = System.Windows.Forms.View.Details
        '
        'btn_cancel
        '
        Me.btn_cancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_cancel.ForeColor = System.Drawing.Color.DarkBlue
        Me.btn_cancel.Location = New System.Drawing.Point(383, 222)
        Me.btn_cancel.Name = "btn_cancel"
        Me.btn_cancel.Size = New System.Drawing.Size(134, 23)
        Me.btn_cancel.TabIndex = 5
        Me.btn_cancel.Text = "Stop Download"
        Me.btn_cancel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label2.Location = New System.Drawing.Point(345, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(188, 14)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Sample Softech Pvt. Ltd."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label4.Location = New System.Drawing.Point(135, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(372, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "LiveUpdate will search for updates to your installed products and components"
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblInfo.Location = New System.Drawing.Point(138, 179)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(379, 14)
        Me.lblInfo.TabIndex = 11
        '
        'Timer1
        '
        Me.Timer1.Interval = 40
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Image = Global.Liveupdate.My.Resources.Resources.globe
        Me.PictureBox3.Location = New System.Drawing.Point(15, 56)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(99, 99)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 12
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.Liveupdate.My.Resources.Resources.LOGO_transparent
        Me.PictureBox2.Location = New System.Drawing.Point(465, 2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(60, 28)
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Available Updates"
        Me.ColumnHeader1.Width = 360
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'liveupdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(533, 252)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.btn_cancel)
        Me.Controls.Add(Me.List_status)
        Me.Controls.Add(Me.Lbl_Source)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "liveupdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welcome to LiveUpdate"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Lbl_Source As System.Windows.Forms.Label
    Friend WithEvents List_status As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_cancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

End Class
