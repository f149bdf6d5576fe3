Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Menu
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSpreadsheet.Utils
Imports DevExpress.XtraPrinting
Imports DevExpress.Export
Imports RegistrationCommn.MyEncrypt
Imports System.Text.RegularExpressions.Regex
Imports unvell.ReoGrid
Imports VB = Microsoft.VisualBasic

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DT_DeducteeDetails from the deductee sheet, starting at row index 2 and stopping at
    ''' the first blank row. Rows are built as CSV text when the sheet's bottom data row plus 100 is
    ''' above 150,000, and as DataRows otherwise. It sets CertificateReason from the first non-blank
    ''' reason cell and can look up challan serial numbers through GetChallanSrNo. The schema is
    ''' rebuilt first, so every call starts from an empty table.
    ''' </summary>
    Private Sub FillDeductee26Q_Data_old()
        CreateDeducteeDetails_table()
        Dim sbCSV As New StringBuilder
        Dim RowCtr As Integer = 0
        Dim ColCtr As Integer = 0
        Dim ColCtrNew As Integer = 0
        Dim NewRow As DataRow
        Dim tmpRate As Double

        Dim datCtr As Double = 0
        Dim isUpdating As Boolean = False

        Try
            ' Counter restarts at zero so serial numbers from an earlier load do not carry over.
            iDeducteeInfo = 0

            workbook = SpreadsheetControl1.Document
            ' Val returns 0 for a blank or non-numeric AccYear, so such a value selects the older
            ' "Deductee Details" layout.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If

            Dim tmpCellRange As CellRange = sheet.GetDataRange
            Dim tmpTotalRows As Integer = 0
            ' The upper bound is only a ceiling: both loops leave at the first blank row. For
            ' example, a bottom data row index of 149,960 gives 150,060, which sends the load down
            ' the CSV path.
            tmpTotalRows = sheet.GetDataRange.BottomRowIndex + 100
            Dim cntRow As Integer = 0
            Dim clsTmpVal As Double = 0
            tmpExptDeducteeSrNo = 0
            ' Paired with EndUpdate after both paths so the control does not refresh while
            ' thousands of cells are read.
            workbook.BeginUpdate()
            isUpdating = True

            ' Rows above this count go through a text buffer and a file instead of being added to
            ' the table one by one.
            If tmpTotalRows > 150000 Then
                Dim tmp_newRow As String = ""
                Dim delimiter_Comma As String = ","
                Dim tmpDeductionDate As String = ""
                Dim ChallanDepositionDate As String = ""
                ' Any file left from an earlier load is removed so only rows from this sheet are
                ' read back.
                If System.IO.File.Exists(Application.StartupPath & "\TmpCSVExcel.csv") Then
                    System.IO.File.Delete(Application.StartupPath & "\TmpCSVExcel.csv")
                End If
                sbCSV = New StringBuilder()
                ' Preallocating the buffer avoids repeated growth while hundreds of thousands of
                ' rows are appended.
                sbCSV.Capacity = 700000
                Dim FileName As Object
                Dim CsvToDT As IEnumerable(Of DataRow)

                Try
                    ColCtrNew = NewSectionColno
                    For RowCtr = 2 To tmpTotalRows
                        ' On this path a row ends the loop only when the deductee-name column (4
                        ' plus the offset) is blank.
                        If VB.Trim(sheet.Cells(RowCtr, 4 + ColCtrNew).DisplayText.ToString) = "" Then
                            Exit For
                        Else

                            iDeducteeInfo = iDeducteeInfo + 1
                            ' datCtr counts up to 5000 and then resets. The progress text
                            ' therefore changes on the 5001st row and every 5001 rows after that,
                            ' and DoEvents lets the form repaint during the long loop.
                            If datCtr = 5000 Then
                                StartWaiting("Loading file - Total Deductee Row Is:" & tmpTotalRows & " Current Row Is:" & iDeducteeInfo)
                                datCtr = 0
                                System.Windows.Forms.Application.DoEvents()
                            Else
                                datCtr = datCtr + 1
                            End If
                            tmp_newRow = ""

                            cntRow = 0
                            cntRow = iDeducteeInfo
                            ' Field order here must match the columns CSVToDataTable produces.
                            ' Most values are written twice because the table keeps two columns
                            ' for one sheet cell, as the direct path shows (section and
                            ' SectionCode, PAN and PermanentAccountNumber).
                            tmp_newRow = tmp_newRow & cntRow & delimiter_Comma
                            ' Commas inside a value are replaced or removed because the line uses
                            ' a bare comma as the delimiter without quoting.
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 0).DisplayText.Replace(",", " ") & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 0).DisplayText.Replace(",", " ") & delimiter_Comma
                            tmp_newRow = tmp_newRow & iDeducteeInfo & delimiter_Comma
                            ' The two new-act fields are added only for the new layout, so lines
                            ' from the two layouts differ in field count.
                            If AccYear >= 2026 Then
                                tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 1).DisplayText & delimiter_Comma
                                tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 2).DisplayText & delimiter_Comma
                            End If


                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 1 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 1 + ColCtrNew).DisplayText & delimiter_Comma
                            ' The PAN is upper-cased and passed through ReplaceSplChr before any
                            ' comma is stripped.
                            tmp_newRow = tmp_newRow & ReplaceSplChr(sheet.Cells(RowCtr, 2 + ColCtrNew).DisplayText.ToUpper()).Replace(",", "") & delimiter_Comma
                            tmp_newRow = tmp_newRow & ReplaceSplChr(sheet.Cells(RowCtr, 2 + ColCtrNew).DisplayText.ToUpper()).Replace(",", "") & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 3 + ColCtrNew).DisplayText.ToUpper.Trim.Replace(",", "") & delimiter_Comma

                            tmp_newRow = tmp_newRow & ReplaceSplChr(sheet.Cells(RowCtr, 4 + ColCtrNew).DisplayText).Replace(",", " ") & delimiter_Comma
                            tmp_newRow = tmp_newRow & ReplaceSplChr(sheet.Cells(RowCtr, 4 + ColCtrNew).DisplayText).Replace(",", " ") & delimiter_Comma

                            ' Val reads the leading number of the cell and returns 0 for text.
                            ' "1500.5" is written as "1500.50" and a blank cell as "0.00".
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 5 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 5 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            clsTmpVal = Val(sheet.Cells(RowCtr, 5 + ColCtrNew).DisplayText)


                            ' tmpDeductionDate is cleared for a row with a blank date column, so
                            ' both date fields of that row stay empty.
                            If sheet.Cells(RowCtr, 6 + ColCtrNew).DisplayText <> "" Then
                                tmpDeductionDate = CDate(Format(CDate(sheet.Cells(RowCtr, 6 + ColCtrNew).DisplayText.ToString), ""))
                            Else
                                tmpDeductionDate = ""
                            End If

                            tmp_newRow = tmp_newRow & If(tmpDeductionDate = "", "", CStr(CDate(tmpDeductionDate))) & delimiter_Comma
                            tmp_newRow = tmp_newRow & If(tmpDeductionDate = "", "", CStr(CDate(tmpDeductionDate))) & delimiter_Comma

                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 7 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 7 + ColCtrNew).DisplayText & delimiter_Comma
                            ' The rate keeps four decimals: "7.5" becomes "7.5000".
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 8 + ColCtrNew).DisplayText).ToString("0.0000") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 8 + ColCtrNew).DisplayText).ToString("0.0000") & delimiter_Comma

                            tmpRate = Val(sheet.Cells(RowCtr, 8 + ColCtrNew).DisplayText)
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 9 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 10 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 11 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 12 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 13 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma

                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 10 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 11 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 12 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma

                            ' When the challan deposit date is present, it is parsed with CDate
                            ' and written as three fields.
                            If sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText.Trim <> "" Then
                                ChallanDepositionDate = CDate(Format(CDate(sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText.ToString), ""))

                                tmp_newRow = tmp_newRow & CDate(ChallanDepositionDate) & delimiter_Comma
                                tmp_newRow = tmp_newRow & CDate(ChallanDepositionDate) & delimiter_Comma
                                tmp_newRow = tmp_newRow & CDate(ChallanDepositionDate) & delimiter_Comma
                            Else
                                ChallanDepositionDate = ""
                                tmp_newRow = tmp_newRow & ChallanDepositionDate & delimiter_Comma
                                tmp_newRow = tmp_newRow & ChallanDepositionDate & delimiter_Comma
                                tmp_newRow = tmp_newRow & ChallanDepositionDate & delimiter_Comma
                            End If
                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 15 + ColCtrNew).DisplayText).ToString("0.00") & delimiter_Comma

                            ' The BSR code and challan number are written only when the challan
                            ' serial column holds a number above zero. Otherwise single spaces
                            ' fill their places so later fields stay aligned.
                            If Val(sheet.Cells(RowCtr, 18 + ColCtrNew).DisplayText) > 0 Then
                                tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 16 + ColCtrNew).DisplayText & delimiter_Comma
                                tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 16 + ColCtrNew).DisplayText & delimiter_Comma
                                tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 17 + ColCtrNew).DisplayText & delimiter_Comma
                            Else
                                tmp_newRow = tmp_newRow & " " & delimiter_Comma
                                tmp_newRow = tmp_newRow & " " & delimiter_Comma
                                tmp_newRow = tmp_newRow & " " & delimiter_Comma
                            End If

                            tmp_newRow = tmp_newRow & Val(sheet.Cells(RowCtr, 18 + ColCtrNew).DisplayText) & delimiter_Comma
                            tmpRate = 0
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText & delimiter_Comma

                            '21/Mar/2019 - code added to update Certificate reason
                            If CertificateReason.Trim = "" AndAlso sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText.ToString <> "" Then
                                CertificateReason = sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText.ToString
                            End If

                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 20 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 21 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 22 + ColCtrNew).DisplayText & delimiter_Comma
                            tmp_newRow = tmp_newRow & sheet.Cells(RowCtr, 23 + ColCtrNew).DisplayText & delimiter_Comma

                            ' Each line ends with a trailing comma after the last field, followed
                            ' by the line break.
                            sbCSV.AppendLine(tmp_newRow)
                        End If
                    Next
                    ' False overwrites the file. The whole buffer is written in one call after the
                    ' loop.
                    Dim CSVStream As New StreamWriter(Application.StartupPath & "\TmpCSVExcel.csv", False)
                    CSVStream.Write(sbCSV)
                    CSVStream.Close()
                    CSVStream.Dispose()
                    CreateLog("Completed Deductee CSV file", "Excel 26Q", "FillDeductee26Q_Data")
                Catch tmpex As Exception
                    Dim CSVStream As New StreamWriter(Application.StartupPath & "\TmpCSVExcel.csv", False)
                    CSVStream.Write(sbCSV)
                    CSVStream.Close()
                    CSVStream.Dispose()
                    CreateLog(tmpex, Me.Name, "FillDeductee26Q_Data - CSV file Error")
                    Throw
                End Try

                FileName = Application.StartupPath & "\TmpCSVExcel.csv"
                ' DT_DeducteeDetails is replaced by the table rebuilt from the file, so column
                ' types on this path come from CSVToDataTable and not from
                ' CreateDeducteeDetails_table.
                DT_DeducteeDetails = CSVToDataTable(FileName)

                ' Field(Of Decimal) and Field(Of Integer) need the rebuilt ChallanSerialNo and
                ' SerialNo columns to hold those exact types. The filtered query is used only for
                ' the count written to the log.
                CsvToDT = From P In DT_DeducteeDetails Where P.Field(Of Decimal)("ChallanSerialNo") = 1 Order By P.Field(Of Integer)("SerialNo") Select P

                Dim tmpTotalCount As Integer = CsvToDT.Count
                CreateLog("DT_DeducteeDetails.Row count -" & CsvToDT.Count, "Excel 26Q", "FillDeductee26Q_Data")
            Else
                CreateLog("Filling in Deductee26Q_Datatable.. Start", "Excel 26Q", "FillDeductee26Q_Data")

                ColCtrNew = NewSectionColno
                For RowCtr = 2 To tmpTotalRows
                    ' Here a row stops the loop only when section, PAN and name are all blank. A
                    ' row with any one of them filled is still read.
                    If (VB.Trim(sheet.Cells(RowCtr, 0).DisplayText.ToString) = "" And VB.Trim(sheet.Cells(RowCtr, 4 + ColCtrNew).DisplayText.ToString) = "" And VB.Trim(sheet.Cells(RowCtr, 2 + ColCtrNew).DisplayText.ToString) = "") Then
                        Exit For
                    Else

                        iDeducteeInfo = iDeducteeInfo + 1
                        ' The row takes its columns from the schema built by
                        ' CreateDeducteeDetails_table at the start of the method.
                        NewRow = DT_DeducteeDetails.NewRow
                        cntRow = 0
                        cntRow = iDeducteeInfo

                        NewRow("SerialNo") = iDeducteeInfo

                        NewRow("section") = sheet.Cells(RowCtr, 0).DisplayText


                        NewRow("SectionCode") = sheet.Cells(RowCtr, 0).DisplayText
                        NewRow("SrNo") = iDeducteeInfo
                        If AccYear >= 2026 Then
                            NewRow("SectionNewITAct") = sheet.Cells(RowCtr, 1).DisplayText
                            NewRow("CodeNewITAct") = sheet.Cells(RowCtr, 2).DisplayText
                        End If

                        NewRow("DeducteeCode") = sheet.Cells(RowCtr, 1 + ColCtrNew).DisplayText
                        NewRow("Status") = sheet.Cells(RowCtr, 1 + ColCtrNew).DisplayText
                        NewRow("PAN") = sheet.Cells(RowCtr, 2 + ColCtrNew).DisplayText.ToUpper()
                        NewRow("PermanentAccountNumber") = sheet.Cells(RowCtr, 2 + ColCtrNew).DisplayText.ToUpper()

                        NewRow("PanRefNo") = sheet.Cells(RowCtr, 3 + ColCtrNew).DisplayText
                        NewRow("NameOfDeductee") = sheet.Cells(RowCtr, 4 + ColCtrNew).DisplayText
                        NewRow("DeducteeName") = sheet.Cells(RowCtr, 4 + ColCtrNew).DisplayText

                        NewRow("AmountofPayment") = Val(sheet.Cells(RowCtr, 5 + ColCtrNew).DisplayText)
                        NewRow("AmountofPaymentCredit") = Val(sheet.Cells(RowCtr, 5 + ColCtrNew).DisplayText)

                        Dim tmpPaymentAmt As Double = Val(sheet.Cells(RowCtr, 5 + ColCtrNew).DisplayText)

                        ' On this path dates are stored as the cell's display text, while the CSV
                        ' path parses them with CDate first.
                        NewRow("DateofPayment") = sheet.Cells(RowCtr, 6 + ColCtrNew).DisplayText
                        NewRow("DateOnWhichAmountPaid") = sheet.Cells(RowCtr, 6 + ColCtrNew).DisplayText

                        NewRow("paidByCashCheque") = sheet.Cells(RowCtr, 7 + ColCtrNew).DisplayText
                        NewRow("Paidbybookentry") = sheet.Cells(RowCtr, 7 + ColCtrNew).DisplayText
                        NewRow("Rate") = Val(sheet.Cells(RowCtr, 8 + ColCtrNew).DisplayText)
                        NewRow("RateAtWhichTaxDeducted") = Val(sheet.Cells(RowCtr, 8 + ColCtrNew).DisplayText)

                        tmpRate = Val(sheet.Cells(RowCtr, 8 + ColCtrNew).DisplayText)

                        NewRow("GrossingUpIndicator") = sheet.Cells(RowCtr, 9 + ColCtrNew).DisplayText.ToString
                        NewRow("TDS") = Val(sheet.Cells(RowCtr, 10 + ColCtrNew).DisplayText)
                        NewRow("Surcharge") = Val(sheet.Cells(RowCtr, 11 + ColCtrNew).DisplayText)
                        NewRow("EducationCess") = Val(sheet.Cells(RowCtr, 12 + ColCtrNew).DisplayText)
                        NewRow("TotalAmountOfTaxDeducted") = Val(sheet.Cells(RowCtr, 13 + ColCtrNew).DisplayText)
                        NewRow("TDSDeducted") = Val(sheet.Cells(RowCtr, 10 + ColCtrNew).DisplayText)
                        NewRow("SurchargeDeducted") = Val(sheet.Cells(RowCtr, 11 + ColCtrNew).DisplayText)
                        NewRow("CessDeducted") = Val(sheet.Cells(RowCtr, 12 + ColCtrNew).DisplayText)
                        ' tmpRate holds the rate at this point, so this is payment times rate
                        ' over 100, rounded to whole units. For example, 50,000 at 10 gives 5,000.
                        ' This value decides the default challan serial below.
                        Dim tmpExpectedTax As Double = Math.Round(tmpPaymentAmt * tmpRate / 100, 0)
                        If sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText.Trim <> "" Then
                            NewRow("DateofDeduction") = sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText
                            NewRow("DateOnWhicheTaxDeducted") = sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText
                            NewRow("DateofDepositOfTax") = sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText
                        Else
                            NewRow("DateOnWhicheTaxDeducted") = ""
                            NewRow("DateofDepositOfTax") = ""
                        End If
                        NewRow("DateOnWhicheTaxDeducted") = sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText
                        NewRow("DateofDepositOfTax") = sheet.Cells(RowCtr, 14 + ColCtrNew).DisplayText
                        NewRow("TotalTaxDeposited") = Val(sheet.Cells(RowCtr, 15 + ColCtrNew).DisplayText)
                        NewRow("BankBranchCode") = sheet.Cells(RowCtr, 16 + ColCtrNew).DisplayText
                        NewRow("BSRCode") = sheet.Cells(RowCtr, 16 + ColCtrNew).DisplayText
                        NewRow("ChallanNoGivenByBank") = sheet.Cells(RowCtr, 17 + ColCtrNew).DisplayText

                        ' The challan serial column is used only when the computed tax is
                        ' positive. Otherwise the serial starts at 0.
                        If tmpExpectedTax > 0 Then
                            NewRow("ChallanSerialNo") = Val(sheet.Cells(RowCtr, 18 + ColCtrNew).DisplayText.ToString)
                        Else
                            NewRow("ChallanSerialNo") = 0
                        End If
                        ' A non-blank serial cell always wins over the default. For example, a
                        ' zero-rate row with "3" in the cell still gets serial 3.
                        If sheet.Cells(RowCtr, 18 + ColCtrNew).DisplayText.ToString.Trim() <> "" Then
                            NewRow("ChallanSerialNo") = Val(sheet.Cells(RowCtr, 18 + ColCtrNew).DisplayText.ToString)
                        End If
                        tmpRate = 0
                        NewRow("ReasonForNonDeduction") = sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText
                        NewRow("Reason") = sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText
                        NewRow("NonLowerDeduction") = sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText

                        '21/Mar/2019 - code added to update Certificate reason
                        If CertificateReason.Trim = "" AndAlso sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText.ToString <> "" Then
                            CertificateReason = sheet.Cells(RowCtr, 19 + ColCtrNew).DisplayText.ToString
                        End If
                        NewRow("CertificateNo") = sheet.Cells(RowCtr, 20 + ColCtrNew).DisplayText
                        NewRow("AmountCash_Withdrawal") = Val(sheet.Cells(RowCtr, 21 + ColCtrNew).DisplayText)
                        NewRow("AmountCash_Withdrawal_20Lac") = Val(sheet.Cells(RowCtr, 22 + ColCtrNew).DisplayText)
                        NewRow("AmountCash_Withdrawal_1Crore") = Val(sheet.Cells(RowCtr, 23 + ColCtrNew).DisplayText)

                        ' For a row with no payment and no serial but with a bank challan number,
                        ' the serial is looked up from that number. Val turns the challan number
                        ' text into a number first.
                        If Val(NewRow("AmountofPaymentCredit")) = 0 And Val(NewRow("ChallanSerialNo")) = 0 And sheet.Cells(RowCtr, 17 + ColCtrNew).DisplayText <> "" Then
                            NewRow("ChallanSerialNo") = GetChallanSrNo(Val(NewRow("ChallanNoGivenByBank")))
                        End If
                        DT_DeducteeDetails.Rows.Add(NewRow)
                    End If

                Next
                ' AcceptChanges marks the loaded rows as unchanged, so later edits can be told
                ' apart from the import. It runs only when at least one row was read.
                If iDeducteeInfo > 0 Then
                    DT_DeducteeDetails.AcceptChanges()
                End If

            End If
            ' FinishWaiting closes the progress message, which only the CSV path opens.
            workbook.EndUpdate()
            isUpdating = False
            FinishWaiting()
            ' The warning depends on dlTotalNoDeductee and not on the iDeducteeInfo count kept in
            ' this method.
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If
            ' The second collection reclaims objects whose finalizers ran during the wait, freeing
            ' memory held by the large sheet read.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Exception
            ' The progress message is closed and the error is logged. The sheet row index reached
            ' is shown so the user can find the failing row.
            If isUpdating Then workbook.EndUpdate()
            FinishWaiting()
            CreateLog(ex, Me.Name, "FillDeductee26Q_Data")
            MsgBox("R:" & RowCtr & ",C" & ColCtr)
            MsgBox(ex.Message.ToString)
        End Try

        '========26 Q Finish Deductee Data =============================================
    End Sub
End Class
