' Loads employee salary rows from a worksheet of the form's spreadsheet control into the shared
' SalaryInf array, using either the older "Salary Details" layout or the wider "Salary Details
' New" layout. Both readers first reset SalaryRows and SalaryInf, then call InitiateSalaryType and
' point the shared SheetSalary field at their sheet. They then walk sheet rows from index 2 down
' to the last used row, and stop at the first row whose column 3 is blank. Each kept row grows the
' array by one, so records sit at indices 1 to SalaryRows, and slot 0 stays as the first ReDim
' left it. Values are copied as each cell's DisplayText, so they keep the sheet's formatting.
Imports System
Imports System.Data.OleDb
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Utils
Imports DevExpress.Utils.LocalizationGeneric
Imports DevExpress.Spreadsheet.Localization
Imports DevExpress.XtraSpreadsheet.Localization
Imports ExtExpress
Imports MySql.Data.MySqlClient

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the older layout, columns 0 to 25, one column per SalaryInf field in order.
    ''' </summary>
    Private Sub GetSalaryData()
        SalaryRows = 0
        ' ReDim to upper bound 0 gives a single element at index 0, which the loop never fills
        ' because it increments SalaryRows before writing.
        ReDim SalaryInf(SalaryRows)
        InitiateSalaryType()
        SheetSalary = SpreadsheetControl1.Document.Worksheets("Salary Details")
        Dim intSalaryRow As Integer
        ' BottomRowIndex is the zero-based index of the last row in the used range.
        Dim intTotalSalaryRows As Integer = SheetSalary.GetDataRange.BottomRowIndex
        ' Holds the bottom row index, not the number of records loaded. For example, with used
        ' rows through index 10 and no blank names, this stores 10 while rows 2 to 10 yield 9
        ' records.
        dblTotalNoSalary = intTotalSalaryRows
        CreateLog("GetSalaryData Checking.. start", "Excel 24Q", "GetSalaryData")
        ' Starting at index 2 means the first two sheet rows are never read. If the bottom index
        ' is below 2, the loop does not run and SalaryRows stays 0.
        For intSalaryRow = 2 To intTotalSalaryRows
            ' A blank name (after Trim) ends the read, so any rows below a gap are ignored even if
            ' they hold data.
            If Trim(SheetSalary.Cells(intSalaryRow, 3).DisplayText.ToString) = "" Then
                Exit For
            End If
            SalaryRows = SalaryRows + 1
            ' The progress text pairs the bottom row index with the count of records read so far.
            StartWaiting("Total Salary Details Row Is:" & intTotalSalaryRows & " Current Row Is:" & SalaryRows)
            ' Preserve keeps the records already read while adding slot SalaryRows.
            ReDim Preserve SalaryInf(SalaryRows)
            ' DisplayText is the cell's text as shown, so a number formatted as "1,500.00" is
            ' stored with its separators.
            SalaryInf(SalaryRows).EmpSerial = SheetSalary.Cells(intSalaryRow, 0).DisplayText
            SalaryInf(SalaryRows).EmpPAN = SheetSalary.Cells(intSalaryRow, 1).DisplayText
            SalaryInf(SalaryRows).PANRef = SheetSalary.Cells(intSalaryRow, 2).DisplayText
            SalaryInf(SalaryRows).EmpName = SheetSalary.Cells(intSalaryRow, 3).DisplayText
            SalaryInf(SalaryRows).EmpCategory = SheetSalary.Cells(intSalaryRow, 4).DisplayText
            SalaryInf(SalaryRows).EmpFrom = SheetSalary.Cells(intSalaryRow, 5).DisplayText
            SalaryInf(SalaryRows).EmpTo = SheetSalary.Cells(intSalaryRow, 6).DisplayText
            SalaryInf(SalaryRows).TotalSalary = SheetSalary.Cells(intSalaryRow, 7).DisplayText
            SalaryInf(SalaryRows).Deduction16ii = SheetSalary.Cells(intSalaryRow, 8).DisplayText
            SalaryInf(SalaryRows).Deduction16iii = SheetSalary.Cells(intSalaryRow, 9).DisplayText
            SalaryInf(SalaryRows).Total16Deduction = SheetSalary.Cells(intSalaryRow, 10).DisplayText
            SalaryInf(SalaryRows).TaxableSalary = SheetSalary.Cells(intSalaryRow, 11).DisplayText
            SalaryInf(SalaryRows).OtherIncome = SheetSalary.Cells(intSalaryRow, 12).DisplayText
            SalaryInf(SalaryRows).GrossTotalIncome = SheetSalary.Cells(intSalaryRow, 13).DisplayText
            SalaryInf(SalaryRows).Ded80CCE = SheetSalary.Cells(intSalaryRow, 14).DisplayText
            SalaryInf(SalaryRows).Ded80CCF = SheetSalary.Cells(intSalaryRow, 15).DisplayText
            SalaryInf(SalaryRows).OtherDeduction = SheetSalary.Cells(intSalaryRow, 16).DisplayText
            SalaryInf(SalaryRows).TotalDeduction = SheetSalary.Cells(intSalaryRow, 17).DisplayText
            SalaryInf(SalaryRows).TotalTax = SheetSalary.Cells(intSalaryRow, 18).DisplayText
            SalaryInf(SalaryRows).IncomeTax = SheetSalary.Cells(intSalaryRow, 19).DisplayText
            SalaryInf(SalaryRows).Surcharge = SheetSalary.Cells(intSalaryRow, 20).DisplayText
            SalaryInf(SalaryRows).Cess = SheetSalary.Cells(intSalaryRow, 21).DisplayText
            SalaryInf(SalaryRows).Reliefus89 = SheetSalary.Cells(intSalaryRow, 22).DisplayText
            SalaryInf(SalaryRows).NetIncomeTax = SheetSalary.Cells(intSalaryRow, 23).DisplayText
            SalaryInf(SalaryRows).TotalTaxDeposited = SheetSalary.Cells(intSalaryRow, 24).DisplayText
            SalaryInf(SalaryRows).Shortfall = SheetSalary.Cells(intSalaryRow, 25).DisplayText
        Next intSalaryRow
    End Sub

    ''' <summary>
    ''' Same flow as GetSalaryData, applied to "Salary Details New" and reading columns 0 to 57. It
    ''' computes Total16Deduction instead of reading it, defaults blank yes/no flags to "N", and
    ''' adds landlord, lender and superannuation columns.
    ''' </summary>
    Private Sub GetSalaryDataNew()
        SalaryRows = 0
        ReDim SalaryInf(SalaryRows)
        InitiateSalaryType()
        SheetSalary = SpreadsheetControl1.Document.Worksheets("Salary Details New")
        Dim intSalaryRow As Integer
        Dim intTotalSalaryRows As Integer = SheetSalary.GetDataRange.BottomRowIndex
        ' As in GetSalaryData, this is the bottom row index, not the record count.
        dblTotalNoSalary = intTotalSalaryRows
        CreateLog("GetSalaryDataNew Checking.. start", "Excel 24Q", "GetSalaryDataNew")
        For intSalaryRow = 2 To intTotalSalaryRows
            ' Column 3 is still the name column in this layout, so the same blank-name rule ends
            ' the read.
            If Trim(SheetSalary.Cells(intSalaryRow, 3).DisplayText.ToString) = "" Then
                Exit For
            End If
            SalaryRows = SalaryRows + 1
            StartWaiting("Total Salary Details Row Is:" & intTotalSalaryRows & " Current Row Is:" & SalaryRows)
            ReDim Preserve SalaryInf(SalaryRows)
            SalaryInf(SalaryRows).EmpSerial = SheetSalary.Cells(intSalaryRow, 0).DisplayText
            SalaryInf(SalaryRows).EmpPAN = SheetSalary.Cells(intSalaryRow, 1).DisplayText
            SalaryInf(SalaryRows).PANRef = SheetSalary.Cells(intSalaryRow, 2).DisplayText
            SalaryInf(SalaryRows).EmpName = SheetSalary.Cells(intSalaryRow, 3).DisplayText
            SalaryInf(SalaryRows).EmpCategory = SheetSalary.Cells(intSalaryRow, 4).DisplayText
            SalaryInf(SalaryRows).EmpFrom = SheetSalary.Cells(intSalaryRow, 5).DisplayText
            SalaryInf(SalaryRows).EmpTo = SheetSalary.Cells(intSalaryRow, 6).DisplayText
            ' Columns 7 and 8 have no counterpart in the older layout, so TotalSalary and the two
            ' section 16 deductions sit two columns further right than in GetSalaryData.
            SalaryInf(SalaryRows).TaxableAmount = SheetSalary.Cells(intSalaryRow, 7).DisplayText
            SalaryInf(SalaryRows).ReportedTaxableAmount = SheetSalary.Cells(intSalaryRow, 8).DisplayText
            SalaryInf(SalaryRows).TotalSalary = SheetSalary.Cells(intSalaryRow, 9).DisplayText
            SalaryInf(SalaryRows).Deduction16ii = SheetSalary.Cells(intSalaryRow, 10).DisplayText
            SalaryInf(SalaryRows).Deduction16iii = SheetSalary.Cells(intSalaryRow, 11).DisplayText
            ' Columns 10 and 11 are summed after stripping commas, because Val stops at the first
            ' character it cannot parse. Without the Replace, "1,500.00" would give 1. With it,
            ' "1,500.00" and "2,000" give 1500 + 2000 = 3500, and a blank cell counts as 0.
            SalaryInf(SalaryRows).Total16Deduction = Val(SheetSalary.Cells(intSalaryRow, 10).DisplayText.Replace(",", "")) + Val(SheetSalary.Cells(intSalaryRow, 11).DisplayText.Replace(",", ""))
            ' Because no total column is read, TaxableSalary through TotalTaxDeposited sit one
            ' column right of the older layout.
            SalaryInf(SalaryRows).TaxableSalary = SheetSalary.Cells(intSalaryRow, 12).DisplayText
            SalaryInf(SalaryRows).OtherIncome = SheetSalary.Cells(intSalaryRow, 13).DisplayText
            SalaryInf(SalaryRows).GrossTotalIncome = SheetSalary.Cells(intSalaryRow, 14).DisplayText
            SalaryInf(SalaryRows).Ded80CCE = SheetSalary.Cells(intSalaryRow, 15).DisplayText
            SalaryInf(SalaryRows).Ded80CCF = SheetSalary.Cells(intSalaryRow, 16).DisplayText
            SalaryInf(SalaryRows).OtherDeduction = SheetSalary.Cells(intSalaryRow, 17).DisplayText
            SalaryInf(SalaryRows).TotalDeduction = SheetSalary.Cells(intSalaryRow, 18).DisplayText
            SalaryInf(SalaryRows).TotalTax = SheetSalary.Cells(intSalaryRow, 19).DisplayText
            SalaryInf(SalaryRows).IncomeTax = SheetSalary.Cells(intSalaryRow, 20).DisplayText
            SalaryInf(SalaryRows).Surcharge = SheetSalary.Cells(intSalaryRow, 21).DisplayText
            SalaryInf(SalaryRows).Cess = SheetSalary.Cells(intSalaryRow, 22).DisplayText
            SalaryInf(SalaryRows).Reliefus89 = SheetSalary.Cells(intSalaryRow, 23).DisplayText
            SalaryInf(SalaryRows).NetIncomeTax = SheetSalary.Cells(intSalaryRow, 24).DisplayText
            SalaryInf(SalaryRows).TotalTaxDeposited = SheetSalary.Cells(intSalaryRow, 25).DisplayText
            ' Columns 26 and 27 are new in this layout, which pushes Shortfall to column 28.
            SalaryInf(SalaryRows).ReportedAmountofTDS = SheetSalary.Cells(intSalaryRow, 26).DisplayText
            SalaryInf(SalaryRows).TotalAmountofTDS = SheetSalary.Cells(intSalaryRow, 27).DisplayText
            SalaryInf(SalaryRows).Shortfall = SheetSalary.Cells(intSalaryRow, 28).DisplayText
            SalaryInf(SalaryRows).TaxDeductedatHigherRate = SheetSalary.Cells(intSalaryRow, 29).DisplayText
            ' Only an exactly empty text becomes "N". A cell showing any other text, including
            ' spaces, is kept as is.
            If SalaryInf(SalaryRows).TaxDeductedatHigherRate = "" Then
                SalaryInf(SalaryRows).TaxDeductedatHigherRate = "N"
            End If
            ' Blank rent flag defaults to "N", with the same rule of an exactly empty text.
            SalaryInf(SalaryRows).Whether_RentPayment_Exceeds_1Lakh = SheetSalary.Cells(intSalaryRow, 30).DisplayText
            If SalaryInf(SalaryRows).Whether_RentPayment_Exceeds_1Lakh = "" Then
                SalaryInf(SalaryRows).Whether_RentPayment_Exceeds_1Lakh = "N"
            End If
            ' The landlord count is copied as text and is not compared with how many of the four
            ' PAN and name pairs in columns 32 to 39 are filled.
            SalaryInf(SalaryRows).PANCount_Landlord = SheetSalary.Cells(intSalaryRow, 31).DisplayText
            SalaryInf(SalaryRows).PAN_Landlord1 = SheetSalary.Cells(intSalaryRow, 32).DisplayText
            SalaryInf(SalaryRows).Name_Landlord1 = SheetSalary.Cells(intSalaryRow, 33).DisplayText
            SalaryInf(SalaryRows).PAN_Landlord2 = SheetSalary.Cells(intSalaryRow, 34).DisplayText
            SalaryInf(SalaryRows).Name_Landlord2 = SheetSalary.Cells(intSalaryRow, 35).DisplayText
            SalaryInf(SalaryRows).PAN_Landlord3 = SheetSalary.Cells(intSalaryRow, 36).DisplayText
            SalaryInf(SalaryRows).Name_Landlord3 = SheetSalary.Cells(intSalaryRow, 37).DisplayText
            SalaryInf(SalaryRows).PAN_Landlord4 = SheetSalary.Cells(intSalaryRow, 38).DisplayText
            SalaryInf(SalaryRows).Name_Landlord4 = SheetSalary.Cells(intSalaryRow, 39).DisplayText
            ' Blank lender-interest flag defaults to "N".
            SalaryInf(SalaryRows).Whether_Interestpaid_to_Lender = SheetSalary.Cells(intSalaryRow, 40).DisplayText
            If SalaryInf(SalaryRows).Whether_Interestpaid_to_Lender = "" Then
                SalaryInf(SalaryRows).Whether_Interestpaid_to_Lender = "N"
            End If
            ' Up to four lender PAN and name pairs come from columns 42 to 49, in the same pair
            ' order as the landlords.
            SalaryInf(SalaryRows).PANCount_Lender = SheetSalary.Cells(intSalaryRow, 41).DisplayText
            SalaryInf(SalaryRows).PAN_Lender1 = SheetSalary.Cells(intSalaryRow, 42).DisplayText
            SalaryInf(SalaryRows).Name_Lender1 = SheetSalary.Cells(intSalaryRow, 43).DisplayText
            SalaryInf(SalaryRows).PAN_Lender2 = SheetSalary.Cells(intSalaryRow, 44).DisplayText
            SalaryInf(SalaryRows).Name_Lender2 = SheetSalary.Cells(intSalaryRow, 45).DisplayText
            SalaryInf(SalaryRows).PAN_Lender3 = SheetSalary.Cells(intSalaryRow, 46).DisplayText
            SalaryInf(SalaryRows).Name_Lender3 = SheetSalary.Cells(intSalaryRow, 47).DisplayText
            SalaryInf(SalaryRows).PAN_Lender4 = SheetSalary.Cells(intSalaryRow, 48).DisplayText
            SalaryInf(SalaryRows).Name_Lender4 = SheetSalary.Cells(intSalaryRow, 49).DisplayText
            ' Blank trustee-contribution flag defaults to "N".
            SalaryInf(SalaryRows).Whether_contributions_paid_by_trustees = SheetSalary.Cells(intSalaryRow, 50).DisplayText
            If SalaryInf(SalaryRows).Whether_contributions_paid_by_trustees = "" Then
                SalaryInf(SalaryRows).Whether_contributions_paid_by_trustees = "N"
            End If
            ' The superannuation fields in columns 51 to 57 get no default, so blank cells stay
            ' empty.
            SalaryInf(SalaryRows).Name_superannuationfund = SheetSalary.Cells(intSalaryRow, 51).DisplayText
            SalaryInf(SalaryRows).Datefrom_Contributions = SheetSalary.Cells(intSalaryRow, 52).DisplayText
            SalaryInf(SalaryRows).Dateto_Contributions = SheetSalary.Cells(intSalaryRow, 53).DisplayText
            SalaryInf(SalaryRows).AmountPaid_Contributions = SheetSalary.Cells(intSalaryRow, 54).DisplayText
            SalaryInf(SalaryRows).RateofDeduction = SheetSalary.Cells(intSalaryRow, 55).DisplayText
            SalaryInf(SalaryRows).Taxdeducted_superannuationfund = SheetSalary.Cells(intSalaryRow, 56).DisplayText
            SalaryInf(SalaryRows).GrossTotalIncome_superannuationfund = SheetSalary.Cells(intSalaryRow, 57).DisplayText
        Next intSalaryRow
        ' Clears the shared SheetSalary field after the read, including when the loop ended early
        ' on a blank name. Code that runs after this method cannot use SheetSalary, whereas
        ' GetSalaryData leaves it pointing at its sheet.
        SheetSalary = Nothing
    End Sub

End Class
