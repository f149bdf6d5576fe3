Imports ExtExpress
Imports BrasatiaDownload.Ext
Imports Microsoft.VisualBasic
Imports System
Imports unvell.ReoGrid
Imports System.IO
Imports System.Drawing
Imports Newtonsoft.Json.Linq
Imports BrasatiaPostActivity
Imports System.Text
Imports DevExpress.Spreadsheet
Imports System.Net.Mail
Imports System.Net.Mime
Imports Controllar
Imports RegistrationCommn
Imports DevExpress
Imports DevExpress.Spreadsheet.Model
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraRichEdit

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "26Q Deductee Details"
    ''' <summary>
    ''' Column positions are shifted by NewSectionColno, so a field read as arr(k + offset) sits at
    ''' column k in the old layout and at column k + 2 in the new one. For example, the deductee
    ''' name is read from column 4 in the old layout and from column 6 in the new one.
    ''' </summary>
    Private Sub FillDeductee26Q_Data()
        CreateDeducteeDetails_table()


        Dim sbCsv As New StringBuilder
        ' Every 300,000 rows in the large-sheet branch, the process working set is trimmed.
        Dim iLimitLoop As Integer = 300000
        Dim IValBulk As Double = 0
        Dim IValWait As Double

        Dim iRowCount As Integer = 0
        Dim iColCount As Integer = 0
        Dim iColumnefectcount As Integer = 0
        Dim bWorkbookUpdating As Boolean = False

        Try
            iDeducteeInfo = 0

            workbook = SpreadsheetControl1.Document
            ' Assessment years from 2026 use the sheet with two extra leading columns (new-act
            ' section and code). That makes the offset 2; older years use offset 0.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets.Item("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets.Item("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If

            Dim iMaxRows26Q As Integer = 0

            iMaxRows26Q = 0

            ' Gives an upper bound for the row loops: the last used row index plus 100 spare rows.
            ' The loops normally stop earlier, at the first blank row. The same value, minus 100,
            ' is logged later as the Excel row count.
            iMaxRows26Q = sheet.GetDataRange.BottomRowIndex + 100
            Dim iDedCount As Integer = 0
            iDedCount = 0
            Dim dlRate As Double = 0
            Dim lMaxVCols26Q As Integer
            tmpExptDeducteeSrNo = 0

            ' BeginLoadData suspends constraint checks and index maintenance on the table while
            ' rows are added. workbook.BeginUpdate pauses spreadsheet updates during the bulk cell
            ' reads.
            DT_DeducteeDetails.BeginLoadData()
            workbook.BeginUpdate()
            bWorkbookUpdating = True

            ' More than 150,000 rows takes the CSV staging path. The rows are built as text and
            ' merged in batches, so no DataRow objects are made one by one.
            If iMaxRows26Q > 150000 Then

                Dim strCsvLine As String = ""
                Dim strDelimiter As String = ","
                Dim CnCDate As String = ""
                Dim CnPayDedDate As String = ""
                ' Clears any temporary CSV left from an earlier run before the first batch is
                ' written.
                If System.IO.File.Exists(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv") = True Then
                    System.IO.File.Delete(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv")
                End If

                sbCsv = New StringBuilder

                Try
                    iColumnefectcount = NewSectionColno
                    ' This branch reads 27 + offset columns (indexes 0 to 26 + offset), one more
                    ' than the direct branch reads.
                    lMaxVCols26Q = 26 + iColumnefectcount
                    Dim arr2(lMaxVCols26Q) As String

                    Dim iMaxRowsRemaining As Int32 = 0
                    iMaxRowsRemaining = iMaxRows26Q

                    ' Zero-based row index 2 is the third sheet row, so the first two rows are
                    ' treated as headers.
                    iRowCount = 2

                    While iRowCount <= iMaxRowsRemaining
                        iColCount = 0
                        While iColCount <= lMaxVCols26Q
                            arr2(iColCount) = sheet.Cells(iRowCount, iColCount).Value.ToString()

                            iColCount = iColCount + 1
                        End While
                        ' Here only a blank deductee-name column ends the data. The direct branch
                        ' also needs the section and PAN columns to be blank.
                        If Trim(arr2(4 + iColumnefectcount)) = "" Then Exit While


                        iDeducteeInfo = iDeducteeInfo + 1
                        ' IValWait counts from 0 up to 50,000. The progress message and DoEvents
                        ' therefore run on every 50,001st row, starting with row 50,001. This
                        ' keeps the UI responsive without refreshing on every row.
                        If IValWait = 50000 Then
                            StartWaiting("Loading file - Total Deductee Row Is:" & iMaxRows26Q & " Current Row Is:" & iDeducteeInfo)
                            IValWait = 0
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            IValWait = IValWait + 1
                        End If
                        strCsvLine = ""
                        iDedCount = 0
                        iDedCount = iDeducteeInfo
                        ' Builds one comma-separated record. Most sheet values are written twice
                        ' to fill the paired table columns, the same way the direct branch sets
                        ' pairs such as section/SectionCode and PAN/PermanentAccountNumber. Commas
                        ' inside cell text are replaced or removed so that a value cannot split
                        ' into extra CSV fields.
                        strCsvLine = strCsvLine & iDedCount & strDelimiter
                        strCsvLine = strCsvLine + arr2(0).Replace(",", " ") & strDelimiter
                        strCsvLine = strCsvLine + arr2(0).Replace(",", " ") & strDelimiter
                        strCsvLine = strCsvLine & iDeducteeInfo & strDelimiter
                        ' Only the new layout adds the two new-act section columns to the record.
                        ' Records therefore have more fields for assessment years from 2026.
                        If Val(MdlMain.AccYear) >= 2026 Then
                            strCsvLine = strCsvLine + arr2(1) & strDelimiter
                            strCsvLine = strCsvLine + arr2(2) & strDelimiter
                        End If
                        strCsvLine = strCsvLine + arr2(1 + iColumnefectcount) & strDelimiter
                        strCsvLine = strCsvLine + arr2(1 + iColumnefectcount) & strDelimiter
                        strCsvLine = strCsvLine + MdlMain.ReplaceSplChr(arr2(2 + iColumnefectcount).ToUpper).Replace(",", "") & strDelimiter
                        strCsvLine = strCsvLine + MdlMain.ReplaceSplChr(arr2(2 + iColumnefectcount).ToUpper).Replace(",", "") & strDelimiter
                        strCsvLine = strCsvLine + arr2(3 + iColumnefectcount).ToUpper.Trim.Replace(",", "") & strDelimiter
                        strCsvLine = strCsvLine + MdlMain.ReplaceSplChr(arr2(4 + iColumnefectcount)).Replace(",", " ") & strDelimiter
                        strCsvLine = strCsvLine + MdlMain.ReplaceSplChr(arr2(4 + iColumnefectcount)).Replace(",", " ") & strDelimiter
                        ' The amount is normalised through Val and fixed to two decimals. For
                        ' example, "1500" becomes "1500.00", and a non-numeric cell becomes
                        ' "0.00".
                        Dim d8 As String = Val(arr2(5 + iColumnefectcount)).ToString("0.00")
                        strCsvLine = strCsvLine + d8 & strDelimiter
                        strCsvLine = strCsvLine + d8 & strDelimiter
                        If arr2(6 + iColumnefectcount) <> "" Then
                            CnCDate = CDate(arr2(6 + iColumnefectcount))
                        Else
                            CnCDate = ""
                        End If

                        strCsvLine = strCsvLine + CnCDate & strDelimiter
                        strCsvLine = strCsvLine + CnCDate & strDelimiter
                        strCsvLine = strCsvLine + arr2(7 + iColumnefectcount) & strDelimiter
                        strCsvLine = strCsvLine + arr2(7 + iColumnefectcount) & strDelimiter
                        ' The rate keeps four decimals, so "10" becomes "10.0000".
                        Dim d9 As String = Val(arr2(8 + iColumnefectcount)).ToString("0.0000")

                        strCsvLine = strCsvLine + d9 & strDelimiter
                        strCsvLine = strCsvLine + d9 & strDelimiter
                        dlRate = Val(arr2(8 + iColumnefectcount))
                        strCsvLine = strCsvLine + arr2(9 + iColumnefectcount) & strDelimiter
                        Dim d10 As String = Val(arr2(10 + iColumnefectcount)).ToString("0.00")
                        Dim d11 As String = Val(arr2(11 + iColumnefectcount)).ToString("0.00")
                        Dim d12 As String = Val(arr2(12 + iColumnefectcount)).ToString("0.00")
                        strCsvLine = strCsvLine + d10 & strDelimiter
                        strCsvLine = strCsvLine + d11 & strDelimiter
                        strCsvLine = strCsvLine + d12 & strDelimiter

                        ' Column 13 + offset holds the total tax deducted. The TDS, surcharge and
                        ' cess values d10 to d12 are then repeated for the second set of
                        ' deducted-amount fields.
                        strCsvLine = strCsvLine + Val(arr2(13 + iColumnefectcount)).ToString("0.00") & strDelimiter
                        strCsvLine = strCsvLine + d10 & strDelimiter
                        strCsvLine = strCsvLine + d11 & strDelimiter
                        strCsvLine = strCsvLine + d12 & strDelimiter
                        Dim d14 As String = arr2(14 + iColumnefectcount).Trim
                        ' A non-blank deduction date is written three times, one for each date
                        ' field. A blank date adds three empty fields.
                        If d14 <> "" Then
                            CnPayDedDate = CDate(d14)

                            strCsvLine = strCsvLine + CDate(CnPayDedDate) & strDelimiter

                            strCsvLine = strCsvLine + CDate(CnPayDedDate) & strDelimiter

                            strCsvLine = strCsvLine + CDate(CnPayDedDate) & strDelimiter

                        Else
                            CnPayDedDate = ""
                            strCsvLine = strCsvLine + CnPayDedDate & strDelimiter
                            strCsvLine = strCsvLine + CnPayDedDate & strDelimiter
                            strCsvLine = strCsvLine + CnPayDedDate & strDelimiter
                        End If

                        strCsvLine = strCsvLine + Val(arr2(15 + iColumnefectcount)).ToString("0.00") & strDelimiter

                        ' BSR code and bank challan number are copied only when the challan serial
                        ' is positive. Otherwise each of the three fields is a single space.
                        If Val(arr2(18 + iColumnefectcount)) > 0 Then
                            strCsvLine = strCsvLine + arr2(16 + iColumnefectcount) & strDelimiter
                            strCsvLine = strCsvLine + arr2(16 + iColumnefectcount) & strDelimiter
                            strCsvLine = strCsvLine + arr2(17 + iColumnefectcount) & strDelimiter
                        Else
                            strCsvLine = strCsvLine + " " & strDelimiter
                            strCsvLine = strCsvLine + " " & strDelimiter
                            strCsvLine = strCsvLine + " " & strDelimiter

                        End If
                        Dim d19 As String = Val(arr2(18 + iColumnefectcount)).ToString()
                        ' Either way the challan serial is written as Val of the cell. A blank
                        ' cell gives d19 = "0".
                        If arr2(18 + iColumnefectcount).Trim <> "" Then
                            strCsvLine = strCsvLine & Val(arr2(18 + iColumnefectcount)) & strDelimiter
                        Else
                            strCsvLine = strCsvLine + d19 & strDelimiter

                        End If
                        dlRate = 0
                        Dim d20 As String = arr2(19 + iColumnefectcount)
                        strCsvLine = strCsvLine + d20 & strDelimiter
                        strCsvLine = strCsvLine + d20 & strDelimiter
                        strCsvLine = strCsvLine + d20 & strDelimiter
                        ' CertificateReason keeps the first non-blank reason met across all rows.
                        ' Later rows never replace it once it is set.
                        If CertificateReason.Trim = "" Then
                            If d20 <> "" Then
                                CertificateReason = d20
                            End If

                        End If
                        strCsvLine = strCsvLine + arr2(20 + iColumnefectcount) & strDelimiter
                        strCsvLine = strCsvLine + arr2(21 + iColumnefectcount) & strDelimiter
                        strCsvLine = strCsvLine + arr2(22 + iColumnefectcount) & strDelimiter
                        strCsvLine = strCsvLine + arr2(23 + iColumnefectcount) & strDelimiter

                        sbCsv.AppendLine(strCsvLine)
                        IValBulk = IValBulk + 1
                        ' Each time IValBulk reaches 300,000, SetProcessWorkingSetSize with -1, -1
                        ' asks Windows to trim the process working set. A failure is only logged
                        ' and does not stop the import.
                        If IValBulk = iLimitLoop Then

                            IValBulk = 0
                            Try

                                If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                                    SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, -1, -1)
                                    Call CreateLog("Step -2 End ", "After SetProcessWorkingSetSize", "Import2627")
                                End If
                            Catch ex As Exception
                                Call CreateLog(ex.Message, "SetProcessWorkingSetSize ", "Import2627")
                            End Try
                        End If

                        ' Each time the shared counter mdlregistrationcheck.i reaches 50,000, the
                        ' buffered records are written to TmpCSVExcel.csv, read back by
                        ' CSVToDataTable and merged into DT_DeducteeDetails. The builder is then
                        ' cleared, so memory holds at most one batch of text.
                        If mdlregistrationcheck.i = 50000 Then

                            mdlregistrationcheck.i = 0

                            If System.IO.File.Exists(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv") = True Then
                                System.IO.File.Delete(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv")
                            End If
                            Dim writer_i As TextWriter = New StreamWriter(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv", False)
                            writer_i.Write(sbCsv)
                            writer_i.Close()
                            writer_i.Dispose()
                            sbCsv.Clear()
                            Dim fn As String = Application.StartupPath + "\" + "TmpCSVExcel" + ".csv"
                            DT_DeducteeDetails.Merge(CSVToDataTable(fn), True)
                        End If

                        mdlregistrationcheck.i = mdlregistrationcheck.i + 1
                        iRowCount = iRowCount + 1
                    End While

                    ' Writes and merges the last partial batch that was still in the builder when
                    ' the loop ended.
                    If mdlregistrationcheck.i <= 50000 Then
                        If System.IO.File.Exists(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv") = True Then
                            System.IO.File.Delete(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv")
                        End If
                        Dim writer_i As TextWriter = New StreamWriter(Application.StartupPath + "\" + "TmpCSVExcel" + ".csv", False)
                        writer_i.Write(sbCsv)
                        writer_i.Close()
                        writer_i.Dispose()
                        sbCsv.Clear()
                        Dim fn As Object = Application.StartupPath + "\" + "TmpCSVExcel" + ".csv"
                        DT_DeducteeDetails.Merge(CSVToDataTable(fn), True)
                    End If

                    CreateLog("Completed Deductee CSV file", "Excel 26Q", "FillDeductee26Q_Data")

                Catch ex As Exception
                    ' Any error while building or merging the CSV is logged with the number of
                    ' rows read so far, then passed on to the message below.
                    CreateLog(ex, Me.Name, "FillDeductee26Q_Data - CSV file Error -" & iDeducteeInfo)
                    Throw
                End Try
                ' Counts the loaded rows whose ChallanSerialNo is 1 and logs that count next to
                ' the sheet's row count. This allows a quick comparison after the import.
                Dim rowsdecuctee As IEnumerable(Of DataRow) = From P In DT_DeducteeDetails Where P.Field(Of Decimal)("ChallanSerialNo") = 1 Order By P.Field(Of Int32)("SerialNo") Select P
                CreateLog("DT_DeducteeDetails.Row count -" & rowsdecuctee.Count & " of Excel Row -" & (iMaxRows26Q - 100), "Excel 26Q", "FillDeductee26Q_Data")
                DT_DeducteeDetails.EndLoadData()



            Else
                CreateLog("Filling in Deductee26Q_Datatable.. Start", "Excel 26Q", "FillDeductee26Q_Data")

                iColumnefectcount = NewSectionColno
                ' The direct branch reads columns 0 to 25 + offset.
                lMaxVCols26Q = 25 + iColumnefectcount
                Dim arr(lMaxVCols26Q) As String

                iRowCount = 2

                While iRowCount <= iMaxRows26Q
                    iColCount = 0
                    While iColCount <= lMaxVCols26Q
                        arr(iColCount) = sheet.Cells(iRowCount, iColCount).Value.ToString()

                        iColCount = iColCount + 1
                    End While
                    ' A row ends the data only when its section, deductee-name and PAN cells are
                    ' all blank.
                    If Trim(arr(0)) = "" And Trim(arr(4 + iColumnefectcount)) = "" And Trim(arr(2 + iColumnefectcount)) = "" Then Exit While


                    iDeducteeInfo = iDeducteeInfo + 1
                    Dim D1 As DataRow = MdlMain.DT_DeducteeDetails.NewRow()

                    D1("SerialNo") = iDeducteeInfo
                    D1("section") = arr(0)
                    D1("SectionCode") = arr(0)


                    D1("SrNo") = iDeducteeInfo
                    ' In the new layout, column 25 holds Form121. With offset 2 this is the same
                    ' cell as 23 + offset, which the old layout reads as the 1-crore cash
                    ' withdrawal (see below).
                    If Val(MdlMain.AccYear) >= 2026 Then
                        D1("SectionNewITAct") = arr(1)
                        D1("CodeNewITAct") = arr(2)
                        D1("Form121") = arr(25)
                    End If

                    D1("DeducteeCode") = arr(1 + iColumnefectcount)

                    D1("Status") = arr(1 + iColumnefectcount)

                    D1("PAN") = arr(2 + iColumnefectcount).ToUpper()
                    D1("PermanentAccountNumber") = arr(2 + iColumnefectcount).ToUpper

                    D1("PanRefNo") = arr(3 + iColumnefectcount)

                    D1("NameOfDeductee") = arr(4 + iColumnefectcount)
                    D1("DeducteeName") = arr(4 + iColumnefectcount)

                    Dim d6Val As Double = Val(arr(5 + iColumnefectcount))
                    D1("AmountofPayment") = d6Val
                    D1("AmountofPaymentCredit") = d6Val

                    Dim d7 As String = arr(6 + iColumnefectcount)
                    D1("DateofPayment") = d7
                    D1("DateOnWhichAmountPaid") = d7

                    D1("paidByCashCheque") = arr(7 + iColumnefectcount)
                    D1("Paidbybookentry") = arr(7 + iColumnefectcount)

                    Dim d8Val As Double = Val(arr(8 + iColumnefectcount))
                    D1("Rate") = d8Val
                    D1("RateAtWhichTaxDeducted") = d8Val
                    dlRate = d8Val

                    D1("GrossingUpIndicator") = arr(9 + iColumnefectcount)

                    Dim d1tds As Double = Val(arr(10 + iColumnefectcount))
                    Dim d1sur As Double = Val(arr(11 + iColumnefectcount))
                    Dim d1ec As Double = Val(arr(12 + iColumnefectcount))
                    D1("TDS") = d1tds
                    D1("Surcharge") = d1sur
                    D1("EducationCess") = d1ec
                    D1("TotalAmountOfTaxDeducted") = Val(arr(13 + iColumnefectcount))
                    D1("TDSDeducted") = d1tds
                    D1("SurchargeDeducted") = d1sur
                    D1("CessDeducted") = d1ec

                    ' Expected tax is amount times rate over 100, rounded to a whole number. For
                    ' example, 10,000 at 10 gives 1,000, which is positive, so the challan serial
                    ' is taken from the sheet. With a zero amount or rate the result is 0, and the
                    ' serial is set to 0 unless the serial cell has text.
                    Dim RequriedDeductedAMT As Double = Math.Round(((d6Val * dlRate) / 100), 0)

                    Dim d14 As String = arr(14 + iColumnefectcount).Trim
                    If d14 <> "" Then
                        D1("DateofDeduction") = d14

                        D1("DateOnWhicheTaxDeducted") = d14

                        D1("DateofDepositOfTax") = d14
                    Else
                        D1("DateOnWhicheTaxDeducted") = ""

                        D1("DateofDepositOfTax") = ""
                    End If
                    D1("DateOnWhicheTaxDeducted") = d14
                    D1("DateofDepositOfTax") = d14

                    D1("TotalTaxDeposited") = Val(arr(15 + iColumnefectcount))

                    D1("BankBranchCode") = arr(16 + iColumnefectcount)
                    D1("BSRCode") = arr(16 + iColumnefectcount)

                    D1("ChallanNoGivenByBank") = arr(17 + iColumnefectcount)

                    Dim d18 As String = arr(18 + iColumnefectcount)
                    If RequriedDeductedAMT > 0 Then
                        D1("ChallanSerialNo") = Val(d18)
                    Else
                        D1("ChallanSerialNo") = 0
                    End If
                    ' A non-blank challan-serial cell always wins over the expected-tax rule
                    ' above.
                    If d18.Trim <> "" Then
                        D1("ChallanSerialNo") = Val(d18)
                    End If

                    dlRate = 0

                    Dim d20 As String = arr(19 + iColumnefectcount)
                    D1("ReasonForNonDeduction") = d20
                    D1("Reason") = d20
                    D1("NonLowerDeduction") = d20
                    ' Captures the first non-blank reason for non-deduction or lower deduction, as
                    ' in the CSV branch.
                    If CertificateReason.Trim = "" Then
                        If d20 <> "" Then
                            CertificateReason = d20
                        End If

                    End If

                    D1("CertificateNo") = arr(20 + iColumnefectcount)


                    D1("AmountCash_Withdrawal") = Val(arr(21 + iColumnefectcount))
                    D1("AmountCash_Withdrawal_20Lac") = Val(arr(22 + iColumnefectcount))
                    ' The 1-crore cash withdrawal column exists only in the old layout. In the new
                    ' layout that position holds Form121.
                    If Val(MdlMain.AccYear) < 2026 Then
                        D1("AmountCash_Withdrawal_1Crore") = Val(arr(23 + iColumnefectcount))
                    End If

                    ' For a row with zero payment, no challan serial and a bank challan number
                    ' present, the serial is looked up from the numeric value of that challan
                    ' number.
                    If Val(D1("AmountofPaymentCredit")) = 0 And Val(D1("ChallanSerialNo")) = 0 And arr(17 + iColumnefectcount) <> "" Then
                        D1("ChallanSerialNo") = GetChallanSrNo(Val(D1("ChallanNoGivenByBank")))
                    End If

                    MdlMain.DT_DeducteeDetails.Rows.Add(D1)

                    iRowCount = iRowCount + 1
                End While

                ' AcceptChanges runs only when at least one row was added; EndLoadData runs either way.
                ' AcceptChanges leaves all the new rows in the Unchanged state.
                If iDeducteeInfo > 0 Then

                    MdlMain.DT_DeducteeDetails.EndLoadData()
                    MdlMain.DT_DeducteeDetails.AcceptChanges()

                Else
                    MdlMain.DT_DeducteeDetails.EndLoadData()
                End If

            End If

            ' Resumes spreadsheet updates and closes the progress display before the user sees any
            ' message.
            workbook.EndUpdate()
            bWorkbookUpdating = False
            FinishWaiting()
            ' Warns the user when dlTotalNoDeductee is below 1.
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If
            ' Collecting a second time, after finalizers have run, also frees objects that were
            ' waiting on finalization. This matters after large sheets.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()

        Catch ex As Exception

            If bWorkbookUpdating Then workbook.EndUpdate()
            FinishWaiting()
            ' Any error outside the CSV branch is logged with the row and column index of the cell
            ' being read, then shown to the user.
            CreateLog(ex, Me.Name, "FillDeductee26Q_Data" & " -R:" & iRowCount & ",C" & iColCount)
            MsgBox(ex.Message.ToString)

        End Try


    End Sub

#End Region

End Class
