<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_EVerifyOption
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
        Me.pnl_OTP_Options = New System.Windows.Forms.Panel()
        Me.radio_VerifyLater = New System.Windows.Forms.RadioButton()
        Me.button1 = New System.Windows.Forms.Button()
        Me.radio_VerifyAadMobile = New System.Windows.Forms.RadioButton()
        Me.radio_VerifyRegDSC = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pnl_OTP_Options.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_OTP_Options
        '
        Me.pnl_OTP_Options.Controls.Add(Me.radio_VerifyLater)
        Me.pnl_OTP_Options.Controls.Add(Me.button1)
        Me.pnl_OTP_Options.Controls.Add(Me.radio_VerifyAadMobile)
        Me.pnl_OTP_Options.Controls.Add(Me.radio_VerifyRegDSC)
        Me.pnl_OTP_Options.Controls.Add(Me.Label13)
        Me.pnl_OTP_Options.Location = New System.Drawing.Point(12, 12)
        Me.pnl_OTP_Options.Name = "pnl_OTP_Options"
        Me.pnl_OTP_Options.Size = New System.Drawing.Size(386, 221)
        Me.pnl_OTP_Options.TabIndex = 48
        '
        'radio_VerifyLater
        '
        Me.radio_VerifyLater.AutoSize = True
        Me.radio_VerifyLater.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radio_VerifyLater.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radio_VerifyLater.Location = New System.Drawing.Point(20, 86)
        Me.radio_VerifyLater.Name = "radio_VerifyLater"
        Me.radio_VerifyLater.Size = New System.Drawing.Size(114, 24)
        Me.radio_VerifyLater.TabIndex = 42
        Me.radio_VerifyLater.Text = "E-Verify Later"
        Me.radio_VerifyLater.UseVisualStyleBackColor = True
        '
        'button1
        '
        Me.button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(94, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.button1.FlatAppearance.BorderSize = 0
        Me.button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.button1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.button1.ForeColor = System.Drawing.Color.White
        Me.button1.Location = New System.Drawing.Point(274, 162)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(95, 32)
        Me.button1.TabIndex = 41
        Me.button1.Text = "Proceed"
        Me.button1.UseVisualStyleBackColor = False
        '
        'radio_VerifyAadMobile
        '
        Me.radio_VerifyAadMobile.AutoSize = True
        Me.radio_VerifyAadMobile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radio_VerifyAadMobile.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radio_VerifyAadMobile.Location = New System.Drawing.Point(20, 62)
        Me.radio_VerifyAadMobile.Name = "radio_VerifyAadMobile"
        Me.radio_VerifyAadMobile.Size = New System.Drawing.Size(268, 24)
        Me.radio_VerifyAadMobile.TabIndex = 7
        Me.radio_VerifyAadMobile.Text = "E-Verify through Aadhaar mobile no."
        Me.radio_VerifyAadMobile.UseVisualStyleBackColor = True
        '
        'radio_VerifyRegDSC
        '
        Me.radio_VerifyRegDSC.AutoSize = True
        Me.radio_VerifyRegDSC.Checked = True
        Me.radio_VerifyRegDSC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radio_VerifyRegDSC.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radio_VerifyRegDSC.Location = New System.Drawing.Point(20, 113)
        Me.radio_VerifyRegDSC.Name = "radio_VerifyRegDSC"
        Me.radio_VerifyRegDSC.Size = New System.Drawing.Size(165, 24)
        Me.radio_VerifyRegDSC.TabIndex = 6
        Me.radio_VerifyRegDSC.TabStop = True
        Me.radio_VerifyRegDSC.Text = "E-Verify through DSC"
        Me.radio_VerifyRegDSC.UseVisualStyleBackColor = True
        Me.radio_VerifyRegDSC.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI Semibold", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(15, 17)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(221, 30)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Select E-Verify Option"
        '
        'frm_EVerifyOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(410, 238)
        Me.Controls.Add(Me.pnl_OTP_Options)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_EVerifyOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "E-Verify Option"
        Me.pnl_OTP_Options.ResumeLayout(False)
        Me.pnl_OTP_Options.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnl_OTP_Options As Panel
    Friend WithEvents radio_VerifyLater As RadioButton
    Private WithEvents button1 As Button
    Friend WithEvents radio_VerifyAadMobile As RadioButton
    Friend WithEvents radio_VerifyRegDSC As RadioButton
    Friend WithEvents Label13 As Label
End Class
