' Builds deductee rows for the return view from a snapshot of MdlMain.DT_DeducteeDetails,
' appending one row per qualifying entry to DT_DeducteeDetails and writing each value under both
' of its paired column names. Rows with a positive Rate are always taken, and when
' ReturnNilChallan is True the Rate = 0 rows follow them. For each row, the rounded tax on the
' payment decides whether deduction dates and the challan serial are kept or blanked. The
' iDeducteeInfo and CertificateReason fields carry state across rows, and the workbook update and
' wait dialogs bracket the whole pass.
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Threading
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet

Imports SpreadsheetFormattingRangeType = DevExpress.Spreadsheet.FormattingRangeType
Imports SpreadsheetFormattingRuleValueType = DevExpress.Spreadsheet.FormattingRuleValueType


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The ReturnNilChallan flag picks which source rows are taken. Neither the Rate &gt; 0 nor the
    ''' Rate = 0 filter matches a row whose Rate is negative or null, so such rows are never
    ''' appended.
    ''' </summary>
    Private Sub FillDeductee26QV_ViewReturn()
        'Separated NULLorZERO Tax Deductees into distinct Nil Calln for those.
        'These W/H deductees have NO additnl Calln info, e.g. Tax Amt, Surchrg, EduCess
        Dim dtAllDeductees As DataTable = MdlMain.DT_DeducteeDetails.Copy
        ' dtAllDeductees is a separate copy taken before CreateDeducteeDetails_table runs, so the
        ' loops below read a fixed set of rows while new rows are added to DT_DeducteeDetails.
        CreateLog("Before Creating Deductee26Q_Datatable.. Start", "Excel 26Q", "CreateDeductee26Q_Data")
        'call procedures for creating and  updating deductee 26 q datatable.
        CreateDeducteeDetails_table()
        CreateLog("After Creating Deductee26Q_Datatable.. Start", "Excel 26Q", "CreateDeductee26Q_Data")
        Dim strbFailedChallanNo As New Text.StringBuilder
        ' bUpdating records whether BeginUpdate is open, so the Catch block calls EndUpdate only
        ' for an update that was actually started.
        Dim bUpdating As Boolean = False
        Try
            ' The counter both counts appended rows and supplies SerialNo and SrNo, and it keeps
            ' running across every loop below, so it must start from 0 here.
            iDeducteeInfo = 0
            workbook = SpreadsheetControl1.Document
            ' workbook and sheet are shared members rather than locals, so code that reads them
            ' after this method sees this document and worksheet.
            sheet = workbook.Worksheets("Deductee Details")

            Dim dedDataRange As Range = sheet.GetDataRange
            Dim iRow As Integer = sheet.GetDataRange.BottomRowIndex + 100


            StartWaiting("Please Wait ..............")
            ' BeginUpdate must be paired with EndUpdate. The pair is closed at the end of the Try
            ' block or, after an error, in the Catch block.
            workbook.BeginUpdate()
            bUpdating = True


            Dim e As New ManualResetEvent(False)
            Dim wait_handles As IntPtr() = New IntPtr(0) {}


            wait_handles(0) = e.SafeWaitHandle.DangerousGetHandle()


            Dim dRate, dChallan As Double
            dRate = 0
            tmpExptDeducteeSrNo = 0
            FinishWaiting()

            CreateLog("Filling in Deductee27Q_Datatable.. Start", "Excel 27Q", "FillDeductee27Q_Data")

            Obj_Frm_ExcelUtility = New Frm_ExcelUtility
            Application.DoEvents()

            Glb_Generating_OutputMsg = "Please wait ...Generating file"
            ' The first wait message was already closed above. This one stays up until
            ' FinishWaiting runs after the loops or in the Catch block.
            StartWaiting(Glb_Generating_OutputMsg)
            Dim dRow26Q As DataRow
            'Putting filtered values in DT_Deduc. ONLY when challans exists
            If ReturnNilChallan = False Then
                ' Positive-rate rows are copied the same way in both branches. A zero-rate row can
                ' only appear when ReturnNilChallan is True.
                For Each dRow In dtAllDeductees.Select("Rate > 0")
                    ' The counter is raised before use, so numbering starts at 1. For example,
                    ' three positive-rate rows get SerialNo and SrNo 1, 2 and 3.
                    iDeducteeInfo = iDeducteeInfo + 1
                    'Add a new row
                    dRow26Q = DT_DeducteeDetails.NewRow()
                    Dim iRowCount As Integer = iDeducteeInfo


                    ' Every row gets the same quarter date. If GetQuarterPeriodTo cannot be read
                    ' as a date, CDate throws and the Catch block reports the error, keeping any
                    ' rows already added.
                    dRow26Q("QuarterDate") = CDate(GetQuarterPeriodTo)
                    dRow26Q("SerialNo") = iDeducteeInfo


                    dRow26Q("section") = dRow("section")
                    dRow26Q("SectionCode") = dRow("SectionCode")


                    dRow26Q("SrNo") = iDeducteeInfo

                    dRow26Q("DeducteeCode") = dRow("DeducteeCode")
                    dRow26Q("Status") = dRow("Status")
                    dRow26Q("PAN") = dRow("PAN")
                    ' The target keeps several values under two column names, so both columns must
                    ' be set together whenever one of them changes.
                    dRow26Q("PermanentAccountNumber") = dRow("PAN")
                    dRow26Q("PanRefNo") = dRow("PanRefNo")


                    dRow26Q("NameOfDeductee") = dRow("NameOfDeductee")
                    dRow26Q("DeducteeName") = dRow("NameOfDeductee")


                    ' Val reads only the leading numeric part of the cell's text. For example,
                    ' "12abc" gives 12 and text with no leading number gives 0.
                    dRow26Q("AmountofPayment") = Val(dRow("AmountofPayment"))
                    dRow26Q("AmountofPaymentCredit") = Val(dRow("AmountofPayment"))

                    Dim dAmtPayment As Double = Val(dRow("AmountofPayment"))
                    dRow26Q("DateofPayment") = dRow("DateofPayment")
                    dRow26Q("DateOnWhichAmountPaid") = dRow("DateofPayment")

                    ' paidByCashCheque is filled from Paidbybookentry as well, so the two columns
                    ' always hold the same value.
                    dRow26Q("paidByCashCheque") = dRow("Paidbybookentry")
                    dRow26Q("Paidbybookentry") = dRow("Paidbybookentry")

                    dRow26Q("Rate") = Val(dRow("Rate"))
                    dRow26Q("RateAtWhichTaxDeducted") = Val(dRow("Rate"))
                    ' dRate holds this row's rate only for the tax calculation below, and it is
                    ' set back to 0 after the challan step.
                    dRate = Val(dRow("Rate"))
                    dRow26Q("GrossingUpIndicator") = dRow("GrossingUpIndicator")

                    dRow26Q("TDS") = Val(dRow("TDS"))
                    dRow26Q("Surcharge") = Val(dRow("Surcharge"))
                    dRow26Q("EducationCess") = Val(dRow("EducationCess"))
                    dRow26Q("TotalAmountOfTaxDeducted") = Val(dRow("TotalAmountOfTaxDeducted"))

                    dRow26Q("TDSDeducted") = Val(dRow("TDSDeducted"))
                    dRow26Q("SurchargeDeducted") = Val(dRow("SurchargeDeducted"))
                    dRow26Q("CessDeducted") = Val(dRow("CessDeducted"))

                    ' Math.Round uses banker's rounding. For example, 15000 at 2 gives 300, 25 at
                    ' 2 gives 0.5 and rounds to 0, and 75 at 2 gives 1.5 and rounds to 2. A small
                    ' payment at a positive rate then takes the entered TDS instead.
                    Dim dTaxDeducted As Double = System.Math.Round(dAmtPayment * dRate / 100, 0)
                    If dTaxDeducted = 0 AndAlso dAmtPayment > 0 Then dTaxDeducted = Val(dRow("TDS"))
                    ' Dates are kept only when some tax counts as deducted. For example, a payment
                    ' of 25 at rate 2 with TDS 0 gives 0 and takes the Else branch. That branch
                    ' does not assign DateofDeduction, so the column keeps the new row's default.
                    If dTaxDeducted > 0 Then
                        dRow26Q("DateofDeduction") = dRow("DateofDeduction")
                        dRow26Q("DateOnWhicheTaxDeducted") = dRow("DateOnWhicheTaxDeducted")
                        dRow26Q("DateofDepositOfTax") = dRow("DateofDepositOfTax")
                    Else
                        dRow26Q("DateOnWhicheTaxDeducted") = ""
                        dRow26Q("DateofDepositOfTax") = ""
                    End If 'amt deducted=0

                    ' The deposited total is copied as entered, even when no tax counts as
                    ' deducted.
                    dRow26Q("TotalTaxDeposited") = Val(dRow("TotalTaxDeposited"))

                    dRow26Q("BankBranchCode") = dRow("BankBranchCode")
                    dRow26Q("BSRCode") = dRow("BSRCode")

                    dRow26Q("ChallanNoGivenByBank") = dRow("ChallanNoGivenByBank")
                    ' The challan serial follows the same test: a row with no deducted tax gets 0.
                    ' The check below may still replace that 0.
                    If dTaxDeducted > 0 Then
                        dRow26Q("ChallanSerialNo") = Val(dRow("ChallanSerialNo"))
                    Else
                        dRow26Q("ChallanSerialNo") = 0
                    End If
                    dRate = 0
                    dRow26Q("ReasonForNonDeduction") = dRow("ReasonForNonDeduction")
                    dRow26Q("Reason") = dRow("Reason")
                    dRow26Q("NonLowerDeduction") = dRow("NonLowerDeduction")
                    '28j changes
                    If CertificateReason.Trim = "" Then
                        ' CertificateReason is filled only while it is blank, so the first
                        ' non-empty reason found keeps its value for all later rows.
                        If NullCheckString(dRow("ReasonForNonDeduction")) <> "" Then
                            CertificateReason = NullCheckString(dRow("ReasonForNonDeduction"))
                        End If
                    End If

                    dRow26Q("CertificateNo") = dRow("CertificateNo")


                    dRow26Q("AmountCash_Withdrawal") = Val(dRow("AmountCash_Withdrawal"))
                    dRow26Q("AmountCash_Withdrawal_20Lac") = Val(dRow("AmountCash_Withdrawal_20Lac")) 'added new field in excel utility
                    dRow26Q("AmountCash_Withdrawal_1Crore") = Val(dRow("AmountCash_Withdrawal_1Crore")) 'added for new excel utility format
                    'Existing Deductee(deduc. NO.) NO challans
                    'Explicit 0 tax deducted Challn: Single Challn: Foremost Row/Deductee  
                    If Val(dRow26Q("AmountofPaymentCredit")) = 0 And Val(dRow26Q("ChallanSerialNo")) = 0 And NullCheckString(dRow("ChallanNoGivenByBank")) <> "" Then
                        ' All three conditions are evaluated because And does not short-circuit.
                        ' When the payment is 0, the serial is still 0 and a bank challan number
                        ' is given, GetChallanSrNo is called with Val of that number. For example,
                        ' "00123" is passed as 123.
                        dRow26Q("ChallanSerialNo") = GetChallanSrNo(Val(dRow("ChallanNoGivenByBank")))
                    End If

                    ' NewRow only builds a row from the table's schema. The row joins
                    ' DT_DeducteeDetails here, so an exception earlier in the loop body leaves
                    ' that row out.
                    DT_DeducteeDetails.Rows.Add(dRow26Q)
                Next
            End If 'check for whether to return nil challans
            'Nil challan
            If ReturnNilChallan = True Then
                ' In the nil-challan path the positive-rate rows come first, and the zero-rate
                ' rows that follow continue their numbering. For example, 3 positive rows and 2
                ' zero-rate rows give SerialNo 1 to 5.
                For Each dRow In dtAllDeductees.Select("Rate > 0")

                    iDeducteeInfo = iDeducteeInfo + 1
                    'Add a new row
                    dRow26Q = DT_DeducteeDetails.NewRow()
                    Dim iRowCount As Integer = iDeducteeInfo


                    dRow26Q("QuarterDate") = CDate(GetQuarterPeriodTo)
                    dRow26Q("SerialNo") = iDeducteeInfo


                    dRow26Q("section") = dRow("section")
                    dRow26Q("SectionCode") = dRow("SectionCode")


                    dRow26Q("SrNo") = iDeducteeInfo

                    dRow26Q("DeducteeCode") = dRow("DeducteeCode")
                    dRow26Q("Status") = dRow("Status")
                    dRow26Q("PAN") = dRow("PAN")
                    dRow26Q("PermanentAccountNumber") = dRow("PAN")
                    dRow26Q("PanRefNo") = dRow("PanRefNo")
                    dRow26Q("NameOfDeductee") = dRow("NameOfDeductee")
                    dRow26Q("DeducteeName") = dRow("NameOfDeductee")


                    dRow26Q("AmountofPayment") = Val(dRow("AmountofPayment"))
                    dRow26Q("AmountofPaymentCredit") = Val(dRow("AmountofPayment"))

                    Dim dAmtPayment As Double = Val(dRow("AmountofPayment"))
                    dRow26Q("DateofPayment") = dRow("DateofPayment")
                    dRow26Q("DateOnWhichAmountPaid") = dRow("DateofPayment")

                    dRow26Q("paidByCashCheque") = dRow("Paidbybookentry")
                    dRow26Q("Paidbybookentry") = dRow("Paidbybookentry")

                    dRow26Q("Rate") = Val(dRow("Rate"))
                    dRow26Q("RateAtWhichTaxDeducted") = Val(dRow("Rate"))
                    dRate = Val(dRow("Rate"))
                    dRow26Q("GrossingUpIndicator") = dRow("GrossingUpIndicator")

                    dRow26Q("TDS") = Val(dRow("TDS"))
                    dRow26Q("Surcharge") = Val(dRow("Surcharge"))
                    dRow26Q("EducationCess") = Val(dRow("EducationCess"))
                    dRow26Q("TotalAmountOfTaxDeducted") = Val(dRow("TotalAmountOfTaxDeducted"))

                    dRow26Q("TDSDeducted") = Val(dRow("TDSDeducted"))
                    dRow26Q("SurchargeDeducted") = Val(dRow("SurchargeDeducted"))
                    dRow26Q("CessDeducted") = Val(dRow("CessDeducted"))

                    Dim dTaxDeducted As Double = System.Math.Round(dAmtPayment * dRate / 100, 0)
                    ' When the entered TDS is also 0 or blank, dTaxDeducted stays 0, and the row
                    ' gets blank tax dates and ChallanSerialNo 0.
                    If dTaxDeducted = 0 AndAlso dAmtPayment > 0 Then dTaxDeducted = Val(dRow("TDS"))
                    If dTaxDeducted > 0 Then
                        dRow26Q("DateofDeduction") = dRow("DateofDeduction")
                        dRow26Q("DateOnWhicheTaxDeducted") = dRow("DateOnWhicheTaxDeducted")
                        dRow26Q("DateofDepositOfTax") = dRow("DateofDepositOfTax")
                    Else
                        dRow26Q("DateOnWhicheTaxDeducted") = ""
                        dRow26Q("DateofDepositOfTax") = ""
                    End If 'amt deducted=0

                    dRow26Q("TotalTaxDeposited") = Val(dRow("TotalTaxDeposited"))

                    dRow26Q("BankBranchCode") = dRow("BankBranchCode")
                    dRow26Q("BSRCode") = dRow("BSRCode")

                    dRow26Q("ChallanNoGivenByBank") = dRow("ChallanNoGivenByBank")
                    If dTaxDeducted > 0 Then
                        dRow26Q("ChallanSerialNo") = Val(dRow("ChallanSerialNo"))
                    Else
                        dRow26Q("ChallanSerialNo") = 0
                    End If
                    dRate = 0
                    dRow26Q("ReasonForNonDeduction") = dRow("ReasonForNonDeduction")
                    dRow26Q("Reason") = dRow("Reason")
                    dRow26Q("NonLowerDeduction") = dRow("NonLowerDeduction")
                    '28j changes
                    If CertificateReason.Trim = "" Then
                        If NullCheckString(dRow("ReasonForNonDeduction")) <> "" Then
                            CertificateReason = NullCheckString(dRow("ReasonForNonDeduction"))
                        End If
                    End If

                    dRow26Q("CertificateNo") = dRow("CertificateNo")


                    dRow26Q("AmountCash_Withdrawal") = Val(dRow("AmountCash_Withdrawal"))
                    dRow26Q("AmountCash_Withdrawal_20Lac") = Val(dRow("AmountCash_Withdrawal_20Lac")) 'added new field in excel utility
                    dRow26Q("AmountCash_Withdrawal_1Crore") = Val(dRow("AmountCash_Withdrawal_1Crore")) 'added for new excel utility format

                    'Existing Deductee(deduc. NO.) NO challans
                    'Explicit 0 tax deducted Challn: Single Challn: Foremost Row/Deductee  
                    If Val(dRow26Q("AmountofPaymentCredit")) = 0 And Val(dRow26Q("ChallanSerialNo")) = 0 And NullCheckString(dRow("ChallanNoGivenByBank")) <> "" Then
                        dRow26Q("ChallanSerialNo") = GetChallanSrNo(Val(dRow("ChallanNoGivenByBank")))
                    End If
                    DT_DeducteeDetails.Rows.Add(dRow26Q)
                Next
                'Code for 0 tax deductees Nil Calln
                For Each dRow In dtAllDeductees.Select("Rate = 0")
                    'Add a new row
                    iDeducteeInfo = iDeducteeInfo + 1
                    ' Zero-rate rows are appended only in this branch, and they share the counter
                    ' with the rows above.
                    dRow26Q = DT_DeducteeDetails.NewRow()
                    Dim iRowCount As Integer = iDeducteeInfo


                    dRow26Q("QuarterDate") = CDate(GetQuarterPeriodTo)
                    dRow26Q("SerialNo") = iDeducteeInfo

                    dRow26Q("section") = dRow("section")
                    dRow26Q("SectionCode") = dRow("SectionCode")


                    dRow26Q("SrNo") = iDeducteeInfo

                    dRow26Q("DeducteeCode") = dRow("DeducteeCode")
                    dRow26Q("Status") = dRow("Status")
                    dRow26Q("PAN") = dRow("PAN")
                    dRow26Q("PermanentAccountNumber") = dRow("PAN")
                    dRow26Q("PanRefNo") = dRow("PanRefNo")
                    dRow26Q("NameOfDeductee") = dRow("NameOfDeductee")
                    dRow26Q("DeducteeName") = dRow("NameOfDeductee")


                    dRow26Q("AmountofPayment") = Val(dRow("AmountofPayment"))
                    dRow26Q("AmountofPaymentCredit") = Val(dRow("AmountofPayment"))

                    Dim dAmtPayment As Double = Val(dRow("AmountofPayment"))
                    dRow26Q("DateofPayment") = dRow("DateofPayment")
                    dRow26Q("DateOnWhichAmountPaid") = dRow("DateofPayment")

                    dRow26Q("paidByCashCheque") = dRow("Paidbybookentry")
                    dRow26Q("Paidbybookentry") = dRow("Paidbybookentry")

                    dRow26Q("Rate") = Val(dRow("Rate"))
                    dRow26Q("RateAtWhichTaxDeducted") = Val(dRow("Rate"))
                    dRate = Val(dRow("Rate"))
                    dRow26Q("GrossingUpIndicator") = dRow("GrossingUpIndicator")

                    dRow26Q("TDS") = Val(dRow("TDS"))
                    dRow26Q("Surcharge") = Val(dRow("Surcharge"))
                    dRow26Q("EducationCess") = Val(dRow("EducationCess"))
                    dRow26Q("TotalAmountOfTaxDeducted") = Val(dRow("TotalAmountOfTaxDeducted"))

                    dRow26Q("TDSDeducted") = Val(dRow("TDSDeducted"))
                    dRow26Q("SurchargeDeducted") = Val(dRow("SurchargeDeducted"))
                    dRow26Q("CessDeducted") = Val(dRow("CessDeducted"))

                    ' With Rate at 0 the product is 0, and unlike the loops above there is no TDS
                    ' fallback here. These rows therefore take the Else branches: blank tax dates
                    ' and ChallanSerialNo 0.
                    Dim dTaxDeducted As Double = System.Math.Round(dAmtPayment * dRate / 100, 0)
                    If dTaxDeducted > 0 Then
                        dRow26Q("DateofDeduction") = dRow("DateofDeduction")
                        dRow26Q("DateOnWhicheTaxDeducted") = dRow("DateOnWhicheTaxDeducted")
                        dRow26Q("DateofDepositOfTax") = dRow("DateofDepositOfTax")
                    Else
                        dRow26Q("DateOnWhicheTaxDeducted") = ""
                        dRow26Q("DateofDepositOfTax") = ""
                    End If 'amt deducted=0

                    dRow26Q("TotalTaxDeposited") = Val(dRow("TotalTaxDeposited"))

                    dRow26Q("BankBranchCode") = dRow("BankBranchCode")
                    dRow26Q("BSRCode") = dRow("BSRCode")

                    dRow26Q("ChallanNoGivenByBank") = dRow("ChallanNoGivenByBank")
                    If dTaxDeducted > 0 Then
                        dRow26Q("ChallanSerialNo") = Val(dRow("ChallanSerialNo"))
                    Else
                        dRow26Q("ChallanSerialNo") = 0
                    End If
                    dRate = 0
                    dRow26Q("ReasonForNonDeduction") = dRow("ReasonForNonDeduction")
                    dRow26Q("Reason") = dRow("Reason")
                    dRow26Q("NonLowerDeduction") = dRow("NonLowerDeduction")
                    '28j changes
                    If CertificateReason.Trim = "" Then
                        If NullCheckString(dRow("ReasonForNonDeduction")) <> "" Then
                            CertificateReason = NullCheckString(dRow("ReasonForNonDeduction"))
                        End If
                    End If

                    dRow26Q("CertificateNo") = dRow("CertificateNo")


                    dRow26Q("AmountCash_Withdrawal") = Val(dRow("AmountCash_Withdrawal"))
                    dRow26Q("AmountCash_Withdrawal_20Lac") = Val(dRow("AmountCash_Withdrawal_20Lac"))
                    dRow26Q("AmountCash_Withdrawal_1Crore") = Val(dRow("AmountCash_Withdrawal_1Crore"))
                    'Existing Deductee(deduc. NO.) NO challans
                    'Explicit 0 tax deducted Challn: Single Challn: Foremost Row/Deductee  
                    If Val(dRow26Q("AmountofPaymentCredit")) = 0 And Val(dRow26Q("ChallanSerialNo")) = 0 And NullCheckString(dRow("ChallanNoGivenByBank")) <> "" Then
                        ' This lookup is how a zero-rate row can get a nonzero challan serial. It
                        ' applies only when the row's payment is 0 and a bank challan number is
                        ' given.
                        dRow26Q("ChallanSerialNo") = GetChallanSrNo(Val(dRow("ChallanNoGivenByBank")))
                    End If

                    DT_DeducteeDetails.Rows.Add(dRow26Q)
                Next
            End If 'Nil Checkbox

            ' AcceptChanges marks the table's rows as unchanged. It runs only if at least one row
            ' was appended, so a pass that appends nothing leaves row states as they were.
            If iDeducteeInfo > 0 Then
                DT_DeducteeDetails.AcceptChanges()
            End If

            ' The update is closed before bUpdating is cleared. An exception thrown after this
            ' point, in FinishWaiting or the message box, therefore does not end the update a
            ' second time.
            workbook.EndUpdate()
            bUpdating = False
            FinishWaiting()
            ' The warning depends on dlTotalNoDeductee, which this method does not set, and not on
            ' the number of rows appended here.
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If
        Catch ex As Exception
            ' Only an update that is still open is ended. Rows appended before the failure stay in
            ' DT_DeducteeDetails without AcceptChanges.
            If bUpdating Then workbook.EndUpdate()
            FinishWaiting()
            ' The log entry uses the form's Name and a fixed tag, and the exception's message is
            ' then shown to the user.
            CreateLog(ex, Name, "FillDeductee26Q_Data")
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

End Class
