' Loads deductee rows from the workbook shown in SpreadsheetControl1 into DT_DeducteeDetails,
' picking the sheet and the column layout from AccYear. Small sheets are copied cell by cell into
' new DataRows. Sheets whose used range reaches past row 150000 are first turned into
' comma-separated text, written in batches to a temporary file in the startup folder, and merged
' back through CSVToDataTable. The workbook is held in BeginUpdate and the table in BeginLoadData
' while reading, and the catch block releases the workbook lock if an error stops the load.
Imports DevExpress.Spreadsheet
Imports DevExpress.Office.Utils
Imports DevExpress.Office.History
Imports System.IO
Imports DevExpress.XtraSpreadsheet
Imports System.Runtime.InteropServices
Imports DevExpress.XtraSpreadsheet.Commands
Imports BrasatiaZip
Imports DevExpress.Utils
Imports System.Text
Imports DevExpress.Spreadsheet.Model
Imports System.Security.Cryptography
Imports System.Data.OleDb

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Sub FillDeductee26Q_Data()
        Dim TmpCSVSB As StringBuilder
        Dim maxlimit As Integer, tmplimit As Double
        Dim i, j As Int32
        Dim Totrow As Integer
        Dim Srno As Integer
        Dim OldTDSRate As Double
        Dim DTrow As DataRow
        Dim tmpTDSRate As String
        Dim tmpTDSDependentAmt As String
        Dim tmpTDSTotalDeductedAmt As String
        Dim tmpDeductionDate As String
        Dim tmpDateOfDeposit As String
        Dim tmpIntentionalNoDeductionReason As String
        Dim iAddRowPerSec
        Dim SectionColno As Integer
        ' DT_DeducteeDetails is prepared by this call before either branch below adds or merges
        ' rows into it.
        CreateDeducteeDetails_table()
        TmpCSVSB = New StringBuilder
        ' maxlimit is the number of rows processed between working-set trims in the CSV branch;
        ' tmplimit counts toward it.
        maxlimit = 300000
        tmplimit = 0
        j = 0
        i = 0
        SectionColno = 0
        Dim TotalDeduction As Double
        Dim TotalAmountOfPayment As Double
        Dim tmpRowCount As Double
        Dim isWorkbookUpdating As Boolean = False
        Try
            ' iDeducteeInfo is reset here and serves both as the running count of rows read and as
            ' the serial number given to each row.
            iDeducteeInfo = 0
            workbook = SpreadsheetControl1.Document

            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                ' NewSectionColno shifts every later column index by 2, making room for the two
                ' leading columns read into SectionNewITAct and CodeNewITAct; for example, the
                ' deductee name moves from column 4 to column 6.
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If

            sheet.GetDataRange()

            Totrow = 0
            ' Reading runs up to 100 rows past the last used row, and both loops stop early at the
            ' first blank row. For example, a bottom row index of 999 gives Totrow 1099, which
            ' takes the DataTable branch.
            Totrow = sheet.GetDataRange().BottomRowIndex + 100
            Srno = 0

            OldTDSRate = 0.0

            tmpExptDeducteeSrNo = 0
            iAddRowPerSec = 25 + NewSectionColno
            ' BeginLoadData and BeginUpdate pause table and workbook upkeep while rows are read;
            ' the flag tells the catch block that EndUpdate is still owed.
            DT_DeducteeDetails.BeginLoadData()
            workbook.BeginUpdate()
            isWorkbookUpdating = True
            ' More than 150000 rows (a bottom row index above 149900) switches to the CSV batch
            ' path instead of adding DataRows one at a time.
            If Totrow > 150000 Then
                Dim tmpCSvArray() As String
                Dim tmpCSvString As String = ""
                Dim tmpSeperator As String = ","
                Dim tmpDeductionDate1 As String = ""
                Dim tmpDateOfDeposit1 As String = ""
                Dim tmpSelectedData As IEnumerable(Of DataRow)

                ' A leftover temporary file from an earlier run is removed so no stale rows are
                ' merged.
                If File.Exists(Application.StartupPath & "\TmpCSVExcel.csv") Then
                    File.Delete(Application.StartupPath & "\TmpCSVExcel.csv")
                End If

                TmpCSVSB = New StringBuilder
                Try

                    SectionColno = NewSectionColno
                    ' The array holds 24 columns in the older layout (indexes 0 to 23) and 26 in
                    ' the newer one, and it is reused for every row.
                    ReDim tmpCSvArray(23 + SectionColno)
                    For j = 2 To Totrow
                        For i = 0 To 23 + SectionColno
                            tmpCSvArray(i) = CType(sheet.Cells(j, i), Range).Value.ToString
                        Next i
                        ' In this branch, only a blank name column ends the loop, whatever the
                        ' other cells hold.
                        If Trim(tmpCSvArray(4 + SectionColno)) = "" Then
                            Exit For
                        End If

                        iDeducteeInfo = iDeducteeInfo + 1
                        ' tmpRowCount starts at zero and is reset after each progress message, so
                        ' the wait text and DoEvents run once every 50001 rows.
                        If tmpRowCount = 50000 Then
                            StartWaiting("Loading file - Total Deductee Row Is:" & Totrow & " Current Row Is:" & iDeducteeInfo)
                            tmpRowCount = 0
                            Application.DoEvents()
                        Else
                            tmpRowCount = tmpRowCount + 1
                        End If
                        tmpCSvString = ""
                        Srno = 0
                        Srno = iDeducteeInfo
                        ' Each line is positional: fields are joined by commas with no quoting, so
                        ' adding or removing a field shifts every later value in the merged table.
                        tmpCSvString = tmpCSvString & Srno & tmpSeperator
                        ' Commas inside the section and the name are replaced by spaces, and those
                        ' inside the PAN and the reference are removed, so these values cannot
                        ' split into extra fields.
                        tmpCSvString = tmpCSvString & tmpCSvArray(0).Replace(",", " ") & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(0).Replace(",", " ") & tmpSeperator
                        tmpCSvString = tmpCSvString & iDeducteeInfo & tmpSeperator
                        If Val(AccYear) >= 2026 Then
                            tmpCSvString = tmpCSvString & tmpCSvArray(1) & tmpSeperator
                            tmpCSvString = tmpCSvString & tmpCSvArray(2) & tmpSeperator
                        End If
                        tmpCSvString = tmpCSvString & tmpCSvArray(1 + SectionColno) & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(1 + SectionColno) & tmpSeperator
                        tmpCSvString = tmpCSvString & ReplaceSplChr(tmpCSvArray(2 + SectionColno).ToUpper).Replace(",", "") & tmpSeperator
                        tmpCSvString = tmpCSvString & ReplaceSplChr(tmpCSvArray(2 + SectionColno).ToUpper).Replace(",", "") & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(3 + SectionColno).ToUpper.Trim.Replace(",", "") & tmpSeperator
                        tmpCSvString = tmpCSvString & ReplaceSplChr(tmpCSvArray(4 + SectionColno)).Replace(",", " ") & tmpSeperator
                        tmpCSvString = tmpCSvString & ReplaceSplChr(tmpCSvArray(4 + SectionColno)).Replace(",", " ") & tmpSeperator

                        ' Val reads only the leading number, so "1500.5" becomes "1500.50",
                        ' "1,500" becomes "1.00", and text that is not a number becomes "0.00".
                        tmpTDSDependentAmt = Val(tmpCSvArray(5 + SectionColno)).ToString("0.00")
                        tmpCSvString = tmpCSvString & tmpTDSDependentAmt & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpTDSDependentAmt & tmpSeperator

                        TotalAmountOfPayment = Val(tmpCSvArray(5 + SectionColno))

                        If tmpCSvArray(6 + SectionColno) <> "" Then
                            ' The cell text is parsed to a DateTime and stored back as text in the
                            ' current culture's format; a value that cannot be parsed throws and
                            ' ends the whole import through the catch block below.
                            tmpDeductionDate1 = CType(tmpCSvArray(6 + SectionColno), DateTime)
                            tmpCSvString = tmpCSvString & CType(tmpDeductionDate1, DateTime) & tmpSeperator
                            tmpCSvString = tmpCSvString & CType(tmpDeductionDate1, DateTime) & tmpSeperator
                        Else
                            tmpDeductionDate1 = ""
                            tmpCSvString = tmpCSvString & tmpDeductionDate1 & tmpSeperator
                            tmpCSvString = tmpCSvString & tmpDeductionDate1 & tmpSeperator
                        End If

                        tmpCSvString = tmpCSvString & tmpCSvArray(7 + SectionColno) & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(7 + SectionColno) & tmpSeperator

                        ' The rate is kept to four decimals, so "10" becomes "10.0000".
                        tmpTDSRate = Val(tmpCSvArray(8 + SectionColno)).ToString("0.0000")
                        tmpCSvString = tmpCSvString & tmpTDSRate & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpTDSRate & tmpSeperator

                        OldTDSRate = Val(tmpCSvArray(8 + SectionColno))

                        tmpCSvString = tmpCSvString & tmpCSvArray(9 + SectionColno) & tmpSeperator
                        tmpTDSTotalDeductedAmt = Val(tmpCSvArray(10 + SectionColno)).ToString("0.00")
                        tmpTDSDependentAmt = Val(tmpCSvArray(11 + SectionColno)).ToString("0.00")
                        ' Whatever its name suggests, this variable holds column 12 as an amount
                        ' with two decimals, and the three amounts are written twice around column
                        ' 13.
                        tmpIntentionalNoDeductionReason = Val(tmpCSvArray(12 + SectionColno)).ToString("0.00")

                        tmpCSvString = tmpCSvString & tmpTDSTotalDeductedAmt & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpTDSDependentAmt & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpIntentionalNoDeductionReason & tmpSeperator
                        tmpCSvString = tmpCSvString & Val(tmpCSvArray(13 + SectionColno)).ToString("0.00") & tmpSeperator

                        tmpCSvString = tmpCSvString & tmpTDSTotalDeductedAmt & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpTDSDependentAmt & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpIntentionalNoDeductionReason & tmpSeperator

                        ' The deposit date is parsed the same way as the deduction date and
                        ' written three times; a blank cell gives three empty fields.
                        tmpDateOfDeposit = tmpCSvArray(14 + SectionColno).Trim
                        If tmpDateOfDeposit <> "" Then
                            tmpDateOfDeposit1 = CType(tmpDateOfDeposit, DateTime)
                            tmpCSvString = tmpCSvString & CType(tmpDateOfDeposit1, DateTime) & tmpSeperator
                            tmpCSvString = tmpCSvString & CType(tmpDateOfDeposit1, DateTime) & tmpSeperator
                            tmpCSvString = tmpCSvString & CType(tmpDateOfDeposit1, DateTime) & tmpSeperator
                        Else
                            tmpDateOfDeposit1 = ""
                            tmpCSvString = tmpCSvString & tmpDateOfDeposit1 & tmpSeperator
                            tmpCSvString = tmpCSvString & tmpDateOfDeposit1 & tmpSeperator
                            tmpCSvString = tmpCSvString & tmpDateOfDeposit1 & tmpSeperator
                        End If
                        tmpCSvString = tmpCSvString & Val(tmpCSvArray(15 + SectionColno)).ToString("0.00") & tmpSeperator
                        ' The bank branch code and bank challan number are written only when the
                        ' challan serial column has a positive value; otherwise each of the three
                        ' fields is a single space.
                        If Val(tmpCSvArray(18 + SectionColno)) > 0 Then
                            tmpCSvString = tmpCSvString & tmpCSvArray(16 + SectionColno) & tmpSeperator
                            tmpCSvString = tmpCSvString & tmpCSvArray(16 + SectionColno) & tmpSeperator
                            tmpCSvString = tmpCSvString & tmpCSvArray(17 + SectionColno) & tmpSeperator
                        Else
                            tmpCSvString = tmpCSvString & " " & tmpSeperator
                            tmpCSvString = tmpCSvString & " " & tmpSeperator
                            tmpCSvString = tmpCSvString & " " & tmpSeperator
                        End If

                        ' Both outcomes write Val of the challan serial, so a blank cell gives
                        ' "0".
                        Dim tmpChlnNo As String = Val(tmpCSvArray(18 + SectionColno)).ToString
                        If tmpCSvArray(18 + SectionColno).Trim <> "" Then
                            tmpCSvString = tmpCSvString & Val(tmpCSvArray(18 + SectionColno)) & tmpSeperator
                        Else
                            tmpCSvString = tmpCSvString & tmpChlnNo & tmpSeperator
                        End If
                        OldTDSRate = 0.0
                        Dim tmpIntentionalNoDeduction1 As String = tmpCSvArray(19 + SectionColno)
                        tmpCSvString = tmpCSvString & tmpIntentionalNoDeduction1 & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpIntentionalNoDeduction1 & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpIntentionalNoDeduction1 & tmpSeperator

                        ' CertificateReason keeps the first non-blank reason met and is not
                        ' overwritten by later rows; the DataTable branch applies the same rule.
                        If CertificateReason.Trim = "" AndAlso tmpIntentionalNoDeduction1 <> "" Then
                            CertificateReason = tmpIntentionalNoDeduction1
                        End If

                        tmpCSvString = tmpCSvString & tmpCSvArray(20 + SectionColno) & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(21 + SectionColno) & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(22 + SectionColno) & tmpSeperator
                        tmpCSvString = tmpCSvString & tmpCSvArray(23 + SectionColno) & tmpSeperator
                        TmpCSVSB.AppendLine(tmpCSvString)

                        ' Every 300000 rows the working set is trimmed on Windows NT platforms;
                        ' passing -1 for both sizes asks Windows to remove as many pages as it
                        ' can, and a failure is only logged.
                        tmplimit = tmplimit + 1
                        If tmplimit = maxlimit Then
                            tmplimit = 0
                            Try
                                If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                                    SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
                                    CreateLog("Step -2 End ", "After SetProcessWorkingSetSize", "Import2627")
                                End If
                            Catch ex As Exception
                                CreateLog(ex.Message, "SetProcessWorkingSetSize ", "Import2627")
                            End Try
                        End If

                        ' This counter lives in mdlregistrationcheck and is not reset at the start
                        ' of this method, so the first flush happens when its carried-over value
                        ' reaches 50000. The check comes before the increment.
                        If mdlregistrationcheck.i = 50000 Then
                            mdlregistrationcheck.i = 0
                            If File.Exists(Application.StartupPath & "\TmpCSVExcel.csv") Then
                                File.Delete(Application.StartupPath & "\TmpCSVExcel.csv")
                            End If
                            ' The file is overwritten, not appended, and it holds only the current
                            ' batch because the builder is cleared after each flush.
                            Dim sw As New StreamWriter(Application.StartupPath & "\TmpCSVExcel.csv", False)
                            sw.Write(TmpCSVSB)
                            sw.Close()
                            sw.Dispose()
                            TmpCSVSB.Clear()
                            Dim FilePath As String = Application.StartupPath & "\TmpCSVExcel.csv"
                            ' Merge with preserveChanges True adds the batch parsed from the file
                            ' into DT_DeducteeDetails.
                            DT_DeducteeDetails.Merge(CSVToDataTable(FilePath), True)
                        End If
                        mdlregistrationcheck.i = mdlregistrationcheck.i + 1
                    Next j

                    ' The last partial batch is written and merged the same way as the full
                    ' batches in the loop.
                    If mdlregistrationcheck.i < 50000 Then
                        If File.Exists(Application.StartupPath & "\TmpCSVExcel.csv") Then
                            File.Delete(Application.StartupPath & "\TmpCSVExcel.csv")
                        End If
                        Dim sw As New StreamWriter(Application.StartupPath & "\TmpCSVExcel.csv", False)
                        sw.Write(TmpCSVSB)
                        sw.Close()
                        sw.Dispose()
                        TmpCSVSB.Clear()
                        Dim FilePath = Application.StartupPath & "\TmpCSVExcel.csv"

                        DT_DeducteeDetails.Merge(CSVToDataTable(FilePath), True)
                    End If
                    CreateLog("Completed Deductee CSV file", "Excel 26Q", "FillDeductee26Q_Data")
                Catch ex As Exception
                    ' An error inside the CSV loop is logged with the row count reached, then
                    ' passed on to the message below.
                    CreateLog(ex, Name, "FillDeductee26Q_Data - CSV file Error -" & iDeducteeInfo)
                    Throw
                End Try
                ' The query counts rows whose ChallanSerialNo is 1, ordered by SerialNo; it is
                ' used only for the log. The Field reads need ChallanSerialNo to be Decimal and
                ' SerialNo to be Int32 in the merged table, or they throw.
                tmpSelectedData = From P In DT_DeducteeDetails Where P.Field(Of Decimal)("ChallanSerialNo") = 1 Order By P.Field(Of Int32)("SerialNo") Select P
                Dim Tmpcount As Integer = DT_DeducteeDetails.Rows.Count
                ' Subtracting 100 undoes the margin added to Totrow, so the log shows the sheet's
                ' bottom row index beside the selected count.
                CreateLog("DT_DeducteeDetails.Row count -" & tmpSelectedData.Count & " of Excel Row -" & Totrow - 100, "Excel 26Q", "FillDeductee26Q_Data")
                DT_DeducteeDetails.EndLoadData()
            Else
                CreateLog("Filling in Deductee26Q_Datatable.. Start", "Excel 26Q", "FillDeductee26Q_Data")

                Dim tmpCSvArray() As String
                SectionColno = NewSectionColno
                ReDim tmpCSvArray(23 + SectionColno)
                For j = 2 To Totrow
                    For i = 0 To 23 + SectionColno
                        tmpCSvArray(i) = CType(sheet.Cells(j, i), Range).Value.ToString
                    Next i
                    ' This branch stops only when the section, the name and the PAN are all blank,
                    ' which is looser than the CSV branch, where only the name is checked.
                    If Trim(tmpCSvArray(0)) = "" And Trim(tmpCSvArray(4 + SectionColno)) = "" And Trim(tmpCSvArray(2 + SectionColno)) = "" Then
                        Exit For
                    End If

                    iDeducteeInfo = iDeducteeInfo + 1
                    DTrow = DT_DeducteeDetails.NewRow
                    Srno = 0
                    Srno = iDeducteeInfo

                    ' SerialNo and SrNo both take the running count, so serials run 1, 2, 3 in
                    ' sheet order.
                    DTrow.Item("SerialNo") = iDeducteeInfo
                    DTrow.Item("section") = tmpCSvArray(0)
                    DTrow.Item("SectionCode") = tmpCSvArray(0)
                    DTrow.Item("SrNo") = iDeducteeInfo
                    If Val(AccYear) >= 2026 Then
                        DTrow.Item("SectionNewITAct") = tmpCSvArray(1)
                        DTrow.Item("CodeNewITAct") = tmpCSvArray(2)
                    End If
                    DTrow.Item("DeducteeCode") = tmpCSvArray(1 + SectionColno)
                    DTrow.Item("Status") = tmpCSvArray(1 + SectionColno)
                    DTrow.Item("PAN") = tmpCSvArray(2 + SectionColno).ToUpper
                    DTrow.Item("PermanentAccountNumber") = tmpCSvArray(2 + SectionColno).ToUpper
                    DTrow.Item("PanRefNo") = tmpCSvArray(3 + SectionColno)
                    DTrow.Item("NameOfDeductee") = tmpCSvArray(4 + SectionColno)
                    DTrow.Item("DeducteeName") = tmpCSvArray(4 + SectionColno)
                    TotalAmountOfPayment = Val(tmpCSvArray(5 + SectionColno))
                    DTrow.Item("AmountofPayment") = TotalAmountOfPayment
                    DTrow.Item("AmountofPaymentCredit") = TotalAmountOfPayment
                    ' Dates are stored here as raw cell text, unlike the CSV branch, which parses
                    ' them through DateTime.
                    DTrow.Item("DateofPayment") = tmpCSvArray(6 + SectionColno)
                    DTrow.Item("DateOnWhichAmountPaid") = tmpCSvArray(6 + SectionColno)
                    DTrow.Item("paidByCashCheque") = tmpCSvArray(7 + SectionColno)
                    DTrow.Item("Paidbybookentry") = tmpCSvArray(7 + SectionColno)
                    OldTDSRate = Val(tmpCSvArray(8 + SectionColno))
                    DTrow.Item("Rate") = OldTDSRate
                    DTrow.Item("RateAtWhichTaxDeducted") = OldTDSRate
                    DTrow.Item("GrossingUpIndicator") = tmpCSvArray(9 + SectionColno)

                    ' Columns 10, 11 and 12 go to TDS, Surcharge and EducationCess, and again to
                    ' TDSDeducted, SurchargeDeducted and CessDeducted.
                    TotalDeduction = Val(tmpCSvArray(10 + SectionColno))
                    Dim TotalTDSDeposited As Double = Val(tmpCSvArray(11 + SectionColno))
                    Dim TotalIntentNoDeduction As Double = Val(tmpCSvArray(12 + SectionColno))
                    DTrow.Item("TDS") = TotalDeduction
                    DTrow.Item("Surcharge") = TotalTDSDeposited
                    DTrow.Item("EducationCess") = TotalIntentNoDeduction
                    DTrow.Item("TotalAmountOfTaxDeducted") = Val(tmpCSvArray(13 + SectionColno))

                    DTrow.Item("TDSDeducted") = TotalDeduction
                    DTrow.Item("SurchargeDeducted") = TotalTDSDeposited
                    DTrow.Item("CessDeducted") = TotalIntentNoDeduction
                    ' The expected deduction is rounded to a whole number with Math.Round's
                    ' default rounding to even; for example, 2500 at rate 2 gives 50. It is used
                    ' only to choose the default challan serial.
                    Dim tmpTdsDeduct As Double = Math.Round((TotalAmountOfPayment * OldTDSRate) / 100, 0)
                    ' In this branch, column 14 supplies the deduction date and the deposit date;
                    ' DateofDeduction is set only when the trimmed text is not blank.
                    tmpDeductionDate = tmpCSvArray(14 + SectionColno).Trim
                    If tmpDeductionDate <> "" Then
                        DTrow.Item("DateofDeduction") = tmpDeductionDate
                        DTrow.Item("DateOnWhicheTaxDeducted") = tmpDeductionDate
                        DTrow.Item("DateofDepositOfTax") = tmpDeductionDate
                    Else
                        DTrow.Item("DateOnWhicheTaxDeducted") = ""
                        DTrow.Item("DateofDepositOfTax") = ""
                    End If
                    ' These assignments run for both outcomes of the check above, so both columns
                    ' end up holding the trimmed text, which is empty when the cell is blank.
                    DTrow.Item("DateOnWhicheTaxDeducted") = tmpDeductionDate
                    DTrow.Item("DateofDepositOfTax") = tmpDeductionDate
                    DTrow.Item("TotalTaxDeposited") = Val(tmpCSvArray(15 + SectionColno))
                    DTrow.Item("BankBranchCode") = tmpCSvArray(16 + SectionColno)
                    DTrow.Item("BSRCode") = tmpCSvArray(16 + SectionColno)
                    DTrow.Item("ChallanNoGivenByBank") = tmpCSvArray(17 + SectionColno)
                    Dim tmpChlnNo As String = tmpCSvArray(18 + SectionColno)
                    ' When the expected deduction is zero the serial defaults to 0, but any
                    ' non-blank challan cell then overrides it. For example, payment 0 with
                    ' challan "3" still gives 3.
                    If tmpTdsDeduct > 0 Then
                        DTrow.Item("ChallanSerialNo") = Val(tmpChlnNo)
                    Else
                        DTrow.Item("ChallanSerialNo") = 0
                    End If
                    If tmpChlnNo.Trim <> "" Then
                        DTrow.Item("ChallanSerialNo") = Val(tmpChlnNo)
                    End If

                    OldTDSRate = 0.0

                    Dim tmpIntentionalNoDeduction1 As String = tmpCSvArray(19 + SectionColno)
                    DTrow.Item("ReasonForNonDeduction") = tmpIntentionalNoDeduction1
                    DTrow.Item("Reason") = tmpIntentionalNoDeduction1
                    DTrow.Item("NonLowerDeduction") = tmpIntentionalNoDeduction1
                    If CertificateReason.Trim = "" AndAlso tmpIntentionalNoDeduction1 <> "" Then
                        CertificateReason = tmpIntentionalNoDeduction1
                    End If
                    DTrow.Item("CertificateNo") = tmpCSvArray(20 + SectionColno)

                    ' The three cash withdrawal amounts go through Val, so text that is not a
                    ' number stores 0.
                    DTrow.Item("AmountCash_Withdrawal") = Val(tmpCSvArray(21 + SectionColno))
                    DTrow.Item("AmountCash_Withdrawal_20Lac") = Val(tmpCSvArray(22 + SectionColno))
                    DTrow.Item("AmountCash_Withdrawal_1Crore") = Val(tmpCSvArray(23 + SectionColno))

                    ' A row with no payment and still no challan serial, but with a bank challan
                    ' number, gets its serial from GetChallanSrNo using that number.
                    If (Val(DTrow.Item("AmountofPaymentCredit")) = 0 And Val(DTrow.Item("ChallanSerialNo")) = 0) And tmpCSvArray(17 + SectionColno) <> "" Then
                        DTrow.Item("ChallanSerialNo") = GetChallanSrNo(Val(DTrow.Item("ChallanNoGivenByBank")))
                    End If
                    DT_DeducteeDetails.Rows.Add(DTrow)
                Next j
                DT_DeducteeDetails.EndLoadData()
                ' AcceptChanges marks the added rows as Unchanged, and it runs only when at least
                ' one row was read.
                If iDeducteeInfo > 0 Then
                    DT_DeducteeDetails.AcceptChanges()
                End If
            End If

            workbook.EndUpdate()
            isWorkbookUpdating = False
            FinishWaiting()
            ' The warning depends on dlTotalNoDeductee, a value kept outside this method, not on
            ' iDeducteeInfo.
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If
            GC.Collect() 'Required for Garbage collection
            GC.WaitForPendingFinalizers() 'Required for Garbage collection
            ' The second Collect reclaims objects whose finalizers ran during the wait.
            GC.Collect()
        Catch ex As Exception
            ' EndUpdate is called only when BeginUpdate has not yet been matched, which keeps the
            ' workbook's update calls balanced when the error happens before or after the loading
            ' block.
            If isWorkbookUpdating Then
                isWorkbookUpdating = False
                workbook.EndUpdate()
            End If
            FinishWaiting()
            ' The log records the last sheet row and column index reached, which locates the cell
            ' that was being read when the error occurred.
            CreateLog(ex, Name, "FillDeductee26Q_Data -R:" & j & ",C" & i)
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

End Class
