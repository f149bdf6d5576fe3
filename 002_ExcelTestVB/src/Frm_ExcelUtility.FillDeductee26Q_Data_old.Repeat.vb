' Reads deductee rows from the spreadsheet control into the shared DT_DeducteeDetails table. The
' sheet is "New Deductee Details" for AccYear 2026 and later, with every deductee column after the
' first shifted right by two, and "Deductee Details" otherwise. If the used range plus 100 rows is
' over 150,000, each row is flattened into a comma-separated line, written to TmpCSVExcel.csv in
' the startup folder and loaded back through CSVToDataTable. Otherwise each row becomes a DataRow
' added directly. Both paths stop at the first blank row, number rows through iDeducteeInfo and
' keep the workbook inside BeginUpdate/EndUpdate. Errors are logged and shown, not rethrown.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Text
Imports DevExpress.Spreadsheet
Imports unvell.ReoGrid
Imports BrasaTia_ExcelUtility_control
Imports System.Net.Mail

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Results leave only through shared state: DT_DeducteeDetails, iDeducteeInfo and
    ''' CertificateReason. AccYear must be numeric text, because the loops convert it with CDbl,
    ''' which throws on anything else. CertificateReason must not be Nothing, because it is trimmed.
    ''' </summary>
    Private Sub FillDeductee26Q_Data_old()
        'OLD fori Onle
        CreateDeducteeDetails_table()
        Dim csv As StringBuilder = New StringBuilder
        Dim i As Integer = 0
        Dim intCI As Integer = 0
        Dim C As Integer = 0

        Dim tmpRow As DataRow

        Dim lExptAmount As Double
        ' Set once BeginUpdate has run, so the outer Catch calls EndUpdate only when an update is
        ' still open, and only once.
        Dim bUpdating As Boolean = False
        Try
            ' The counter is both the running row count and the SerialNo/SrNo value given to each
            ' row, so the first data row gets 1.
            iDeducteeInfo = 0

            workbook = SpreadsheetControl1.Document

            ' Val returns 0 for non-numeric text, so such a year falls to the old sheet. With
            ' "2026", C becomes 2 and the name column 4+C is read from index 6.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets.Item("New Deductee Details")
                ' In the new layout, columns 1 and 2 hold the new-Act section and code. That is
                ' why the offset is 2 here and 0 for the old sheet.
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets.Item("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If
            sheet.GetDataRange()

            Dim intLast As Integer = 0
            ' The bound is the last used row index plus 100. The loops normally leave earlier at
            ' the first blank row. For example, a bottom index of 149,990 gives 150,090, which
            ' takes the CSV branch below.
            intLast = sheet.GetDataRange.BottomRowIndex + 100

            Dim tmp26QSrNo As Integer = 0
            lExptAmount = 0

            tmpExptDeducteeSrNo = 0
            ' Paired with EndUpdate in the success path and in the outer Catch.
            workbook.BeginUpdate()
            bUpdating = True
            ' The size of the used range alone chooses the path. The CSV branch builds all rows as
            ' text first and then loads the file in one call.
            If intLast > 150000 Then
                Dim strTmp As String = ""
                Dim strSeperator As String = ","
                Dim strExptDate As String = ""
                Dim strExptDateOfBook As String = ""

                ' The file is also overwritten later, because StreamWriter is opened with append
                ' set to False.
                If File.Exists(Application.StartupPath & "\TmpCSVExcel.csv") Then
                    File.Delete(Application.StartupPath & "\TmpCSVExcel.csv")
                End If

                csv = New StringBuilder
                ' Preallocates 700,000 characters. The builder still grows past that as rows are
                ' appended.
                csv.Capacity = 700000
                Try
                    Dim dtTemp As Double
                    ' The loop starts at zero-based row index 2, so the first two sheet rows are
                    ' never read.
                    C = NewSectionColno
                    For i = 2 To intLast

                        ' Here only a blank name column ends the loop. The DataTable branch needs
                        ' three columns blank before it stops.
                        If Trim(sheet.Cells(i, 4 + C).DisplayText.ToString()) = "" Then
                            Exit For
                        End If

                        iDeducteeInfo = iDeducteeInfo + 1

                        'Update status text after every 5000 records
                        If dtTemp = 5000 Then
                            ' The total shown is intLast, which includes the 100-row padding.
                            ' dtTemp starts at 0 and is reset after each message, so a message
                            ' appears on rows 5001, 10002 and so on, once every 5001 rows.
                            StartWaiting("Loading file - Total Deductee Row Is:" & intLast & " Current Row Is:" & iDeducteeInfo)
                            dtTemp = 0
                            ' Lets pending window messages, including the repaint of the status
                            ' text, be handled while the loop keeps the UI thread busy.
                            Application.DoEvents()
                        Else
                            dtTemp = dtTemp + 1

                        End If


                        ' Field order in the line is the only mapping between sheet cells and file
                        ' columns. Adding or removing one append shifts every later field.
                        strTmp = ""

                        'Serial No.
                        tmp26QSrNo = 0
                        tmp26QSrNo = CInt(iDeducteeInfo)

                        ' A separator follows every field, including the last, so each line ends
                        ' with a trailing comma.
                        strTmp = strTmp & tmp26QSrNo & strSeperator

                        'Nature I.T Act

                        strTmp = strTmp & sheet.Cells(i, 0).DisplayText.Replace(",", " ") & strSeperator

                        'Section I.T Act
                        strTmp = strTmp & sheet.Cells(i, 0).DisplayText.Replace(",", " ") & strSeperator


                        'SR.NO.
                        strTmp = strTmp & iDeducteeInfo & strSeperator

                        ' Rows from the new sheet get two extra fields here, so their lines are
                        ' two fields longer than old-sheet lines.
                        If CDbl(AccYear) >= 2026 Then
                            strTmp = strTmp & sheet.Cells(i, 1).DisplayText & strSeperator
                            strTmp = strTmp & sheet.Cells(i, 2).DisplayText & strSeperator
                        End If

                        'Deductee Code
                        strTmp = strTmp & sheet.Cells(i, 1 + C).DisplayText & strSeperator
                        strTmp = strTmp & sheet.Cells(i, 1 + C).DisplayText & strSeperator


                        'PAN
                        strTmp = strTmp & ReplaceSplChr(sheet.Cells(i, 2 + C).DisplayText.ToUpper()).Replace(",", "") & strSeperator
                        ' Fields are not quoted, so commas are removed or replaced with spaces in
                        ' text columns. A comma left in would split the value into two fields.
                        strTmp = strTmp & ReplaceSplChr(sheet.Cells(i, 2 + C).DisplayText.ToUpper()).Replace(",", "") & strSeperator

                        'PanRefNo()
                        strTmp = strTmp & sheet.Cells(i, 3 + C).DisplayText.ToUpper().Trim.Replace(",", "") & strSeperator


                        'Name Of Deductee
                        strTmp = strTmp & ReplaceSplChr(sheet.Cells(i, 4 + C).DisplayText).Replace(",", " ") & strSeperator  'Fourth Column is Updated Name coulmn
                        strTmp = strTmp & ReplaceSplChr(sheet.Cells(i, 4 + C).DisplayText).Replace(",", " ") & strSeperator  'Fourth Column is Updated Name coulmn

                        'Amount Of Payment Credit
                        strTmp = strTmp & Val(sheet.Cells(i, 5 + C).DisplayText).ToString("0.00") & strSeperator
                        strTmp = strTmp & Val(sheet.Cells(i, 5 + C).DisplayText).ToString("0.00") & strSeperator
                        lExptAmount = Val(sheet.Cells(i, 5 + C).DisplayText)


                        'Date Of Payment
                        If sheet.Cells(i, 6 + C).DisplayText <> "" Then

                            'added Format function on 05220514 To avoid csv format error due to other invalid date in excel.. like 31-6-2014,..
                            'exception was happening here if WRONG Date format is typed in EXCel CELL
                            strExptDate = CDate(Format(CDate(sheet.Cells(i, 6 + C).DisplayText.ToString), ""))


                        Else
                            ' The date is kept as a string and turned back into a date with
                            ' CDate/CStr when appended. The text written therefore follows the
                            ' current culture's date format.
                            strExptDate = ""
                        End If

                        'It should be date not datetime 
                        'Although there are row with blank deductee date, surely there will be Book Transfer date.
                        strTmp = strTmp & If(strExptDate = "", "", CStr(CDate(strExptDate))) & strSeperator
                        ' strExptDate is cleared per row, so a blank payment date leaves both
                        ' fields empty.
                        strTmp = strTmp & If(strExptDate = "", "", CStr(CDate(strExptDate))) & strSeperator

                        'Paid By Cheque /Book
                        strTmp = strTmp & sheet.Cells(i, 7 + C).DisplayText & strSeperator
                        ' The payment-mode cell is written twice, filling two consecutive fields.
                        strTmp = strTmp & sheet.Cells(i, 7 + C).DisplayText & strSeperator

                        ' Rate At Which Tax Deduction
                        strTmp = strTmp & Val(sheet.Cells(i, 8 + C).DisplayText).ToString("0.0000") & strSeperator
                        ' Rates use four decimals ("10" becomes "10.0000"), while money fields use
                        ' two.
                        strTmp = strTmp & Val(sheet.Cells(i, 8 + C).DisplayText).ToString("0.0000") & strSeperator
                        lExptAmount = Val(sheet.Cells(i, 8 + C).DisplayText)


                        'Grossing Up Indicator
                        strTmp = strTmp & sheet.Cells(i, 9 + C).DisplayText & strSeperator

                        'TDS
                        strTmp = strTmp & Val(sheet.Cells(i, 10 + C).DisplayText).ToString("0.00") & strSeperator

                        'Surcharge
                        strTmp = strTmp & Val(sheet.Cells(i, 11 + C).DisplayText).ToString("0.00") & strSeperator

                        'EducationCess
                        strTmp = strTmp & Val(sheet.Cells(i, 12 + C).DisplayText).ToString("0.00") & strSeperator

                        'TotalAmountOfTaxDeducted
                        strTmp = strTmp & Val(sheet.Cells(i, 13 + C).DisplayText).ToString("0.00") & strSeperator

                        'Tds Deducted
                        strTmp = strTmp & Val(sheet.Cells(i, 10 + C).DisplayText).ToString("0.00") & strSeperator

                        'Surcharge Deducted
                        strTmp = strTmp & Val(sheet.Cells(i, 11 + C).DisplayText).ToString("0.00") & strSeperator

                        'Education Cess Deducted
                        strTmp = strTmp & Val(sheet.Cells(i, 12 + C).DisplayText).ToString("0.00") & strSeperator

                        'Date Of Deduction
                        If sheet.Cells(i, 14 + C).DisplayText.Trim() <> "" Then
                            ' With a deduction date, three date fields are appended. A blank date
                            ' appends three empty fields.
                            strExptDateOfBook = CDate(Format(CDate(sheet.Cells(i, 14 + C).DisplayText.ToString()), ""))
                            ' One deduction date fills three consecutive date fields.
                            strTmp = strTmp & CDate(strExptDateOfBook) & strSeperator
                            strTmp = strTmp & CDate(strExptDateOfBook) & strSeperator
                            strTmp = strTmp & CDate(strExptDateOfBook) & strSeperator
                        Else
                            strExptDateOfBook = ""
                            strTmp = strTmp & strExptDateOfBook & strSeperator
                            strTmp = strTmp & strExptDateOfBook & strSeperator
                            strTmp = strTmp & strExptDateOfBook & strSeperator
                        End If


                        'TotalTaxDeposited
                        strTmp = strTmp & Val(sheet.Cells(i, 15 + C).DisplayText).ToString("0.00") & strSeperator

                        'BSR Code   Bank Branch Code
                        If Val(sheet.Cells(i, 18 + C).DisplayText) > 0 Then
                            ' BSR code and challan number are written only when the challan serial
                            ' cell is a positive number. If that cell is blank or "0", three
                            ' single-space fields are written instead.
                            strTmp = strTmp & sheet.Cells(i, 16 + C).DisplayText & strSeperator
                            strTmp = strTmp & sheet.Cells(i, 16 + C).DisplayText & strSeperator

                            'Challan No
                            strTmp = strTmp & sheet.Cells(i, 17 + C).DisplayText & strSeperator
                        Else
                            strTmp = strTmp & " " & strSeperator
                            strTmp = strTmp & " " & strSeperator
                            strTmp = strTmp & " " & strSeperator
                        End If

                        'Challan Sr. No.
                        If sheet.Cells(i, 18 + C).DisplayText.ToString.Trim <> "" Then
                            ' Val makes the field numeric in both branches: "3" gives 3 and a
                            ' blank cell gives 0.
                            strTmp = strTmp & Val(sheet.Cells(i, 18 + C).DisplayText) & strSeperator
                        Else
                            strTmp = strTmp & Val(sheet.Cells(i, 18 + C).DisplayText) & strSeperator
                        End If


                        'Realisation
                        lExptAmount = 0
                        ' Column 19 is written three times, filling the realisation, non-deduction
                        ' reason and lower-deduction reason fields.
                        strTmp = strTmp & sheet.Cells(i, 19 + C).DisplayText & strSeperator

                        'Reason for Non deduction
                        strTmp = strTmp & sheet.Cells(i, 19 + C).DisplayText & strSeperator

                        'Non Lower Deduction reason
                        strTmp = strTmp & sheet.Cells(i, 19 + C).DisplayText & strSeperator

                        ' Only the first non-empty column-19 value, in sheet order, is kept. A
                        ' value left from an earlier call is never replaced here.
                        If CertificateReason.Trim = "" Then
                            If sheet.Cells(i, 19 + C).DisplayText.ToString <> "" Then
                                CertificateReason = sheet.Cells(i, 19 + C).DisplayText.ToString
                            End If
                        End If

                        'Certificate No.
                        strTmp = strTmp & sheet.Cells(i, 20 + C).DisplayText & strSeperator

                        'amount cash withdrawal 
                        strTmp = strTmp & sheet.Cells(i, 21 + C).DisplayText & strSeperator


                        'amount cash withdrawal 20 lakhs
                        strTmp = strTmp & sheet.Cells(i, 22 + C).DisplayText & strSeperator


                        'amount cash withdrawal 1 crore
                        strTmp = strTmp & sheet.Cells(i, 23 + C).DisplayText & strSeperator


                        'Write Line

                        csv.AppendLine(strTmp)

                    Next
                    ' Runs only after the loop finishes, so the file holds every line built.
                    Dim sw As New StreamWriter(Application.StartupPath & "\TmpCSVExcel.csv", False)

                    sw.Write(csv)
                    sw.Close()
                    sw.Dispose()
                    CreateLog("Completed Deductee CSV file", "Excel 26Q", "FillDeductee26Q_Data")
                Catch ex As Exception
                    ' The rows gathered before a failure are still written to the file, and
                    ' the error is then passed on so no partial data is loaded.
                    Dim sw As New StreamWriter(Application.StartupPath & "\TmpCSVExcel.csv", False)

                    sw.Write(csv)
                    sw.Close()
                    sw.Dispose()
                    ' Throw passes the error to the outer Catch, which ends the update, logs again
                    ' and shows the message boxes.
                    CreateLog(ex, Me.Name, "FillDeductee26Q_Data - CSV file Error")
                    Throw
                End Try


                Dim tmpfilename = Application.StartupPath & "\TmpCSVExcel.csv"


                Dim DR As IEnumerable(Of DataRow)

                ' The table is replaced with the one built from the file. On this path the rows
                ' come only from the CSV, not from NewRow calls.
                DT_DeducteeDetails = CSVToDataTable(tmpfilename)


                ' The query is deferred and runs only at DR.Count for the log. It counts rows
                ' whose challan serial is 1. The Field casts need ChallanSerialNo to be Decimal
                ' and SerialNo to be Integer, or the count throws an invalid cast.
                DR = (From P As DataRow In DT_DeducteeDetails
                     Where P.Field(Of Decimal)("ChallanSerialNo") = 1
                      Order By P.Field(Of Integer)("SerialNo")
                     Select P)


                CreateLog("DT_DeducteeDetails.Row count -" & DR.Count, "Excel 26Q", "FillDeductee26Q_Data")

            Else


                CreateLog("Filling in Deductee26Q_Datatable.. Start", "Excel 26Q", "FillDeductee26Q_Data")

                C = NewSectionColno
                ' A row is read unless section, name and PAN are all blank. A row holding only a
                ' PAN is therefore still added.
                For i = 2 To intLast
                    If (Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 4 + C).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 2 + C).DisplayText.ToString()) = "") Then
                        Exit For
                    End If

                    iDeducteeInfo = iDeducteeInfo + 1

                    ' The table must already have every column named below. Assigning an unknown
                    ' column name throws ArgumentException.
                    tmpRow = MdlMain.DT_DeducteeDetails.NewRow
                    tmp26QSrNo = 0
                    tmp26QSrNo = CInt(iDeducteeInfo)

                    'Serial No.
                    tmpRow("SerialNo") = iDeducteeInfo

                    'Nature I.T Act
                    tmpRow("section") = sheet.Cells(i, 0).DisplayText


                    'Section I.T Act
                    tmpRow("SectionCode") = sheet.Cells(i, 0).DisplayText

                    'SR.NO.
                    tmpRow("SrNo") = iDeducteeInfo


                    If CDbl(AccYear) >= 2026 Then
                        ' Only rows from the new sheet fill these two columns. For older years
                        ' they keep the row's default.
                        tmpRow("SectionNewITAct") = sheet.Cells(i, 1).DisplayText
                        tmpRow("CodeNewITAct") = sheet.Cells(i, 2).DisplayText

                    End If

                    'Deductee Code
                    tmpRow("DeducteeCode") = sheet.Cells(i, 1 + C).DisplayText
                    ' The same cell is stored under two column names, here and for several fields
                    ' below, so both columns always hold equal values.
                    tmpRow("Status") = sheet.Cells(i, 1 + C).DisplayText

                    'PAN
                    tmpRow("PAN") = sheet.Cells(i, 2 + C).DisplayText.ToUpper()
                    tmpRow("PermanentAccountNumber") = sheet.Cells(i, 2 + C).DisplayText.ToUpper()


                    'PanRefNo()
                    tmpRow("PanRefNo") = sheet.Cells(i, 3 + C).DisplayText

                    'Name Of Deductee ()
                    tmpRow("NameOfDeductee") = sheet.Cells(i, 4 + C).DisplayText
                    tmpRow("DeducteeName") = sheet.Cells(i, 4 + C).DisplayText

                    'Amount Of Payment Credit
                    tmpRow("AmountofPayment") = Val(sheet.Cells(i, 5 + C).DisplayText)
                    ' Val stops at the first character it does not accept. "25000" gives 25000,
                    ' but "25,000" gives 25.
                    tmpRow("AmountofPaymentCredit") = Val(sheet.Cells(i, 5 + C).DisplayText)

                    Dim lExptAmt As Double = 0
                    ' The payment amount kept here is used for the computed tax at lExptAmt1.
                    lExptAmt = Val(sheet.Cells(i, 5 + C).DisplayText)

                    'Date Of Payment
                    tmpRow("DateofPayment") = sheet.Cells(i, 6 + C).DisplayText
                    ' Unlike the CSV path, dates here are stored as the cell's display text and
                    ' are not parsed.
                    tmpRow("DateOnWhichAmountPaid") = sheet.Cells(i, 6 + C).DisplayText


                    'Paid By Cheque /Book
                    tmpRow("paidByCashCheque") = sheet.Cells(i, 7 + C).DisplayText
                    tmpRow("Paidbybookentry") = sheet.Cells(i, 7 + C).DisplayText

                    ' Rate At Which Tax Deduction
                    tmpRow("Rate") = Val(sheet.Cells(i, 8 + C).DisplayText)
                    tmpRow("RateAtWhichTaxDeducted") = Val(sheet.Cells(i, 8 + C).DisplayText)
                    ' lExptAmount holds the rate for the lExptAmt1 product below.
                    lExptAmount = Val(sheet.Cells(i, 8 + C).DisplayText)

                    'Grossing Up Indicator
                    tmpRow("GrossingUpIndicator") = sheet.Cells(i, 9 + C).DisplayText.ToString()

                    'TDS
                    tmpRow("TDS") = Val(sheet.Cells(i, 10 + C).DisplayText)

                    'Surcharge
                    tmpRow("Surcharge") = Val(sheet.Cells(i, 11 + C).DisplayText)

                    'EducationCess
                    tmpRow("EducationCess") = Val(sheet.Cells(i, 12 + C).DisplayText)

                    'TotalAmountOfTaxDeducted
                    tmpRow("TotalAmountOfTaxDeducted") = Val(sheet.Cells(i, 13 + C).DisplayText)


                    'Tds Deducted
                    tmpRow("TDSDeducted") = Val(sheet.Cells(i, 10 + C).DisplayText)

                    'Surcharge Deducted
                    tmpRow("SurchargeDeducted") = Val(sheet.Cells(i, 11 + C).DisplayText)

                    'Education Cess Deducted
                    tmpRow("CessDeducted") = Val(sheet.Cells(i, 12 + C).DisplayText)

                    ' Payment times rate over 100, rounded to a whole number. For example, 25000 ×
                    ' 10 / 100 gives 2500. Math.Round's default rounds halves to even, so 12.5
                    ' gives 12. The result is 0 when either value is blank or non-numeric.
                    Dim lExptAmt1 = Math.Round(CDbl(lExptAmt) * CDbl(lExptAmount) / 100, 0)

                    If sheet.Cells(i, 14 + C).DisplayText.Trim() <> "" Then
                        tmpRow("DateofDeduction") = sheet.Cells(i, 14 + C).DisplayText

                        tmpRow("DateOnWhicheTaxDeducted") = sheet.Cells(i, 14 + C).DisplayText

                        tmpRow("DateofDepositOfTax") = sheet.Cells(i, 14 + C).DisplayText
                    Else
                        tmpRow("DateOnWhicheTaxDeducted") = ""
                        tmpRow("DateofDepositOfTax") = ""
                    End If
                    ' Whatever branch ran, these two columns end with the cell text, which is ""
                    ' when the cell is blank. DateofDeduction is set only when the cell is
                    ' non-blank.
                    tmpRow("DateOnWhicheTaxDeducted") = sheet.Cells(i, 14 + C).DisplayText
                    tmpRow("DateofDepositOfTax") = sheet.Cells(i, 14 + C).DisplayText


                    'TotalTaxDeposited
                    tmpRow("TotalTaxDeposited") = Val(sheet.Cells(i, 15 + C).DisplayText)

                    'BSR Code   Bank Branch Code
                    tmpRow("BankBranchCode") = sheet.Cells(i, 16 + C).DisplayText
                    ' Bank branch code and BSR code receive the same cell.
                    tmpRow("BSRCode") = sheet.Cells(i, 16 + C).DisplayText

                    'Challan No
                    tmpRow("ChallanNoGivenByBank") = sheet.Cells(i, 17 + C).DisplayText

                    'Challan Sr. No.
                    If lExptAmt1 > 0 Then
                        ' Together with the check that follows, the column ends holding Val of
                        ' column 18 whenever that cell is non-blank. Otherwise it ends as 0.
                        tmpRow("ChallanSerialNo") = Val(sheet.Cells(i, 18 + C).DisplayText.ToString & "")
                    Else
                        tmpRow("ChallanSerialNo") = 0
                    End If

                    If sheet.Cells(i, 18 + C).DisplayText.ToString().Trim() <> "" Then
                        tmpRow("ChallanSerialNo") = Val(sheet.Cells(i, 18 + C).DisplayText.ToString & "")
                    End If


                    'Realisation
                    lExptAmount = 0
                    ' Column 19 fills three reason columns with the same text.
                    tmpRow("ReasonForNonDeduction") = sheet.Cells(i, 19 + C).DisplayText

                    tmpRow("Reason") = sheet.Cells(i, 19 + C).DisplayText

                    'Non lower deduction reason
                    tmpRow("NonLowerDeduction") = sheet.Cells(i, 19 + C).DisplayText

                    ' Same first-value rule for CertificateReason as in the CSV loop.
                    If CertificateReason.Trim = "" Then
                        If sheet.Cells(i, 19 + C).DisplayText.ToString <> "" Then
                            CertificateReason = sheet.Cells(i, 19 + C).DisplayText.ToString
                        End If
                    End If

                    'Certificate No.
                    tmpRow("CertificateNo") = sheet.Cells(i, 20 + C).DisplayText
                    ' Cash-withdrawal amounts are converted with Val here, while the CSV path
                    ' writes the raw text.
                    tmpRow("AmountCash_Withdrawal") = Val(sheet.Cells(i, 21 + C).DisplayText)
                    tmpRow("AmountCash_Withdrawal_20Lac") = Val(sheet.Cells(i, 22 + C).DisplayText)
                    tmpRow("AmountCash_Withdrawal_1Crore") = Val(sheet.Cells(i, 23 + C).DisplayText)


                    'Handle to fill missing Challan Sr. No. from the challan number
                    If Val(tmpRow("AmountofPaymentCredit")) = 0 And Val(tmpRow("ChallanSerialNo")) = 0 And sheet.Cells(i, 17 + C).DisplayText <> "" Then
                        ' Fallback for rows with no payment amount and no challan serial but with
                        ' a challan number. For example, amount "0", serial blank and challan
                        ' "00123" calls GetChallanSrNo(123).
                        tmpRow("ChallanSerialNo") = GetChallanSrNo(Val(tmpRow("ChallanNoGivenByBank")))
                    End If
                    ' Rows are added in sheet order, so SerialNo runs from 1 to the row count.
                    MdlMain.DT_DeducteeDetails.Rows.Add(tmpRow)
                Next

                If iDeducteeInfo > 0 Then
                    ' Marks the added rows Unchanged, so they no longer appear as Added to
                    ' GetChanges. It is skipped when no rows were read.
                    MdlMain.DT_DeducteeDetails.AcceptChanges()
                End If
            End If

            ' Normal-path release of the BeginUpdate above.
            workbook.EndUpdate()
            bUpdating = False

            FinishWaiting()
            ' The check reads dlTotalNoDeductee, which this method does not assign, rather than
            ' iDeducteeInfo.
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If


            ' The second Collect reclaims objects whose finalizers ran during
            ' WaitForPendingFinalizers.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
        Catch ex As Exception
            ' Releases the workbook update only if BeginUpdate was reached and not yet matched.
            If bUpdating Then
                bUpdating = False
                workbook.EndUpdate()
            End If
            FinishWaiting()
            CreateLog(ex, Me.Name, "FillDeductee26Q_Data")
            ' i is the row index the loop had reached when the error was raised.
            MsgBox("R:" & i & ",C" & intCI)
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

End Class
