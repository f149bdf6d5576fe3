' Checks the challan rows of the "Challan Details" worksheet, starting at row index 3. It marks
' bad cells red and records each problem through AddErrorInList, then copies every accepted row
' into DT_ChallanDetails. A first scan counts the filled rows into iStartRowChallan, which later
' caps the serial numbers, and a special check catches an empty row 4 followed by data. The main
' loop runs each of columns 0 to 25 through its own check, and which checks apply depends on
' AccYear and FormName. It also totals tax deposited into dlChallanTotal and counts rows in
' iChallanInfo, and every Exit Sub path calls workbook.EndUpdate after the BeginUpdate.
Imports DevExpress.Utils
Imports System.Net.Http
Imports System.Drawing
Imports DevExpress.Spreadsheet
Imports Newtonsoft.Json

Partial Public Class Frm_ExcelUtility
    Inherits Form

    ''' <summary>
    ''' Stops at the first invalid serial number, so rows after it are neither checked nor added to
    ''' DT_ChallanDetails.
    ''' </summary>
    Private Sub Verify_Challan27Q()
        CreateChallanDetails_table()

        Dim drChallan As DataRow
        ' The row counter is a Double, and its value after the first scan loop is reused by the
        ' empty-row-4 branch.
        Dim j As Double = 2
        Dim i As Double = 1
        Dim AmountTemp As Double
        Dim iDeducteeInfo As Double
        ' These are reset on each call so that totals and counts from an earlier run are not
        ' carried over.
        dlChallanTotal = 0
        iChallanInfo = 0

        sheetChallan = workbook.Worksheets("Challan Details")

        Dim ChallanRange As Range = sheetChallan.GetDataRange()
        Dim iStartRowChallan As Integer = 0
        Dim lineNumber As Integer
        ' Counts the rows from index 3 until the first row whose columns 0, 2 and 3 are all blank.
        ' For example, data in rows 3 to 7 with row 8 blank gives iStartRowChallan = 5 and leaves
        ' j = 8. If no blank row is found, j ends one past LastUsedIndex.
        For j = 3 To sheetChallan.Rows.LastUsedIndex
            If Trim(sheetChallan.Cells.Item(j, 0).DisplayText.ToString()) = ("") And Trim(sheetChallan.Cells.Item(j, 2).DisplayText.ToString()) = ("") And Trim(sheetChallan.Cells.Item(j, 3).DisplayText.ToString()) = ("") Then
                Exit For
            End If
            iStartRowChallan += 1
        Next
        ' GetDataRange may reach past trailing rows that are only partly filled, so the main loop
        ' also stops on its own end-of-data tests rather than relying only on this bound.
        Dim iEndRowChallan As Integer = ChallanRange.BottomRowIndex
        workbook.BeginUpdate()
        ' Handles a blank serial in row 4 while row 5 has one. The row is labelled "Delete This
        ' Row", columns 1 to 5 are coloured red and checking stops. dlTotalNoChallan comes from j
        ' left by the scan: if the scan stopped at row 4, it is 4 - 4 = 0.
        If Trim(sheetChallan.Cells.Item(4, 0).DisplayText.ToString()) = ("") And Trim(sheetChallan.Cells.Item(5, 0).DisplayText.ToString()) <> ("") Then
            sheetChallan.Cells.Item(4, 1).Value = "Delete This Row"
            dlTotalNoChallan = j - 4
            For iCnt As Integer = 1 To 5
                sheetChallan.Cells.Item(4, iCnt).FillColor = Color.Red
            Next
            workbook.EndUpdate()
            Exit Sub
        End If

        CreateLog("Verify_Challan Checking.. start", "Excel 27Q", "Verify_Challan")


        ' Each row is validated column by column and then stored. The loop ends at the first row
        ' where column 0 is blank together with column 1 or column 2, and that row is marked "End
        ' of Data" in cyan.
        For j = 3 To iEndRowChallan
            CreateLog("Step 5 a", "Step 5 a", "Step 5 a")
            If Trim(sheetChallan.Cells.Item(j, 0).DisplayText.ToString()) = ("") And Trim(sheetChallan.Cells.Item(j, 1).DisplayText.ToString()) = ("") Then
                sheetChallan.Cells.Item(j, 1).SetValue("End of Data")
                sheetChallan.Cells.Item(j, 1).FillColor = Color.Cyan
                Exit For
            End If
            CreateLog("Step 5b", "Step 5b", "Step 5b")
            ' This is set before the second end test, so for row j it reads j - 2. For example,
            ' row 7 gives 5.
            dlTotalNoChallan = j - 2
            If Trim(sheetChallan.Cells.Item(j, 0).DisplayText.ToString()) = ("") And Trim(sheetChallan.Cells.Item(j, 2).DisplayText.ToString()) = ("") Then
                dlTotalNoChallan = j - 2
                sheetChallan.Cells.Item(j, 1).SetValue("End of Data")
                sheetChallan.Cells.Item(j, 1).FillColor = Color.Cyan
                Exit For
            End If

            CreateLog("Step 5c", "Step 5c", "Step 5c")
            ' The progress text shows how many rows were stored before this one, because
            ' iChallanInfo is only incremented after the column loop.
            StartWaiting("Total Challan Row Is:" & iEndRowChallan & " Current Row Is:" & iChallanInfo)
            CreateLog("Step 5d", "Step 5d", "Step 5d")
            For i = 0 To 25
                ' Every column is first reset to white, so red marks left by an earlier run
                ' disappear when a cell now passes.
                sheetChallan.Cells.Item(j, i).FillColor = Color.White
                Select Case i
                    Case 0
                        CurrentVal = sheetChallan.Cells.Item(j, i).DisplayText.ToString()
                        ' A serial above the filled-row count is rejected; for example, serial 6
                        ' with 5 filled rows fails. Val gives 0 for non-numeric text, so such text
                        ' passes this test. Only an empty serial falls to the next branch, and
                        ' both branches end the whole method.
                        If Val(CurrentVal) > iStartRowChallan Then
                            sheetChallan.Cells.Item(j, i).FillColor = Color.Red
                            AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Challan Serial no", sheetChallan.Cells.Item(j, i).GetReferenceA1(), "0")
                            workbook.EndUpdate()
                            Exit Sub
                        ElseIf CurrentVal = "" Then
                            sheetChallan.Cells.Item(j, i).FillColor = Color.Red
                            AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Challan Serial no", sheetChallan.Cells.Item(j, i).GetReferenceA1(), "0")

                            workbook.EndUpdate()
                            Exit Sub
                        End If
                    Case 1 ' section
                        If AccYear <= "2012" Then
                            ' The section is checked before it is upper-cased, so CheckSection
                            ' sees the text exactly as typed.
                            CheckSection(j, i)
                            sheetChallan.Cells.Item(j, i).SetValue(Trim(sheetChallan.Cells.Item(j, i).DisplayText.ToString()).ToUpper())
                        End If


                    Case 2, 3, 4, 5, 6, 7 'tds in challan, surcharge in challan,  edu cess in challan, Other Amount in Challan, Interest in Challan,late fee
                        ' Columns 2 to 7 (the challan amounts) all go through the same round-off
                        ' check.
                        CheckAmountroundoff(j, i)
                    Case 8 ' tax deposited 
                        CheckAmountChallan(j, i)
                        checkTaxDeposit(j, i)
                        ' The running total adds the Val of the displayed tax-deposited text. For
                        ' example, 1000 and 250 on two rows give 1250.
                        dlChallanTotal = dlChallanTotal + Val(sheetChallan.Cells.Item(j, i).DisplayText.ToString & "")

                    Case 9 'challan DD Number

                    Case 10 ' bsr code
                        ' With book entry "Y", a blank BSR code is only listed as an error when
                        ' AccYear compares at or above "2011-2012", and the cell is not coloured.
                        ' In every other case checkBSRCode decides.
                        If Trim(sheetChallan.Cells.Item(j, 12).DisplayText.ToString()) = "Y" Then
                            If Trim(sheetChallan.Cells.Item(j, i).DisplayText.ToString()) = "" Then
                                If AccYear >= "2011-2012" Then
                                    AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid BSR Code", sheetChallan.Cells.Item(j, i).GetReferenceA1(), "0")
                                End If
                            Else
                                checkBSRCode(j, i)
                            End If
                        Else
                            checkBSRCode(j, i)
                        End If

                    Case 11 ' challan date
                        ' The challan date goes through two separate checks, one after the other.
                        checkChallanDate(j, i)
                        CheckDate(j, i)
                    Case 12 'Whether TDS / SC / EC deposited by book entry
                        CheckBookEntry(j, i)
                    Case 13, 14  ' challan Number
                        If i = 13 Then
                            ' A bank challan number longer than 5 characters after trimming is
                            ' rejected. A second error is recorded when book entry is "Y" and both
                            ' the bank challan and transfer voucher columns are filled.
                            If Trim(sheetChallan.Cells.Item(j, i).DisplayText.ToString()) <> "" AndAlso Len(Trim(sheetChallan.Cells.Item(j, i).DisplayText)) > 5 Then
                                sheetChallan.Cells.Item(j, i).FillColor = Color.Red
                                AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Bank challan No. .", sheetChallan.Cells.Item(j, i).GetReferenceA1(), "0")
                            End If
                            If Trim(sheetChallan.Cells.Item(j, 12).DisplayText.ToString()) = "Y" And Trim(sheetChallan.Cells.Item(j, 13).DisplayText.ToString()) <> "" And Trim(sheetChallan.Cells.Item(j, 14).DisplayText.ToString()) <> "" Then
                                sheetChallan.Cells.Item(j, i).FillColor = Color.Red
                                AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Bank challan No. .", sheetChallan.Cells.Item(j, i).GetReferenceA1(), "0")
                            End If
                        ElseIf i = 14 Then
                            ' With book entry "Y", a transfer voucher number is required. With
                            ' "N", having both the challan number and the voucher number filled
                            ' marks column 14.
                            If Trim(sheetChallan.Cells.Item(j, 12).DisplayText.ToString()) = "Y" AndAlso Trim(sheetChallan.Cells.Item(j, i).DisplayText.ToString()) = "" AndAlso AccYear >= 2011 Then
                                sheetChallan.Cells.Item(j, 14).FillColor = Color.Red
                                AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Transfer Voucher No. .", sheetChallan.Cells.Item(j, 14).GetReferenceA1(), "0")
                            End If
                            If Trim(sheetChallan.Cells.Item(j, 12).DisplayText.ToString()) = "N" And Trim(sheetChallan.Cells.Item(j, 13).DisplayText.ToString()) <> "" And Trim(sheetChallan.Cells.Item(j, 14).DisplayText.ToString()) <> "" Then
                                sheetChallan.Cells.Item(j, 14).FillColor = Color.Red
                                AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Transfer Voucher No. .", sheetChallan.Cells.Item(j, 14).GetReferenceA1(), "0")
                            End If
                        ElseIf Trim(sheetChallan.Cells.Item(j, 12).DisplayText.ToString()) <> "Y" AndAlso Trim(sheetChallan.Cells.Item(j, i).DisplayText.ToString()) <> "" AndAlso AccYear >= 2011 Then
                            sheetChallan.Cells.Item(j, 14).FillColor = Color.Red
                            AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).DisplayText.ToString(), "Invalid Transfer Voucher No. .", sheetChallan.Cells.Item(j, 14).GetReferenceA1(), "0")
                        End If
                        ' This runs for both column 13 and column 14, after the column-specific
                        ' tests above.
                        CheckBankChallan(j, i)

                    Case 15 'Remark

                    Case 16 'Minorhead
                        ' An empty minor head is filled with "200" rather than being reported.
                        If UtilityFunction.DBNullToStr(sheetChallan.Cells.Item(j, 16).Value) = "" Then
                            sheetChallan.Cells.Item(j, 16).Value = "200"
                        End If
                    Case 17 'No of Deductee
                        If AccYear > 2012 And Val(j - 3) = iEndRowChallan - 3 Then
                        End If


                    Case 18 'tds As per deductee
                    Case 19, 20   'sc as per detuctee, ec as per deductee
                    Case 21 ' Interest as per deductee
                        ' Interest as per deductee is overwritten with the text of the challan
                        ' interest in column 5.
                        sheetChallan.Cells.Item(j, i).Value = sheetChallan.Cells.Item(j, 5).Value.ToString()
                    Case 22 ' Other Amount as per Deductee
                        ' When AccYear lies strictly between 2011 and 2013, the late fee in column
                        ' 7 is added to the other amount in column 6. Otherwise column 6 alone is
                        ' used. For example, 100 and 50 give 150 in the first case and 100 in the
                        ' second.
                        If AccYear > 2011 And AccYear < 2013 Then
                            sheetChallan.Cells.Item(j, i).Value = Val(sheetChallan.Cells.Item(j, 6).Value.ToString()) + Val(sheetChallan.Cells.Item(j, 7).Value.ToString())
                        Else
                            sheetChallan.Cells.Item(j, i).Value = Val(sheetChallan.Cells.Item(j, 6).Value.ToString())
                        End If
                    Case 23  'TDSAs Per Deductee
                        ' Columns 23 and 24 share the same total-deducted check.
                        checkTotalDeductedAmount(j, i)
                    Case 24 ' Total Tax Deducted as     
                        checkTotalDeductedAmount(j, i)
                    Case 25
                        ' The collection code is only checked for form 27EQ with AccYear below
                        ' 2013. A blank cell there is reported as an invalid section.
                        If FormName = "27EQ" Then
                            If AccYear < 2013 Then
                                If Trim(sheetChallan.Cells.Item(j, i).DisplayText.ToString()) <> "" Then


                                    CheckCollectionCode(j, i)
                                Else

                                    sheetChallan.Cells.Item(j, i).FillColor = Color.Red
                                    AddErrorInList("Challan Details", j + 1, sheetChallan.Cells.Item(j, i).Value.ToString(), "Invalid Section.", sheetChallan.Cells.Item(j, i).GetReferenceA1(), "0")

                                End If
                            End If
                        End If

                End Select

            Next

            ' A row reaches this point even if some of its columns logged errors, because only the
            ' serial-number check ends the method.
            iChallanInfo = iChallanInfo + 1
            drChallan = DT_ChallanDetails.NewRow
            drChallan("SerialNo") = Val(sheetChallan.Cells.Item(j, 0).DisplayText)
            ' For 27EQ the section is taken from column 25; for other forms it comes from column
            ' 1.
            If FormName = "27EQ" Then
                drChallan("section") = sheetChallan.Cells.Item(j, 25).DisplayText
            Else
                drChallan("section") = sheetChallan.Cells.Item(j, 1).DisplayText
            End If
            ' Numeric fields pass through Val, so blank or non-numeric cells are stored as 0.
            drChallan("TDSInChallan") = Val(sheetChallan.Cells.Item(j, 2).DisplayText)
            drChallan("Surcharge") = Val(sheetChallan.Cells.Item(j, 3).DisplayText)
            drChallan("EducationCess") = Val(sheetChallan.Cells.Item(j, 4).DisplayText)
            drChallan("InterestInChallan") = Val(sheetChallan.Cells.Item(j, 5).DisplayText)
            drChallan("OtherAmountInChallan") = Val(sheetChallan.Cells.Item(j, 6).DisplayText)
            drChallan("Latefee") = Val(sheetChallan.Cells.Item(j, 7).DisplayText)

            drChallan("TotalTAxDepositedInChallan") = Val(sheetChallan.Cells.Item(j, 8).DisplayText)
            ' Text fields are stored as they are displayed. Appending "" to some of them keeps the
            ' stored value a string.
            drChallan("Cheque_DDNo") = sheetChallan.Cells.Item(j, 9).DisplayText
            drChallan("BSRCode") = sheetChallan.Cells.Item(j, 10).DisplayText
            drChallan("DAteOnWhichTAxDeposited") = sheetChallan.Cells.Item(j, 11).DisplayText
            drChallan("WhetherTdsDepositedbyBookEntry") = sheetChallan.Cells.Item(j, 12).DisplayText
            drChallan("BankChallanNo") = sheetChallan.Cells.Item(j, 13).DisplayText & ""
            drChallan("TransferVoucherNo") = sheetChallan.Cells.Item(j, 14).DisplayText & ""
            drChallan("Remarks") = sheetChallan.Cells.Item(j, 15).DisplayText & ""
            drChallan("Minorhead") = sheetChallan.Cells.Item(j, 16).DisplayText & ""
            drChallan("NoOfDeductee") = Val(sheetChallan.Cells.Item(j, 17).DisplayText & "")
            drChallan("TDSAsPerDeductee") = Val(sheetChallan.Cells.Item(j, 18).DisplayText & "")
            drChallan("SurchargeAsPerDeductee") = Val(sheetChallan.Cells.Item(j, 19).DisplayText & "")
            drChallan("EducationCessAsPerDeducteeDetails") = Val(sheetChallan.Cells.Item(j, 20).DisplayText & "")
            drChallan("InterestAmount") = Val(sheetChallan.Cells.Item(j, 21).DisplayText & "")
            drChallan("OtherAmount") = Val(sheetChallan.Cells.Item(j, 22).DisplayText & "")
            drChallan("TotalTaxDeductedasPerDeductee") = Val(sheetChallan.Cells.Item(j, 23).DisplayText & "")
            drChallan("TotalTaxDepositedAsPerDeductee") = Val(sheetChallan.Cells.Item(j, 24).DisplayText & "")

            DT_ChallanDetails.Rows.Add(drChallan)

        Next
        ' AcceptChanges is only called when at least one row was added, which leaves those rows
        ' marked unchanged in the table.
        If iChallanInfo > 0 Then
            DT_ChallanDetails.AcceptChanges()
        End If

        workbook.EndUpdate()
        ' This ends the waiting display that the loop updated for each row.
        FinishWaiting()

        CreateLog("Verify_Challan Checking.. End", "Excel 26Q", "Verify_Challan")
    End Sub

End Class
