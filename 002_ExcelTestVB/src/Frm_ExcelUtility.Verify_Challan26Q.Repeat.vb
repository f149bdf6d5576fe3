' Validates the "Challan Details" worksheet of the DevExpress workbook for a challan return and
' copies each checked row into the DT_ChallanDetails table. Two passes run first: one writes an
' "End of Data" marker after the last filled row and counts the filled rows, and the other finds
' the marker row. The main pass then walks columns 0 to 25 of each data row, colours bad cells red
' and reports them through AddErrorInList. Per-column rules go to helper checks on the same form,
' which share sheetChallan, workbook, AccYear and the running totals with this method. The table
' must exist before the row loop, and the main pass edits cells between workbook.BeginUpdate and
' EndUpdate.
Imports System.Windows.Forms
Imports unvell.ReoGrid
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports Microsoft.Office.Interop.Excel
Imports WinExcel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports DevExpress.Spreadsheet
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports WATINLib = WatiN.Core
Imports System.Data.OleDb
Imports DevExpress.XtraSpreadsheet.Commands
Imports Microsoft.VisualBasic.CompilerServices
Imports RegistrationCommn
Imports WebControlCS


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "Verify_Challan26Q"

    ''' <summary>
    ''' Row indices here are zero-based, so row 3 is the fourth sheet row, where challan data
    ''' begins. The row-index variables are Doubles and are converted when used as cell indices.
    ''' </summary>
    Private Sub Verify_Challan26Q()
        Dim iChallan As Double, jChallan As Double, kChallan As Double
        Dim iStart As Integer = 0, finalNoofRows As Double = 0
        Dim Row As DataRow
        ' The table is prepared before any checks so that the row loop can add one DataRow per
        ' verified challan.
        CreateChallanDetails_table()
        iChallan = 2
        kChallan = 1
        ' The challan total and the processed-row counter start at zero on every run, because they
        ' are not locals and would otherwise carry values over from an earlier verification.
        dlChallanTotal = 0
        iChallanInfo = 0
        Try
            sheetChallan = workbook.Worksheets("Challan Details")
            Dim rangeChallan As DevExpress.Spreadsheet.Range
            Dim lastFilledNo As Integer = 0
            rangeChallan = sheetChallan.GetDataRange
            ' The first pass scans from row 3 to two rows past the data range, so it reaches at
            ' least one row below the data where the marker can be written.
            For iChallan = 3 To rangeChallan.BottomRowIndex + 2
                ' A row counts as the end when column 0 and columns 2 and 3 are all blank. Column
                ' 1 is not tested, so a row holding only a section still ends the data and has
                ' that section overwritten by the marker.
                If Trim(sheetChallan.Cells(iChallan, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(iChallan, 2).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(iChallan, 3).DisplayText.ToString) = "" Then
                    sheetChallan.Cells(iChallan, 1).SetValue("End of Data")
                    sheetChallan.Cells(iChallan, 1).FillColor = Color.Cyan
                    Exit For
                End If
                ' lastFilledNo ends as the number of filled rows from row 3, and column 0 below
                ' rejects serials above it. For example, three filled rows allow serials up to 3.
                lastFilledNo = lastFilledNo + 1
            Next
            iStart = 0
            finalNoofRows = 0

            ' In the second pass, iStart becomes the index of the first row whose columns 0 and 1
            ' are both blank, or whose column 1 holds the marker in any letter case. Counting
            ' starts at row 0, so heading rows are included and iStart equals that row's index.
            finalNoofRows = sheetChallan.Rows.LastUsedIndex
            For iChallan = 0 To finalNoofRows

                If (Trim(sheetChallan.Cells(iChallan, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(iChallan, 1).DisplayText.ToString) = "") OrElse Trim(sheetChallan.Cells(iChallan, 1).DisplayText.ToString).ToUpper = ("End of Data".ToUpper) Then
                    Exit For
                End If
                iStart = iStart + 1
            Next

            ' A blank serial in row 4 followed by a filled row 5 means an empty row sits inside
            ' the data. That row is flagged for deletion, and the method returns before
            ' BeginUpdate, so nothing is checked and no DataRow is added.
            If Trim(sheetChallan.Cells(4, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(5, 0).DisplayText.ToString) <> "" Then
                sheetChallan.Cells(4, 1).Value = "Delete This Row"
                ' iChallan still holds where the second pass stopped: the marker row, or
                ' LastUsedIndex + 1 if no stop row was found.
                dlTotalNoChallan = iChallan - 4
                For Cols As Integer = 1 To 5
                    sheetChallan.Cells(4, Cols).FillColor = Color.Red
                Next
                Exit Sub
            End If

            ' Updates are batched from here. Each early exit below calls EndUpdate itself before
            ' leaving.
            workbook.BeginUpdate()
            CreateLog("Verify_Challan Checking.. start", "Excel 26Q", "Verify_Challan")
            ' The loop runs up to and including the marker row, which ends it through the
            ' blank-serial test. Example: data in rows 3 to 5 and the marker in row 6 give iStart
            ' = 6. Rows 3, 4 and 5 are checked, and at row 6 dlTotalNoChallan becomes 6 - 3 = 3.
            For iChallan = 3 To iStart
                If Trim(sheetChallan.Cells(iChallan, 0).DisplayText.ToString) = "" And Trim(sheetChallan.Cells(iChallan, 1).DisplayText.ToString) = "" Then
                    sheetChallan.Cells(iChallan, 1).SetValue("End of Data")
                    sheetChallan.Cells(iChallan, 1).FillColor = Color.Cyan
                    Exit For
                End If
                ' Holds the number of data rows before the current one. It is overwritten on each
                ' pass, so once the end is reached it equals the number of challans.
                dlTotalNoChallan = iChallan - 3
                ' The marker row has text in column 1, so the test above does not stop on it. This
                ' test needs only a blank serial, so it catches the marker row and rewrites the
                ' marker.
                If Trim(sheetChallan.Cells(iChallan, 0).DisplayText.ToString) = "" Then
                    dlTotalNoChallan = iChallan - 3
                    sheetChallan.Cells(iChallan, 1).SetValue("End of Data")
                    sheetChallan.Cells(iChallan, 1).FillColor = Color.Cyan
                    Exit For
                End If
                ' The progress text uses iStart - 3 as the number of challan rows and iChallanInfo
                ' as the number of rows already finished.
                StartWaiting("Total Challan Row Is:" & iStart - 3 & " Current Row Is:" & iChallanInfo)

                For jChallan = 0 To 25
                    ' Every cell in columns 0 to 25 is reset to white before its check, so red
                    ' fill from an earlier run is cleared and only errors found now stay marked.
                    sheetChallan.Cells(iChallan, jChallan).FillColor = Color.White

                    Select Case jChallan

                        Case 0
                            CurrentVal = sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString
                            ' Val reads only the leading numeric part of the text, so a blank or
                            ' non-numeric serial gives 0 and passes this test; the blank case is
                            ' caught next. With lastFilledNo = 3, a serial of 4 is rejected.
                            ' Either error stops the whole verification, and rows already added
                            ' stay in DT_ChallanDetails.
                            If Val(CurrentVal) > lastFilledNo Then
                                sheetChallan.Cells(iChallan, jChallan).FillColor = Color.Red
                                AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Challan Serial no", sheetChallan.Cells(iChallan, jChallan).GetReferenceA1.ToString, "0")
                                workbook.EndUpdate()
                                Exit Sub
                            End If
                            If CurrentVal = "" Then
                                sheetChallan.Cells(iChallan, jChallan).FillColor = Color.Red
                                AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Challan Serial no", sheetChallan.Cells(iChallan, jChallan).GetReferenceA1.ToString, "0")
                                workbook.EndUpdate()
                                Exit Sub
                            End If
                        Case 1
                            ' The section in column 1 is checked and rewritten in upper case only
                            ' when AccYear compares at or below "2012". Later years skip both
                            ' steps.
                            If AccYear <= "2012" Then
                                CheckSection(iChallan, jChallan)
                                sheetChallan.Cells(iChallan, jChallan).SetValue(Trim(sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString).ToUpper)
                            End If
                        Case 2, 3, 4, 5, 6, 7    ' Last No.s

                            ' Columns 2 to 7 all go through the same rounding check; the branches
                            ' differ only in their notes.
                            If jChallan = 2 Then  'Tax Deducted
                                CheckAmountroundoff(iChallan, jChallan)
                            ElseIf jChallan = 3 Then ' Doesn't Exit
                                CheckAmountroundoff(iChallan, jChallan)    ' for text
                            ElseIf jChallan = 4 Then   ' Doesn't Exit
                                CheckAmountroundoff(iChallan, jChallan)    ' For text
                            ElseIf jChallan = 5 Then   'Doesn't Exit
                                CheckAmountroundoff(iChallan, jChallan)  ' For text
                            ElseIf jChallan = 6 Then    'National Savings Certificates, etc
                                CheckAmountroundoff(iChallan, jChallan)
                            ElseIf jChallan = 7 Then   'Interest
                                CheckAmountroundoff(iChallan, jChallan)
                            End If

                        Case 8  ' Total Tax Deposited
                            CheckAmountChallan(iChallan, jChallan)
                            ' Column 8 gets both checks, and then its displayed value is added to
                            ' dlChallanTotal, so the total sums the deposit of every verified
                            ' challan. Text that Val cannot read adds 0.
                            checkTaxDeposit(iChallan, jChallan)
                            dlChallanTotal = dlChallanTotal + Val(sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString & "")

                        Case 9   ' Doesn't Exit 

                        Case 10  ' BSR code

                            ' Column 12 holds the book-entry flag. With "Y", a blank BSR code is
                            ' reported (without red fill) only when AccYear compares at or above
                            ' "2011-2012", and a filled code is checked. With any other flag, the
                            ' BSR check always runs.
                            If Trim(sheetChallan.Cells(iChallan, 12).DisplayText.ToString) = "Y" Then
                                If Trim(sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString) = "" Then

                                    If AccYear >= "2011-2012" Then
                                        AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid BSR Code", sheetChallan.Cells(iChallan, jChallan).GetReferenceA1.ToString, "0")
                                    End If

                                Else
                                    checkBSRCode(iChallan, jChallan)
                                End If

                            Else
                                checkBSRCode(iChallan, jChallan)
                            End If
                        Case 11 ' Date on which tax deposited
                            ' Both date checks run on column 11, in this order.
                            checkChallanDate(iChallan, jChallan)
                            CheckDate(iChallan, jChallan)
                        Case 12 ' Whether tds deposited by book entry

                            CheckBookEntry(iChallan, jChallan)
                        Case 13, 14
                            If jChallan = 13 Then
                                If Trim(sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString) <> "" Then
                                    ' A bank challan number longer than five characters after
                                    ' trimming is reported.
                                    If Len(Trim(sheetChallan.Cells(iChallan, jChallan).DisplayText)) > 5 Then
                                        sheetChallan.Cells(iChallan, jChallan).FillColor = Color.Red
                                        AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Bank challan No. .", sheetChallan.Cells(iChallan, jChallan).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                ' With book entry "Y", having both a bank challan number and a
                                ' transfer voucher number is reported against column 13.
                                If Trim(sheetChallan.Cells(iChallan, 12).DisplayText.ToString) = "Y" And Trim(sheetChallan.Cells(iChallan, 13).DisplayText.ToString) <> "" And Trim(sheetChallan.Cells(iChallan, 14).DisplayText.ToString) <> "" Then
                                    sheetChallan.Cells(iChallan, jChallan).FillColor = Color.Red
                                    AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Bank challan No. .", sheetChallan.Cells(iChallan, jChallan).GetReferenceA1.ToString, "0")
                                End If

                            ElseIf jChallan = 14 Then
                                ' For column 14 the flag decides the rule. "Y" with a blank
                                ' voucher number is an error when AccYear is at least 2011, and
                                ' "N" with both numbers filled is an error on the voucher cell.
                                If Trim(sheetChallan.Cells(iChallan, 12).DisplayText.ToString) = "Y" AndAlso Trim(sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString) = "" Then
                                    If AccYear >= 2011 Then
                                        sheetChallan.Cells(iChallan, 14).FillColor = Color.Red
                                        AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Transfer Voucher No. .", sheetChallan.Cells(iChallan, 14).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                If Trim(sheetChallan.Cells(iChallan, 12).DisplayText.ToString) = "N" And Trim(sheetChallan.Cells(iChallan, 13).DisplayText.ToString) <> "" And Trim(sheetChallan.Cells(iChallan, 14).DisplayText.ToString) <> "" Then
                                    sheetChallan.Cells(iChallan, 14).FillColor = Color.Red
                                    AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Transfer Voucher No. .", sheetChallan.Cells(iChallan, 14).GetReferenceA1.ToString, "0")
                                End If

                            Else
                                If Trim(sheetChallan.Cells(iChallan, 12).DisplayText.ToString) <> "Y" AndAlso Trim(sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString) <> "" Then
                                    If AccYear >= 2011 Then
                                        sheetChallan.Cells(iChallan, 14).FillColor = Color.Red
                                        AddErrorInList("Challan Details", iChallan + 1, sheetChallan.Cells(iChallan, jChallan).DisplayText.ToString, "Invalid Transfer Voucher No. .", sheetChallan.Cells(iChallan, 14).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                            ' The bank challan check runs for both column 13 and column 14, after
                            ' the rules above.
                            CheckBankChallan(iChallan, jChallan)

                        Case 15  ' Remarks doesn't exit

                        Case 16 ' Minor head

                            ' A blank minor head defaults to "200" before the row is copied into
                            ' the table.
                            If UtilityFunction.DBNullToStr(sheetChallan.Cells(iChallan, 16).Value) = "" Then
                                sheetChallan.Cells(iChallan, 16).Value = "200"
                            End If

                        Case 17
                            If AccYear > 2012 And Val(iChallan - 3) = iStart - 3 Then
                            End If
                        ' Columns 18 to 20, like columns 9 and 15, have no check here. They are
                        ' still reset to white and copied into the DataRow.
                        Case 18, 19, 20 ' No Need to verify
                        Case 21
                            ' The interest in column 5 is copied as text into column 21, so the
                            ' two cells match after verification.
                            sheetChallan.Cells(iChallan, jChallan).Value = sheetChallan.Cells(iChallan, 5).Value.ToString   'Interest

                        Case 22
                            ' Column 22 becomes column 6 plus column 7 only when AccYear lies
                            ' strictly between 2011 and 2013; otherwise it is column 6 alone.
                            ' Example: 100 in column 6 and 20 in column 7 give 120 inside that
                            ' range and 100 outside it.
                            If AccYear > 2011 And AccYear < 2013 Then
                                sheetChallan.Cells(iChallan, jChallan).Value = Val(sheetChallan.Cells(iChallan, 6).Value.ToString) + Val(sheetChallan.Cells(iChallan, 7).Value.ToString)
                            Else
                                sheetChallan.Cells(iChallan, jChallan).Value = Val(sheetChallan.Cells(iChallan, 6).Value.ToString)
                            End If
                            'Other amount in chalan

                        Case 23
                            ' Columns 23 and 24 share the same deducted-amount check.
                            checkTotalDeductedAmount(iChallan, jChallan)


                        Case 24 'Total Tax deposited as per deductee
                            checkTotalDeductedAmount(iChallan, jChallan)
                    End Select

                Next
                ' The counter rises only after every column passes without an early exit, so it
                ' counts finished rows. It feeds the progress text and the AcceptChanges test.
                iChallanInfo = iChallanInfo + 1
                Row = DT_ChallanDetails.NewRow()

                Row("SerialNo") = Val(sheetChallan.Cells(iChallan, 0).DisplayText)
                ' For 27EQ the section is taken from column 25 instead of column 1.
                If FormName = "27EQ" Then
                    Row("section") = sheetChallan.Cells(iChallan, 25).DisplayText
                Else
                    Row("section") = sheetChallan.Cells(iChallan, 1).DisplayText
                End If

                ' Numeric columns are stored through Val, so blank or non-numeric cells become 0.
                Row("TDSInChallan") = Val(sheetChallan.Cells(iChallan, 2).DisplayText)
                Row("Surcharge") = Val(sheetChallan.Cells(iChallan, 3).DisplayText)
                Row("EducationCess") = Val(sheetChallan.Cells(iChallan, 4).DisplayText)
                Row("InterestInChallan") = Val(sheetChallan.Cells(iChallan, 5).DisplayText)
                Row("OtherAmountInChallan") = Val(sheetChallan.Cells(iChallan, 6).DisplayText)
                Row("Latefee") = Val(sheetChallan.Cells(iChallan, 7).DisplayText)
                Row("TotalTAxDepositedInChallan") = Val(sheetChallan.Cells(iChallan, 8).DisplayText)
                ' Text columns are copied as displayed, and appending "" below keeps a blank cell
                ' as an empty string.
                Row("Cheque_DDNo") = sheetChallan.Cells(iChallan, 9).DisplayText
                Row("BSRCode") = sheetChallan.Cells(iChallan, 10).DisplayText
                Row("DAteOnWhichTAxDeposited") = sheetChallan.Cells(iChallan, 11).DisplayText
                Row("WhetherTdsDepositedbyBookEntry") = sheetChallan.Cells(iChallan, 12).DisplayText
                Row("BankChallanNo") = sheetChallan.Cells(iChallan, 13).DisplayText & ""
                Row("TransferVoucherNo") = sheetChallan.Cells(iChallan, 14).DisplayText & ""
                Row("Remarks") = sheetChallan.Cells(iChallan, 15).DisplayText & ""
                Row("Minorhead") = sheetChallan.Cells(iChallan, 16).DisplayText & ""
                Row("NoOfDeductee") = Val(sheetChallan.Cells(iChallan, 17).DisplayText & "")
                Row("TDSAsPerDeductee") = Val(sheetChallan.Cells(iChallan, 18).DisplayText & "")
                Row("SurchargeAsPerDeductee") = Val(sheetChallan.Cells(iChallan, 19).DisplayText & "")
                Row("EducationCessAsPerDeducteeDetails") = Val(sheetChallan.Cells(iChallan, 20).DisplayText & "")
                Row("InterestAmount") = Val(sheetChallan.Cells(iChallan, 21).DisplayText & "")
                Row("OtherAmount") = Val(sheetChallan.Cells(iChallan, 22).DisplayText & "")
                Row("TotalTaxDeductedasPerDeductee") = Val(sheetChallan.Cells(iChallan, 23).DisplayText & "")
                Row("TotalTaxDepositedAsPerDeductee") = Val(sheetChallan.Cells(iChallan, 24).DisplayText & "")

                DT_ChallanDetails.Rows.Add(Row)


            Next
            ' AcceptChanges marks the added rows as unchanged, and the call is skipped when no row
            ' was added.
            If iChallanInfo > 0 Then
                DT_ChallanDetails.AcceptChanges()
            End If
            workbook.EndUpdate()
            CreateLog("Verify_Challan Checking.. End", "Excel 26Q", "Verify_Challan")
        Catch ex As Exception
            ' Any exception is only logged, so the method returns normally with whatever errors
            ' and rows were recorded before it.
            CreateLog(ex, "Excel 26Q", "Verify_Challan")
        Finally

        End Try

    End Sub


#End Region
End Class
