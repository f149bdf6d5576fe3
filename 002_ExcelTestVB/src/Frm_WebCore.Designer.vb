<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_WebCore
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_WebCore))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_save = New System.Windows.Forms.Button()
        Me.Txt_password = New System.Windows.Forms.TextBox()
        Me.Txt_username = New System.Windows.Forms.TextBox()
        Me.Txt_hostname = New System.Windows.Forms.TextBox()
        Me.Lbl_password = New System.Windows.Forms.Label()
        Me.Lbl_username = New System.Windows.Forms.Label()
        Me.Lbl_hostname = New System.Windows.Forms.Label()
        Me.Chk_Password = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_Password)
        Me.GroupBox1.Controls.Add(Me.Btn_Cancel)
        Me.GroupBox1.Controls.Add(Me.Btn_save)
        Me.GroupBox1.Controls.Add(Me.Txt_password)
        Me.GroupBox1.Controls.Add(Me.Txt_username)
        Me.GroupBox1.Controls.Add(Me.Txt_hostname)
        Me.GroupBox1.Controls.Add(Me.Lbl_password)
        Me.GroupBox1.Controls.Add(Me.Lbl_username)
        Me.GroupBox1.Controls.Add(Me.Lbl_hostname)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(386, 165)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Web Details"
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(292, 120)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 7
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_save
        '
        Me.Btn_save.Location = New System.Drawing.Point(118, 120)
        Me.Btn_save.Name = "Btn_save"
        Me.Btn_save.Size = New System.Drawing.Size(75, 23)
        Me.Btn_save.TabIndex = 6
        Me.Btn_save.Text = "Save"
        Me.Btn_save.UseVisualStyleBackColor = True
        '
        'Txt_password
        '
        Me.Txt_password.Location = New System.Drawing.Point(118, 94)
        Me.Txt_password.Name = "Txt_password"
        Me.Txt_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Txt_password.Size = New System.Drawing.Size(138, 20)
        Me.Txt_password.TabIndex = 5
        '
        'Txt_username
        '
        Me.Txt_username.Location = New System.Drawing.Point(118, 63)
        Me.Txt_username.Name = "Txt_username"
        Me.Txt_username.Size = New System.Drawing.Size(249, 20)
        Me.Txt_username.TabIndex = 4
        '
        'Txt_hostname
        '
        Me.Txt_hostname.Location = New System.Drawing.Point(118, 27)
        Me.Txt_hostname.Name = "Txt_hostname"
        Me.Txt_hostname.Size = New System.Drawing.Size(249, 20)
        Me.Txt_hostname.TabIndex = 3
        '
        'Lbl_password
        '
        Me.Lbl_password.AutoSize = True
        Me.Lbl_password.Location = New System.Drawing.Point(33, 97)
        Me.Lbl_password.Name = "Lbl_password"
        Me.Lbl_password.Size = New System.Drawing.Size(53, 13)
        Me.Lbl_password.TabIndex = 2
        Me.Lbl_password.Text = "Password"
        '
        'Lbl_username
        '
        Me.Lbl_username.AutoSize = True
        Me.Lbl_username.Location = New System.Drawing.Point(33, 63)
        Me.Lbl_username.Name = "Lbl_username"
        Me.Lbl_username.Size = New System.Drawing.Size(60, 13)
        Me.Lbl_username.TabIndex = 1
        Me.Lbl_username.Text = "User Name"
        '
        'Lbl_hostname
        '
        Me.Lbl_hostname.AutoSize = True
        Me.Lbl_hostname.Location = New System.Drawing.Point(33, 30)
        Me.Lbl_hostname.Name = "Lbl_hostname"
        Me.Lbl_hostname.Size = New System.Drawing.Size(60, 13)
        Me.Lbl_hostname.TabIndex = 0
        Me.Lbl_hostname.Text = "Host Name"
        '
        'Chk_Password
        '
        Me.Chk_Password.AutoSize = True
        Me.Chk_Password.Location = New System.Drawing.Point(265, 97)
        Me.Chk_Password.Name = "Chk_Password"
        Me.Chk_Password.Size = New System.Drawing.Size(102, 17)
        Me.Chk_Password.TabIndex = 8
        Me.Chk_Password.Text = "Show Password"
        Me.Chk_Password.UseVisualStyleBackColor = True
        '
        'Frm_WebCore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 189)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_WebCore"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Web Detail"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_save As System.Windows.Forms.Button
    Friend WithEvents Txt_password As System.Windows.Forms.TextBox
    Friend WithEvents Txt_username As System.Windows.Forms.TextBox
    Friend WithEvents Txt_hostname As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_password As System.Windows.Forms.Label
    Friend WithEvents Lbl_username As System.Windows.Forms.Label
    Friend WithEvents Lbl_hostname As System.Windows.Forms.Label
    Friend WithEvents Chk_Password As System.Windows.Forms.CheckBox
End Class
