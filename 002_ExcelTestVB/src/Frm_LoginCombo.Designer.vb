<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_LoginCombo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_LoginCombo))
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LV_LoginDetail = New System.Windows.Forms.ListView
        Me.OrgCode = New System.Windows.Forms.ColumnHeader
        Me.PartyDisplayName = New System.Windows.Forms.ColumnHeader
        Me.Address = New System.Windows.Forms.ColumnHeader
        Me.PANNo = New System.Windows.Forms.ColumnHeader
        Me.TANNo = New System.Windows.Forms.ColumnHeader
        Me.OrgType = New System.Windows.Forms.ColumnHeader
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSelectCompany = New System.Windows.Forms.Button
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtFindComapny = New System.Windows.Forms.TextBox
        Me.txtPAN = New System.Windows.Forms.TextBox
        Me.txtTAN = New System.Windows.Forms.TextBox
        Me.BtnImportfromITPortal = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(270, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(203, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Select Default Company"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Find Company"
        '
        'LV_LoginDetail
        '
        Me.LV_LoginDetail.BackColor = System.Drawing.Color.White
        Me.LV_LoginDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LV_LoginDetail.CheckBoxes = True
        Me.LV_LoginDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OrgCode, Me.PartyDisplayName, Me.Address, Me.PANNo, Me.TANNo, Me.OrgType})
        Me.LV_LoginDetail.FullRowSelect = True
        Me.LV_LoginDetail.GridLines = True
        Me.LV_LoginDetail.Location = New System.Drawing.Point(15, 90)
        Me.LV_LoginDetail.Name = "LV_LoginDetail"
        Me.LV_LoginDetail.Size = New System.Drawing.Size(731, 357)
        Me.LV_LoginDetail.TabIndex = 16
        Me.LV_LoginDetail.UseCompatibleStateImageBehavior = False
        Me.LV_LoginDetail.View = System.Windows.Forms.View.Details
        '
        'OrgCode
        '
        Me.OrgCode.Text = "ID"
        Me.OrgCode.Width = 80
        '
        'PartyDisplayName
        '
        Me.PartyDisplayName.Text = "Dispaly Name"
        Me.PartyDisplayName.Width = 200
        '
        'Address
        '
        Me.Address.Text = "Address"
        Me.Address.Width = 200
        '
        'PANNo
        '
        Me.PANNo.Text = "PANNo"
        Me.PANNo.Width = 90
        '
        'TANNo
        '
        Me.TANNo.Text = "TANNo"
        Me.TANNo.Width = 90
        '
        'OrgType
        '
        Me.OrgType.Text = "OrgType"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(671, 455)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 17
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSelectCompany
        '
        Me.btnSelectCompany.Location = New System.Drawing.Point(15, 455)
        Me.btnSelectCompany.Name = "btnSelectCompany"
        Me.btnSelectCompany.Size = New System.Drawing.Size(104, 23)
        Me.btnSelectCompany.TabIndex = 18
        Me.btnSelectCompany.Text = "Select Company"
        Me.btnSelectCompany.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(270, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Find PAN"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(490, 66)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Find TAN"
        '
        'txtFindComapny
        '
        Me.txtFindComapny.Location = New System.Drawing.Point(87, 63)
        Me.txtFindComapny.Name = "txtFindComapny"
        Me.txtFindComapny.Size = New System.Drawing.Size(164, 20)
        Me.txtFindComapny.TabIndex = 25
        '
        'txtPAN
        '
        Me.txtPAN.Location = New System.Drawing.Point(325, 62)
        Me.txtPAN.Name = "txtPAN"
        Me.txtPAN.Size = New System.Drawing.Size(151, 20)
        Me.txtPAN.TabIndex = 26
        '
        'txtTAN
        '
        Me.txtTAN.Location = New System.Drawing.Point(547, 64)
        Me.txtTAN.Name = "txtTAN"
        Me.txtTAN.Size = New System.Drawing.Size(163, 20)
        Me.txtTAN.TabIndex = 27
        '
        'BtnImportfromITPortal
        '
        Me.BtnImportfromITPortal.Location = New System.Drawing.Point(135, 455)
        Me.BtnImportfromITPortal.Name = "BtnImportfromITPortal"
        Me.BtnImportfromITPortal.Size = New System.Drawing.Size(154, 23)
        Me.BtnImportfromITPortal.TabIndex = 28
        Me.BtnImportfromITPortal.Text = "Import from IT Dept Portal"
        Me.BtnImportfromITPortal.UseVisualStyleBackColor = True
        '
        'Frm_LoginCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(758, 484)
        Me.Controls.Add(Me.BtnImportfromITPortal)
        Me.Controls.Add(Me.txtTAN)
        Me.Controls.Add(Me.txtPAN)
        Me.Controls.Add(Me.txtFindComapny)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnSelectCompany)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.LV_LoginDetail)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Frm_LoginCombo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Company"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LV_LoginDetail As System.Windows.Forms.ListView
    Friend WithEvents OrgCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents PartyDisplayName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Address As System.Windows.Forms.ColumnHeader
    Friend WithEvents PANNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents TANNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents OrgType As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSelectCompany As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtFindComapny As System.Windows.Forms.TextBox
    Friend WithEvents txtPAN As System.Windows.Forms.TextBox
    Friend WithEvents txtTAN As System.Windows.Forms.TextBox
    Friend WithEvents BtnImportfromITPortal As System.Windows.Forms.Button
End Class
