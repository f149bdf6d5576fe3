Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports System.Threading

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds DT_DeducteeDetails from a snapshot of its own rows, taking the worksheet and a
    ''' column offset from the assessment year so that cell reads match the sheet layout. Rows with
    ''' a positive Rate are always copied field by field. When ReturnNilChallan is set, zero-rate
    ''' rows are appended after them, so positive-rate rows get the lower serial numbers. Each copy
    ''' derives a rounded tax figure that decides whether the deduction and deposit dates and the
    ''' challan serial are kept or blanked. The sheet is only read, for a certificate reason cell
    ''' and a challan test cell, between BeginUpdate and EndUpdate, and a final check warns when
    ''' dlTotalNoDeductee is below one.
    ''' </summary>
    Private Sub FillDeductee26QV_ViewReturn()
        Dim dtDeducteeCopy As New DataTable
        ' The copy is taken before CreateDeducteeDetails_table runs, so the loops below read the
        ' rows as they were on entry while new rows go into DT_DeducteeDetails; looping over the
        ' copy also keeps the Rows.Add calls away from the collection being enumerated.
        dtDeducteeCopy = DT_DeducteeDetails.Copy

        ' Counts only rows added by the ordinary, non-nil-challan loop; it stays 0 on the
        ' nil-challan path and is appended to the log name if an exception is caught.
        Dim totdeductee As Double = 0
        CreateLog("Before Creating Deductee26Q_Datatable.. Start", "Excel 26Q", "CreateDeductee26Q_Data")
        CreateDeducteeDetails_table()
        CreateLog("After Creating Deductee26Q_Datatable.. Start", "Excel 26Q", "CreateDeductee26Q_Data")
        Dim sbDeducteeInfo As New System.Text.StringBuilder
        Dim bInUpdate As Boolean = False
        Try
            ' Shared serial counter; reset here so SerialNo and SrNo start at 1 on each rebuild
            ' and run on across both nil-challan loops.
            iDeducteeInfo = 0
            workbook = SpreadsheetControl1.Document

            ' Val turns the year text into a number, so 2026 or later selects the new sheet;
            ' anything earlier, including blank text for which Val gives 0, selects the old sheet.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                ' Shifts the column indexes read from the new sheet by two, so column 19 becomes
                ' 21 and column 17 becomes 19.
                NewSectionColno = 2 'Col via.
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If


            Dim dataRange As Range = sheet.GetDataRange()

            Dim rowCount As Integer = sheet.GetDataRange().BottomRowIndex + 100

            ' Status Bar
            StartWaiting("Please Wait ..............")

            ' Processing
            workbook.BeginUpdate()
            bInUpdate = True

            Dim OK As New ManualResetEvent(False)
            Dim waitHandles As IntPtr() = {OK.SafeWaitHandle.DangerousGetHandle()}
            Dim Rate As Double = 0
            tmpExptDeducteeSrNo = 0
            ' Closes the first wait indicator before the generating message opens its own one
            ' below.
            FinishWaiting()

            CreateLog("Filling in Deductee27Q_Datatable.. Start", "Excel 27Q", "FillDeductee27Q_Data")
            Obj_Frm_ExcelUtility = New Frm_ExcelUtility
            Application.DoEvents()

            Glb_Generating_OutputMsg = "Please wait ...Generating file"
            ' This indicator stays up for the whole copy and is closed either after EndUpdate or
            ' in the Catch block.
            StartWaiting(Glb_Generating_OutputMsg)

            Dim NewRow1 As DataRow

            ' On an ordinary return only rows whose Rate is above zero are copied, and zero-rate
            ' rows in the snapshot are dropped. DataTable.Select also skips rows whose Rate is
            ' null under either filter.
            If ReturnNilChallan = False Then
                For Each row As DataRow In dtDeducteeCopy.Select("Rate > 0")
                    iDeducteeInfo = iDeducteeInfo + 1
                    NewRow1 = DT_DeducteeDetails.NewRow
                    Dim iSNo1 As Integer = CInt(iDeducteeInfo)

                    totdeductee = totdeductee + 1

                    ' Every row gets the same quarter date, converted by CDate from
                    ' GetQuarterPeriodTo.
                    NewRow1("QuarterDate") = CDate(GetQuarterPeriodTo)
                    NewRow1("SerialNo") = iDeducteeInfo
                    'New Deductee Details Sheet
                    NewRow1("section") = row("section")
                    NewRow1("SectionCode") = row("SectionCode")
                    ' The new-act section, code and Form121 columns are copied only for 2026
                    ' onward; for earlier years they keep the column default.
                    If AccYear >= 2026 Then
                        NewRow1("SectionNewITAct") = row("SectionNewITAct")
                        NewRow1("CodeNewITAct") = row("CodeNewITAct")
                        NewRow1("Form121") = row("Form121")
                    End If

                    NewRow1("SrNo") = iDeducteeInfo
                    NewRow1("DeducteeCode") = row("DeducteeCode")
                    NewRow1("Status") = row("Status")
                    NewRow1("PAN") = row("PAN")
                    ' Several values are written to two columns each (PAN, name, amount, payment
                    ' date, book entry flag, rate), so either column name holds the same value.
                    NewRow1("PermanentAccountNumber") = row("PAN")
                    NewRow1("PanRefNo") = row("PanRefNo") 'PAN Ref. No. if provided by the deductee
                    NewRow1("NameOfDeductee") = row("NameOfDeductee")
                    NewRow1("DeducteeName") = row("NameOfDeductee")
                    NewRow1("AmountofPayment") = Val(row("AmountofPayment"))
                    NewRow1("AmountofPaymentCredit") = Val(row("AmountofPayment"))
                    Dim AmountofPayment As Double = Val(row("AmountofPayment"))

                    NewRow1("DateofPayment") = row("DateofPayment")
                    NewRow1("DateOnWhichAmountPaid") = row("DateofPayment")

                    ' paidByCashCheque takes the Paidbybookentry value, not a separate cash or
                    ' cheque field.
                    NewRow1("paidByCashCheque") = row("Paidbybookentry")
                    NewRow1("Paidbybookentry") = row("Paidbybookentry")

                    NewRow1("Rate") = Val(row("Rate"))
                    NewRow1("RateAtWhichTaxDeducted") = Val(row("Rate"))
                    Rate = Val(row("Rate"))


                    NewRow1("GrossingUpIndicator") = row("GrossingUpIndicator")
                    NewRow1("TDS") = Val(row("TDS"))
                    NewRow1("Surcharge") = Val(row("Surcharge"))
                    NewRow1("EducationCess") = Val(row("EducationCess"))
                    NewRow1("TotalAmountOfTaxDeducted") = Val(row("TotalAmountOfTaxDeducted"))
                    NewRow1("TDSDeducted") = Val(row("TDSDeducted"))
                    NewRow1("SurchargeDeducted") = Val(row("SurchargeDeducted"))
                    NewRow1("CessDeducted") = Val(row("CessDeducted")) 'Education Cess deducted

                    ' Tax is recomputed from amount and rate and rounded to whole units with the
                    ' default banker's rounding. For example, 50000 at rate 10 gives 5000, so
                    ' dates and challan serial are kept. Both 4 at rate 10 (0.4) and 5 at rate 10
                    ' (0.5) round to 0; such a positive-rate row then takes the entered TDS.
                    Dim Itax As Double = Math.Round((AmountofPayment * Rate / 100), 0)
                    If Itax = 0 AndAlso AmountofPayment > 0 Then Itax = Val(row("TDS"))

                    If Itax > 0 Then
                        NewRow1("DateofDeduction") = row("DateofDeduction")
                        NewRow1("DateOnWhicheTaxDeducted") = row("DateOnWhicheTaxDeducted")
                        NewRow1("DateofDepositOfTax") = row("DateofDepositOfTax")
                    Else
                        ' When no tax results, the deduction and deposit dates are blanked;
                        ' DateofDeduction is not written on this branch and keeps the column
                        ' default.
                        NewRow1("DateOnWhicheTaxDeducted") = ""
                        NewRow1("DateofDepositOfTax") = ""
                    End If
                    NewRow1("TotalTaxDeposited") = Val(row("TotalTaxDeposited"))
                    NewRow1("BankBranchCode") = row("BankBranchCode")  'BSR Code
                    NewRow1("BSRCode") = row("BSRCode")
                    NewRow1("ChallanNoGivenByBank") = row("ChallanNoGivenByBank")
                    ' The challan serial follows the same rule: it is kept only when Itax is
                    ' positive and is otherwise forced to 0, which the lookup check below depends
                    ' on.
                    If Itax > 0 Then
                        NewRow1("ChallanSerialNo") = Val(row("ChallanSerialNo"))
                    Else
                        NewRow1("ChallanSerialNo") = 0
                    End If

                    ' Rate is reassigned from the row at the top of each iteration, so this reset
                    ' only clears it between rows.
                    Rate = 0

                    NewRow1("ReasonForNonDeduction") = row("ReasonForNonDeduction")
                    NewRow1("Reason") = row("Reason")
                    NewRow1("NonLowerDeduction") = row("NonLowerDeduction")
                    ' CertificateReason is filled once. The first time it is blank and the
                    ' deductee's reason is not, that reason is kept, and later rows never
                    ' overwrite it.
                    If CertificateReason.Trim = "" Then
                        If NullCheckString(row("ReasonForNonDeduction")) <> "" Then
                            CertificateReason = NullCheckString(row("ReasonForNonDeduction"))
                        End If

                    End If

                    NewRow1("CertificateNo") = row("CertificateNo")
                    NewRow1("AmountCash_Withdrawal") = Val(row("AmountCash_Withdrawal"))
                    NewRow1("AmountCash_Withdrawal_20Lac") = Val(row("AmountCash_Withdrawal_20Lac"))
                    ' The 1 crore withdrawal column is filled only for years before 2026 and is
                    ' copied as stored here, whereas the zero-rate loop passes it through Val.
                    If AccYear < 2026 Then
                        NewRow1("AmountCash_Withdrawal_1Crore") = row("AmountCash_Withdrawal_1Crore")
                    End If
                    ' AmountofPaymentCredit equals the amount, and a zero amount always gives Itax
                    ' 0 and therefore a zero challan serial, so this test reduces to a zero-amount
                    ' row plus a bank challan number. In that case the serial is looked up by
                    ' GetChallanSrNo from that number, where Val gives 0 for non-numeric text.
                    If Val(NewRow1("AmountofPaymentCredit")) = 0 And Val(NewRow1("ChallanSerialNo")) = 0 And NullCheckString(row("ChallanNoGivenByBank")) <> "" Then
                        NewRow1("ChallanSerialNo") = GetChallanSrNo(Val(row("ChallanNoGivenByBank")))
                    End If

                    ' The row is added only after every field is set, so an exception mid-copy
                    ' leaves that row out of the table.
                    DT_DeducteeDetails.Rows.Add(NewRow1)

                Next
            End If
            ' Nil-challan returns copy positive-rate rows first and zero-rate rows second, with
            ' serials continuing. For example, three rows at rate 10 and two at rate 0 get serials
            ' 1 to 3, then 4 and 5.
            If ReturnNilChallan = True Then
                ' Same field copy as the ordinary loop, except that totdeductee is not counted.
                For Each row As DataRow In dtDeducteeCopy.Select("Rate > 0")
                    iDeducteeInfo = iDeducteeInfo + 1
                    NewRow1 = DT_DeducteeDetails.NewRow
                    Dim iSNo1 As Integer = CInt(iDeducteeInfo)


                    NewRow1("QuarterDate") = CDate(GetQuarterPeriodTo)
                    NewRow1("SerialNo") = iDeducteeInfo
                    'New Deductee Details Sheet
                    NewRow1("section") = row("section")
                    NewRow1("SectionCode") = row("SectionCode")
                    If AccYear >= 2026 Then
                        NewRow1("SectionNewITAct") = row("SectionNewITAct")
                        NewRow1("CodeNewITAct") = row("CodeNewITAct")
                        NewRow1("Form121") = row("Form121")
                    End If

                    NewRow1("SrNo") = iDeducteeInfo
                    NewRow1("DeducteeCode") = row("DeducteeCode")
                    NewRow1("Status") = row("Status")
                    NewRow1("PAN") = row("PAN")
                    NewRow1("PermanentAccountNumber") = row("PAN")
                    NewRow1("PanRefNo") = row("PanRefNo") 'PAN Ref. No. if provided by the deductee
                    NewRow1("NameOfDeductee") = row("NameOfDeductee")
                    NewRow1("DeducteeName") = row("NameOfDeductee")
                    NewRow1("AmountofPayment") = Val(row("AmountofPayment"))
                    NewRow1("AmountofPaymentCredit") = Val(row("AmountofPayment"))

                    Dim AmountofPayment As Double = Val(row("AmountofPayment"))

                    NewRow1("DateofPayment") = row("DateofPayment")
                    NewRow1("DateOnWhichAmountPaid") = row("DateofPayment")

                    NewRow1("paidByCashCheque") = row("Paidbybookentry")
                    NewRow1("Paidbybookentry") = row("Paidbybookentry")

                    NewRow1("Rate") = Val(row("Rate"))
                    NewRow1("RateAtWhichTaxDeducted") = Val(row("Rate"))
                    Rate = Val(row("Rate"))

                    NewRow1("GrossingUpIndicator") = row("GrossingUpIndicator")
                    NewRow1("TDS") = Val(row("TDS"))
                    NewRow1("Surcharge") = Val(row("Surcharge"))
                    NewRow1("EducationCess") = Val(row("EducationCess"))
                    NewRow1("TotalAmountOfTaxDeducted") = Val(row("TotalAmountOfTaxDeducted"))
                    NewRow1("TDSDeducted") = Val(row("TDSDeducted"))
                    NewRow1("SurchargeDeducted") = Val(row("SurchargeDeducted"))
                    NewRow1("CessDeducted") = Val(row("CessDeducted")) 'Education Cess deducted

                    Dim Itax As Double = Math.Round((AmountofPayment * Rate / 100), 0)
                    If Itax = 0 AndAlso AmountofPayment > 0 Then Itax = Val(row("TDS"))

                    If Itax > 0 Then
                        NewRow1("DateofDeduction") = row("DateofDeduction")
                        NewRow1("DateOnWhicheTaxDeducted") = row("DateOnWhicheTaxDeducted")
                        NewRow1("DateofDepositOfTax") = row("DateofDepositOfTax")
                    Else
                        NewRow1("DateOnWhicheTaxDeducted") = ""
                        NewRow1("DateofDepositOfTax") = ""
                    End If
                    NewRow1("TotalTaxDeposited") = Val(row("TotalTaxDeposited"))
                    NewRow1("BankBranchCode") = row("BankBranchCode")  'BSR Code
                    NewRow1("BSRCode") = row("BSRCode")
                    NewRow1("ChallanNoGivenByBank") = row("ChallanNoGivenByBank")
                    If Itax > 0 Then
                        NewRow1("ChallanSerialNo") = Val(row("ChallanSerialNo"))
                    Else
                        NewRow1("ChallanSerialNo") = 0
                    End If

                    Rate = 0

                    NewRow1("ReasonForNonDeduction") = row("ReasonForNonDeduction")
                    NewRow1("Reason") = row("Reason")
                    NewRow1("NonLowerDeduction") = row("NonLowerDeduction")
                    ' Same first-fill rule for CertificateReason.
                    If CertificateReason.Trim = "" Then
                        If NullCheckString(row("ReasonForNonDeduction")) <> "" Then
                            CertificateReason = NullCheckString(row("ReasonForNonDeduction"))
                        End If

                    End If

                    NewRow1("CertificateNo") = row("CertificateNo")
                    NewRow1("AmountCash_Withdrawal") = Val(row("AmountCash_Withdrawal"))
                    NewRow1("AmountCash_Withdrawal_20Lac") = Val(row("AmountCash_Withdrawal_20Lac"))
                    If AccYear < 2026 Then
                        NewRow1("AmountCash_Withdrawal_1Crore") = row("AmountCash_Withdrawal_1Crore")
                    End If

                    ' Same zero-amount challan lookup as above.
                    If Val(NewRow1("AmountofPaymentCredit")) = 0 And Val(NewRow1("ChallanSerialNo")) = 0 And NullCheckString(row("ChallanNoGivenByBank")) <> "" Then
                        NewRow1("ChallanSerialNo") = GetChallanSrNo(Val(row("ChallanNoGivenByBank")))
                    End If

                    DT_DeducteeDetails.Rows.Add(NewRow1)

                Next

                ' A zero rate always gives Itax 0, so every row here gets blank deduction and
                ' deposit dates and challan serial 0. Only a zero-amount row with a non-empty test
                ' cell has that serial replaced by the lookup below.
                For Each row As DataRow In dtDeducteeCopy.Select("Rate = 0")
                    iDeducteeInfo = iDeducteeInfo + 1
                    NewRow1 = DT_DeducteeDetails.NewRow
                    Dim iSNo1 As Integer = CInt(iDeducteeInfo)


                    NewRow1("QuarterDate") = CDate(GetQuarterPeriodTo)
                    NewRow1("SerialNo") = iDeducteeInfo
                    'New Deductee Details Sheet
                    NewRow1("section") = row("section")
                    NewRow1("SectionCode") = row("SectionCode")
                    If AccYear >= 2026 Then
                        NewRow1("SectionNewITAct") = row("SectionNewITAct")
                        NewRow1("CodeNewITAct") = row("CodeNewITAct")
                        NewRow1("Form121") = row("Form121")
                    End If

                    NewRow1("SrNo") = iDeducteeInfo
                    NewRow1("DeducteeCode") = row("DeducteeCode")
                    NewRow1("Status") = row("Status")
                    NewRow1("PAN") = row("PAN")
                    NewRow1("PermanentAccountNumber") = row("PAN")
                    NewRow1("PanRefNo") = row("PanRefNo") 'PAN Ref. No. if provided by the deductee
                    NewRow1("NameOfDeductee") = row("NameOfDeductee")
                    NewRow1("DeducteeName") = row("NameOfDeductee")
                    NewRow1("AmountofPayment") = Val(row("AmountofPayment"))
                    NewRow1("AmountofPaymentCredit") = Val(row("AmountofPayment"))

                    Dim AmountofPayment As Double = Val(row("AmountofPayment"))

                    NewRow1("DateofPayment") = row("DateofPayment")
                    NewRow1("DateOnWhichAmountPaid") = row("DateofPayment")

                    NewRow1("paidByCashCheque") = row("Paidbybookentry")
                    NewRow1("Paidbybookentry") = row("Paidbybookentry")

                    NewRow1("Rate") = Val(row("Rate"))
                    NewRow1("RateAtWhichTaxDeducted") = Val(row("Rate"))
                    Rate = Val(row("Rate"))

                    NewRow1("GrossingUpIndicator") = row("GrossingUpIndicator")
                    NewRow1("TDS") = Val(row("TDS"))
                    NewRow1("Surcharge") = Val(row("Surcharge"))
                    NewRow1("EducationCess") = Val(row("EducationCess"))
                    NewRow1("TotalAmountOfTaxDeducted") = Val(row("TotalAmountOfTaxDeducted"))
                    NewRow1("TDSDeducted") = Val(row("TDSDeducted"))
                    NewRow1("SurchargeDeducted") = Val(row("SurchargeDeducted"))

                    NewRow1("CessDeducted") = Val(row("CessDeducted")) 'Education Cess deducted

                    Dim Itax As Double = Math.Round((AmountofPayment * Rate / 100), 0)

                    If Itax > 0 Then
                        NewRow1("DateofDeduction") = row("DateofDeduction")
                        NewRow1("DateOnWhicheTaxDeducted") = row("DateOnWhicheTaxDeducted")
                        NewRow1("DateofDepositOfTax") = row("DateofDepositOfTax")
                    Else
                        NewRow1("DateOnWhicheTaxDeducted") = ""
                        NewRow1("DateofDepositOfTax") = ""
                    End If
                    NewRow1("TotalTaxDeposited") = Val(row("TotalTaxDeposited"))
                    NewRow1("BankBranchCode") = row("BankBranchCode")  'BSR Code
                    NewRow1("BSRCode") = row("BSRCode")
                    NewRow1("ChallanNoGivenByBank") = row("ChallanNoGivenByBank")
                    If Itax > 0 Then
                        NewRow1("ChallanSerialNo") = Val(row("ChallanSerialNo"))
                    Else
                        NewRow1("ChallanSerialNo") = 0
                    End If

                    Rate = 0

                    NewRow1("ReasonForNonDeduction") = row("ReasonForNonDeduction")
                    NewRow1("Reason") = row("Reason")
                    NewRow1("NonLowerDeduction") = row("NonLowerDeduction")
                    If CertificateReason.Trim = "" Then
                        If NullCheckString(row("ReasonForNonDeduction")) <> "" Then
                            CertificateReason = NullCheckString(row("ReasonForNonDeduction"))
                        End If

                    End If

                    NewRow1("CertificateNo") = row("CertificateNo")
                    NewRow1("AmountCash_Withdrawal") = Val(row("AmountCash_Withdrawal"))
                    NewRow1("AmountCash_Withdrawal_20Lac") = Val(row("AmountCash_Withdrawal_20Lac"))
                    If AccYear < 2026 Then
                        ' This value goes through Val, so blank or non-numeric text is stored as
                        ' 0.
                        NewRow1("AmountCash_Withdrawal_1Crore") = Val(row("AmountCash_Withdrawal_1Crore"))
                    End If
                    If Val(NewRow1("AmountofPaymentCredit")) = 0 And Val(NewRow1("ChallanSerialNo")) = 0 And NullCheckString(row("ChallanNoGivenByBank")) <> "" Then
                        NewRow1("ChallanSerialNo") = GetChallanSrNo(Val(row("ChallanNoGivenByBank")))
                    End If

                    DT_DeducteeDetails.Rows.Add(NewRow1)

                Next

            End If


            ' AcceptChanges marks the added rows as unchanged so they no longer count as pending
            ' additions; it runs only when at least one row was added.
            If iDeducteeInfo > 0 Then
                DT_DeducteeDetails.AcceptChanges()
            End If
            workbook.EndUpdate()
            bInUpdate = False
            FinishWaiting()
            ' The warning depends on dlTotalNoDeductee, not on the number of rows added in this
            ' method.
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If

        Catch ex As Exception
            ' Closes the wait indicator before reporting. The totdeductee value appended to the
            ' log name shows how many ordinary rows were added before the failure.
            If bInUpdate Then
                workbook.EndUpdate()
            End If
            FinishWaiting()
            CreateLog(ex, Me.Name, "FillDeductee26Q_Data" & totdeductee)
            MsgBox(ex.Message.ToString)
        End Try
    End Sub
End Class
