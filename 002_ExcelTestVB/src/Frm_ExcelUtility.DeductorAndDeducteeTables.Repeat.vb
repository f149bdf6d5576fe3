' Builds the in-memory DataTable layouts for a 26Q deductee return view, for deductor details and
' for deductee details, and loads the deductee table from the spreadsheet control's "Deductee
' Details" worksheet. The three Create methods share one pattern: each replaces a form-level table
' field with a new, empty DataTable, so calling one again drops any rows loaded earlier.
' FillDeducteeDetails24Q_DT calls CreateDeducteeDetails_table first, then reads the deductor type
' from the "Deductor Details" sheet to pick a section code, and adds one keyed row per worksheet
' row. It also resets form-level counters that it fills while reading rows, and writes to the log
' when it ends or fails.
Imports System.Windows.Forms
Imports DevExpress.Spreadsheet
Imports DevExpress.Office.Utils
Imports DevExpress.XtraSpreadsheet.Formatting
Imports DevExpress.Utils
Imports DevExpress.Spreadsheet.Functions
Imports DevExpress.Export.Xl
Imports clsExcelUtl = DevExpress.XtraSpreadsheet.SpreadsheetControl
Imports DevExpress.Spreadsheet.Charts
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraRichEdit.Utils
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Imports ImportExcelXmlToDataTable
Imports DevExpress.XtraSpreadsheet.Utils
Imports doam = DevExpress.Office.Model
Imports Font = System.Drawing.Font
Imports BrasatiaSDB
Imports Ini
Imports System.Data.OleDb

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    'ok
    'Create the Table for Report 26Q Deductee
    Private Sub CreateReport26Deductee_ViewReturn()

        ' Any exception while the columns are added is caught and ignored, so the field then holds
        ' a table with only the columns added before the failure.
        Try
            ' The field is pointed at a brand-new table, so earlier rows and columns are not kept;
            ' callers must call this again before each fresh load.
            DT_Report26Deductee = Nothing
            DT_Report26Deductee = New DataTable

            ' Unlike the deductee details table, no primary key is set here, so nothing stops two
            ' rows from sharing an ID or SerialNo.
            DT_Report26Deductee.Columns.Add("ID", GetType(Integer))
            DT_Report26Deductee.Columns.Add("QuarterDate", GetType(String))
            DT_Report26Deductee.Columns.Add("SerialNo", GetType(Integer))
            DT_Report26Deductee.Columns.Add("SectionCode", GetType(String))
            DT_Report26Deductee.Columns.Add("DeducteeCode", GetType(String))
            DT_Report26Deductee.Columns.Add("status", GetType(String))
            DT_Report26Deductee.Columns.Add("PAN", GetType(String))
            DT_Report26Deductee.Columns.Add("PanRefNo", GetType(String))
            DT_Report26Deductee.Columns.Add("NameOfDeductee", GetType(String))
            DT_Report26Deductee.Columns.Add("DateofPayment", GetType(String))
            DT_Report26Deductee.Columns.Add("Paidbybookentry", GetType(String))

            ' Money columns are Decimal, so values assigned to them are converted on assignment;
            ' text that cannot be converted raises an exception in the caller.
            DT_Report26Deductee.Columns.Add("AmountofPayment", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("TotalValueofPurchases", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("TDS", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("Surcharge", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("EducationCess", GetType(Decimal))

            DT_Report26Deductee.Columns.Add("Rate", GetType(String))
            DT_Report26Deductee.Columns.Add("GrossingUpIndicator", GetType(String))
            DT_Report26Deductee.Columns.Add("TDSDeducted", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("SurchargeDeducted", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("CessDeducted", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("Others", GetType(Decimal))

            ' Dates in this block are stored as strings, as they are shown, rather than as Date
            ' values.
            DT_Report26Deductee.Columns.Add("DateofDeduction", GetType(String))
            DT_Report26Deductee.Columns.Add("NonLowerDeduction", GetType(String))
            DT_Report26Deductee.Columns.Add("Reason", GetType(String))
            DT_Report26Deductee.Columns.Add("Certificateno", GetType(String))
            DT_Report26Deductee.Columns.Add("DateofDeposit", GetType(String))
            DT_Report26Deductee.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("SecRate", GetType(String))
            DT_Report26Deductee.Columns.Add("BankBranchCode", GetType(String))
            DT_Report26Deductee.Columns.Add("BSRCode", GetType(String))
            DT_Report26Deductee.Columns.Add("ChallanNoGivenByBank", GetType(String))
            ' ChallanSerialNo is a Decimal here and in the deductee details table, not an Integer.
            DT_Report26Deductee.Columns.Add("ChallanSerialNo", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("TotalTDS", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("SrNo", GetType(String))
            DT_Report26Deductee.Columns.Add("AmountCash_Withdrawal", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("AmountCash_Withdrawal_20Lac", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("AmountCash_Withdrawal_1Crore", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("CertificateNo", GetType(String))

            DT_Report26Deductee.Columns.Add("TmpDeletedChallanNo", GetType(String))

            'newfiled added
            DT_Report26Deductee.Columns.Add("TDSCODE", GetType(String))
            DT_Report26Deductee.Columns.Add("Remittancecode", GetType(String))
            DT_Report26Deductee.Columns.Add("AckNoForm15CA", GetType(String))

            'Request Comes from Client..........
            DT_Report26Deductee.Columns.Add("CountryCode", GetType(String))
            DT_Report26Deductee.Columns.Add("FlatNo", GetType(String))
            DT_Report26Deductee.Columns.Add("NameOfPremises", GetType(String))
            DT_Report26Deductee.Columns.Add("RoadStreetLane", GetType(String))
            DT_Report26Deductee.Columns.Add("AreaLocality", GetType(String))
            DT_Report26Deductee.Columns.Add("TownDistrictCity", GetType(String))
            DT_Report26Deductee.Columns.Add("State", GetType(String))
            ' pin is the only Integer column among the address fields, so a postal code with
            ' non-digit characters cannot be stored in it.
            DT_Report26Deductee.Columns.Add("pin", GetType(Integer))
            DT_Report26Deductee.Columns.Add("EmailId", GetType(String))
            DT_Report26Deductee.Columns.Add("ContactNo", GetType(String))
            DT_Report26Deductee.Columns.Add("TIN_UID", GetType(String))
            DT_Report26Deductee.Columns.Add("whetherTDSDeducted", GetType(String))
            DT_Report26Deductee.Columns.Add("ChallanNumberforFG", GetType(String))
            DT_Report26Deductee.Columns.Add("DateofPaymentforFG", GetType(String))
            DT_Report26Deductee.Columns.Add("CollecteeNonResident", GetType(String))
            DT_Report26Deductee.Columns.Add("Permanent_Establishment_India", GetType(String))
            DT_Report26Deductee.Columns.Add("TAXATION_115BAC", GetType(String))


            'View Return 
            DT_Report26Deductee.Columns.Add("TransferChallanNo", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("Latefee", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("TotalTAX", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("BSRCodeChallan", GetType(String))
            ' DateoftaxdepositedChallan is the only Date-typed column in this table; every other
            ' date column holds text.
            DT_Report26Deductee.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
            DT_Report26Deductee.Columns.Add("ChallanInterest", GetType(Decimal))

        Catch ex As Exception

        End Try
    End Sub

    'ok
    'Filll the Deducte Deducte Details ........ 3/10/2009
    Private Sub CreateDeductorDetails_table()
        'ok 

        DT_DeductorDetails = Nothing
        ' This method has no Try block, so an exception here reaches the caller, unlike the two
        ' other Create methods. Every column is a String, including Pincode and the phone numbers,
        ' so values are kept exactly as entered.
        DT_DeductorDetails = New DataTable
        DT_DeductorDetails.Columns.Add("PANNo", GetType(String))
        DT_DeductorDetails.Columns.Add("OrgName", GetType(String))
        DT_DeductorDetails.Columns.Add("TANNo", GetType(String))
        DT_DeductorDetails.Columns.Add("OrgType", GetType(String))
        DT_DeductorDetails.Columns.Add("Block1", GetType(String))
        DT_DeductorDetails.Columns.Add("Build2", GetType(String))
        DT_DeductorDetails.Columns.Add("PostOffice3", GetType(String))
        DT_DeductorDetails.Columns.Add("SubDivi4", GetType(String))
        DT_DeductorDetails.Columns.Add("Town", GetType(String))
        DT_DeductorDetails.Columns.Add("State", GetType(String))
        DT_DeductorDetails.Columns.Add("Pincode", GetType(String))
        DT_DeductorDetails.Columns.Add("TelePhone", GetType(String))
        DT_DeductorDetails.Columns.Add("Email", GetType(String))
        DT_DeductorDetails.Columns.Add("BsrDvision", GetType(String))
        ' chkOrgAddChange is held as text, not a Boolean.
        DT_DeductorDetails.Columns.Add("chkOrgAddChange", GetType(String))
        DT_DeductorDetails.Columns.Add("RespName", GetType(String))
        DT_DeductorDetails.Columns.Add("RespFatherName", GetType(String))
        DT_DeductorDetails.Columns.Add("RespDesignation", GetType(String))
        DT_DeductorDetails.Columns.Add("RespAddress1", GetType(String))
        DT_DeductorDetails.Columns.Add("RespAddress2", GetType(String))
        DT_DeductorDetails.Columns.Add("RespAddress3", GetType(String))
        DT_DeductorDetails.Columns.Add("RespAddress4", GetType(String))
        DT_DeductorDetails.Columns.Add("RespAddress5", GetType(String))
        DT_DeductorDetails.Columns.Add("RespState", GetType(String))
        DT_DeductorDetails.Columns.Add("RespPincode", GetType(String))
        DT_DeductorDetails.Columns.Add("RespTelePhone", GetType(String))
        DT_DeductorDetails.Columns.Add("ResPan", GetType(String))
        DT_DeductorDetails.Columns.Add("ResMobileNo", GetType(String))
        ' The remaining columns sit at the end of the deductor layout, after the responsible
        ' person's fields.
        DT_DeductorDetails.Columns.Add("PAO_Code", GetType(String))
        DT_DeductorDetails.Columns.Add("DDO_Code", GetType(String))
        DT_DeductorDetails.Columns.Add("MinistryName", GetType(String))
        DT_DeductorDetails.Columns.Add("AIN", GetType(String))

    End Sub

    '30/10/2009 ok 
    'Fill Deductee Data by Deductee Table
    Private Sub CreateDeducteeDetails_table()
        'ok
        Try


            ' Recreating the table on each call gives FillDeducteeDetails24Q_DT an empty table,
            ' with no rows left from an earlier load.
            DT_DeducteeDetails = Nothing
        DT_DeducteeDetails = New DataTable
        DT_DeducteeDetails.Columns.Add("SerialNo", GetType(Integer))
        DT_DeducteeDetails.Columns.Add("QuarterDate", GetType(String))
            ' section receives the code chosen from the deductor type, while SectionCode is a
            ' separate column that the fill method leaves unset.
            DT_DeducteeDetails.Columns.Add("section", GetType(String))
        DT_DeducteeDetails.Columns.Add("SectionCode", GetType(String))
            'new section Act column added.
            DT_DeducteeDetails.Columns.Add("SectionNewITAct", GetType(String))
            'new Code Act column added.
            DT_DeducteeDetails.Columns.Add("CodeNewITAct", GetType(String))
            DT_DeducteeDetails.Columns.Add("Paidbybookentry", GetType(String))
            DT_DeducteeDetails.Columns.Add("PAN", GetType(String))
        DT_DeducteeDetails.Columns.Add("Status", GetType(String))
        DT_DeducteeDetails.Columns.Add("DeducteeCode", GetType(String))
        ' PermanentAccountNumber is the column the fill method writes the upper-cased PAN into;
        ' the PAN column next to it is left unset by that method.
        DT_DeducteeDetails.Columns.Add("PermanentAccountNumber", GetType(String))
            DT_DeducteeDetails.Columns.Add("PanRefNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("LstPartyEmpPANRefNo", GetType(String))
        DT_DeducteeDetails.Columns.Add("NameOfDeductee", GetType(String))
            DT_DeducteeDetails.Columns.Add("DeducteeName", GetType(String))
            ' The fill method writes the amount from the sheet into AmountofPaymentCredit, not
            ' AmountofPayment.
            DT_DeducteeDetails.Columns.Add("AmountofPaymentCredit", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("AmountofPayment", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("TotalValueofPurchases", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("DateOnWhichAmountPaid", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateofPayment", GetType(String))
            DT_DeducteeDetails.Columns.Add("SecRate", GetType(String))
            DT_DeducteeDetails.Columns.Add("paidByCashCheque", GetType(String))
            DT_DeducteeDetails.Columns.Add("RateAtWhichTaxDeducted", GetType(String))
            ' Rate is Decimal here but String in the 26Q view-return table, so copying between the
            ' two layouts needs a conversion.
            DT_DeducteeDetails.Columns.Add("Rate", GetType(Decimal))
        DT_DeducteeDetails.Columns.Add("GrossingUpIndicator", GetType(String))
        DT_DeducteeDetails.Columns.Add("TDS", GetType(Decimal))
        DT_DeducteeDetails.Columns.Add("Surcharge", GetType(Decimal))
        DT_DeducteeDetails.Columns.Add("EducationCess", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("Interest", GetType(Decimal)) '06/01/2011
            DT_DeducteeDetails.Columns.Add("Others", GetType(Decimal))

            DT_DeducteeDetails.Columns.Add("TotalAmountOfTaxDeducted", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("TDSDeducted", GetType(Decimal))
        DT_DeducteeDetails.Columns.Add("SurchargeDeducted", GetType(Decimal))
        DT_DeducteeDetails.Columns.Add("CessDeducted", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("BSRCode", GetType(String))
            ' The fill method writes the deduction date into DateOnWhicheTaxDeducted as spelled;
            ' the DateofDeduction column is left unset by it.
            DT_DeducteeDetails.Columns.Add("DateOnWhicheTaxDeducted", GetType(String))   '06/01/2011
            DT_DeducteeDetails.Columns.Add("DateofDeduction", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateofDepositOfTax", GetType(String))
            DT_DeducteeDetails.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("BankBranchCode", GetType(String))
            DT_DeducteeDetails.Columns.Add("ChallanNoGivenByBank", GetType(String))
            DT_DeducteeDetails.Columns.Add("ChallanSerialNo", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("ReasonForNonDeduction", GetType(String))
            DT_DeducteeDetails.Columns.Add("Reason", GetType(String))
            DT_DeducteeDetails.Columns.Add("NonLowerDeduction", GetType(String))
            DT_DeducteeDetails.Columns.Add("TotalTDS", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("SrNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("AmountCash_Withdrawal", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("AmountCash_Withdrawal_20Lac", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("AmountCash_Withdrawal_1Crore", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("CertificateNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("TmpDeletedChallanNo", GetType(String))

            'newfiled added
            DT_DeducteeDetails.Columns.Add("TDSCODE", GetType(String))
            DT_DeducteeDetails.Columns.Add("Remittancecode", GetType(String))
            DT_DeducteeDetails.Columns.Add("AckNoForm15CA", GetType(String))

        'Request Comes from Client..........
        DT_DeducteeDetails.Columns.Add("CountryCode", GetType(String))
            DT_DeducteeDetails.Columns.Add("FlatNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("NameOfPremises", GetType(String))
            DT_DeducteeDetails.Columns.Add("RoadStreetLane", GetType(String))
            DT_DeducteeDetails.Columns.Add("AreaLocality", GetType(String))
            DT_DeducteeDetails.Columns.Add("TownDistrictCity", GetType(String))
            DT_DeducteeDetails.Columns.Add("State", GetType(String))
            ' pin is Integer here as in the 26Q table.
            DT_DeducteeDetails.Columns.Add("pin", GetType(Integer))
            DT_DeducteeDetails.Columns.Add("EmailId", GetType(String))
            DT_DeducteeDetails.Columns.Add("ContactNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("TIN_UID", GetType(String))
            DT_DeducteeDetails.Columns.Add("whetherTDSDeducted", GetType(String))
            DT_DeducteeDetails.Columns.Add("ChallanNumberforFG", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateofPaymentforFG", GetType(String))
            DT_DeducteeDetails.Columns.Add("CollecteeNonResident", GetType(String))
            DT_DeducteeDetails.Columns.Add("Permanent_Establishment_India", GetType(String))
            DT_DeducteeDetails.Columns.Add("Address", GetType(String))
        DT_DeducteeDetails.Columns.Add("TAXATION_115BAC", GetType(String))
        ' Making SerialNo the primary key makes it unique and non-null. It also enables the
        ' Rows.Find lookup the fill method uses to spot a repeated serial before adding a row;
        ' adding a duplicate key would raise a ConstraintException.
        DT_DeducteeDetails.PrimaryKey = New DataColumn() {DT_DeducteeDetails.Columns("SerialNo")}

        Catch ex As Exception

        End Try
    End Sub

    'ok
    'This Funciton will manage to store data in Deductee Detail in Deductee table from excel sheet.
    'This Function can be used to Genrate the 26Q Format Text or Manage the data for report genration or the Deductee Details
    Private Sub FillDeducteeDetails24Q_DT()
        '18/10/2009
        'Write the Code for the Deductee Details.

        Call CreateDeducteeDetails_table()


        ' One DataRow variable is reused; each pass creates a new row with NewRow before filling
        ' it.
        Dim RowItem As DataRow
        Dim i As Integer = 0
        Try


            ' Counters are reset on each load so totals from an earlier load are not carried over.
            ' iDeducteeInfo counts the data rows read and also serves as the fallback serial.
            TotalError = 0
            dlDeducteeTotal = 0.0
            dlTotalAmountofPayment = 0.0
            iDeducteeInfo = 0

            tmpExptDeducteeSrNo = 0                         'Used to Export Deductees data into XML format at Application Start up during Data Loading.

            ' The workbook and both sheets are stored in form-level fields, and the sheets are
            ' found by their tab names, so renaming a tab breaks this lookup.
            workbook = SpreadsheetControl1.Document
            sheet = workbook.Worksheets.Item("Deductee Details")
            sheetDeductor = workbook.Worksheets.Item("Deductor Details")

            ' Updates to the workbook are batched until EndUpdate below, which runs whether or not
            ' the loop completes without an error.
            workbook.BeginUpdate()
            ' The section code depends on the deductor type shown in "Deductor Details" at
            ' zero-based row 15, column 1 (cell B16), mapped through GetCompTypeCode. Code A gives
            ' 92C; S, D, E, G, H, L or N give 92A; any other code gives 92B. The same code is
            ' stamped on every deductee row.
            Try
            '28/10/209 Add Features for 94A section
            '94IA is removed
            If Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "A" Then
                getSectionData = "92C"
            ElseIf Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "S" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "D" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText().ToString))) = "E" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText().ToString))) = "G" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText().ToString))) = "H" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText().ToString))) = "L" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText().ToString))) = "N" Then
                getSectionData = "92A"
            Else
                getSectionData = "92B"
            End If

            ' BottomRowIndex is the zero-based index of the last used row. Starting at index 2
            ' skips the first two sheet rows, so data begins on sheet row 3, and the bound is
            ' inclusive.
            Dim TotalDataRows As Integer = sheet.GetDataRange.BottomRowIndex
            Dim iRowsInsert As Integer = 0
            For i = 2 To TotalDataRows
                ' Reading stops at the first row whose columns A, E and C are all blank. Rows
                ' below such a gap are never loaded, even if they hold data.
                If Trim(sheet.Cells(i, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(i, 4).DisplayText.ToString) = "" And Trim(sheet.Cells(i, 2).DisplayText.ToString) = "" Then Exit For

                ' The count rises for every row read, whether or not it has its own serial. So the
                ' third data row with a blank serial gets the fallback 3.
                iDeducteeInfo = iDeducteeInfo + 1.0
                RowItem = DT_DeducteeDetails.NewRow()
                iRowsInsert = 0
                ' Val reads only the leading number of the displayed text and gives 0 for blank or
                ' non-numeric text. A serial of 0 or less therefore falls back to the running row
                ' count.
                iRowsInsert = CInt(Val(sheet.Cells(i, 0).DisplayText))
                ' Example: a cell showing 7 gives serial 7, while a blank cell or a value such as
                ' 0 or -2 uses the running count instead.
                If iRowsInsert > 0 Then
                    RowItem.Item("SerialNo") = iRowsInsert
                Else
                    RowItem.Item("SerialNo") = iDeducteeInfo
                End If
                ' A serial another row already holds, such as a blank row's count that was also
                ' entered on an earlier row, gives way to the next free one after the highest.
                If DT_DeducteeDetails.Rows.Find(RowItem.Item("SerialNo")) IsNot Nothing Then
                    ' Example: rows with serials 1 and 3, then a blank serial, give the third row
                    ' the count 3. That is already taken, so it gets MAX(3) + 1 = 4. Find
                    ' succeeding means the table has rows, so MAX is never taken over an empty
                    ' table here.
                    RowItem.Item("SerialNo") = CInt(DT_DeducteeDetails.Compute("MAX(SerialNo)", "")) + 1
                End If

                RowItem.Item("section") = getSectionData
                ' Columns C, D and E map to PanRefNo, PermanentAccountNumber and NameOfDeductee.
                ' Only the PAN is upper-cased and only the name is trimmed; both pass through
                ' ReplaceSplChr, while PanRefNo is kept as displayed.
                RowItem.Item("PanRefNo") = sheet.Cells(i, 2).DisplayText
                RowItem.Item("PermanentAccountNumber") = ReplaceSplChr(sheet.Cells(i, 3).DisplayText.ToUpper)
                RowItem.Item("NameOfDeductee") = ReplaceSplChr(sheet.Cells(i, 4).DisplayText.Trim)
                ' Dates are copied as the sheet displays them, so the stored text follows the
                ' cell's number format, not a fixed pattern.
                RowItem.Item("DateOnWhichAmountPaid") = sheet.Cells(i, 5).DisplayText
                ' The amount columns go through Val on the formatted display text with thousands
                ' separators removed, so a cell shown as 1,250.00 is read as 1250, and blank or
                ' text cells give 0.
                RowItem.Item("AmountofPaymentCredit") = Val(sheet.Cells(i, 6).DisplayText.Replace(",", ""))
                ' Columns H to M hold TDS, surcharge, cess, total deducted, challan serial and tax
                ' deposited, read the same way as the amount in column G.
                RowItem.Item("TDS") = Val(sheet.Cells(i, 7).DisplayText.Replace(",", ""))
                RowItem.Item("Surcharge") = Val(sheet.Cells(i, 8).DisplayText.Replace(",", ""))
                RowItem.Item("EducationCess") = Val(sheet.Cells(i, 9).DisplayText.Replace(",", ""))
                RowItem.Item("TotalAmountOfTaxDeducted") = Val(sheet.Cells(i, 10).DisplayText.Replace(",", ""))
                ' ChallanSerialNo goes through Val as well, so a blank or text cell stores 0
                ' rather than leaving the field empty.
                RowItem.Item("ChallanSerialNo") = Val(sheet.Cells(i, 11).DisplayText.Replace(",", ""))
                RowItem.Item("TotalTaxDeposited") = Val(sheet.Cells(i, 12).DisplayText.Replace(",", ""))
                ' Columns N to Q, the deduction date, deposit date, reason and certificate number,
                ' are stored as displayed text without trimming.
                RowItem.Item("DateOnWhicheTaxDeducted") = sheet.Cells(i, 13).DisplayText
                RowItem.Item("DateofDepositOfTax") = sheet.Cells(i, 14).DisplayText
                RowItem.Item("ReasonForNonDeduction") = sheet.Cells(i, 15).DisplayText
                RowItem.Item("CertificateNo") = sheet.Cells(i, 16).DisplayText
                ' A row that fails here, such as one with a value its column cannot take, ends the
                ' loop through the outer Catch. Rows added before it stay in the table.
                DT_DeducteeDetails.Rows.Add(RowItem)
            Next

            Finally
                ' EndUpdate sits in Finally so the workbook leaves update mode even when a row
                ' throws. The exception still goes on to the outer Catch.
                workbook.EndUpdate()
            End Try

            ' AcceptChanges marks the loaded rows Unchanged, so later edits can be told apart from
            ' the initial load; with no rows read it is skipped.
            If iDeducteeInfo > 0.0 Then
                DT_DeducteeDetails.AcceptChanges()
            End If

            ' This end entry is logged only when the load finishes without an exception.
            CreateLog("Filling in Deductee26Q_Datatable.. End", "Excel 24Q", "FillDeducteeDetails24Q_DT")

        Catch ex As Exception
            ' On failure the wait indicator is closed, the exception is logged and its message
            ' shown. The table keeps whatever rows were added before the error, and iDeducteeInfo
            ' counts them.
            FinishWaiting()
            CreateLog(ex, Name, "FillDeducteeDetails24Q_DT")
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

End Class
