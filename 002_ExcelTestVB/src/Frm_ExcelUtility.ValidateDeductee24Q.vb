#Region "   Option Statements "

Option Strict Off
Option Explicit On

#End Region

#Region "   Imports Statements "

Imports System
Imports System.IO
Imports System.IO.Directory


Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Threading.Thread
Imports DevExpress.Spreadsheet
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization
#End Region

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "24Q - Deductee Information Validations"
    ''' <summary>
    ''' Validates the "Deductee Details" sheet of a 24Q workbook cell by cell, marking bad cells red
    ''' and recording each problem through AddErrorInList. It first collects challan serial numbers
    ''' from "Challan Details" so that deductee rows can be matched against them. It then counts the
    ''' deductee rows, which can trigger a premium-subscription check, and picks a section code from
    ''' the deductor's company type. Finally it walks every deductee row, runs per-column checks,
    ''' writes derived totals back into the sheet, and copies the tax amounts into the shared
    ''' DataTable DT. Running totals and counters are shared form fields that are reset at the start
    ''' of each run.
    ''' </summary>
    Private Sub ValidateDeductee24Q()
        ' Declared outside the Try so the Catch block can report which row and column were being
        ' checked when an exception occurred.
        Dim iRow As Integer = 0
        Dim iCol As Integer = 0
        Try
            Dim idel As Integer
            Dim iTotalAmt As Integer
            Dim DTRange As DevExpress.Spreadsheet.Range
            ' Resets the shared counters and totals so that running the validation again does not
            ' add to the figures from an earlier pass.
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0
            iDeducteeInfo = 0
            sheet = workbook.Worksheets("Deductee Details")
            sheetChallan = workbook.Worksheets("Challan Details")
            DTRange = sheetChallan.GetDataRange
            ' Scans up to 100 rows past the reported data range; the loop below stops at the first
            ' blank serial anyway, so the margin only sets an upper bound.
            Dim iChallanLastRow = DTRange.BottomRowIndex + 100

            ChallanNoList = New Dictionary(Of String, Integer)

            ' Challan rows start at zero-based index 3. The key is the sheet row index and the
            ' value is the numeric serial, so keys never repeat even when two rows share a serial.
            For l = 3 To iChallanLastRow
                Dim strChallanSno As String
                strChallanSno = sheetChallan.Cells(l, 0).DisplayText
                If strChallanSno = "" Then
                    Exit For
                End If
                ChallanNoList.Add(l, Val(sheetChallan.Cells(l, 0).DisplayText))

            Next

            DTRange = sheet.GetDataRange
            Dim iRowCount As Integer = 0
            iRowCount = DTRange.BottomRowIndex

            ' Counts deductee rows from zero-based index 2 up to the first row where columns 0, 2
            ' and 3 are all blank. That row is tagged "End of Data" in cyan so the user can see
            ' where counting stopped.
            For iRow = 2 To iRowCount
                If Trim(sheet.Cells(iRow, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(iRow, 2).DisplayText.ToString()) = "" And Trim(sheet.Cells(iRow, 3).DisplayText.ToString()) = "" Then
                    sheet.Cells(iRow, 1).SetValue("End of Data")
                    sheet.Cells(iRow, 1).FillColor = Color.Cyan
                    Exit For
                End If
                idel = idel + 1
            Next

            ' This count comes only from the first pass and drives the subscription limits below.
            ' The validation loop later stops on a blank column 0 alone, so it can end earlier
            ' than this count.
            dlTotalNoDeductee = idel
            TotalDeducteeCount = dlTotalNoDeductee
            ' Assumed premium unless the count exceeds 50,000, which is the only case where the
            ' status is checked.
            IsPremiumClient = True
            If TotalDeducteeCount > 50000 Then
                Dim b As Boolean = False
                ' Reads the first line of a local settings file as a Boolean. If the file is
                ' absent, or its value is False, the status is fetched through PostDeducteeDetails
                ' using the assessee label, the last character of the quarter and the form name.
                If File.Exists(Application.StartupPath & "\Settings\" & "FilePrem.enc") Then
                    Dim ss As New StreamReader(Application.StartupPath & "\Settings\" & "FilePrem.enc")
                    b = CBool(ss.ReadLine())
                End If
                If b = False Then


                    b = PostDeducteeDetails(Me.lblAssessName.Text, Strings.Right(MdlMain.nQuarter, 1), FormName, TotalDeducteeCount)
                End If
                IsPremiumClient = b

                ' Only counts above 100,000 stop a non-premium client. Counts from 50,001 to
                ' 100,000 still continue to validation even when the check returns False.
                If IsPremiumClient = False Then
                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        Exit Sub

                    End If
                End If

            End If

            iRowCount = 0
            iRowCount = DTRange.BottomRowIndex

            ' Cleared on every run. This method never sets it back to True.
            IsDeducteeExcess1Lakh = False

            sheetDeductor = workbook.Worksheets("Deductor Details")
            workbook.BeginUpdate()
            ' Maps the deductor's company type at zero-based cell (15,1) to a section code: "A"
            ' gives "92C", any of S, D, E, G, H, L or N gives "92A", and every other code gives
            ' "92B".
            If Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "A" Then
                getSectionData = "92C"
            Else
                If Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "S" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText))) = "D" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "E" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "G" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "H" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "L" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString()))) = "N" Then
                    getSectionData = "92A"
                Else
                    getSectionData = "92B"
                End If
            End If

            ' If the first data row after the header row is blank in column 1 but the next row is
            ' not, the blank row is flagged "Delete This Row" in red across columns 1–5. In that
            ' case no deductee validation runs at all.
            If Trim(sheet.Cells(3, 1).DisplayText.ToString()) = "" And Trim(sheet.Cells(4, 1).DisplayText.ToString()) <> "" Then
                Dim iColCount As Integer
                sheet.Cells(3, 1).Value = "Delete This Row"
                For iColCount = 1 To 5
                    sheet.Cells(3, iColCount).FillColor = System.Drawing.Color.Red
                Next
            Else

                CreateLog("ValidateDeductee Checking.. start", "Excel 24Q", "ValidateDeductee24Q")
                ' A row count of zero leaves DT unassigned. That is harmless here because the loop
                ' below, from 2 to 0, never runs.
                If iRowCount > 0 Then
                    DT = New DataTable()
                    DT.Columns.Add("NoOfDeductee", GetType(System.Int32))
                    DT.Columns.Add("ChallanNo", GetType(String))
                    DT.Columns.Add("TDS", GetType(System.Decimal))
                    DT.Columns.Add("Surcharge", GetType(System.Decimal))
                    DT.Columns.Add("EducationCess", GetType(System.Decimal))
                    DT.Columns.Add("InterestAmount", GetType(System.Decimal))
                    DT.Columns.Add("OtherAmount", GetType(System.Decimal))
                    DT.Columns.Add("TotalTaxDeducted", GetType(System.Decimal))
                    DT.Columns.Add("TotalTaxDeposited", GetType(System.Decimal))
                End If
                ' ***************************************

                Dim dr As DataRow
                ' The ranges are one-based A1 references while BottomRowIndex is zero-based, hence
                ' the +1. For example, a bottom index of 101 gives F3:F102, which covers sheet
                ' indexes 2 to 101.
                sheet.Range("F3:F" & (iRowCount + 1)).NumberFormat = "dd/MM/yyyy"
                sheet.Range("N3:N" & (iRowCount + 1)).NumberFormat = "dd/MM/yyyy"
                sheet.Range("O3:O" & (iRowCount + 1)).NumberFormat = "dd/MM/yyyy"
                For iRow = 2 To iRowCount


                    ' Unlike the counting pass, this loop stops when column 0 alone is blank.
                    If Trim(sheet.Cells(iRow, 0).DisplayText.ToString()) = "" Then
                        sheet.Cells(iRow, 1).SetValue("End of Data")
                        sheet.Cells(iRow, 1).FillColor = Color.Cyan
                        Exit For
                    End If
                    dr = DT.NewRow
                    ' Columns are checked left to right, and that order matters: column 10 is
                    ' rebuilt from columns 7–9 before columns 11 and 13 read it.
                    For iCol = 0 To 20 Step 1
                        Select Case iCol
                            Case 2
                                CheckPanRefSalary(iRow, iCol)
                            Case 3
                                ' Clears a red mark left by an earlier run before checking again,
                                ' so a corrected PAN no longer shows as an error. Other columns
                                ' use the same reset.
                                If sheet.Cells(iRow, iCol).FillColor.ToKnownColor().ToString().ToUpper = ("RED") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                ' A PAN longer than ten characters gets this error and also fails
                                ' IsValidPAN, so it is reported twice.
                                If Len(UCase(sheet.Cells(iRow, iCol).DisplayText)) > 10 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid PAN - PAN is more than 10 digit", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))) = False Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid PAN", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")

                                End If
                                ' Writes the trimmed, upper-cased PAN back into the cell, whether
                                ' or not it passed.
                                sheet.Cells(iRow, iCol).SetValue(Trim(sheet.Cells(iRow, iCol).DisplayText.ToString()).ToUpper())

                            Case 4
                                If UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Deductee Name", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                            Case 5
                                If sheet.Cells(iRow, iCol).FillColor.ToKnownColor().ToString().ToUpper = ("RED") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                CheckQuarterDate(iRow, iCol)
                            Case 6
                                ' A blank or zero gross amount is an error, but every non-negative
                                ' amount is still added to dlDeducteeTotal for the overall total.
                                If UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Or Val(sheet.Cells(iRow, iCol).Value.ToString()) = 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Gross Amount on which tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                If UtilityFunction.DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) >= 0 Then
                                    dlDeducteeTotal = dlDeducteeTotal + UtilityFunction.DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText)
                                End If
                                CheckAmount(iRow, iCol)
                                checkDedAmtPaymentValidation(iRow, iCol)
                            Case 7
                                CheckAmount(iRow, iCol)
                                ' The negative test reads the shared CurrentVal field right after
                                ' CheckAmount, so it sees whatever value that call leaves there.
                                If Val(CurrentVal) < 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid TDS Amount", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                dr("TDS") = UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)
                            Case 8
                                CheckAmount(iRow, iCol)
                                dr("Surcharge") = UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)
                            Case 9
                                CheckAmount(iRow, iCol)
                                dr("EducationCess") = UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)
                            Case 10
                                ' Total tax deducted is always recomputed as TDS + surcharge +
                                ' education cess (columns 7+8+9), overwriting whatever was typed.
                                ' For example, 1000 + 0 + 40 is stored as 1040, and that value is
                                ' added to dlTotalAmountofPayment.
                                sheet.Cells(iRow, iCol).SetValue((UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, 7).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, 8).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, 9).DisplayText)))
                                dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells(iRow, iCol).DisplayText.ToString())
                                CheckAmount(iRow, iCol)
                                If Val(CurrentVal) < 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Total Tax Deducted", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                dr("TotalTaxDeducted") = UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)
                            Case 11
                                If sheet.Cells(iRow, iCol).FillColor.ToKnownColor().ToString().ToUpper = ("RED") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                ' A serial of exactly 2 is forced to white. Later checks in this
                                ' case can still turn it red again.
                                If Val(sheet.Cells(iRow, iCol).DisplayText) = 2 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                ' Column 10 was just rebuilt from non-negative parts, so this
                                ' condition usually reduces to "challan serial is blank".
                                If Val(sheet.Cells(iRow, 10).DisplayText) >= 0 And UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                ' Checks the serial against the challan list built at the start. A
                                ' blank serial can therefore be reported twice.
                                If IsChallanNoAvailable(iRow, iCol) = False Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                dr("ChallanNo") = UtilityFunction.DBNullToStr(Val(sheet.Cells(iRow, iCol).DisplayText))
                            Case 12  ' TotalAmount
                                ' CheckAmount runs before the overwrite, so it sees the value the
                                ' user entered. checkDepositAmtValidation then sees the recomputed
                                ' 7+8+9 sum, which is the same figure written to column 10.
                                CheckAmount(iRow, iCol)
                                sheet.Cells(iRow, iCol).SetValue((UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, 7).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, 8).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, 9).DisplayText)))
                                checkDepositAmtValidation(iRow, iCol)
                                If Val(CurrentVal) < 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Total Tax Deposited", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                dr("TotalTaxDeposited") = UtilityFunction.DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)
                            Case 13
                                If sheet.Cells(iRow, iCol).FillColor.ToKnownColor().ToString().ToUpper = "RED" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                ' A deduction date is required whenever a challan serial is
                                ' present.
                                If UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" And UtilityFunction.DBNullToStr(sheet.Cells(iRow, 11).DisplayText) <> "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Date of Deduction", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                                ' Val reads only the leading digits of the displayed date, so
                                ' "15/06/2023" gives 15 and a blank gives 0. The quarter-date
                                ' check runs only when this test passes. A blank date on a row
                                ' with a positive total and a challan therefore gets both errors.
                                If Val(sheet.Cells(iRow, 10).DisplayText.ToString()) > 0 And Val(sheet.Cells(iRow, iCol).DisplayText.ToString()) = 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Date of Deduction", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                Else
                                    CheckQTRDateDeductee(iRow, iCol)
                                End If
                            Case 14
                                ' A deposit date is required whenever a challan serial is present.
                                ' Only its presence is checked here.
                                If UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" And UtilityFunction.DBNullToStr(sheet.Cells(iRow, 11).DisplayText) <> "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Date of Deposit", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                End If
                            Case 15

                                Dim PANcol0 As String = UtilityFunction.DBNullToStr(sheet.Cells(iRow, 0).DisplayText)
                                Dim PANcol3 As String = UtilityFunction.DBNullToStr(sheet.Cells(iRow, 3).DisplayText)
                                CurrentVal = UCase(UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))
                                If sheet.Cells(iRow, iCol).FillColor.ToKnownColor().ToString().ToUpper() = ("RED") Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                ' For years after 2009, a deductee whose PAN column holds
                                ' PANNOTAVBL, PANINVALID or PANAPPLIED must give reason "C", and a
                                ' blank reason is an error. Any other deductee may leave the
                                ' reason blank or give "A" or "B". For 2009 and earlier, a blank,
                                ' "A", "B" or "C" are all accepted.
                                If AccYear > 2009 Then
                                    If PANcol3 = ("PANNOTAVBL") Or PANcol3 = ("PANINVALID") Or PANcol3 = ("PANAPPLIED") Then
                                        If CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                        End If
                                        If CurrentVal <> "" Then
                                            If CurrentVal <> ("C") Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    Else
                                        If CurrentVal <> "" Then
                                            If Not (CurrentVal = ("A") Or CurrentVal = ("B")) Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Else
                                    If CurrentVal <> "" Then
                                        If Not (CurrentVal = ("A") Or CurrentVal = ("B") Or CurrentVal = ("C")) Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                End If

                            Case 16
                                ' A certificate number for an accounting year of 2012 or earlier
                                ' is logged as an error. Unlike the other checks, the cell is not
                                ' coloured.
                                If UtilityFunction.DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) <> "" Then
                                    If Not (AccYear > 2012) Then
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(iRow, iCol).GetReferenceA1().ToString(), "0")

                                    End If
                                End If
                            ' Columns 0 and 1, and columns 17–20 that match no case, get no
                            ' checks.
                            Case 0
                            Case 1
                        End Select
                    Next

                    ' Every processed row is counted and added to DT, including rows with errors.
                    ' Only the tax and challan columns of the row are filled here.
                    iDeducteeInfo = iDeducteeInfo + 1
                    DT.Rows.Add(dr)
                Next


                ' Called on the normal path and again in the Catch block, so the waiting indicator
                ' is closed whether or not validation fails.
                FinishWaiting()
                If iRowCount > 0 Then
                    ' Marks all added rows as unchanged, so later change tracking on DT starts
                    ' from this validated state.
                    DT.AcceptChanges()
                End If
                CreateLog("ValidateDeductee24Q Checking.. End", "Excel 24Q", "ValidateDeductee")
            End If
        Catch ex As Exception
            CreateLog(ex, Me.Name, "ValidateDeductee24Q")
            FinishWaiting()
            ' Row and column are shown one-based to match the sheet. The column 2 text is labelled
            ' as the PAN in this message, while the validation above treats column 3 as the PAN.
            MsgBox("Error in Deductee Details - Row No:" + CStr(iRow + 1) + ",Column no : " + CStr(iCol + 1) + ", Deductee name: " + Trim(sheet.Cells(iRow, 4).DisplayText) + " , PAN No : " + Trim(sheet.Cells(iRow, 2).DisplayText) + "  , Error Type : " + ex.Message)
        End Try
    End Sub
#End Region
End Class
