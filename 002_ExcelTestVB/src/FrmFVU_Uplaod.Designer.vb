<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFVU_Uplaod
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFVU_Uplaod))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbForm = New System.Windows.Forms.ComboBox()
        Me.cmbQtr = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmbFiling = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFVUVersion = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtZipFile = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtOrgRRRNo = New System.Windows.Forms.TextBox()
        Me.txtPrevRRRno = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(52, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Form "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(52, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Quarter"
        '
        'cmbForm
        '
        Me.cmbForm.FormattingEnabled = True
        Me.cmbForm.Items.AddRange(New Object() {"24Q", "26Q", "27Q", "27EQ"})
        Me.cmbForm.Location = New System.Drawing.Point(227, 16)
        Me.cmbForm.Name = "cmbForm"
        Me.cmbForm.Size = New System.Drawing.Size(197, 21)
        Me.cmbForm.TabIndex = 2
        '
        'cmbQtr
        '
        Me.cmbQtr.FormattingEnabled = True
        Me.cmbQtr.Items.AddRange(New Object() {"Q1", "Q2", "Q3", "Q4"})
        Me.cmbQtr.Location = New System.Drawing.Point(227, 43)
        Me.cmbQtr.Name = "cmbQtr"
        Me.cmbQtr.Size = New System.Drawing.Size(197, 21)
        Me.cmbQtr.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(233, 197)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Upload"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cmbFiling
        '
        Me.cmbFiling.Enabled = False
        Me.cmbFiling.FormattingEnabled = True
        Me.cmbFiling.Items.AddRange(New Object() {"Regular", "Revised"})
        Me.cmbFiling.Location = New System.Drawing.Point(227, 70)
        Me.cmbFiling.Name = "cmbFiling"
        Me.cmbFiling.Size = New System.Drawing.Size(197, 21)
        Me.cmbFiling.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(52, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Filing Type"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(52, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "FVU Version"
        '
        'txtFVUVersion
        '
        Me.txtFVUVersion.Location = New System.Drawing.Point(227, 142)
        Me.txtFVUVersion.Name = "txtFVUVersion"
        Me.txtFVUVersion.Size = New System.Drawing.Size(197, 20)
        Me.txtFVUVersion.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 173)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Zip File :"
        '
        'txtZipFile
        '
        Me.txtZipFile.Location = New System.Drawing.Point(65, 170)
        Me.txtZipFile.Name = "txtZipFile"
        Me.txtZipFile.Size = New System.Drawing.Size(358, 20)
        Me.txtZipFile.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(51, 124)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Previous RRR No"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(51, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Original RRR No"
        '
        'txtOrgRRRNo
        '
        Me.txtOrgRRRNo.Location = New System.Drawing.Point(227, 95)
        Me.txtOrgRRRNo.Name = "txtOrgRRRNo"
        Me.txtOrgRRRNo.Size = New System.Drawing.Size(197, 20)
        Me.txtOrgRRRNo.TabIndex = 17
        '
        'txtPrevRRRno
        '
        Me.txtPrevRRRno.Location = New System.Drawing.Point(228, 118)
        Me.txtPrevRRRno.Name = "txtPrevRRRno"
        Me.txtPrevRRRno.Size = New System.Drawing.Size(197, 20)
        Me.txtPrevRRRno.TabIndex = 18
        '
        'FrmFVU_Uplaod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 282)
        Me.Controls.Add(Me.txtPrevRRRno)
        Me.Controls.Add(Me.txtOrgRRRNo)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtZipFile)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtFVUVersion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbFiling)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmbQtr)
        Me.Controls.Add(Me.cmbForm)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFVU_Uplaod"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FVU Uplaod"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbForm As System.Windows.Forms.ComboBox
    Friend WithEvents cmbQtr As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmbFiling As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFVUVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtZipFile As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtOrgRRRNo As System.Windows.Forms.TextBox
    Friend WithEvents txtPrevRRRno As System.Windows.Forms.TextBox
End Class
