' Loads employee salary rows from the "SalaryDetailsNew" worksheet of the form's spreadsheet
' control into the shared SalaryInf array, one element per sheet row. SalaryRows is the shared
' count: the array is reset to a single slot 0 and grown by one before each row is stored, so
' employee records sit at indexes 1 to SalaryRows. Most fields are copied as cell display text,
' but three totals are computed here from other columns. Blank yes/no flags default to "N", and
' landlord and lender details are read only when their count column is positive. The normal path
' and the error path both end by calling FinishWaiting.
Imports System.Net.Mail
Imports System.Data.OleDb
Imports WatiN.Core
Imports System.Xml.XPath
Imports System.Math

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Sub GetSalaryDataNew2018()
        Try

            Dim RowC As Integer
            Dim i As Integer
            ' Resetting the count first keeps the loop's index arithmetic valid when this runs
            ' again on a new sheet.
            SalaryRows = 0

            ' ReDim without Preserve discards any earlier salary data and leaves only slot 0,
            ' which is never filled with a row.
            ReDim SalaryInf(SalaryRows)
            InitiateSalaryType()
            ' A missing sheet with this name raises an exception, which is caught below and
            ' logged, so nothing is loaded.
            SheetSalary = SpreadsheetControl1.Document.Worksheets("SalaryDetailsNew")

            ' BottomRowIndex is a zero-based row index that includes the header rows, so
            ' dblTotalNoSalary is not the employee count; a sheet whose data ends at index 11
            ' gives 11 here even though only rows 2 to 11, ten employees, are read.
            RowC = SheetSalary.GetDataRange.BottomRowIndex
            dblTotalNoSalary = RowC
            CreateLog("GetSalaryDataNew2018 Checking.. start", "Excel 24Q", "GetSalaryDataNew2018")
            ' Starting at index 2 skips the first two sheet rows, which hold headers.
            For i = 2 To RowC
                ' Reading stops at the first row whose name column (index 3) is blank or only
                ' spaces, so rows below a gap are never loaded even if they hold data.
                If Trim(SheetSalary.Cells(i, 3).DisplayText.ToString) = "" Then Exit For
                SalaryRows = SalaryRows + 1
                ' Preserve keeps the records already stored while the array grows by one element
                ' for this row.
                ReDim Preserve SalaryInf(SalaryRows)

                ' Cells is addressed as (row, column), both zero-based; columns 0 to 9 are copied
                ' as text exactly as shown, thousands separators included.
                SalaryInf(SalaryRows).EmpSerial = SheetSalary.Cells(i, 0).DisplayText.ToString
                SalaryInf(SalaryRows).EmpPAN = SheetSalary.Cells(i, 1).DisplayText.ToString
                SalaryInf(SalaryRows).PANRef = SheetSalary.Cells(i, 2).DisplayText.ToString
                SalaryInf(SalaryRows).EmpName = SheetSalary.Cells(i, 3).DisplayText.ToString
                SalaryInf(SalaryRows).EmpCategory = SheetSalary.Cells(i, 4).DisplayText.ToString
                SalaryInf(SalaryRows).EmpFrom = SheetSalary.Cells(i, 5).DisplayText.ToString
                SalaryInf(SalaryRows).EmpTo = SheetSalary.Cells(i, 6).DisplayText.ToString
                SalaryInf(SalaryRows).GrossSalary_undersection_171 = SheetSalary.Cells(i, 7).DisplayText.ToString
                SalaryInf(SalaryRows).Valueofperquisites_Us_172 = SheetSalary.Cells(i, 8).DisplayText.ToString
                SalaryInf(SalaryRows).Profitsinlieuofsalary_US_173_asForm12BA = SheetSalary.Cells(i, 9).DisplayText.ToString
                ' Column 10 is not read. Its value is the sum of columns 7 to 9, for example
                ' 500000 + 20000 + 0 = 520000. Commas are removed from the display text before Val
                ' reads it, so "5,00,000" counts as 500000.
                SalaryInf(SalaryRows).TaxableAmount_deducted_by_currentemployer = Val(Replace(SalaryInf(SalaryRows).GrossSalary_undersection_171, ",", "")) + Val(Replace(SalaryInf(SalaryRows).Valueofperquisites_Us_172, ",", "")) + Val(Replace(SalaryInf(SalaryRows).Profitsinlieuofsalary_US_173_asForm12BA, ",", ""))
                ' The gross total received takes the same computed sum; no separate column is read
                ' for it.
                SalaryInf(SalaryRows).Totalamountofgrosssalary_received_from_current_employer = SalaryInf(SalaryRows).TaxableAmount_deducted_by_currentemployer
                ' Column 11 is stored as text, and its commas are stripped only when it is added
                ' into TotalSalary below.
                SalaryInf(SalaryRows).ReportedTaxableAmount = SheetSalary.Cells(i, 11).DisplayText.ToString
                ' Column 12 is skipped because its value is computed here, for example 520000 +
                ' Val("1,00,000" without commas) = 520000 + 100000 = 620000.
                SalaryInf(SalaryRows).TotalSalary = Val(SalaryInf(SalaryRows).Totalamountofgrosssalary_received_from_current_employer) + Val(Replace(SalaryInf(SalaryRows).ReportedTaxableAmount, ",", ""))
                ' Columns 13 to 19 are stored verbatim as text; the exemption total in column 19
                ' is taken from the sheet and not recomputed from 13 to 18.
                SalaryInf(SalaryRows).TravelConcession_us_105 = SheetSalary.Cells(i, 13).DisplayText.ToString
                SalaryInf(SalaryRows).Deathcumretirementgratuity_us_1010 = SheetSalary.Cells(i, 14).DisplayText.ToString
                SalaryInf(SalaryRows).CommutedPension_us_1010A = SheetSalary.Cells(i, 15).DisplayText.ToString
                SalaryInf(SalaryRows).Leavesalaryencashment_us_1010AA = SheetSalary.Cells(i, 16).DisplayText.ToString
                SalaryInf(SalaryRows).HouseRentallowance_us_1013A = SheetSalary.Cells(i, 17).DisplayText.ToString
                SalaryInf(SalaryRows).OtherExemption_us_10 = SheetSalary.Cells(i, 18).DisplayText.ToString
                SalaryInf(SalaryRows).TotalExemption_us_10 = SheetSalary.Cells(i, 19).DisplayText.ToString
                ' Columns 20 to 22 are kept as raw text, formatting included, even though their
                ' numeric sum is computed on the next line.
                SalaryInf(SalaryRows).Deduction16ia_stddeduction = SheetSalary.Cells(i, 20).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction16ii = SheetSalary.Cells(i, 21).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction16iii = SheetSalary.Cells(i, 22).DisplayText.ToString
                ' Val of an empty cell is 0, so a missing deduction adds nothing; for example
                ' 50000 + 2400 + "2,500" gives 50000 + 2400 + 2500 = 54900.
                SalaryInf(SalaryRows).Total16Deduction = Val(Replace(SalaryInf(SalaryRows).Deduction16ia_stddeduction, ",", "")) + Val(Replace(SalaryInf(SalaryRows).Deduction16ii, ",", "")) + Val(Replace(SalaryInf(SalaryRows).Deduction16iii, ",", ""))
                ' Columns 23 to 61 are copied as text without validation; totals such as gross
                ' total income, the chapter VI-A total and net tax come from the sheet as shown,
                ' not from the parts read here.
                SalaryInf(SalaryRows).IncomeChargeableAmount = SheetSalary.Cells(i, 23).DisplayText.ToString
                SalaryInf(SalaryRows).OtherIncomeandLossfromProperty = SheetSalary.Cells(i, 24).DisplayText.ToString
                SalaryInf(SalaryRows).Income_from_othersources = SheetSalary.Cells(i, 25).DisplayText.ToString
                SalaryInf(SalaryRows).GrossTotalIncome = SheetSalary.Cells(i, 26).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80C = SheetSalary.Cells(i, 27).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80C = SheetSalary.Cells(i, 28).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80CCC = SheetSalary.Cells(i, 29).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80CCC = SheetSalary.Cells(i, 30).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80CCD_1 = SheetSalary.Cells(i, 31).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80CCD_1 = SheetSalary.Cells(i, 32).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80CCD_IB = SheetSalary.Cells(i, 33).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80CCD_IB = SheetSalary.Cells(i, 34).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80CCD_2 = SheetSalary.Cells(i, 35).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80CCD_2 = SheetSalary.Cells(i, 36).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80D = SheetSalary.Cells(i, 37).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80D = SheetSalary.Cells(i, 38).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80E = SheetSalary.Cells(i, 39).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80E = SheetSalary.Cells(i, 40).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80G = SheetSalary.Cells(i, 41).DisplayText.ToString
                SalaryInf(SalaryRows).Qual80G = SheetSalary.Cells(i, 42).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80G = SheetSalary.Cells(i, 43).DisplayText.ToString
                SalaryInf(SalaryRows).Deduction80TTA = SheetSalary.Cells(i, 44).DisplayText.ToString
                SalaryInf(SalaryRows).Qual80TTA = SheetSalary.Cells(i, 45).DisplayText.ToString
                SalaryInf(SalaryRows).Deductible80TTA = SheetSalary.Cells(i, 46).DisplayText.ToString
                SalaryInf(SalaryRows).OtherDeduction_chapterVIA = SheetSalary.Cells(i, 47).DisplayText.ToString
                SalaryInf(SalaryRows).OtherQual_chapterVIA = SheetSalary.Cells(i, 48).DisplayText.ToString
                SalaryInf(SalaryRows).OtherDeductible_chapterVIA = SheetSalary.Cells(i, 49).DisplayText.ToString
                SalaryInf(SalaryRows).TotalDeduction_chapterVIA = SheetSalary.Cells(i, 50).DisplayText.ToString
                SalaryInf(SalaryRows).TotalTaxableIncome = SheetSalary.Cells(i, 51).DisplayText.ToString
                SalaryInf(SalaryRows).IncomeTax = SheetSalary.Cells(i, 52).DisplayText.ToString
                SalaryInf(SalaryRows).Rebateus87A = SheetSalary.Cells(i, 53).DisplayText.ToString
                SalaryInf(SalaryRows).Surcharge = SheetSalary.Cells(i, 54).DisplayText.ToString
                SalaryInf(SalaryRows).Cess = SheetSalary.Cells(i, 55).DisplayText.ToString
                SalaryInf(SalaryRows).Reliefus89 = SheetSalary.Cells(i, 56).DisplayText.ToString
                SalaryInf(SalaryRows).NetIncomeTax = SheetSalary.Cells(i, 57).DisplayText.ToString
                SalaryInf(SalaryRows).TotalTaxDeducted = SheetSalary.Cells(i, 58).DisplayText.ToString
                SalaryInf(SalaryRows).ReportedAmountofTDS = SheetSalary.Cells(i, 59).DisplayText.ToString
                SalaryInf(SalaryRows).TotalTaxDeducted_WholeYear = SheetSalary.Cells(i, 60).DisplayText.ToString
                SalaryInf(SalaryRows).Shortfall = SheetSalary.Cells(i, 61).DisplayText.ToString
                SalaryInf(SalaryRows).TaxDeductedatHigherRate = SheetSalary.Cells(i, 62).DisplayText.ToString
                ' Only an exactly empty display text becomes "N"; any other value, including lower
                ' case or spaces, is kept as it is.
                If SalaryInf(SalaryRows).TaxDeductedatHigherRate = "" Then SalaryInf(SalaryRows).TaxDeductedatHigherRate = "N"
                SalaryInf(SalaryRows).Whether_RentPayment_Exceeds_1Lakh = SheetSalary.Cells(i, 63).DisplayText.ToString
                If SalaryInf(SalaryRows).Whether_RentPayment_Exceeds_1Lakh = "" Then SalaryInf(SalaryRows).Whether_RentPayment_Exceeds_1Lakh = "N"
                ' Val reads the leading number of the cell text, so an empty or non-numeric cell
                ' gives 0 and the landlord columns are then not read.
                SalaryInf(SalaryRows).PANCount_Landlord = Val(SheetSalary.Cells(i, 64).DisplayText.ToString)
                ' Any positive count reads all four landlord PAN and name pairs (columns 65 to
                ' 72), whatever the count; with a count of 1, slots 2 to 4 just take whatever the
                ' sheet holds there.
                If Val(SalaryInf(SalaryRows).PANCount_Landlord) > 0 Then
                    SalaryInf(SalaryRows).PAN_Landlord1 = SheetSalary.Cells(i, 65).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Landlord1 = SheetSalary.Cells(i, 66).DisplayText.ToString
                    SalaryInf(SalaryRows).PAN_Landlord2 = SheetSalary.Cells(i, 67).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Landlord2 = SheetSalary.Cells(i, 68).DisplayText.ToString
                    SalaryInf(SalaryRows).PAN_Landlord3 = SheetSalary.Cells(i, 69).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Landlord3 = SheetSalary.Cells(i, 70).DisplayText.ToString
                    SalaryInf(SalaryRows).PAN_Landlord4 = SheetSalary.Cells(i, 71).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Landlord4 = SheetSalary.Cells(i, 72).DisplayText.ToString
                Else
                    ' With a zero count all eight landlord fields are set to empty strings, so
                    ' these fields hold defined empty values for this row.
                    SalaryInf(SalaryRows).PAN_Landlord1 = ""
                    SalaryInf(SalaryRows).Name_Landlord1 = ""
                    SalaryInf(SalaryRows).PAN_Landlord2 = ""
                    SalaryInf(SalaryRows).Name_Landlord2 = ""
                    SalaryInf(SalaryRows).PAN_Landlord3 = ""
                    SalaryInf(SalaryRows).Name_Landlord3 = ""
                    SalaryInf(SalaryRows).PAN_Landlord4 = ""
                    SalaryInf(SalaryRows).Name_Landlord4 = ""
                End If
                ' The lender block follows the same pattern as the landlord block: a flag that
                ' defaults to "N", a count read with Val, and four PAN and name pairs.
                SalaryInf(SalaryRows).Whether_Interestpaid_to_Lender = SheetSalary.Cells(i, 73).DisplayText.ToString
                If SalaryInf(SalaryRows).Whether_Interestpaid_to_Lender = "" Then SalaryInf(SalaryRows).Whether_Interestpaid_to_Lender = "N"
                SalaryInf(SalaryRows).PANCount_Lender = Val(SheetSalary.Cells(i, 74).DisplayText.ToString)
                ' A positive lender count reads columns 75 to 82 whatever the count; zero or
                ' non-numeric text clears all eight fields instead.
                If Val(SalaryInf(SalaryRows).PANCount_Lender) > 0 Then
                    SalaryInf(SalaryRows).PAN_Lender1 = SheetSalary.Cells(i, 75).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Lender1 = SheetSalary.Cells(i, 76).DisplayText.ToString
                    SalaryInf(SalaryRows).PAN_Lender2 = SheetSalary.Cells(i, 77).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Lender2 = SheetSalary.Cells(i, 78).DisplayText.ToString
                    SalaryInf(SalaryRows).PAN_Lender3 = SheetSalary.Cells(i, 79).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Lender3 = SheetSalary.Cells(i, 80).DisplayText.ToString
                    SalaryInf(SalaryRows).PAN_Lender4 = SheetSalary.Cells(i, 81).DisplayText.ToString
                    SalaryInf(SalaryRows).Name_Lender4 = SheetSalary.Cells(i, 82).DisplayText.ToString
                Else
                    SalaryInf(SalaryRows).PAN_Lender1 = ""
                    SalaryInf(SalaryRows).Name_Lender1 = ""
                    SalaryInf(SalaryRows).PAN_Lender2 = ""
                    SalaryInf(SalaryRows).Name_Lender2 = ""
                    SalaryInf(SalaryRows).PAN_Lender3 = ""
                    SalaryInf(SalaryRows).Name_Lender3 = ""
                    SalaryInf(SalaryRows).PAN_Lender4 = ""
                    SalaryInf(SalaryRows).Name_Lender4 = ""
                End If
                ' The superannuation flag defaults to "N", but columns 84 to 90 are read whatever
                ' its value, so their text is stored even when the flag is "N".
                SalaryInf(SalaryRows).Whether_contributions_paid_by_trustees = SheetSalary.Cells(i, 83).DisplayText.ToString
                If SalaryInf(SalaryRows).Whether_contributions_paid_by_trustees = "" Then SalaryInf(SalaryRows).Whether_contributions_paid_by_trustees = "N"
                SalaryInf(SalaryRows).Name_superannuationfund = SheetSalary.Cells(i, 84).DisplayText.ToString
                SalaryInf(SalaryRows).Datefrom_Contributions = SheetSalary.Cells(i, 85).DisplayText.ToString
                SalaryInf(SalaryRows).Dateto_Contributions = SheetSalary.Cells(i, 86).DisplayText.ToString
                SalaryInf(SalaryRows).AmountPaid_Contributions = SheetSalary.Cells(i, 87).DisplayText.ToString
                SalaryInf(SalaryRows).RateofDeduction = SheetSalary.Cells(i, 88).DisplayText.ToString
                SalaryInf(SalaryRows).Taxdeducted_superannuationfund = SheetSalary.Cells(i, 89).DisplayText.ToString
                SalaryInf(SalaryRows).GrossTotalIncome_superannuationfund = SheetSalary.Cells(i, 90).DisplayText.ToString
                ' Column 91 is the last one read and has no default, so a blank cell stays an
                ' empty string.
                SalaryInf(SalaryRows).Whether_Opting_Taxtion = SheetSalary.Cells(i, 91).DisplayText.ToString
            Next

            ' FinishWaiting runs only after every row up to the first blank name has been stored.
            FinishWaiting()
        Catch ex As Exception
            ' An exception on any row ends the read there; rows stored before it stay in
            ' SalaryInf, and SalaryRows keeps counting them, so callers can see a partial load
            ' after the error has been logged.
            CreateLog(ex, "Excel 24Q", "GetSalaryDataNew2018")
            FinishWaiting()
        End Try
    End Sub
End Class
