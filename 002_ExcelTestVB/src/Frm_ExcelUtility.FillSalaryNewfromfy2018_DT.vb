' Copies the employee salary rows of the "SalaryDetailsNew" worksheet in the spreadsheet control's
' document into DT_SalaryDetails, one DataRow per sheet row. Reading starts at zero-based row 2
' and stops at the first row whose serial and name cells are both blank, or at the bottom of the
' sheet's data range. Most fields are cell display text, either stored as is or passed through
' Val, and a few totals are summed from other cells. iDeducteeInfo counts the rows added and
' decides whether the table's changes are accepted. Any exception is logged and shown in a message
' box instead of being passed on.
Imports System.Security.Permissions
Imports System.Data.OleDb
Imports System.Text
Imports System.Drawing.Text
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraExport.Helpers
Imports DevExpress.Utils
Imports DevExpress.Export
Imports DevExpress.XtraPrinting
Imports DevExpress.Printing
Imports DevExpress.Pdf

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "Regular Statement"

#Region "Sheet SalaryDetailsNew"

    ''' <summary>
    ''' Every column named in the loop must exist in DT_SalaryDetails when a row is filled, or the
    ''' DataRow indexer throws and the outer Catch reports the error.
    ''' </summary>
    Private Sub FillSalaryNewfromfy2018_DT()
        CreateSalaryDetails2018_table()
        Dim sbSql As New StringBuilder
        ' Counts rows added in this pass; checked after the loop to decide whether AcceptChanges
        ' runs.
        iDeducteeInfo = 0
        Try
            SalaryRows = 0
            ' Takes the first four characters of the deductor sheet's cell (30, 1) as shown.
            ' Shorter text makes Substring throw, and the outer Catch handles it before any salary
            ' row is read.
            AccYear = sheetDeductor.Cells(30, 1).DisplayText.ToString.Substring(0, 4)
            workbook = SpreadsheetControl1.Document
            ' The sheet is found by name, so renaming the tab in the template breaks this lookup.
            SheetSalary = workbook.Worksheets("SalaryDetailsNew")
            ' BottomRowIndex is zero-based and the loop's upper bound is inclusive, so the last
            ' used row is read too.
            Dim tmprow As Integer = SheetSalary.GetDataRange.BottomRowIndex
            ' Paired with the EndUpdate in the Finally below, so the sheet is read as one batch.
            workbook.BeginUpdate()
            ' The inner Try/Finally makes EndUpdate run even when a row throws. The exception
            ' still reaches the outer Catch, so rows added before the failure stay in the table
            ' and AcceptChanges is skipped.
            Try
            CreateLog("Filling Salary .. start", "Excel 24Q", "FillSalaryNewfromfy2018_DT")
            ' Cell indexes are zero-based, so starting at 2 skips the first two sheet rows, which
            ' are treated as headers.
            For iSalaryRow As Double = 2 To tmprow
                ' Reading ends only when both column 0 (serial) and column 3 (name) are blank
                ' after trimming. A row with either one filled is read, and any rows below the
                ' first blank row are ignored.
                If Trim(SheetSalary.Cells(iSalaryRow, 0).DisplayText.ToString) = "" And Trim(SheetSalary.Cells(iSalaryRow, 3).DisplayText.ToString) = "" Then Exit For
                Dim dr1 As DataRow = DT_SalaryDetails.NewRow
                ' Val reads the leading numeric part of the text, so a blank cell or non-numeric
                ' text gives 0 rather than an error.
                dr1("EmpSerial") = Val(SheetSalary.Cells(iSalaryRow, 0).DisplayText)
                dr1("EmpPAN") = SheetSalary.Cells(iSalaryRow, 1).DisplayText.ToString
                dr1("PANRef") = SheetSalary.Cells(iSalaryRow, 2).DisplayText.ToString
                dr1("EmpName") = SheetSalary.Cells(iSalaryRow, 3).DisplayText.ToString
                dr1("EmpCategory") = SheetSalary.Cells(iSalaryRow, 4).DisplayText.ToString
                dr1("EmpFrom") = SheetSalary.Cells(iSalaryRow, 5).DisplayText.ToString
                dr1("EmpTo") = SheetSalary.Cells(iSalaryRow, 6).DisplayText.ToString
                dr1("GrossSalary_undersection_171") = Val(SheetSalary.Cells(iSalaryRow, 7).DisplayText.ToString)
                dr1("Valueofperquisites_Us_172") = Val(SheetSalary.Cells(iSalaryRow, 8).DisplayText.ToString)
                dr1("Profitsinlieuofsalary_US_173_asForm12BA") = Val(SheetSalary.Cells(iSalaryRow, 9).DisplayText.ToString)
                ' Computed rather than read: the sum of columns 7, 8 and 9. For example, 500000 +
                ' 20000 + 0 gives 520000. Column 10 is not read.
                dr1("TaxableAmount_deducted_by_currentemployer") = Val(SheetSalary.Cells(iSalaryRow, 7).DisplayText.ToString) + Val(SheetSalary.Cells(iSalaryRow, 8).DisplayText.ToString) + Val(SheetSalary.Cells(iSalaryRow, 9).DisplayText.ToString)
                ' The same sum is stored again, through Val, under this column.
                dr1("Totalamountofgrosssalary_received_from_current_employer") = Val(dr1("TaxableAmount_deducted_by_currentemployer"))
                dr1("ReportedTaxableAmount") = Val(SheetSalary.Cells(iSalaryRow, 11).DisplayText.ToString)
                ' Adds column 11 to the computed gross. For example, 520000 + 100000 gives 620000.
                ' Column 12 is not read.
                dr1("TotalSalary") = Val(dr1("Totalamountofgrosssalary_received_from_current_employer")) + Val(dr1("ReportedTaxableAmount"))
                dr1("TravelConcession_us_105") = Val(SheetSalary.Cells(iSalaryRow, 13).DisplayText.ToString)
                dr1("Deathcumretirementgratuity_us_1010") = Val(SheetSalary.Cells(iSalaryRow, 14).DisplayText.ToString)
                dr1("CommutedPension_us_1010A") = Val(SheetSalary.Cells(iSalaryRow, 15).DisplayText.ToString)
                dr1("Leavesalaryencashment_us_1010AA") = Val(SheetSalary.Cells(iSalaryRow, 16).DisplayText.ToString)
                dr1("HouseRentallowance_us_1013A") = Val(SheetSalary.Cells(iSalaryRow, 17).DisplayText.ToString)
                dr1("OtherExemption_us_10") = Val(SheetSalary.Cells(iSalaryRow, 18).DisplayText.ToString)
                ' The total exemption is taken from column 19 as entered, not summed from columns
                ' 13 to 18.
                dr1("TotalExemption_us_10") = Val(SheetSalary.Cells(iSalaryRow, 19).DisplayText.ToString)
                dr1("Deduction16ia_stddeduction") = Val(SheetSalary.Cells(iSalaryRow, 20).DisplayText.ToString)
                dr1("Deduction16ii") = Val(SheetSalary.Cells(iSalaryRow, 21).DisplayText.ToString)
                dr1("Deduction16iii") = Val(SheetSalary.Cells(iSalaryRow, 22).DisplayText.ToString)
                ' Unlike the exemption total, this total is recomputed from the three deduction
                ' fields. For example, 50000 + 0 + 2500 gives 52500.
                dr1("Total16Deduction") = Val(dr1("Deduction16ia_stddeduction")) + Val(dr1("Deduction16ii")) + Val(dr1("Deduction16iii"))
                ' From here through column 61, figures such as gross total income, chapter VI-A
                ' totals, tax, cess and shortfall are copied as entered and are not checked
                ' against one another.
                dr1("IncomeChargeableAmount") = Val(SheetSalary.Cells(iSalaryRow, 23).DisplayText.ToString)
                dr1("OtherIncomeandLossfromProperty") = Val(SheetSalary.Cells(iSalaryRow, 24).DisplayText.ToString)
                dr1("Income_from_othersources") = Val(SheetSalary.Cells(iSalaryRow, 25).DisplayText.ToString)
                dr1("GrossTotalIncome") = Val(SheetSalary.Cells(iSalaryRow, 26).DisplayText.ToString)
                dr1("Deduction80C") = Val(SheetSalary.Cells(iSalaryRow, 27).DisplayText.ToString)
                dr1("Deductible80C") = Val(SheetSalary.Cells(iSalaryRow, 28).DisplayText.ToString)
                dr1("Deduction80CCC") = Val(SheetSalary.Cells(iSalaryRow, 29).DisplayText.ToString)
                dr1("Deductible80CCC") = Val(SheetSalary.Cells(iSalaryRow, 30).DisplayText.ToString)
                dr1("Deduction80CCD_1") = Val(SheetSalary.Cells(iSalaryRow, 31).DisplayText.ToString)
                dr1("Deductible80CCD_1") = Val(SheetSalary.Cells(iSalaryRow, 32).DisplayText.ToString)
                dr1("Deduction80CCD_IB") = Val(SheetSalary.Cells(iSalaryRow, 33).DisplayText.ToString)
                dr1("Deductible80CCD_IB") = Val(SheetSalary.Cells(iSalaryRow, 34).DisplayText.ToString)
                dr1("Deduction80CCD_2") = Val(SheetSalary.Cells(iSalaryRow, 35).DisplayText.ToString)
                dr1("Deductible80CCD_2") = Val(SheetSalary.Cells(iSalaryRow, 36).DisplayText.ToString)
                dr1("Deduction80D") = Val(SheetSalary.Cells(iSalaryRow, 37).DisplayText.ToString)
                dr1("Deductible80D") = Val(SheetSalary.Cells(iSalaryRow, 38).DisplayText.ToString)
                dr1("Deduction80E") = Val(SheetSalary.Cells(iSalaryRow, 39).DisplayText.ToString)
                dr1("Deductible80E") = Val(SheetSalary.Cells(iSalaryRow, 40).DisplayText.ToString)
                dr1("Deduction80G") = Val(SheetSalary.Cells(iSalaryRow, 41).DisplayText.ToString)
                dr1("Qual80G") = Val(SheetSalary.Cells(iSalaryRow, 42).DisplayText.ToString)
                dr1("Deductible80G") = Val(SheetSalary.Cells(iSalaryRow, 43).DisplayText.ToString)
                dr1("Deduction80TTA") = Val(SheetSalary.Cells(iSalaryRow, 44).DisplayText.ToString)
                dr1("Qual80TTA") = Val(SheetSalary.Cells(iSalaryRow, 45).DisplayText.ToString)
                dr1("Deductible80TTA") = Val(SheetSalary.Cells(iSalaryRow, 46).DisplayText.ToString)
                dr1("OtherDeduction_chapterVIA") = Val(SheetSalary.Cells(iSalaryRow, 47).DisplayText.ToString)
                dr1("OtherQual_chapterVIA") = Val(SheetSalary.Cells(iSalaryRow, 48).DisplayText.ToString)
                dr1("OtherDeductible_chapterVIA") = Val(SheetSalary.Cells(iSalaryRow, 49).DisplayText.ToString)
                dr1("TotalDeduction_chapterVIA") = Val(SheetSalary.Cells(iSalaryRow, 50).DisplayText.ToString)
                dr1("TotalTaxableIncome") = Val(SheetSalary.Cells(iSalaryRow, 51).DisplayText.ToString)
                dr1("IncomeTax") = Val(SheetSalary.Cells(iSalaryRow, 52).DisplayText.ToString)
                dr1("Rebateus87A") = Val(SheetSalary.Cells(iSalaryRow, 53).DisplayText.ToString)
                dr1("Surcharge") = Val(SheetSalary.Cells(iSalaryRow, 54).DisplayText.ToString)
                dr1("Cess") = Val(SheetSalary.Cells(iSalaryRow, 55).DisplayText.ToString)
                dr1("Reliefus89") = Val(SheetSalary.Cells(iSalaryRow, 56).DisplayText.ToString)
                dr1("NetIncomeTax") = Val(SheetSalary.Cells(iSalaryRow, 57).DisplayText.ToString)
                dr1("TotalTaxDeducted") = Val(SheetSalary.Cells(iSalaryRow, 58).DisplayText.ToString)
                dr1("ReportedAmountofTDS") = Val(SheetSalary.Cells(iSalaryRow, 59).DisplayText.ToString)
                dr1("TotalTaxDeducted_WholeYear") = Val(SheetSalary.Cells(iSalaryRow, 60).DisplayText.ToString)
                dr1("Shortfall") = Val(SheetSalary.Cells(iSalaryRow, 61).DisplayText.ToString)
                ' The yes/no flags are first copied as text, and the two checks below then replace
                ' a blank cell with "N". The order matters, because each check overwrites the
                ' value just assigned.
                dr1("TaxDeductedatHigherRate") = SheetSalary.Cells(iSalaryRow, 62).DisplayText.ToString
                dr1("Whether_RentPayment_Exceeds_1Lakh") = SheetSalary.Cells(iSalaryRow, 63).DisplayText.ToString
                If SheetSalary.Cells(iSalaryRow, 62).DisplayText.ToString = "" Then dr1("TaxDeductedatHigherRate") = "N"
                If SheetSalary.Cells(iSalaryRow, 63).DisplayText.ToString = "" Then dr1("Whether_RentPayment_Exceeds_1Lakh") = "N"

                ' The landlord count is numeric. All four PAN/name pairs are read whatever the
                ' count, so unused pairs are stored as empty strings.
                dr1("PANCount_Landlord") = Val(SheetSalary.Cells(iSalaryRow, 64).DisplayText.ToString)
                dr1("PAN_Landlord1") = SheetSalary.Cells(iSalaryRow, 65).DisplayText.ToString
                dr1("Name_Landlord1") = SheetSalary.Cells(iSalaryRow, 66).DisplayText.ToString
                dr1("PAN_Landlord2") = SheetSalary.Cells(iSalaryRow, 67).DisplayText.ToString
                dr1("Name_Landlord2") = SheetSalary.Cells(iSalaryRow, 68).DisplayText.ToString
                dr1("PAN_Landlord3") = SheetSalary.Cells(iSalaryRow, 69).DisplayText.ToString
                dr1("Name_Landlord3") = SheetSalary.Cells(iSalaryRow, 70).DisplayText.ToString
                dr1("PAN_Landlord4") = SheetSalary.Cells(iSalaryRow, 71).DisplayText.ToString
                dr1("Name_Landlord4") = SheetSalary.Cells(iSalaryRow, 72).DisplayText.ToString
                dr1("Whether_Interestpaid_to_Lender") = SheetSalary.Cells(iSalaryRow, 73).DisplayText.ToString
                ' A blank lender-interest flag defaults to "N", in the same way as the flags
                ' above.
                If SheetSalary.Cells(iSalaryRow, 73).DisplayText.ToString = "" Then dr1("Whether_Interestpaid_to_Lender") = "N"

                ' The lender count and the four lender PAN/name pairs follow the same pattern as
                ' the landlord fields.
                dr1("PANCount_Lender") = Val(SheetSalary.Cells(iSalaryRow, 74).DisplayText.ToString)
                dr1("PAN_Lender1") = SheetSalary.Cells(iSalaryRow, 75).DisplayText.ToString
                dr1("Name_Lender1") = SheetSalary.Cells(iSalaryRow, 76).DisplayText.ToString
                dr1("PAN_Lender2") = SheetSalary.Cells(iSalaryRow, 77).DisplayText.ToString
                dr1("Name_Lender2") = SheetSalary.Cells(iSalaryRow, 78).DisplayText.ToString
                dr1("PAN_Lender3") = SheetSalary.Cells(iSalaryRow, 79).DisplayText.ToString
                dr1("Name_Lender3") = SheetSalary.Cells(iSalaryRow, 80).DisplayText.ToString
                dr1("PAN_Lender4") = SheetSalary.Cells(iSalaryRow, 81).DisplayText.ToString
                dr1("Name_Lender4") = SheetSalary.Cells(iSalaryRow, 82).DisplayText.ToString
                dr1("Whether_contributions_paid_by_trustees") = SheetSalary.Cells(iSalaryRow, 83).DisplayText.ToString
                ' A blank trustee-contribution flag also defaults to "N".
                If SheetSalary.Cells(iSalaryRow, 83).DisplayText.ToString = "" Then dr1("Whether_contributions_paid_by_trustees") = "N"

                dr1("Name_superannuationfund") = SheetSalary.Cells(iSalaryRow, 84).DisplayText.ToString
                ' The contribution dates are kept as the cell's display text and are not parsed
                ' into date values.
                dr1("Datefrom_Contributions") = SheetSalary.Cells(iSalaryRow, 85).DisplayText.ToString
                dr1("Dateto_Contributions") = SheetSalary.Cells(iSalaryRow, 86).DisplayText.ToString
                dr1("AmountPaid_Contributions") = Val(SheetSalary.Cells(iSalaryRow, 87).DisplayText.ToString)
                dr1("RateofDeduction") = Val(SheetSalary.Cells(iSalaryRow, 88).DisplayText.ToString)
                dr1("Taxdeducted_superannuationfund") = Val(SheetSalary.Cells(iSalaryRow, 89).DisplayText.ToString)
                dr1("GrossTotalIncome_superannuationfund") = Val(SheetSalary.Cells(iSalaryRow, 90).DisplayText.ToString)
                dr1("OtherSplAllow") = Val(SheetSalary.Cells(iSalaryRow, 91).DisplayText.ToString)
                dr1("ReportedOtherTDS") = Val(SheetSalary.Cells(iSalaryRow, 92).DisplayText.ToString)
                ' The tax-regime choice is stored as the cell's text with no default applied, so a
                ' blank cell stays blank.
                dr1("Whether_Opting_Taxtion") = SheetSalary.Cells(iSalaryRow, 93).DisplayText.ToString
                ' The row joins the table only after every field has been set, so a failure
                ' partway through a row adds nothing for that row.
                DT_SalaryDetails.Rows.Add(dr1)
                iDeducteeInfo += 1
            Next
            Finally
                ' Ends the batch begun before the loop, whether the loop finished or threw.
                workbook.EndUpdate()
            End Try
            ' AcceptChanges marks the added rows as unchanged. It is reached only when the whole
            ' loop succeeds and at least one row was read.
            If iDeducteeInfo > 0 Then
                DT_SalaryDetails.AcceptChanges()
            End If
            CreateLog("Filling Salary .. End", "Excel 24Q", "FillSalaryNewfromfy2018_DT")
        Catch ex As Exception
            ' Runs for failures anywhere in the method, including those that passed through the
            ' inner Finally. It logs the exception under the form's name and this method, then
            ' shows its message to the user.
            FinishWaiting()
            CreateLog(ex, Me.Name, "FillSalaryNewfromfy2018_DT")
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#End Region


#End Region

End Class
