<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmcsidate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmcsidate))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DTPicker2 = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtCapcha = New System.Windows.Forms.TextBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDwnldChllan = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdbtnIncomeTax = New System.Windows.Forms.RadioButton()
        Me.rdbtnTIN = New System.Windows.Forms.RadioButton()
        Me.grpCaptcha = New System.Windows.Forms.GroupBox()
        Me.grpButton = New System.Windows.Forms.GroupBox()
        Me.lblNotes = New System.Windows.Forms.Label()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.grpCaptcha.SuspendLayout()
        Me.grpButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(2, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(418, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "CSI File Download Period"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(403, 45)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(239, 79)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(202, 28)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "(Modify this date if wish to change the download period)"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(3, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(153, 25)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "CSI file download up to "
        '
        'DTPicker2
        '
        Me.DTPicker2.CustomFormat = "dd/MM/yyyy"
        Me.DTPicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPicker2.Location = New System.Drawing.Point(125, 79)
        Me.DTPicker2.Name = "DTPicker2"
        Me.DTPicker2.Size = New System.Drawing.Size(108, 20)
        Me.DTPicker2.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(265, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Enter Captcha code :"
        '
        'txtCapcha
        '
        Me.txtCapcha.BackColor = System.Drawing.Color.White
        Me.txtCapcha.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCapcha.ForeColor = System.Drawing.Color.Black
        Me.txtCapcha.Location = New System.Drawing.Point(267, 72)
        Me.txtCapcha.Name = "txtCapcha"
        Me.txtCapcha.Size = New System.Drawing.Size(108, 20)
        Me.txtCapcha.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(340, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 28)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(223, 11)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(109, 28)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'pictureBox1
        '
        Me.pictureBox1.Location = New System.Drawing.Point(9, 11)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(251, 82)
        Me.pictureBox1.TabIndex = 14
        Me.pictureBox1.TabStop = False
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(264, 11)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(55, 30)
        Me.btnRefresh.TabIndex = 17
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnDwnldChllan
        '
        Me.btnDwnldChllan.Location = New System.Drawing.Point(223, 11)
        Me.btnDwnldChllan.Name = "btnDwnldChllan"
        Me.btnDwnldChllan.Size = New System.Drawing.Size(109, 28)
        Me.btnDwnldChllan.TabIndex = 18
        Me.btnDwnldChllan.Text = "Download Challan"
        Me.btnDwnldChllan.UseVisualStyleBackColor = True
        Me.btnDwnldChllan.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdbtnIncomeTax)
        Me.GroupBox1.Controls.Add(Me.rdbtnTIN)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 109)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(444, 32)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        '
        'rdbtnIncomeTax
        '
        Me.rdbtnIncomeTax.AutoSize = True
        Me.rdbtnIncomeTax.Checked = True
        Me.rdbtnIncomeTax.Location = New System.Drawing.Point(214, 11)
        Me.rdbtnIncomeTax.Name = "rdbtnIncomeTax"
        Me.rdbtnIncomeTax.Size = New System.Drawing.Size(137, 17)
        Me.rdbtnIncomeTax.TabIndex = 1
        Me.rdbtnIncomeTax.TabStop = True
        Me.rdbtnIncomeTax.Text = "From Income Tax Portal"
        Me.rdbtnIncomeTax.UseVisualStyleBackColor = True
        '
        'rdbtnTIN
        '
        Me.rdbtnTIN.AutoSize = True
        Me.rdbtnTIN.Location = New System.Drawing.Point(48, 10)
        Me.rdbtnTIN.Name = "rdbtnTIN"
        Me.rdbtnTIN.Size = New System.Drawing.Size(101, 17)
        Me.rdbtnTIN.TabIndex = 0
        Me.rdbtnTIN.Text = "From TIN-NSDL"
        Me.rdbtnTIN.UseVisualStyleBackColor = True
        '
        'grpCaptcha
        '
        Me.grpCaptcha.Controls.Add(Me.btnRefresh)
        Me.grpCaptcha.Controls.Add(Me.pictureBox1)
        Me.grpCaptcha.Controls.Add(Me.txtCapcha)
        Me.grpCaptcha.Controls.Add(Me.Label5)
        Me.grpCaptcha.Location = New System.Drawing.Point(10, 141)
        Me.grpCaptcha.Name = "grpCaptcha"
        Me.grpCaptcha.Size = New System.Drawing.Size(444, 105)
        Me.grpCaptcha.TabIndex = 20
        Me.grpCaptcha.TabStop = False
        '
        'grpButton
        '
        Me.grpButton.Controls.Add(Me.btnClose)
        Me.grpButton.Controls.Add(Me.OKButton)
        Me.grpButton.Controls.Add(Me.btnDwnldChllan)
        Me.grpButton.Location = New System.Drawing.Point(10, 250)
        Me.grpButton.Name = "grpButton"
        Me.grpButton.Size = New System.Drawing.Size(444, 45)
        Me.grpButton.TabIndex = 21
        Me.grpButton.TabStop = False
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(10, 302)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(446, 68)
        Me.lblNotes.TabIndex = 22
        Me.lblNotes.Text = resources.GetString("lblNotes.Text")
        '
        'frmcsidate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 378)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.grpButton)
        Me.Controls.Add(Me.grpCaptcha)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DTPicker2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmcsidate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CSI File Download Date Selection"
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpCaptcha.ResumeLayout(False)
        Me.grpCaptcha.PerformLayout()
        Me.grpButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DTPicker2 As System.Windows.Forms.DateTimePicker
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtCapcha As System.Windows.Forms.TextBox
    Private WithEvents pictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents btnClose As System.Windows.Forms.Button
    Private WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Private WithEvents btnDwnldChllan As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbtnIncomeTax As System.Windows.Forms.RadioButton
    Friend WithEvents rdbtnTIN As System.Windows.Forms.RadioButton
    Friend WithEvents grpCaptcha As System.Windows.Forms.GroupBox
    Friend WithEvents grpButton As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
End Class
