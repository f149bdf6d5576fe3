Imports MySql.Data.MySqlClient
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports unvell.ReoGrid
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.Formula
Imports System.Web.Services.Protocols

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "Report 26 Deductee"

    ''' <summary>
    ''' Discards any previous DT_Report26Deductee and assigns a new, empty table with this schema,
    ''' so code still holding the old reference keeps the old data. No rows are added here. Any
    ''' exception is swallowed, which leaves a table with only the columns added before the failure.
    ''' </summary>
    Private Sub CreateReport26Deductee_ViewReturn()

        Try
            DT_Report26Deductee = Nothing
            DT_Report26Deductee = New DataTable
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
            DT_Report26Deductee.Columns.Add("ChallanSerialNo", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("TotalTDS", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("SrNo", GetType(String))
            DT_Report26Deductee.Columns.Add("AmountCash_Withdrawal", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("AmountCash_Withdrawal_20Lac", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("AmountCash_Withdrawal_1Crore", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("CertificateNo", GetType(String))
            DT_Report26Deductee.Columns.Add("TmpDeletedChallanNo", GetType(String))
            DT_Report26Deductee.Columns.Add("TDSCODE", GetType(String))
            DT_Report26Deductee.Columns.Add("Remittancecode", GetType(String))
            DT_Report26Deductee.Columns.Add("AckNoForm15CA", GetType(String))
            DT_Report26Deductee.Columns.Add("CountryCode", GetType(String))
            DT_Report26Deductee.Columns.Add("FlatNo", GetType(String))
            DT_Report26Deductee.Columns.Add("NameOfPremises", GetType(String))
            DT_Report26Deductee.Columns.Add("RoadStreetLane", GetType(String))
            DT_Report26Deductee.Columns.Add("AreaLocality", GetType(String))
            DT_Report26Deductee.Columns.Add("TownDistrictCity", GetType(String))
            DT_Report26Deductee.Columns.Add("State", GetType(String))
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
            ' Stored as Decimal, unlike the challan number columns, which are strings.
            DT_Report26Deductee.Columns.Add("TransferChallanNo", GetType(Decimal))
            'Challan
            DT_Report26Deductee.Columns.Add("Latefee", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("TotalTAX", GetType(Decimal))
            DT_Report26Deductee.Columns.Add("BSRCodeChallan", GetType(String))
            ' The only column typed Date, while every other date column in this table is a string.
            DT_Report26Deductee.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
            DT_Report26Deductee.Columns.Add("ChallanInterest", GetType(Decimal))
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Replaces DT_DeductorDetails with an empty table of string columns, so pincodes and phone
    ''' numbers keep any leading zeros. Unlike the other table builders it has no Try, so a failure
    ''' propagates to the caller.
    ''' </summary>
    Private Sub CreateDeductorDetails_table()
        DT_DeductorDetails = Nothing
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
        DT_DeductorDetails.Columns.Add("PAO_Code", GetType(String))
        DT_DeductorDetails.Columns.Add("DDO_Code", GetType(String))
        DT_DeductorDetails.Columns.Add("MinistryName", GetType(String))
        DT_DeductorDetails.Columns.Add("AIN", GetType(String))
    End Sub
    ''' <summary>
    ''' One schema serves both the 24Q and 26Q layouts. The 24Q fill below writes only a subset of
    ''' these columns, and every column it does not set stays DBNull in each row.
    ''' </summary>
    Private Sub CreateDeducteeDetails_table()
        Try
            DT_DeducteeDetails = Nothing
            DT_DeducteeDetails = New DataTable
            DT_DeducteeDetails.Columns.Add("SerialNo", GetType(Integer))
            DT_DeducteeDetails.Columns.Add("QuarterDate", GetType(String))
            DT_DeducteeDetails.Columns.Add("section", GetType(String))
            DT_DeducteeDetails.Columns.Add("SectionCode", GetType(String))
            DT_DeducteeDetails.Columns.Add("SectionNewITAct", GetType(String))
            DT_DeducteeDetails.Columns.Add("CodeNewITAct", GetType(String))

            DT_DeducteeDetails.Columns.Add("Paidbybookentry", GetType(String))
            DT_DeducteeDetails.Columns.Add("PAN", GetType(String))
            DT_DeducteeDetails.Columns.Add("Status", GetType(String))

            '24Q
            DT_DeducteeDetails.Columns.Add("DeducteeCode", GetType(String))
            DT_DeducteeDetails.Columns.Add("PermanentAccountNumber", GetType(String))
            DT_DeducteeDetails.Columns.Add("PanRefNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("LstPartyEmpPANRefNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("NameOfDeductee", GetType(String))
            DT_DeducteeDetails.Columns.Add("DeducteeName", GetType(String)) 'Replace for NameOfDeductee
            DT_DeducteeDetails.Columns.Add("AmountofPaymentCredit", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("AmountofPayment", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("TotalValueofPurchases", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("DateOnWhichAmountPaid", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateofPayment", GetType(String))  'Date Added on 06-07-09
            DT_DeducteeDetails.Columns.Add("SecRate", GetType(String))
            DT_DeducteeDetails.Columns.Add("paidByCashCheque", GetType(String))
            DT_DeducteeDetails.Columns.Add("RateAtWhichTaxDeducted", GetType(String))
            DT_DeducteeDetails.Columns.Add("Rate", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("GrossingUpIndicator", GetType(String))
            DT_DeducteeDetails.Columns.Add("TDS", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("Surcharge", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("EducationCess", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("Interest", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("Others", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("TotalAmountOfTaxDeducted", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("TDSDeducted", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("SurchargeDeducted", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("CessDeducted", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("BSRCode", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateOnWhicheTaxDeducted", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateofDeduction", GetType(String))
            DT_DeducteeDetails.Columns.Add("DateofDepositOfTax", GetType(String))  'Date Added on 06-07-09
            DT_DeducteeDetails.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("BankBranchCode", GetType(String)) 'Column Name Replaced ChallanCode
            DT_DeducteeDetails.Columns.Add("ChallanNoGivenByBank", GetType(String))
            DT_DeducteeDetails.Columns.Add("ChallanSerialNo", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("ReasonForNonDeduction", GetType(String))

            DT_DeducteeDetails.Columns.Add("Reason", GetType(String)) 'Added on 29-03-2010 for 24Q
            DT_DeducteeDetails.Columns.Add("NonLowerDeduction", GetType(String)) 'Added on 29-03-2010 for 24Q
            'DeducteeDetailseTDS 
            DT_DeducteeDetails.Columns.Add("TotalTDS", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("SrNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("AmountCash_Withdrawal", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("AmountCash_Withdrawal_20Lac", GetType(Decimal))
            DT_DeducteeDetails.Columns.Add("AmountCash_Withdrawal_1Crore", GetType(Decimal))

            DT_DeducteeDetails.Columns.Add("CertificateNo", GetType(String))

            DT_DeducteeDetails.Columns.Add("TmpDeletedChallanNo", GetType(String))

            '26Q
            DT_DeducteeDetails.Columns.Add("TDSCODE", GetType(String))
            DT_DeducteeDetails.Columns.Add("Remittancecode", GetType(String))

            DT_DeducteeDetails.Columns.Add("AckNoForm15CA", GetType(String))
            DT_DeducteeDetails.Columns.Add("CountryCode", GetType(String))
            DT_DeducteeDetails.Columns.Add("FlatNo", GetType(String))
            DT_DeducteeDetails.Columns.Add("NameOfPremises", GetType(String))
            DT_DeducteeDetails.Columns.Add("RoadStreetLane", GetType(String))
            DT_DeducteeDetails.Columns.Add("AreaLocality", GetType(String))
            DT_DeducteeDetails.Columns.Add("TownDistrictCity", GetType(String))
            DT_DeducteeDetails.Columns.Add("State", GetType(String))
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

            DT_DeducteeDetails.Columns.Add("Form121", GetType(String))
            DT_DeducteeDetails.Columns.Add("WhetherTotalTaxDeposited", GetType(String))

            ' Making SerialNo the key means Rows.Add throws ConstraintException for a repeated
            ' serial, and a primary key column also rejects null. For example, sheet serials 2 and
            ' then blank give 2 and then a fallback count of 2, which fails on the second row.
            DT_DeducteeDetails.PrimaryKey = New DataColumn() {DT_DeducteeDetails.Columns("SerialNo")}
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds DT_DeducteeDetails and reads one row per sheet row of "Deductee Details", starting
    ''' at zero-based row 2. It first picks one section value from the deductor sheet and stamps it
    ''' on every row. Numeric cells go through Val, which reads only a leading number, so blank or
    ''' text cells become 0.
    ''' </summary>
    Private Sub FillDeducteeDetails24Q_DT()
        CreateDeducteeDetails_table()
        Dim row_dedjstls As DataRow
        Dim index1 As Integer
        Dim beganUpdate As Boolean = False
        Try
            ' These totals are reset so that a repeated fill starts from zero rather than adding
            ' to the previous run. TotalError and dlDeducteeTotal are form-level fields.
            TotalError = 0
            dlDeducteeTotal = 0.0
            dlTotalAmountofPayment = 0.0
            iDeducteeInfo = 0.0

            tmpExptDeducteeSrNo = 0

            ' workbook, sheet and sheetDeductor are shared fields, so after this call they point
            ' at this control's document and its two worksheets.
            workbook = SpreadsheetControl1.Document
            sheet = workbook.Worksheets("Deductee Details")
            sheetDeductor = workbook.Worksheets("Deductor Details")

            ' Suspends control updates while cells are read. It is paired with the EndUpdate in
            ' the Finally block.
            workbook.BeginUpdate()
            beganUpdate = True
            '20Aug2024
            If Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "A" Then
                getSectionData = "92C"
            ElseIf Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "S" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "D" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "E" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "G" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "H" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "L" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "N" Then
                getSectionData = "92A"
            Else
                getSectionData = "92B"

            End If

            Dim MRowsDeductee As Integer
            ' BottomRowIndex is the zero-based index of the last row in the used range, and the
            ' loop includes it. If it is below 2, the loop never runs, iDeducteeInfo stays 0 and
            ' AcceptChanges is skipped.
            MRowsDeductee = sheet.GetDataRange.BottomRowIndex
            Dim LastIndex_Deductoe As Integer = 0


            ' Rows 0 and 1 are never read.
            For index1 = 2 To MRowsDeductee
                ' A row ends the loop only when the first, third and fifth columns all display
                ' blank. A row with only amounts filled is still imported, and any rows below the
                ' first such blank row are ignored.
                If (Trim(sheet.Cells(index1, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(index1, 4).DisplayText.ToString) = "" And Trim(sheet.Cells(index1, 2).DisplayText.ToString) = "") Then
                    Exit For
                End If
                ' The count is raised before the row is built, so the first data row gets 1 as its
                ' fallback serial.
                iDeducteeInfo += 1
                row_dedjstls = DT_DeducteeDetails.NewRow
                LastIndex_Deductoe = 0
                ' Val takes the leading number of the displayed serial, and CInt rounds it using
                ' banker's rounding, so "3.6" becomes 4 and "2.5" becomes 2. Text or a blank gives
                ' 0, which triggers the fallback. For example, serials blank, blank, 7 are stored
                ' as 1, 2, 7.
                LastIndex_Deductoe = CInt(Val(sheet.Cells(index1, 0).DisplayText))
                If LastIndex_Deductoe > 0 Then
                    row_dedjstls("SerialNo") = LastIndex_Deductoe
                Else
                    row_dedjstls("SerialNo") = iDeducteeInfo
                End If
                ' A serial another row already holds, such as a blank row's count that was also
                ' entered on an earlier row, gives way to the next free one after the highest.
                If DT_DeducteeDetails.Rows.Find(row_dedjstls("SerialNo")) IsNot Nothing Then
                    row_dedjstls("SerialNo") = CInt(DT_DeducteeDetails.Compute("MAX(SerialNo)", "")) + 1
                End If

                row_dedjstls("section") = getSectionData
                ' Stored as displayed, without trimming or ReplaceSplChr.
                row_dedjstls("PanRefNo") = sheet.Cells(index1, 2).DisplayText

                ' The PAN is upper-cased before ReplaceSplChr, and the name is trimmed before it.
                ' The other text columns are copied as displayed.
                row_dedjstls("PermanentAccountNumber") = ReplaceSplChr(sheet.Cells(index1, 3).DisplayText.ToUpper)
                row_dedjstls("NameOfDeductee") = ReplaceSplChr(sheet.Cells(index1, 4).DisplayText.Trim)

                ' Dates are kept as the cell's displayed text, so their format follows the sheet's
                ' cell formatting rather than a fixed pattern.
                row_dedjstls("DateOnWhichAmountPaid") = sheet.Cells(index1, 5).DisplayText
                ' Val returns a Double, which the Decimal column converts on assignment. A blank
                ' amount is stored as 0, not DBNull.
                row_dedjstls("AmountofPaymentCredit") = Val(sheet.Cells(index1, 6).DisplayText.Replace(",", ""))
                row_dedjstls("TDS") = Val(sheet.Cells(index1, 7).DisplayText.Replace(",", ""))
                row_dedjstls("Surcharge") = Val(sheet.Cells(index1, 8).DisplayText.Replace(",", ""))
                row_dedjstls("EducationCess") = Val(sheet.Cells(index1, 9).DisplayText.Replace(",", ""))
                ' The total is read from its own column and is not recomputed here from TDS,
                ' surcharge and cess, so a mismatch in the sheet carries through.
                row_dedjstls("TotalAmountOfTaxDeducted") = Val(sheet.Cells(index1, 10).DisplayText.Replace(",", ""))
                ' Read through Val as a number, so a blank challan serial becomes 0.
                row_dedjstls("ChallanSerialNo") = Val(sheet.Cells(index1, 11).DisplayText)
                row_dedjstls("TotalTaxDeposited") = Val(sheet.Cells(index1, 12).DisplayText.Replace(",", ""))
                row_dedjstls("DateOnWhicheTaxDeducted") = sheet.Cells(index1, 13).DisplayText
                row_dedjstls("DateofDepositOfTax") = sheet.Cells(index1, 14).DisplayText
                row_dedjstls("ReasonForNonDeduction") = sheet.Cells(index1, 15).DisplayText
                row_dedjstls("CertificateNo") = sheet.Cells(index1, 16).DisplayText
                DT_DeducteeDetails.Rows.Add(row_dedjstls)
            Next
            ' AcceptChanges moves the added rows from Added to Unchanged, so change tracking after
            ' this point sees only later edits. It is skipped when no sheet rows were read.
            If iDeducteeInfo > 0 Then
                DT_DeducteeDetails.AcceptChanges()
            End If
            ' This log entry is written only when the whole fill completes.
            CreateLog("Filling in Deductee26Q_Datatable.. End", "Excel 24Q", "FillDeducteeDetails24Q_DT")
        Catch th As Exception
            ' Any failure lands here, whether a missing worksheet or a conversion error. Rows added
            ' before the failure remain in DT_DeducteeDetails still in the Added state, because
            ' AcceptChanges was not reached.
            FinishWaiting()
            ' The exception is logged under this form's name before its message is shown to the
            ' user.
            CreateLog(th, Me.Name, "FillDeducteeDetails24Q_DT")
            MsgBox(th.Message.ToString)
        Finally
            If beganUpdate Then
                workbook.EndUpdate()
            End If
        End Try
    End Sub
End Class
