<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ChallanDetails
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
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvChallanList = New System.Windows.Forms.DataGridView()
        Me.SelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_serialno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Tanno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_FinancialYear = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Cin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_BankReferenceNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DateofPayment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_BankName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSecCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_BSRcode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_ChallanNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Amount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_UnconsumedAmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Download = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.chk_UnconsumedAmt = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.btn_update = New System.Windows.Forms.Button()
        Me.btn_DownloadAll = New System.Windows.Forms.Button()
        Me.lblUnconsumedMessage = New System.Windows.Forms.Label()
        Me.btnProceed = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.btnSelectChallan = New System.Windows.Forms.Button()
        CType(Me.dgvChallanList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvChallanList
        '
        Me.dgvChallanList.AllowUserToAddRows = False
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvChallanList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvChallanList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChallanList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SelectColumn, Me.Col_serialno, Me.Col_Tanno, Me.Col_FinancialYear, Me.Col_Cin, Me.Col_BankReferenceNumber, Me.Col_DateofPayment, Me.Col_BankName, Me.colSecCode, Me.Col_BSRcode, Me.Col_ChallanNumber, Me.Col_Amount, Me.Col_UnconsumedAmt, Me.Col_Download})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvChallanList.DefaultCellStyle = DataGridViewCellStyle14
        Me.dgvChallanList.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvChallanList.Location = New System.Drawing.Point(0, 0)
        Me.dgvChallanList.Name = "dgvChallanList"
        Me.dgvChallanList.RowHeadersVisible = False
        Me.dgvChallanList.Size = New System.Drawing.Size(1053, 462)
        Me.dgvChallanList.TabIndex = 46
        '
        'SelectColumn
        '
        Me.SelectColumn.HeaderText = "Select"
        Me.SelectColumn.Name = "SelectColumn"
        Me.SelectColumn.Width = 50
        '
        'Col_serialno
        '
        Me.Col_serialno.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_serialno.DefaultCellStyle = DataGridViewCellStyle11
        Me.Col_serialno.FillWeight = 50.0!
        Me.Col_serialno.HeaderText = "S No"
        Me.Col_serialno.Name = "Col_serialno"
        Me.Col_serialno.ReadOnly = True
        Me.Col_serialno.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Col_Tanno
        '
        Me.Col_Tanno.FillWeight = 85.0!
        Me.Col_Tanno.HeaderText = "TAN"
        Me.Col_Tanno.Name = "Col_Tanno"
        Me.Col_Tanno.ReadOnly = True
        Me.Col_Tanno.Width = 85
        '
        'Col_FinancialYear
        '
        Me.Col_FinancialYear.FillWeight = 80.0!
        Me.Col_FinancialYear.HeaderText = "Financial Year"
        Me.Col_FinancialYear.Name = "Col_FinancialYear"
        Me.Col_FinancialYear.ReadOnly = True
        Me.Col_FinancialYear.Width = 70
        '
        'Col_Cin
        '
        Me.Col_Cin.FillWeight = 120.0!
        Me.Col_Cin.HeaderText = "CIN"
        Me.Col_Cin.Name = "Col_Cin"
        Me.Col_Cin.ReadOnly = True
        Me.Col_Cin.Width = 80
        '
        'Col_BankReferenceNumber
        '
        Me.Col_BankReferenceNumber.HeaderText = "Bank Reference Number"
        Me.Col_BankReferenceNumber.Name = "Col_BankReferenceNumber"
        Me.Col_BankReferenceNumber.ReadOnly = True
        Me.Col_BankReferenceNumber.Width = 80
        '
        'Col_DateofPayment
        '
        Me.Col_DateofPayment.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Col_DateofPayment.HeaderText = "Date of Payment"
        Me.Col_DateofPayment.Name = "Col_DateofPayment"
        Me.Col_DateofPayment.ReadOnly = True
        '
        'Col_BankName
        '
        Me.Col_BankName.HeaderText = "Bank Name"
        Me.Col_BankName.Name = "Col_BankName"
        Me.Col_BankName.ReadOnly = True
        Me.Col_BankName.Width = 90
        '
        'colSecCode
        '
        Me.colSecCode.HeaderText = "Section"
        Me.colSecCode.Name = "colSecCode"
        Me.colSecCode.Width = 60
        '
        'Col_BSRcode
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_BSRcode.DefaultCellStyle = DataGridViewCellStyle12
        Me.Col_BSRcode.HeaderText = "BSR Code"
        Me.Col_BSRcode.Name = "Col_BSRcode"
        Me.Col_BSRcode.ReadOnly = True
        Me.Col_BSRcode.Width = 80
        '
        'Col_ChallanNumber
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_ChallanNumber.DefaultCellStyle = DataGridViewCellStyle7
        Me.Col_ChallanNumber.HeaderText = "Challan Number"
        Me.Col_ChallanNumber.Name = "Col_ChallanNumber"
        Me.Col_ChallanNumber.ReadOnly = True
        Me.Col_ChallanNumber.Width = 80
        '
        'Col_Amount
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_Amount.DefaultCellStyle = DataGridViewCellStyle8
        Me.Col_Amount.HeaderText = "Amount"
        Me.Col_Amount.Name = "Col_Amount"
        Me.Col_Amount.ReadOnly = True
        Me.Col_Amount.Width = 80
        '
        'Col_UnconsumedAmt
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_UnconsumedAmt.DefaultCellStyle = DataGridViewCellStyle9
        Me.Col_UnconsumedAmt.HeaderText = "UnconsumedAmt"
        Me.Col_UnconsumedAmt.Name = "Col_UnconsumedAmt"
        Me.Col_UnconsumedAmt.Width = 80
        '
        'Col_Download
        '
        Me.Col_Download.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Col_Download.HeaderText = "DownLoad"
        Me.Col_Download.Name = "Col_Download"
        Me.Col_Download.ReadOnly = True
        Me.Col_Download.Text = "Download"
        Me.Col_Download.UseColumnTextForButtonValue = True
        Me.Col_Download.Visible = False
        '
        'chk_UnconsumedAmt
        '
        Me.chk_UnconsumedAmt.AutoSize = True
        Me.chk_UnconsumedAmt.Location = New System.Drawing.Point(640, 471)
        Me.chk_UnconsumedAmt.Name = "chk_UnconsumedAmt"
        Me.chk_UnconsumedAmt.Size = New System.Drawing.Size(143, 17)
        Me.chk_UnconsumedAmt.TabIndex = 60
        Me.chk_UnconsumedAmt.Text = "Show Unconsumed Only"
        Me.chk_UnconsumedAmt.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(918, 472)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "To :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(789, 472)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "From :"
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(950, 468)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(81, 20)
        Me.dtpTo.TabIndex = 57
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(831, 468)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(81, 20)
        Me.dtpFrom.TabIndex = 56
        '
        'btn_update
        '
        Me.btn_update.Location = New System.Drawing.Point(279, 465)
        Me.btn_update.Name = "btn_update"
        Me.btn_update.Size = New System.Drawing.Size(179, 23)
        Me.btn_update.TabIndex = 61
        Me.btn_update.Text = "Update Unconsumed  Challan"
        Me.btn_update.UseVisualStyleBackColor = True
        '
        'btn_DownloadAll
        '
        Me.btn_DownloadAll.Location = New System.Drawing.Point(473, 465)
        Me.btn_DownloadAll.Name = "btn_DownloadAll"
        Me.btn_DownloadAll.Size = New System.Drawing.Size(156, 23)
        Me.btn_DownloadAll.TabIndex = 62
        Me.btn_DownloadAll.Text = "Download all challan"
        Me.btn_DownloadAll.UseVisualStyleBackColor = True
        Me.btn_DownloadAll.Visible = False
        '
        'lblUnconsumedMessage
        '
        Me.lblUnconsumedMessage.AutoSize = True
        Me.lblUnconsumedMessage.Location = New System.Drawing.Point(526, 509)
        Me.lblUnconsumedMessage.Name = "lblUnconsumedMessage"
        Me.lblUnconsumedMessage.Size = New System.Drawing.Size(0, 13)
        Me.lblUnconsumedMessage.TabIndex = 63
        '
        'btnProceed
        '
        Me.btnProceed.Location = New System.Drawing.Point(119, 466)
        Me.btnProceed.Name = "btnProceed"
        Me.btnProceed.Size = New System.Drawing.Size(145, 23)
        Me.btnProceed.TabIndex = 64
        Me.btnProceed.Text = "Refresh challan details"
        Me.btnProceed.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(33, 509)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(0, 13)
        Me.lblMessage.TabIndex = 65
        '
        'btnSelectChallan
        '
        Me.btnSelectChallan.Location = New System.Drawing.Point(4, 466)
        Me.btnSelectChallan.Name = "btnSelectChallan"
        Me.btnSelectChallan.Size = New System.Drawing.Size(98, 23)
        Me.btnSelectChallan.TabIndex = 66
        Me.btnSelectChallan.Text = "Select Challan"
        Me.btnSelectChallan.UseVisualStyleBackColor = True
        '
        'Frm_ChallanDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1053, 508)
        Me.Controls.Add(Me.btnSelectChallan)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnProceed)
        Me.Controls.Add(Me.lblUnconsumedMessage)
        Me.Controls.Add(Me.btn_DownloadAll)
        Me.Controls.Add(Me.btn_update)
        Me.Controls.Add(Me.chk_UnconsumedAmt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.dgvChallanList)
        Me.Name = "Frm_ChallanDetails"
        Me.Text = "Challan Details"
        CType(Me.dgvChallanList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvChallanList As System.Windows.Forms.DataGridView
    Friend WithEvents chk_UnconsumedAmt As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btn_update As System.Windows.Forms.Button
    Friend WithEvents btn_DownloadAll As System.Windows.Forms.Button
    Friend WithEvents lblUnconsumedMessage As System.Windows.Forms.Label
    Friend WithEvents btnProceed As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents SelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_serialno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Tanno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_FinancialYear As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Cin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_BankReferenceNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_DateofPayment As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_BankName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSecCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_BSRcode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_ChallanNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Amount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_UnconsumedAmt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Download As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents btnSelectChallan As Button
End Class
