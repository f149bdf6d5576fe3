<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_RegisterDSC
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_RegisterDSC))
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_tokenkey = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmb_token = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_certificate = New System.Windows.Forms.ComboBox()
        Me.lbl_pan = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_name = New System.Windows.Forms.Label()
        Me.btn_Register = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btn_Refresh = New System.Windows.Forms.Button()
        Me.chk_Password = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(41, 262)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(126, 17)
        Me.Label8.TabIndex = 44
        Me.Label8.Text = "Enter DSC Password"
        '
        'txt_tokenkey
        '
        Me.txt_tokenkey.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txt_tokenkey.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_tokenkey.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_tokenkey.Location = New System.Drawing.Point(43, 283)
        Me.txt_tokenkey.MaxLength = 999999
        Me.txt_tokenkey.Name = "txt_tokenkey"
        Me.txt_tokenkey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txt_tokenkey.Size = New System.Drawing.Size(233, 20)
        Me.txt_tokenkey.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(41, 296)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(235, 13)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "____________________________________"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI Semibold", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(36, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(155, 32)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Register DSC"
        '
        'cmb_token
        '
        Me.cmb_token.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_token.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_token.FormattingEnabled = True
        Me.cmb_token.Location = New System.Drawing.Point(42, 213)
        Me.cmb_token.Name = "cmb_token"
        Me.cmb_token.Size = New System.Drawing.Size(234, 28)
        Me.cmb_token.TabIndex = 49
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(39, 189)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 17)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Select Token"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(360, 189)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 17)
        Me.Label2.TabIndex = 52
        Me.Label2.Text = "Select Certificate"
        '
        'cmb_certificate
        '
        Me.cmb_certificate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_certificate.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_certificate.FormattingEnabled = True
        Me.cmb_certificate.Location = New System.Drawing.Point(363, 213)
        Me.cmb_certificate.Name = "cmb_certificate"
        Me.cmb_certificate.Size = New System.Drawing.Size(234, 28)
        Me.cmb_certificate.TabIndex = 51
        '
        'lbl_pan
        '
        Me.lbl_pan.AutoSize = True
        Me.lbl_pan.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_pan.Location = New System.Drawing.Point(41, 86)
        Me.lbl_pan.Name = "lbl_pan"
        Me.lbl_pan.Size = New System.Drawing.Size(55, 20)
        Me.lbl_pan.TabIndex = 57
        Me.lbl_pan.Text = "lbl_Pan"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(41, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 17)
        Me.Label6.TabIndex = 56
        Me.Label6.Text = "PAN"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(330, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(160, 17)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "Assessee/Company Name"
        '
        'lbl_name
        '
        Me.lbl_name.AutoSize = True
        Me.lbl_name.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_name.Location = New System.Drawing.Point(330, 86)
        Me.lbl_name.Name = "lbl_name"
        Me.lbl_name.Size = New System.Drawing.Size(69, 20)
        Me.lbl_name.TabIndex = 55
        Me.lbl_name.Text = "lbl_name"
        '
        'btn_Register
        '
        Me.btn_Register.BackColor = System.Drawing.Color.FromArgb(CType(CType(94, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.btn_Register.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Register.FlatAppearance.BorderSize = 0
        Me.btn_Register.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Register.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Register.ForeColor = System.Drawing.Color.White
        Me.btn_Register.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Register.Location = New System.Drawing.Point(440, 282)
        Me.btn_Register.Name = "btn_Register"
        Me.btn_Register.Size = New System.Drawing.Size(157, 33)
        Me.btn_Register.TabIndex = 5
        Me.btn_Register.Text = "&Register"
        Me.btn_Register.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(41, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 17)
        Me.Label7.TabIndex = 60
        Me.Label7.Text = "PAN"
        '
        'btn_Refresh
        '
        Me.btn_Refresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(94, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.btn_Refresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Refresh.FlatAppearance.BorderSize = 0
        Me.btn_Refresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Refresh.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Refresh.ForeColor = System.Drawing.Color.White
        Me.btn_Refresh.Location = New System.Drawing.Point(281, 213)
        Me.btn_Refresh.Name = "btn_Refresh"
        Me.btn_Refresh.Size = New System.Drawing.Size(40, 28)
        Me.btn_Refresh.TabIndex = 61
        Me.btn_Refresh.UseVisualStyleBackColor = False
        '
        'chk_Password
        '
        Me.chk_Password.AutoSize = True
        Me.chk_Password.Location = New System.Drawing.Point(281, 292)
        Me.chk_Password.Name = "chk_Password"
        Me.chk_Password.Size = New System.Drawing.Size(102, 17)
        Me.chk_Password.TabIndex = 62
        Me.chk_Password.Text = "Show Password"
        Me.chk_Password.UseVisualStyleBackColor = True
        '
        'frm_RegisterDSC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(794, 371)
        Me.Controls.Add(Me.chk_Password)
        Me.Controls.Add(Me.btn_Refresh)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lbl_pan)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lbl_name)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmb_certificate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmb_token)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btn_Register)
        Me.Controls.Add(Me.txt_tokenkey)
        Me.Controls.Add(Me.Label9)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frm_RegisterDSC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Register DSC"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label8 As Label
    Friend WithEvents txt_tokenkey As TextBox
    Private WithEvents Label9 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents btn_Register As Button
    Friend WithEvents cmb_token As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents cmb_certificate As ComboBox
    Friend WithEvents lbl_pan As Label
    Friend WithEvents lbl_name As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents btn_Refresh As Button
    Friend WithEvents chk_Password As CheckBox
End Class
