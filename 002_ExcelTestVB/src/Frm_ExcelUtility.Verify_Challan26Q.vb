Imports Scripting
Imports WatiN.Core
Imports System.Data.OleDb
Imports WebEngine
Imports System.Data.Odbc
Imports System.IO.Packaging
Imports Microsoft.Office.Interop
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Formula
Imports unvell.Common
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Drawing
Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.Editor
Imports System.Drawing.Printing
Imports unvell.ReoGrid.Views
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet
Imports TVR
Imports System.Data.SqlClient
Imports Express26Q
Imports APE_V1
Imports Excel26Q
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports VDoc

Imports ExcelTestVB.wswebtel_net
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "Vrify_26Q STart"


    ''' <summary>
    ''' Rebuilds DT_ChallanDetails, then reads the "Challan Details" sheet, whose data starts at row
    ''' index 3. It first finds where the data ends, then checks each data row across columns 0 to
    ''' 25. Bad cells are painted red and logged through AddErrorInList, and each checked row is
    ''' copied into DT_ChallanDetails. A bad serial number stops the whole check at once, so later
    ''' rows are neither checked nor copied.
    ''' </summary>
    Private Sub Verify_Challan26Q()
        CreateChallanDetails_table()
        Dim dr As DataRow
        Dim R As Double
        Dim c As Double
        Dim sSql As String
        Dim dlTotalRows As Double
        Dim i As Integer
        Dim k As Integer
        Dim place As Double
        Dim foundchar As Boolean
        Dim b As Boolean
        Dim dlEndingRow As Double
        Dim iCount As Integer
        Dim dldata As Double
        Dim lastrow As Integer
        R = 2
        c = 1
        dlChallanTotal = 0
        iChallanInfo = 0
        Dim ii As Integer
        Try
            ' The sheet is looked up by name, so a workbook without a "Challan Details" sheet
            ' throws and ends up in the Catch block below.
            sheetChallan = workbook.Worksheets.Item("Challan Details")
            Dim r1 = sheetChallan.GetDataRange()
            Dim totalrows As Integer
            totalrows = 0
            ' First pass: counts rows from index 3 until columns 0, 2 and 3 are all blank, and
            ' writes a cyan "End of Data" marker in column 1 of that row. Running to
            ' BottomRowIndex + 2 makes sure a row past the data range is reached even when every
            ' row is filled. Example: data in rows 3 to 7 gives totalrows = 5 and a marker in row
            ' 8.
            For R = 3 To r1.BottomRowIndex + 2
                'S.No
                If Trim(sheetChallan.Cells(R, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(R, 2).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(R, 3).DisplayText.ToString) = "" Then
                    sheetChallan.Cells(R, 1).SetValue("End of Data")
                    sheetChallan.Cells(R, 1).FillColor = System.Drawing.Color.Cyan
                    Exit For
                End If
                totalrows = totalrows + 1
            Next
            Dim lastvalid As Integer
            lastvalid = 0
            ' Second pass counts from row 0, so header rows are included, and stops at a row blank
            ' in columns 0 and 1 or at the marker from the first pass. With three header rows
            ' carrying text and data in rows 3 to 7, lastvalid = 8, the marker row's index.
            For R = 0 To sheetChallan.Rows.LastUsedIndex

                'S.No
                If (Trim(sheetChallan.Cells(R, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(R, 1).DisplayText.ToString) = "") OrElse Trim(sheetChallan.Cells(R, 1).DisplayText.ToString).ToUpper = "End of Data".ToUpper Then
                    Exit For
                End If
                lastvalid = lastvalid + 1
            Next
            ' Row 4 has an empty serial while row 5 has one, so there is a gap after the first
            ' data row. That row is flagged in red as "Delete This Row" and no validation runs; R
            ' here is the index where the second pass stopped.
            If Trim(sheetChallan.Cells(4, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(5, 0).DisplayText.ToString) <> "" Then
                sheetChallan.Cells(4, 1).Value = "Delete This Row"

                dlTotalNoChallan = R - 4
                For i = 1 To 5
                    sheetChallan.Cells(4, i).FillColor = System.Drawing.Color.Red
                Next

            Else
                ' Batches all sheet edits until EndUpdate, so colouring and value changes are not
                ' redrawn cell by cell.
                workbook.BeginUpdate()
                CreateLog("Verify_Challan Checking.. start", "Excel 26Q", "Verify_Challan")
                ' The loop includes the lastvalid row itself, which is normally the marker row, so
                ' the blank check below ends the loop there.
                For R = 3 To lastvalid

                    'S.No
                    If Trim(sheetChallan.Cells(R, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(R, 1).DisplayText.ToString) = "" Then
                        sheetChallan.Cells(R, 1).SetValue("End of Data")
                        sheetChallan.Cells(R, 1).FillColor = System.Drawing.Color.Cyan
                        Exit For
                    End If
                    ' Number of data rows before this one. Example: R = 5 gives 2.
                    dlTotalNoChallan = R - 3
                    ' A row with text in column 1 but no serial also ends the data; the marker
                    ' overwrites that column 1 text.
                    If Trim(sheetChallan.Cells(R, 0).DisplayText.ToString) = "" Then
                        dlTotalNoChallan = R - 3
                        sheetChallan.Cells(R, 1).SetValue("End of Data")
                        sheetChallan.Cells(R, 1).FillColor = System.Drawing.Color.Cyan
                        Exit For
                    Else
                        ' With lastvalid = 8, the total shown is 5.
                        StartWaiting("Total Challan Row Is:" & (lastvalid - 3) & " Current Row Is:" & iChallanInfo)
                        For c = 0 To 25
                            ' Each cell is reset to white before its checks, so red left by an
                            ' earlier run disappears once the cell passes.
                            sheetChallan.Cells(R, c).FillColor = System.Drawing.Color.White
                            Select Case c
                                Case 0
                                    CurrentVal = sheetChallan.Cells(R, c).DisplayText.ToString


                                    ' A serial higher than the row count from the first pass is
                                    ' rejected. Val of non-numeric text gives 0, which passes this
                                    ' test.
                                    If Val(CurrentVal) > totalrows Then
                                        sheetChallan.Cells(R, c).FillColor = System.Drawing.Color.Red

                                        AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Challan Serial no", sheetChallan.Cells(R, c).GetReferenceA1.ToString, "0")
                                        workbook.EndUpdate()
                                        Exit Sub
                                    Else
                                        If CurrentVal = "" Then
                                            sheetChallan.Cells(R, c).FillColor = System.Drawing.Color.Red
                                            AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Challan Serial no", sheetChallan.Cells(R, c).GetReferenceA1.ToString, "0")
                                            workbook.EndUpdate()
                                            Exit Sub
                                        End If
                                    End If
                                Case 1
                                    ' AccYear is compared here as a string, so the section check
                                    ' and upper-casing run only for years that sort at or before
                                    ' "2012".
                                    If AccYear <= "2012" Then
                                        CheckSection(R, c)
                                        sheetChallan.Cells(R, c).SetValue(Trim(sheetChallan.Cells(R, c).DisplayText.ToString).ToUpper)
                                    End If

                                ' Columns 2 to 7 all get the same rounding check.
                                Case 2, 3, 4, 5, 6, 7
                                    CheckAmountroundoff(R, c)
                                Case 8
                                    ' Column 8 is checked first, then added to dlChallanTotal.
                                    ' Appending "" lets Val get a string even when DisplayText is
                                    ' Nothing.
                                    CheckAmountChallan(R, c)
                                    checkTaxDeposit(R, c)
                                    dlChallanTotal = dlChallanTotal + Val(sheetChallan.Cells(R, c).DisplayText.ToString & "")

                                Case 9
                                Case 10
                                    ' Column 12 is the book-entry flag. For "Y", a blank BSR code
                                    ' is only logged, for later years and without a red fill. Any
                                    ' other BSR value goes to checkBSRCode.
                                    If Trim(sheetChallan.Cells(R, 12).DisplayText.ToString) = "Y" Then
                                        If Trim(sheetChallan.Cells(R, c).DisplayText.ToString) = "" Then

                                            If AccYear >= "2011-2012" Then
                                                AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid BSR Code", sheetChallan.Cells(R, c).GetReferenceA1.ToString, "0")
                                            End If

                                        Else
                                            checkBSRCode(R, c)
                                        End If

                                    Else
                                        checkBSRCode(R, c)
                                    End If

                                Case 11
                                    ' The deposit date passes through two separate checks.
                                    checkChallanDate(R, c)
                                    CheckDate(R, c)
                                Case 12
                                    CheckBookEntry(R, c)
                                Case 13, 14
                                    If c = 13 Then
                                        ' A bank challan number longer than 5 characters is
                                        ' flagged.
                                        If Trim(sheetChallan.Cells(R, c).DisplayText.ToString) <> "" Then
                                            If Len(Trim(sheetChallan.Cells(R, c).DisplayText)) > 5 Then
                                                sheetChallan.Cells(R, c).FillColor = System.Drawing.Color.Red
                                                AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Bank challan No. .", sheetChallan.Cells(R, c).GetReferenceA1.ToString, "0")

                                            End If
                                        End If

                                        ' For a book-entry row, having both a bank challan number
                                        ' and a transfer voucher number is flagged on column 13.
                                        If Trim(sheetChallan.Cells(R, 12).DisplayText.ToString) = "Y" And Trim(sheetChallan.Cells(R, 13).DisplayText.ToString) <> "" And Trim(sheetChallan.Cells(R, 14).DisplayText.ToString) <> "" Then
                                            sheetChallan.Cells(R, c).FillColor = System.Drawing.Color.Red
                                            AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Bank challan No. .", sheetChallan.Cells(R, c).GetReferenceA1.ToString, "0")

                                        End If
                                    ElseIf c = 14 Then
                                        ' For a book-entry row, a blank transfer voucher number is
                                        ' flagged from 2011 on.
                                        If Trim(sheetChallan.Cells(R, 12).DisplayText.ToString) = "Y" And Trim(sheetChallan.Cells(R, c).DisplayText.ToString) = "" Then
                                            If AccYear >= 2011 Then
                                                sheetChallan.Cells(R, 14).FillColor = System.Drawing.Color.Red
                                                AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Transfer Voucher No. .", sheetChallan.Cells(R, 14).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        ' For a row that is not book entry, having both column 13
                                        ' and column 14 filled is flagged on column 14.
                                        If Trim(sheetChallan.Cells(R, 12).DisplayText.ToString) = "N" And Trim(sheetChallan.Cells(R, 13).DisplayText.ToString) <> "" And Trim(sheetChallan.Cells(R, 14).DisplayText.ToString) <> "" Then
                                            sheetChallan.Cells(R, 14).FillColor = System.Drawing.Color.Red
                                            AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Transfer Voucher No. .", sheetChallan.Cells(R, 14).GetReferenceA1.ToString, "0")

                                        End If
                                    Else
                                        If Trim(sheetChallan.Cells(R, 12).DisplayText.ToString) <> "Y" And Trim(sheetChallan.Cells(R, c).DisplayText.ToString) <> "" Then
                                            If AccYear >= 2011 Then
                                                sheetChallan.Cells(R, 14).FillColor = System.Drawing.Color.Red
                                                AddErrorInList("Challan Details", R + 1, sheetChallan.Cells(R, c).DisplayText.ToString, "Invalid Transfer Voucher No. .", sheetChallan.Cells(R, 14).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If
                                    ' Runs for both column 13 and column 14, after the checks
                                    ' above.
                                    CheckBankChallan(R, c)
                                Case 15
                                Case 16
                                    ' A blank minor head defaults to "200"; DBNullToStr turns an
                                    ' empty Value into text before the comparison.
                                    If DBNullToStr(sheetChallan.Cells(R, 16).Value) = "" Then
                                        sheetChallan.Cells(R, 16).Value = "200"
                                    End If
                                Case 17
                                    If AccYear > 2012 And Val(R - 3) = lastvalid - 3 Then

                                    End If
                                Case 18, 19, 20
                                Case 21
                                    ' Column 21 always takes a copy of the interest in column 5.
                                    sheetChallan.Cells(R, c).Value = sheetChallan.Cells(R, 5).Value.ToString
                                Case 22
                                    If AccYear > 2011 And AccYear < 2013 Then
                                        ' For years strictly between 2011 and 2013, column 22 is
                                        ' other amount plus late fee, for example 100 + 50 = 150;
                                        ' otherwise it is only column 6.
                                        sheetChallan.Cells(R, c).Value = Val(sheetChallan.Cells(R, 6).Value.ToString) + Val(sheetChallan.Cells(R, 7).Value.ToString)
                                    Else
                                        sheetChallan.Cells(R, c).Value = Val(sheetChallan.Cells(R, 6).Value.ToString)
                                    End If
                                Case 23
                                    ' Columns 23 and 24 go through the same deducted-amount check.
                                    checkTotalDeductedAmount(R, c)

                                Case 24

                                    checkTotalDeductedAmount(R, c)
                                Case Else

                            End Select
                        Next
                        ' The row is counted and copied even when some of its cells were flagged
                        ' red above; only a serial number error leaves rows out.
                        iChallanInfo = iChallanInfo + 1
                        dr = DT_ChallanDetails.NewRow
                        dr("SerialNo") = Val(sheetChallan.Cells(R, 0).DisplayText)
                        ' 27EQ forms take the section from column 25; all others use column 1.
                        If FormName = "27EQ" Then
                            dr("section") = sheetChallan.Cells(R, 25).DisplayText
                        Else
                            dr("section") = sheetChallan.Cells(R, 1).DisplayText
                        End If

                        ' Val turns blank or non-numeric cells into 0, so numeric columns in the
                        ' table never hold text.
                        dr("TDSInChallan") = Val(sheetChallan.Cells(R, 2).DisplayText)
                        dr("Surcharge") = Val(sheetChallan.Cells(R, 3).DisplayText)
                        dr("EducationCess") = Val(sheetChallan.Cells(R, 4).DisplayText)
                        dr("InterestInChallan") = Val(sheetChallan.Cells(R, 5).DisplayText)
                        dr("OtherAmountInChallan") = Val(sheetChallan.Cells(R, 6).DisplayText)
                        dr("Latefee") = Val(sheetChallan.Cells(R, 7).DisplayText)
                        dr("TotalTAxDepositedInChallan") = Val(sheetChallan.Cells(R, 8).DisplayText)
                        dr("Cheque_DDNo") = sheetChallan.Cells(R, 9).DisplayText
                        dr("BSRCode") = sheetChallan.Cells(R, 10).DisplayText
                        dr("DAteOnWhichTAxDeposited") = sheetChallan.Cells(R, 11).DisplayText
                        dr("WhetherTdsDepositedbyBookEntry") = sheetChallan.Cells(R, 12).DisplayText
                        ' Appending "" stores an empty string rather than Nothing for these text
                        ' columns.
                        dr("BankChallanNo") = sheetChallan.Cells(R, 13).DisplayText & ""
                        dr("TransferVoucherNo") = sheetChallan.Cells(R, 14).DisplayText & ""
                        dr("Remarks") = sheetChallan.Cells(R, 15).DisplayText & ""
                        dr("Minorhead") = sheetChallan.Cells(R, 16).DisplayText & ""
                        dr("NoOfDeductee") = Val(sheetChallan.Cells(R, 17).DisplayText & "")
                        dr("TDSAsPerDeductee") = Val(sheetChallan.Cells(R, 18).DisplayText & "")
                        dr("SurchargeAsPerDeductee") = Val(sheetChallan.Cells(R, 19).DisplayText & "")
                        dr("EducationCessAsPerDeducteeDetails") = Val(sheetChallan.Cells(R, 20).DisplayText & "")
                        dr("InterestAmount") = Val(sheetChallan.Cells(R, 21).DisplayText & "")
                        dr("OtherAmount") = Val(sheetChallan.Cells(R, 22).DisplayText & "")
                        dr("TotalTaxDeductedasPerDeductee") = Val(sheetChallan.Cells(R, 23).DisplayText & "")
                        dr("TotalTaxDepositedAsPerDeductee") = Val(sheetChallan.Cells(R, 24).DisplayText & "")

                        DT_ChallanDetails.Rows.Add(dr)

                    End If
                Next

                ' AcceptChanges marks the added rows as unchanged; it is skipped when no row was
                ' added.
                If iChallanInfo > 0 Then
                    DT_ChallanDetails.AcceptChanges()

                End If
                workbook.EndUpdate()
                CreateLog("Verify_Challan Checking.. End", "Excel 26Q", "Verify_Challan")
            End If
        Catch ex As Exception
            ' Any exception is logged with the form name and method name and is not rethrown, so
            ' the caller carries on as if the check had finished.
            CreateLog(ex, "Excel 26Q", "Verify_Challan")
        End Try
    End Sub
#End Region
End Class
