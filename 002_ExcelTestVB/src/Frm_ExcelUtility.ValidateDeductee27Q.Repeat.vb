Imports System.IO
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks every deductee row of the 27Q sheet cell by cell. Errors are coloured red and listed
    ''' through AddErrorInList. Derived cells are filled: status, reason C, flag, totals and
    ''' deposited. DT gets the tax figures of each row. Payments are summed into dlDeducteeTotal and
    ''' totals deducted into dlTotalAmountofPayment.
    ''' </summary>
    Private Sub ValidateDeductee27Q()
        ' tmpExptDeducteeSrNo is a form-level counter. This method only sets it to zero at the
        ' start of each run, before any sheet is opened, and does not read or advance it
        ' afterwards.
        tmpExptDeducteeSrNo = 0
        ' Assessmentname lives for the whole run, not for one row. The column 22 case clears it
        ' and rebuilds it from the six address columns of the current row. The cases for columns
        ' 31 and 34 to 36 read it later in the same row. The column loop runs in ascending order,
        ' so those readers see the address of the row being checked, not one left over from the
        ' row above.
        Dim Assessmentname As String = ""
        Dim SectionCodeCurrent As String = ""
        ' This holds the nature of remittance for the current row. Column 22 fills it with the raw
        ' cell text. Columns 31, 34, 35 and 36 each overwrite it before testing: in the new layout
        ' with the code GetRemittanceCode returns for column 22, and in older years with the same
        ' text again. What it holds at any moment therefore depends on which case ran last.
        Dim DeducteeNatureOfRemittanceCurrent As String = ""
        Dim DeductioDate As String = ""
        ' FinYear is AccYear plus one, kept as a Double and joined into the year-end text at
        ' column 7. For example, AccYear 2024 gives FinYear 2025 and the text "31/03/2025".
        Dim FinYear As Double = 0
        ' i and ac are declared outside the Try so the Catch can still read them. It uses them to
        ' report the row index and column index that were being processed when the exception was
        ' raised.
        Dim i As Integer = 0
        Dim ac As Integer
        ' DeducteeReference holds the PAN text of the current row. Column 19 sets it, and from
        ' AccYear 2013 column 22 sets it again. By then the PAN case, which runs earlier in the
        ' same row, has written the trimmed upper-case PAN back to the cell. The exact-text tests
        ' against the placeholder PANs at columns 19, 22, 31 and 34 to 36 therefore see the
        ' cleaned value.
        Dim DeducteeReference As String = ""

        ' Any exception raised while checking a cell goes to the Catch at the end. The Catch
        ' closes the batch update and the waiting display, then reports the row and column being
        ' processed. The remaining rows of the run are not checked.
        Try

            ' The totals are reset for each run. Some checks below also add to TotalError
            ' directly.
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0

            ' iDeducteeInfo counts the rows fully checked in this run. It is read only by the
            ' progress message at the top of each row, and it is advanced after the row's last
            ' column.
            iDeducteeInfo = 0
            sheet = workbook.Worksheets("Deductee Details")

            ' From AccYear 2026 the new sheet is read, and most columns from index 2 on sit
            ' NewSectionColno (2) places to the right. strSheetname labels every error entry.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If

            ' Every way out of the method after this call ends the update once: the premium limit
            ' exit, the stray-row path, the normal end after the row loop, and the Catch. A new
            ' exit added after this point must also call EndUpdate.
            workbook.BeginUpdate()
            ' The challan sheet is read here only to collect the serial numbers in column 0 into
            ' ChallanNoList, before any deductee row is checked.
            sheetChallan = workbook.Worksheets("Challan Details")
            ' oldBottomRowIndex is reused in three ways. First it is the challan scan limit (the
            ' data range bottom plus 100 rows). Then it is the deductee row count. Then it is the
            ' index of the last deductee row.
            Dim oldBottomRowIndex As Integer = sheetChallan.GetDataRange.BottomRowIndex + 100
            ' A new dictionary is built on every run, so serials from a previous run, or from an
            ' edited challan sheet, do not linger.
            ChallanNoList = New Dictionary(Of String, Integer)
            ' Challan rows start at index 3. The scan stops at the first blank serial in column 0,
            ' so challans after a gap are not listed. Keys are the row indices, converted to
            ' String and therefore unique. Values are the serials read with Val, and these may
            ' repeat.
            For iChallan As Integer = 3 To oldBottomRowIndex
                ' The blank test uses the display text without trimming. A serial cell holding
                ' only spaces is therefore not blank here, unlike the deductee checks, which trim
                ' first.
                If sheetChallan.Cells(iChallan, 0).DisplayText = "" Then
                    Exit For
                Else

                    ' Val reads the leading number of the serial text. "5" and "05" both give 5,
                    ' and text that does not start with a digit gives 0.
                    ChallanNoList.Add(iChallan, Val(sheetChallan.Cells(iChallan, 0).DisplayText))
                End If
            Next


            ' The data range of the deductee sheet bounds the counting loop. Its bottom row can
            ' lie well below the real data when formatting or stray values extend the range.
            Dim Rng2 As DevExpress.Spreadsheet.Range = sheet.GetDataRange
            ' From here oldBottomRowIndex is reused as the row counter, so it must start at zero
            ' before the loop adds one per data row.
            oldBottomRowIndex = 0
            Dim newBottomRowIndex1 As Integer = Rng2.BottomRowIndex
            ' Counting starts at row index 2, the third sheet row. Row indices 0 and 1 are never
            ' counted. Row 0 supplies the caption used in the section error message at column 1.
            For i = 2 To newBottomRowIndex1
                ' Counting stops at the first row where both the section and the name are blank.
                ' That row gets the cyan "End of Data" marker in column 1. Rows after such a gap
                ' are neither counted nor validated.
                If Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And
                Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "" Then
                    sheet.Cells(i, 1).SetValue("End of Data")
                    sheet.Cells(i, 1).FillColor = Color.Cyan
                    Exit For
                End If
                ' Each row with a section or a name adds one. A row with only a PAN or an amount,
                ' and both of these blank, still stops the count.
                oldBottomRowIndex = oldBottomRowIndex + 1
            Next i
            ' dlTotalNoDeductee and TotalDeducteeCount both take the counted rows, before the
            ' count is turned into the last row index.
            dlTotalNoDeductee = oldBottomRowIndex
            TotalDeducteeCount = dlTotalNoDeductee
            ' Above 50,000 rows the premium flag is read from the first line of the settings file.
            ' If that gives False, the registration module is asked. Without premium, more than
            ' 100,000 rows ends the method before any row is validated. Between the two limits
            ' validation continues, and only IsPremiumClient records the result.
            If TotalDeducteeCount > 50000 Then

                ' IsPremium starts False. Without the settings file and without a True answer from
                ' the registration module, the sheet is treated as non-premium.
                Dim IsPremium As Boolean = False
                ' The settings file is looked for in the Settings folder under the application's
                ' start-up path. When it is absent, the registration module is asked directly.
                If IO.File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") = True Then
                    ' Only the first line of the file is read, and only that line decides the
                    ' premium flag.
                    Dim r As StreamReader = New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                    ' CBool accepts True, False or a number. Any other first line throws and ends
                    ' in the Catch below.
                    IsPremium = CBool(r.ReadLine())
                End If

                If IsPremium = False Then
                    ' The last character of nQuarter, the form name and the counted rows are
                    ' passed along with the assessee name. The answer replaces IsPremium only when
                    ' the file did not already give True.
                    IsPremium = mdlregistrationcheck.PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If
                ' IsPremiumClient is assigned only when more than 50,000 rows are counted. For
                ' smaller sheets this method leaves it as it was.
                IsPremiumClient = IsPremium

                If IsPremium = False Then
                    If TotalDeducteeCount > 100000 Then
                        ' The count shown in the message is the same one compared above, so
                        ' exactly 100,000 rows passes and 100,001 rows stops here.
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        ' This closes the batch update opened before the challan scan. No waiting
                        ' dialog has been started yet.
                        workbook.EndUpdate()
                        Exit Sub
                    End If
                End If
            End If

            ' This turns the row count into the zero-based index of the last data row, because
            ' data starts at index 2. Ten rows at indices 2 to 11 give a count of 10 and a last
            ' index of 11. The value is at least 1 after this, so the DataTable below is always
            ' created.
            oldBottomRowIndex = oldBottomRowIndex + 1
            ' This method only resets IsDeducteeExcess1Lakh to False; no branch below sets it back
            ' to True.
            IsDeducteeExcess1Lakh = False
            ' A blank cell at row index 3, column 1, under a filled row index 4 is treated as a
            ' stray empty row. It is marked "Delete This Row" in red across columns 1 to 5, and no
            ' row is validated on this path.
            If Trim(sheet.Cells(3, 1).DisplayText.ToString()) = "" And
            Trim(sheet.Cells(4, 1).DisplayText.ToString()) <> "" Then
                sheet.Cells(3, 1).Value = "Delete This Row"
                For ab = 1 To 5
                    sheet.Cells(3, ab).FillColor = Color.Red
                Next
                ' This path skips the EndUpdate after the loop, so the update is closed here.
                ' StartWaiting has not run yet.
                workbook.EndUpdate()

            Else
                ' The start entry is written before any row is checked. The matching end entry is
                ' written only after the loop completes normally, so a run that ends in the Catch
                ' leaves a start entry with no end.
                CreateLog("ValidateDeductee Checking.. start", "Excel 27Q", "ValidateDeductee")
                If oldBottomRowIndex > 0 Then

                    ' A new table is built on each run and assigned to the shared DT field,
                    ' replacing the table from the previous run. Its tax columns are filled by the
                    ' cases for columns 10 to 15 and 18 of each checked row.
                    DT = New DataTable()
                    DT.Columns.Add("NoOfDeductee", GetType(Integer))
                    DT.Columns.Add("ChallanNo", GetType(String))
                    DT.Columns.Add("TDS", GetType([Decimal]))
                    DT.Columns.Add("Surcharge", GetType([Decimal]))
                    DT.Columns.Add("EducationCess", GetType([Decimal]))
                    DT.Columns.Add("InterestAmount", GetType([Decimal]))
                    DT.Columns.Add("OtherAmount", GetType([Decimal]))
                    DT.Columns.Add("TotalTaxDeducted", GetType([Decimal]))
                    DT.Columns.Add("TotalTaxDeposited", GetType([Decimal]))
                End If

                ' IsErrorShow1 starts False on every run, so the first formula cell found is
                ' prompted again each time validation is repeated.
                Dim IsErrorShow1 As Boolean = False

                ' The loop runs from the first data row to the last counted row inclusive. With
                ' ten counted rows, i runs from 2 to 11.
                For i = 2 To oldBottomRowIndex
                    ' One new DataRow is made per sheet row. Columns that no case fills for this
                    ' row stay empty when the row is added after the column loop.
                    Dim newRow As DataRow = DT.NewRow()
                    ' dlTDS is reset for each row. The deduction-date case reads the TDS from
                    ' column 10 into it to decide whether the date may stay.
                    Dim dlTDS As Double = 0.0
                    ' Despite being reset for each row, dAmtOfPayCredit is reused for two
                    ' different figures. The deduction-date case stores the rate from column 8 in
                    ' it. The reason case then overwrites it with the TDS from column 10, which
                    ' the 194LBA and 196D(1A) limits test.
                    Dim dAmtOfPayCredit As Double = 0.0

                    ' Validation ends at the first row blank in columns 0, 4 and 6. This can be
                    ' earlier than the counted end.
                    If Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And
                        Trim(sheet.Cells(i, 6).DisplayText.ToString()) = "" And
                        Trim(sheet.Cells(i, 4).DisplayText.ToString()) = "" Then
                        Exit For
                    End If

                    ' The current figure is the number of rows already checked, because
                    ' iDeducteeInfo is incremented after each row. The total shown is the last
                    ' index minus 1, which is the row count.
                    StartWaiting("Verifing Deductee - Total Row Is:" & oldBottomRowIndex - 1 & " Current Row Is:" & iDeducteeInfo)
                    ' Each ac is a sheet column index. The Case labels add NewSectionColno, so the
                    ' same field is found two columns to the right in the new layout. Because
                    ' columns run in ascending order, a case can rely on values written by lower
                    ' cases of the same row, such as the cleaned PAN or the recomputed totals. It
                    ' sees only the previous content of higher columns, however.
                    For ac = 0 To 44

                        ' Only the first matching label runs for each ac. In the new layout, ac
                        ' values 2 and 3 match no label and are skipped; other cases read column 2
                        ' directly.
                        Select Case ac
                            Case 0
                                ' Cells whose case resets the fill to white show only this run's
                                ' result. Columns whose case sets no white keep any red from an
                                ' earlier run.
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' Only empty text counts as a missing section. Its format and
                                ' known values are left to CheckSectionDeductee27Q.
                                If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    ' AddErrorInList receives the sheet name, the 1-based row
                                    ' number the user sees (i + 1), the cell's shown text, the
                                    ' message, the A1 address from GetReferenceA1 and "0". Every
                                    ' error entry in this method uses the same pattern.
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Section.", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                Else
                                    ' CheckSectionDeductee27Q receives the row and column. Nothing
                                    ' is done here with any result, so it reports its own
                                    ' findings.
                                    CheckSectionDeductee27Q(i, ac)

                                End If
                                ' The trimmed upper-case section is written back after the checks.
                                ' The validators above see the raw text; later columns of this row
                                ' read the cleaned value.
                                sheet.Cells(i, ac).SetValue(Trim(sheet.Cells(i, ac).DisplayText.ToString()).ToUpper())

                            Case 1
                                ' Case 1 is not shifted by NewSectionColno, so sheet column 1 is
                                ' handled here in both layouts. The three branches split only by
                                ' AccYear.
                                If AccYear >= 2026 Then

                                    ' In the new layout the section in column 0 is checked by the
                                    ' 2025 helper, and its error is listed against column 1. The
                                    ' status is written to column 1 + NewSectionColno, and
                                    ' CheckPartyStatus is always given column 3.
                                    If Not GetNewSection2025_Form27Q(i, sheet.Cells(i, 0).DisplayText) Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid " & sheet.Cells(0, ac).DisplayText.ToString(), (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If

                                    ' Column 1 runs before the PAN case cleans the PAN cell, so
                                    ' the PAN is upper-cased here but not trimmed. A placeholder
                                    ' typed with a surrounding space is not recognised in this
                                    ' case and is passed to CheckPartyStatus instead.
                                    Dim dbstatus As String = UCase(DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText))
                                    Dim remstatus As String = ""
                                    ' A placeholder PAN gets status "10" only when the status cell
                                    ' is blank, so a status already entered is kept. For any other
                                    ' PAN, CheckPartyStatus decides. An "Invalid" or empty result
                                    ' leaves the cell as typed.
                                    If (dbstatus = "PANNOTAVBL") Or (dbstatus = "PANAPPLIED") Or (dbstatus = "PANINVALID") Then
                                        remstatus = "10"

                                        If DBNullToStr(sheet.Cells(i, 1 + NewSectionColno).DisplayText).Trim() = "" Then
                                            sheet.Cells(i, 1 + NewSectionColno).Value = remstatus
                                        End If
                                    Else
                                        remstatus = CheckPartyStatus(i, 3, dbstatus)
                                        If remstatus <> "Invalid" And remstatus <> "" Then
                                            sheet.Cells(i, 1 + NewSectionColno).Value = remstatus
                                        End If
                                    End If
                                ElseIf AccYear >= 2023 Then

                                    ' From AccYear 2023 to 2025 the same PAN rule applies as in
                                    ' the new layout, but without the section check. Here the
                                    ' status is written into column 1 itself, and CheckPartyStatus
                                    ' is given this column.
                                    Dim uiStr As String = UCase(DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText))
                                    Dim uistrTitle As String = ""
                                    If (uiStr = "PANNOTAVBL") Or (uiStr = "PANAPPLIED") Or (uiStr = "PANINVALID") Then
                                        uistrTitle = "10"

                                        If DBNullToStr(sheet.Cells(i, ac).DisplayText).Trim() = "" Then
                                            sheet.Cells(i, ac).Value = uistrTitle
                                        End If
                                    Else
                                        uistrTitle = CheckPartyStatus(i, ac, uiStr)
                                        If uistrTitle <> "Invalid" And uistrTitle <> "" Then
                                            sheet.Cells(i, ac).Value = uistrTitle
                                        End If
                                    End If

                                Else
                                    ' Before AccYear 2023 the code column is validated by
                                    ' CheckDeducteeCode instead of being derived from the PAN
                                    ' column.
                                    CheckDeducteeCode(i, ac)
                                End If

                            Case 2 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' Both PAN checks can fire for the same cell, so an overlong PAN
                                ' is listed twice. The trimmed upper-case value is written after
                                ' the checks.
                                If Len(UCase(sheet.Cells(i, ac).DisplayText)) > 10 Then
                                    ' The length is measured before trimming, so a leading or
                                    ' trailing space counts toward the 10-character limit even
                                    ' though the value written back afterwards is trimmed.
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid PAN - PAN is more than 10 digit", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                                ' IsValidPAN receives upper-case but untrimmed text, so its result
                                ' on padded input depends on how it treats spaces.
                                If IsValidPAN(UCase(DBNullToStr(sheet.Cells(i, ac).DisplayText))) = False Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid PAN", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                                ' From this point in the row the PAN cell holds trimmed upper-case
                                ' text. The later cases that compare DeducteeReference or read
                                ' column 2 plus the offset see this cleaned value.
                                sheet.Cells(i, ac).SetValue(Trim(sheet.Cells(i, ac).DisplayText.ToString()).ToUpper())


                            Case 3 + NewSectionColno
                                ' The PAN reference has only a length limit of 10 characters.
                                ' Blank is accepted.
                                If DBNullToStr(sheet.Cells(i, ac).DisplayText).Length > 10 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid PAN Ref", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If

                            Case 4 + NewSectionColno
                                ' A missing name is the only content rule for this column. No
                                ' length or character limit is applied here.
                                If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Deductee Name", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                                ' Only the first formula found in the whole sheet is reported.
                                ' With MessageBoxButtons.OK the dialog can only return OK, never 7
                                ' (No), so the Else branch always runs: the cell turns red, an
                                ' error is listed and IsErrorShow1 becomes True. IsErrorShow1 is
                                ' declared outside the row loop and is reset only in the branch
                                ' that needs a 7, so every later formula cell is neither prompted
                                ' nor flagged.
                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False

                                        Exit For
                                    Else
                                        IsErrorShow1 = True

                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Deductee Name, Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                            Case 5 + NewSectionColno
                                If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount of payment/ credit", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                                ' Negative amounts are neither added to dlDeducteeTotal nor
                                ' flagged here. A blank amount adds nothing and is reported by
                                ' both checks, giving two entries.
                                If (DBNullTodouble(sheet.Cells(i, ac).DisplayText) >= 0) Then
                                    dlDeducteeTotal = dlDeducteeTotal + DBNullTodouble(sheet.Cells(i, ac).DisplayText)
                                End If
                                ' Val reads leading digits only. "0.00" and text such as "abc"
                                ' give 0 and are flagged, while display text such as "1,500" gives
                                ' 1, not zero, and passes this test.
                                If Val(DBNullToStr(sheet.Cells(i, ac).DisplayText)) = 0 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount of payment/ credit", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True

                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount of payment/ credit , Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                            Case 6 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' Only a non-blank date reaches IsValidDate, so one cell lists at
                                ' most one of these two date errors.
                                If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Date on which amount paid / credited", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                ElseIf IsValidDate(DBNullToStr(sheet.Cells(i, ac).DisplayText)) = False Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Date on which amount paid / credited", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If

                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True

                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Date on which amount paid / credited, Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If
                            Case 7 + NewSectionColno

                                ' DeductioDate is the year-end built from AccYear + 1. It is
                                ' declared outside the row loop, so once set it carries into later
                                ' rows.
                                If DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText) <> "" Then
                                    ' The year-end text is rebuilt only for rows with a deduction
                                    ' date in column 14. For example, AccYear 2024 gives
                                    ' "31/03/2025", which the flag test below compares with that
                                    ' date.
                                    FinYear = Val(AccYear) + 1
                                    DeductioDate = "31/03/" & FinYear
                                End If
                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        ' In this column the prompt only sets IsErrorShow1.
                                        ' Neither the fill nor the error list is changed, so later
                                        ' formula cells in the run are not prompted.
                                        IsErrorShow1 = True

                                    End If

                                End If

                                ' A blank flag is filled only when a year-end date is known. It
                                ' gets "Y" only when the deduction date equals that year-end and
                                ' AccYear is before 2010; every other case gets "N".
                                If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" And DeductioDate <> "" And DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText) <> "" Then

                                    ' Both sides are parsed by CDate with the current culture. A
                                    ' deduction date of "31/03/2025" matches the year-end text
                                    ' built from AccYear 2024, while "30/03/2025" does not and
                                    ' gets "N".
                                    If CDate(DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) = CDate(DeductioDate) Then
                                        ' A matching year-end date produces "Y" only for AccYear
                                        ' before 2010. From AccYear 2010 on, a blank flag is
                                        ' always filled with "N".
                                        If AccYear < 2010 Then
                                            sheet.Cells(i, ac).Value = "Y"
                                        Else
                                            sheet.Cells(i, ac).Value = "N"
                                        End If

                                    Else
                                        sheet.Cells(i, ac).Value = "N"
                                    End If
                                End If

                            Case 8 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' strSection holds the upper-case reason from column 19, not a
                                ' section code. The higher-rate test below compares it with "J".
                                Dim strSection As String = UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText)
                                ' strDeduceeCode holds the section text from column 0, already
                                ' cleaned by case 0 of this row. The exemption list for the
                                ' higher-rate test compares it.
                                Dim strDeduceeCode As String = DBNullToStr(sheet.Cells(i, 0).DisplayText)
                                Dim strDeduceePanNo As String = DBNullToStr(sheet.Cells(i, ac).DisplayText)
                                ' Columns 22, 34 and 35 plus the offset, read here, are three of
                                ' the four values that must all be filled for a placeholder PAN to
                                ' escape the minimum rate test.
                                Dim strDeduceeHigherCode As String = DBNullToStr(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                Dim strDeduceeTDSTitle As String = DBNullToStr(sheet.Cells(i, 34 + NewSectionColno).DisplayText)
                                Dim remitCode As String = DBNullToStr(sheet.Cells(i, 35 + NewSectionColno).DisplayText)
                                Dim dbReasondsStatus As String = ""

                                ' dbReasondsStatus joins this row's address columns 25 to 30;
                                ' all of them blank leaves only spaces, which Trim empties.
                                dbReasondsStatus = Trim(DBNullToStr(sheet.Cells(i, 25 + NewSectionColno).DisplayText)) & " " & DBNullToStr(sheet.Cells(i, 26 + NewSectionColno).DisplayText).ToUpper()
                                dbReasondsStatus = Trim(dbReasondsStatus) & " " & UCase(DBNullToStr(sheet.Cells(i, 27 + NewSectionColno).DisplayText))
                                dbReasondsStatus = Trim(dbReasondsStatus) & " " & UCase(DBNullToStr(sheet.Cells(i, 28 + NewSectionColno).DisplayText))
                                dbReasondsStatus = Trim(dbReasondsStatus) & " " & UCase(DBNullToStr(sheet.Cells(i, 29 + NewSectionColno).DisplayText))
                                dbReasondsStatus = Trim(dbReasondsStatus) & " " & UCase(DBNullToStr(sheet.Cells(i, 30 + NewSectionColno).DisplayText))

                                ' CheckRateAmount runs before the rules below, so one rate cell
                                ' can collect its entries as well as any added by the placeholder,
                                ' zero-rate, higher-rate and formula tests that follow.
                                CheckRateAmount(i, ac)
                                If AccYear > 2009 Then
                                    ' With a placeholder PAN, a rate below 20 is an error unless
                                    ' strDeduceeHigherCode, strDeduceeTDSTitle, remitCode and the
                                    ' address are all filled.
                                    If UCase(DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)) = "PANNOTAVBL" Or UCase(DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)) = "PANINVALID" Or UCase(DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)) = "PANAPPLIED" Then
                                        Dim strSCestatus As String = DBNullToStr(sheet.Cells(i, 0).DisplayText).ToString()
                                        If strSCestatus = "194LC" Then
                                        End If
                                        If Not (strDeduceeHigherCode <> "" And strDeduceeTDSTitle <> "" And remitCode <> "" And Trim(dbReasondsStatus) <> "") Then
                                            ' The limit is strict, so with a placeholder PAN a
                                            ' rate of 19.99 is flagged and a rate of 20 passes.
                                            If DBNullTodouble(sheet.Cells(i, ac).DisplayText) < 20.0 Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Rate", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")


                                            End If
                                        End If
                                    End If
                                End If

                                ' A zero rate is an error only when column 15 holds a positive
                                ' figure. Column 15 is rebuilt later in this same row, so this
                                ' test sees the value as it stood before, which was typed or
                                ' written by an earlier run.
                                If (Val(DBNullToStr(sheet.Cells(i, ac).DisplayText)) = 0.0) Then
                                    If (Val(sheet.Cells(i, 15 + NewSectionColno).DisplayText.ToString()) > 0) Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Rate", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If
                                If AccYear >= 2021 Then
                                    ' These sections are exempt from the higher-deduction rate
                                    ' check.
                                    If strDeduceeCode <> "192A" And strDeduceeCode <> "194N" And strDeduceeCode <> "194LBC" And strDeduceeCode <> "194B" And strDeduceeCode <> "194BB" And strDeduceeCode <> "194NF" Then
                                        Dim tdsRate As Double = GetHigherTDSRate27Q(sheet.Cells(i, 0).DisplayText.Trim(), Val(sheet.Cells(i, ac).DisplayText.Trim()))
                                        ' The helper's rate has a floor of 5. A helper result of 2
                                        ' still requires a rate of at least 5.
                                        If tdsRate < 5 Then
                                            tdsRate = 5
                                        End If
                                        ' IsDate is tested first, so a blank or unparsable
                                        ' payment date skips this check instead of throwing.
                                        ' The date literal is parsed with the current
                                        ' culture, which assumes a day-first format.
                                        If (IsDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) AndAlso CDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/07/2021") And strSection.ToUpper() = "J" And Val(sheet.Cells(i, ac).DisplayText.Trim()) < tdsRate) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Higher deduction rate", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    End If
                                End If

                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True

                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Rate, Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If

                                End If

                            Case 9 + NewSectionColno
                                ' CurrentVal is a shared field that each case refills for its own
                                ' use. Here it holds the grossing-up indicator. At column 19 it
                                ' holds the reason code, and at columns 38 and 39 the reason
                                ' again.
                                CurrentVal = ""

                                CurrentVal = DBNullToStr(sheet.Cells(i, ac).DisplayText)
                                ' Only an exact upper-case Y or N passes after trimming. Lower
                                ' case and blank are listed as errors.
                                If (Trim(CurrentVal) = "Y" Or Trim(CurrentVal) = "N") Then
                                Else
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Grossing up Indicator", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                            Case 10 + NewSectionColno
                                ' CheckAmount runs first on the TDS cell. The two-decimal and
                                ' formula tests below can add further entries for the same cell.
                                CheckAmount(i, ac)
                                ' The TDS figure is stored in the DataTable before its decimal
                                ' check, so a flagged value is still recorded.
                                newRow.Item("TDS") = DBNullTodecimal(sheet.Cells(i, ac).DisplayText)

                                If InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".") > 0 Then
                                    ' InStr gives the 1-based position of the dot. More than two
                                    ' digits after it makes the length minus 2 exceed that
                                    ' position. Example: "12.345" gives 6 − 2 = 4 > 3 and is
                                    ' flagged; "12.34" gives 5 − 2 = 3 and is accepted.
                                    If (Len(sheet.Cells(i, ac).Value.ToString()) - 2) > (InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".")) Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        ' This check, like the one on total deducted, adds to
                                        ' TotalError directly as well as listing the error.
                                        TotalError = TotalError + 1
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).Value.ToString()), "Invalid TDS,allowed only 2 decimal", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If

                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid TDS, Formula is not allowed ", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If
                            Case 11 + NewSectionColno
                                CheckAmount(i, ac)
                                If InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".") > 0 Then
                                    ' Unlike the TDS test, which measures Value.ToString, this one
                                    ' measures the display text on both sides. A cell formatted to
                                    ' show two decimals therefore passes even if its stored number
                                    ' has more.
                                    If (Len(sheet.Cells(i, ac).DisplayText.ToString()) - 2) > (InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".")) Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Surcharge", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If

                                ' The surcharge is stored in the DataTable after its decimal
                                ' check, whether or not the cell was flagged.
                                newRow.Item("Surcharge") = DBNullTodecimal(sheet.Cells(i, ac).DisplayText)

                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Surcharge, Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If
                            Case 12 + NewSectionColno
                                ' The cess follows the surcharge rules: CheckAmount, a two-decimal
                                ' test on the display text, then storage in DT and the formula
                                ' test.
                                CheckAmount(i, ac)
                                If InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".") > 0 Then
                                    If (Len(sheet.Cells(i, ac).DisplayText.ToString()) - 2) > (InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".")) Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Education Cess", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If

                                newRow.Item("EducationCess") = DBNullTodecimal(sheet.Cells(i, ac).DisplayText)
                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Education Cess, Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                            Case 13 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' Total deducted is always overwritten with TDS + surcharge +
                                ' cess, for example 1000 + 0 + 40 = 1040. Anything typed in this
                                ' column is discarded before the checks below run.
                                sheet.Cells(i, ac).SetValue(DBNullTodecimal(sheet.Cells(i, 10 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(i, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(i, 12 + NewSectionColno).DisplayText))
                                ' This accumulates the recomputed total deducted of each row, not
                                ' the amount of payment.
                                dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells(i, ac).DisplayText.ToString())
                                ' CheckAmount and checkDedAmtValidation receive the recomputed
                                ' total, not the value the user typed, because the cell was
                                ' overwritten just above.
                                CheckAmount(i, ac)
                                checkDedAmtValidation(i, ac)
                                If Val(DBNullToStr(sheet.Cells(i, ac).DisplayText)) = 0 Then
                                    If Val(sheet.Cells(i, 10).DisplayText.ToString()) > 0.0 Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If
                                If InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".") > 0 Then
                                    ' The cell was just written as the decimal sum of TDS,
                                    ' surcharge and cess, so any third decimal found here comes
                                    ' from those three parts.
                                    If (Len(sheet.Cells(i, ac).Value.ToString()) - 2) > (InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".")) Then
                                        TotalError = TotalError + 1
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).Value.ToString()), "Invalid Total Amount of tax deducted,allowed only 2 decimal", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If
                                ' The recomputed total, not any typed figure, is what DT receives
                                ' for this row.
                                newRow.Item("TotalTaxDeducted") = DBNullTodecimal(sheet.Cells(i, ac).DisplayText)

                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False

                                        Exit For
                                    Else
                                        IsErrorShow1 = True
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted, Formula is not allowed ", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                                Dim tdsAmountRate2 As Double = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText)
                                Dim tdsAmount2 As Double = Val(sheet.Cells(i, 5 + NewSectionColno).DisplayText)
                                Dim tdsActAmount2 As Double = 0

                                ' The floor is Math.Round(amount × rate / 100, 0) − 1, one unit
                                ' below the rounded tax. Example: 25000 at 10 gives 2500 − 1 =
                                ' 2499, so 2499 passes and 2498 is flagged. Math.Round rounds
                                ' halves to even: 125 at 10 gives 12.5, then 12, then 11.
                                tdsActAmount2 = Math.Round((tdsAmount2 * tdsAmountRate2) / 100, 0) - 1
                                ' Only the first failing branch lists an error. Example: amount
                                ' 25000 at rate 10 with 0 deducted hits the second branch. The
                                ' same row with 2000 deducted passes both and is caught by the
                                ' floor of 2499.
                                If Val(tdsAmountRate2) = 0 And Val(sheet.Cells(i, ac).DisplayText) > 0 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                ElseIf Val(tdsAmountRate2) > 0 And Val(sheet.Cells(i, ac).DisplayText) = 0 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                ElseIf Val(sheet.Cells(i, ac).DisplayText) < tdsActAmount2 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                End If
                            Case 14 + NewSectionColno
                                ' Both figures are read with Val, so blank or non-numeric text
                                ' counts as zero and causes the date to be cleared.
                                dlTDS = Val(sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString())
                                ' dAmtOfPayCredit holds the rate from column 8 here. If the rate
                                ' or the TDS is zero, the deduction date is cleared.
                                dAmtOfPayCredit = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString())

                                If dAmtOfPayCredit = 0 Or dlTDS = 0 Then
                                    ' Clearing here happens before any test, so a date typed on a
                                    ' row without TDS or without a rate is removed silently unless
                                    ' the next test reports it.
                                    sheet.Cells(i, ac).SetValue("")
                                End If
                                ' Val reads only leading digits, so a date such as 15/06/… gives
                                ' 15. Zero means the cell is blank or does not start with a digit.
                                ' The clearing above runs first, so a row with TDS but a zero rate
                                ' has its date cleared and then reported as missing.
                                If Val(sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString()) > 0 And Val(sheet.Cells(i, ac).DisplayText.ToString()) = 0 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Date on which tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                ElseIf Val(sheet.Cells(i, ac).DisplayText.ToString()) = 0 Then
                                    ' This branch is reached when there is no TDS, so a date that
                                    ' Val reads as zero, such as text starting with a letter, is
                                    ' blanked without an error.
                                    sheet.Cells(i, ac).SetValue("")
                                ElseIf Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) = 0 Then
                                    sheet.Cells(i, ac).SetValue("")
                                Else
                                    ' Only a date with both TDS and rate present reaches the
                                    ' quarter check.
                                    CheckQuarterDate(i, ac)
                                End If
                                Dim strDeducteeChallanQD As String = sheet.Cells(i, ac).DisplayText.ToString()
                                If strDeducteeChallanQD <> "" Then
                                End If
                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Date on which tax deducted, Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                            Case 15 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' Deposited is rebuilt from the same three columns as total
                                ' deducted, so after this pass both columns hold the same figure.
                                sheet.Cells(i, ac).SetValue(DBNullTodecimal(sheet.Cells(i, 10 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(i, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(i, 12 + NewSectionColno).DisplayText))
                                ' CheckAmount and checkDepositAmtValidation receive the rebuilt
                                ' deposited figure, because the cell was overwritten just above.
                                CheckAmount(i, ac)
                                checkDepositAmtValidation(i, ac)
                                If InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".") > 0 Then
                                    If (Len(sheet.Cells(i, ac).DisplayText.ToString()) - 2) > (InStr(sheet.Cells(i, ac).DisplayText.ToString(), ".")) Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total tax deposited", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If

                                ' DT receives the rebuilt deposited figure, which equals the
                                ' recomputed total deducted stored for the same row.
                                newRow.Item("TotalTaxDeposited") = DBNullTodecimal(sheet.Cells(i, ac).DisplayText)

                                If Strings.Left(sheet.Cells(i, ac).Formula.ToString, 1) = "=" And IsErrorShow1 = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total tax deposited. Formula is not allowed ", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                                Dim tBSBRate As Double = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText)
                                Dim rentAmt As Double = Val(sheet.Cells(i, 5 + NewSectionColno).DisplayText)
                                Dim tdsTotalAmount As Double = 0

                                ' This is the same floor as for total deducted: round(rentAmt ×
                                ' tBSBRate / 100) − 1, with the same three failure cases. The
                                ' messages refer to tax deducted.
                                tdsTotalAmount = Math.Round((rentAmt * tBSBRate) / 100, 0) - 1
                                If Val(tBSBRate) = 0 And Val(sheet.Cells(i, ac).DisplayText) > 0 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                ElseIf Val(tBSBRate) > 0 And Val(sheet.Cells(i, ac).DisplayText) = 0 Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                ElseIf Val(sheet.Cells(i, ac).DisplayText) < tdsTotalAmount Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Total Amount of tax deducted", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                End If

                            Case 16 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' Blank-or-valid rules for the bank code live in checkBankCode,
                                ' which sees the white reset first.
                                checkBankCode(i, ac)

                            Case 17 + NewSectionColno

                            Case 18 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' SetZeroForNillChallan runs before the lookup, so the lookup sees
                                ' its result. One cell can log up to three entries: an unknown
                                ' serial, a blank serial with tax deducted, and a zero serial with
                                ' a positive rate.
                                SetZeroForNillChallan(i, ac)
                                If IsChallanNoAvailable(i, ac) = False Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Challan Serial No. (as per Challan detail)", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                End If
                                If Val(sheet.Cells(i, 13 + NewSectionColno).DisplayText) > 0.0 And DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                    sheet.Cells(i, ac).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Challan Serial No. (as per Challan detail)", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                End If
                                If Val(DBNullToStr(sheet.Cells(i, ac).DisplayText)) = 0 Then
                                    If Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) > 0.0 Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Challan Serial No. (as per Challan detail)", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                End If
                                ' The serial is stored as its Val number in a String column, so
                                ' "05" is stored as "5".
                                newRow.Item("ChallanNo") = Val(DBNullToStr(sheet.Cells(i, ac).DisplayText))

                            Case 19 + NewSectionColno
                                sheet.Cells(i, ac).FillColor = Color.White
                                ' From here dAmtOfPayCredit holds the TDS from column 10. The
                                ' 194LBA and 196D(1A) limits below compare against this figure,
                                ' not the rate.
                                dAmtOfPayCredit = Val(sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString())
                                ' The section is trimmed and upper-cased for the exact comparisons
                                ' with codes such as "194N", "194NF" and "196D" below.
                                Dim strSectioncode2 As String = DBNullToStr(sheet.Cells(i, 0).DisplayText).Trim.ToUpper()
                                ' The PAN is read after the PAN case of this row has trimmed and
                                ' upper-cased it, so the placeholder tests below see clean text.
                                DeducteeReference = DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)
                                ' The reason is upper-cased but not trimmed, so a reason typed
                                ' with a space beside it does not equal any letter tested below.
                                CurrentVal = UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText))

                                ' In the new layout the reason code is matched against the code in
                                ' column 2, read without the offset. Each letter allows only the
                                ' codes listed for it. Any other value falls to the last branch,
                                ' which flags only a blank reason whose rate fails
                                ' CheckNewTDSRate26QBefore14May20; other letters pass.
                                If AccYear >= 2026 Then
                                    Dim sRem As String = ""
                                    ' sRem is the raw display text of column 2, read without
                                    ' trimming. A value with a surrounding space matches none of
                                    ' the lists below.
                                    sRem = sheet.Cells(i, 2).DisplayText

                                    If CurrentVal = "A" Or CurrentVal = "C" Then
                                        ' Contains on a String array is an exact whole-text
                                        ' comparison, so "1004" matches but "1004 " or "01004" do
                                        ' not.
                                        Dim a26aList As String() = {"1004", "1039", "1040", "1041", "1042", "1043", "1044", "1045", "1046", "1047", "1048", "1049", "1050", "1051", "1052", "1053", "1054", "1055", "1056", "1057", "1058", "1060", "1062", "1063", "1064", "1065", "1066", "1067"}

                                        If Not a26aList.Contains(sRem) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")

                                        End If

                                    ElseIf CurrentVal = "G" Then
                                        Dim gList As String() = {"1057"}

                                        If Not gList.Contains(sRem) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")

                                        End If

                                    ElseIf CurrentVal = "H" Then
                                        Dim hList As String() = {"1056"}

                                        If Not hList.Contains(sRem) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")

                                        End If

                                    ElseIf CurrentVal = "I" Then
                                        Dim iList As String() = {"1055"}

                                        If Not iList.Contains(sRem) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")

                                        End If

                                    ElseIf CurrentVal = "N" Then
                                        Dim nList As String() = {"1064", "1065"}

                                        If Not nList.Contains(sRem) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")

                                        End If

                                    ElseIf CurrentVal = "O" Then
                                        If sRem <> "1046" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")
                                        End If

                                    ElseIf CurrentVal = "Y" Then
                                        Dim yList As String() = {"1004", "1058", "1059", "1062", "1063", "1066", "1067"}

                                        If Not yList.Contains(sRem) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")

                                        End If

                                    ElseIf CurrentVal = "Z" Then
                                        If sRem <> "1057" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, ac).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, ac).GetReferenceA1().ToString(), "0")
                                        End If

                                    Else
                                        ' A blank reason is flagged only when
                                        ' CheckNewTDSRate26QBefore14May20 rejects the section and
                                        ' rate pair. A blank reason with an accepted rate passes.
                                        If Not CheckNewTDSRate26QBefore14May20(sheet.Cells(i, 0).DisplayText.ToString(), sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) And CurrentVal = "" And sheet.Cells(i, 19 + NewSectionColno).DisplayText.ToString.Trim = "" Then
                                            sheet.Cells(i, 19 + NewSectionColno).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                        End If
                                    End If

                                Else

                                    ' This applies to 194N with zero TDS, zero in column 20 and no
                                    ' bank code. Before the cutoff date, reason N is refused; from
                                    ' the cutoff on, N is required. The literal date is parsed
                                    ' with the current culture.
                                    If DBNullTodouble(sheet.Cells(i, 10 + NewSectionColno).DisplayText) = 0 And Val(DBNullTodouble(sheet.Cells(i, 20 + NewSectionColno).DisplayText)) = 0 And Trim(sheet.Cells(i, 16 + NewSectionColno).DisplayText.ToString()) = "" Then
                                        If strSectioncode2 = "194N" Then
                                            ' With the non-short-circuit And, CDate runs even when
                                            ' the reason test is already false. For a 194N row
                                            ' that meets the outer test, a blank or non-date
                                            ' payment date throws, and the Catch ends the run.
                                            If CurrentVal = "N" And CDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) < CDate("01/09/2019") Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/09/2019") Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        End If
                                    End If

                                    If AccYear >= 2020 Then
                                        ' From AccYear 2020, these sections need reason O, A, G or
                                        ' Z when column 10 falls below the stated figure; 196D(1A)
                                        ' needs H or A. Example: 194LBA-B with 7 in column 10
                                        ' needs one of those reasons.
                                        If strSectioncode2 = "194LBA-A" And Val(dAmtOfPayCredit) < 3.75 Then
                                            If CurrentVal <> "O" And CurrentVal <> "A" And CurrentVal <> "G" And CurrentVal <> "Z" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        ElseIf strSectioncode2 = "194LBA-B" And Val(dAmtOfPayCredit) < 7.5 Then
                                            If CurrentVal <> "O" And CurrentVal <> "A" And CurrentVal <> "G" And CurrentVal <> "Z" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        ElseIf strSectioncode2 = "194LBA-C" And Val(dAmtOfPayCredit) < 22.5 Then
                                            If CurrentVal <> "O" And CurrentVal <> "A" And CurrentVal <> "G" And CurrentVal <> "Z" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        ElseIf strSectioncode2 = "196D(1A)" And Val(dAmtOfPayCredit) < 10 Then
                                            If CurrentVal <> "H" And CurrentVal <> "A" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If

                                        End If
                                    End If

                                    If AccYear >= 2021 Then
                                        Dim tdsrate As Double = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.Trim())
                                        If strSectioncode2 = "196D" Then
                                            ' This applies to 196D from the cutoff date with no
                                            ' ITD/DTAA flag in column 21. A zero rate needs reason
                                            ' B or I. A rate above 0 and below 20 needs reason A.
                                            If CDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper() <> "B" And CurrentVal.ToUpper() <> "I" And tdsrate = 0 And sheet.Cells(i, 21 + NewSectionColno).DisplayText.Trim = "" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            ElseIf CDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper() <> "A" And tdsrate > 0 And tdsrate < 20 And sheet.Cells(i, 21 + NewSectionColno).DisplayText.Trim = "" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        End If
                                    End If

                                    ' This applies to 194NF with zero rate, zero challan serial
                                    ' and no bank code. Before the cutoff date, reason M is
                                    ' refused; from the cutoff on, M is required.
                                    If DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 0 And Val(DBNullTodouble(sheet.Cells(i, 18 + NewSectionColno).DisplayText)) = 0 And Trim(sheet.Cells(i, 16 + NewSectionColno).DisplayText.ToString()) = "" Then
                                        ' The outer test reads the rate and the challan serial as
                                        ' numbers, so a blank challan serial counts as zero here.
                                        If strSectioncode2 = "194NF" Then
                                            If CurrentVal = "M" And CDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) < CDate("01/07/2020") Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(DBNullToStr(sheet.Cells(i, 6).DisplayText)) >= CDate("01/07/2020") Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        End If
                                    End If

                                    ' With a placeholder PAN a blank reason is filled with C;
                                    ' before AccYear 2017 this happens only when the rate exceeds
                                    ' 19. Any other entered letter is an error. CurrentVal was
                                    ' read before the fill, so the C written here is not checked
                                    ' again in this pass.
                                    If AccYear < 2017 Then
                                        If DeducteeReference = "PANNOTAVBL" Or DeducteeReference = "PANINVALID" Or DeducteeReference = "PANAPPLIED" Then
                                            ' Before AccYear 2017 the fill needs a rate above 19,
                                            ' so a placeholder PAN at rate 20 gets "C" and one at
                                            ' rate 19 keeps a blank reason.
                                            If DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) > 19 Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, ac).SetValue("C")
                                                End If
                                            End If
                                            ' This tests the value read before the fill, so a "C"
                                            ' written just above is not checked. Any other letter
                                            ' entered for a placeholder PAN is an error.
                                            If CurrentVal <> "" Then
                                                If CurrentVal <> "C" Then
                                                    sheet.Cells(i, ac).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                End If
                                            End If
                                        Else
                                            ' For other PANs, blank is accepted. The set of
                                            ' allowed letters widens after AccYear 2016.
                                            If CurrentVal <> "" Then
                                                ' Before AccYear 2017, a PAN that is not a
                                                ' placeholder may carry only A, B, D or G as its
                                                ' reason.
                                                If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "D" And CurrentVal <> "G" Then
                                                    sheet.Cells(i, ac).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                End If
                                            End If
                                        End If
                                    ElseIf AccYear > 2016 Then

                                        If DeducteeReference = "PANNOTAVBL" Or DeducteeReference = "PANINVALID" Or DeducteeReference = "PANAPPLIED" Then
                                            ' From AccYear 2017 a blank reason for a placeholder
                                            ' PAN is filled with "C" at any rate.
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, ac).SetValue("C")
                                            End If
                                            If CurrentVal <> "" Then
                                                If CurrentVal <> "C" Then
                                                    sheet.Cells(i, ac).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                End If
                                            End If
                                        Else
                                            If CurrentVal <> "" Then
                                                ' From AccYear 2017, a PAN that is not a placeholder
                                                ' may carry A, B, D, G, M, N, O, I, H or J. Blank is
                                                ' still accepted.
                                                If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "D" And CurrentVal <> "G" And CurrentVal <> "M" And CurrentVal <> "N" And CurrentVal <> "O" And CurrentVal <> "I" And CurrentVal <> "H" And CurrentVal <> "J" Then
                                                    sheet.Cells(i, ac).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                End If
                                            End If

                                        End If
                                    End If

                                    ' Only rows that still have a deduction date reach the
                                    ' rate-and-reason test. A row whose date was cleared in the
                                    ' column 14 case skips it.
                                    If sheet.Cells(i, 14 + NewSectionColno).DisplayText.ToString() <> "" Then
                                        If strSectioncode2 = "194NF" Then
                                        Else
                                            ' Inside the date window the rate must satisfy
                                            ' CheckNewTDSRate26Q unless a reason is given. Outside
                                            ' the window, CheckNewTDSRate26QBefore14May20 applies
                                            ' instead. 194NF skips both checks.
                                            If CDate(DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And CDate(DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) < CDate("01/04/2021") Then
                                                ' Inside the window a blank reason is an error when
                                                ' CheckNewTDSRate26Q rejects the section and rate.
                                                ' The fill is applied to column 19 plus the offset,
                                                ' while the error is listed against the current
                                                ' column.
                                                If CheckNewTDSRate26Q(sheet.Cells(i, 0).DisplayText.ToString(), sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) = False And CurrentVal = "" Then
                                                    sheet.Cells(i, 19 + NewSectionColno).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                End If
                                            ElseIf Not CheckNewTDSRate26QBefore14May20(sheet.Cells(i, 0).DisplayText.ToString(), sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) And CurrentVal = "" And sheet.Cells(i, 19 + NewSectionColno).DisplayText.ToString.Trim = "" Then
                                                sheet.Cells(i, 19 + NewSectionColno).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Reason for Lower / Higher Deduction", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        End If
                                    End If
                                End If

                            ' Column 30 + NewSectionColno is left out of this list, so it gets no
                            ' formula check and no white reset.
                            Case 20 + NewSectionColno, 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, 25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, 29 + NewSectionColno, 31 + NewSectionColno, 32 + NewSectionColno, 33 + NewSectionColno, 34 + NewSectionColno, 35 + NewSectionColno, 36 + NewSectionColno, 37 + NewSectionColno, 38 + NewSectionColno, 39 + NewSectionColno, 40 + NewSectionColno, 41 + NewSectionColno, 42 + NewSectionColno, 43 + NewSectionColno

                                ' These columns are reset to white before their tests, so a cell
                                ' fixed since the last run loses its red fill even when no
                                ' case-specific rule applies to it.
                                sheet.Cells(i, ac).FillColor = Color.White

                                Dim FormulaString As String = sheet.Cells(i, ac).Formula.ToString
                                Dim DeducteeCode1 As String = DBNullToStr(sheet.Cells(i, 0).DisplayText).Trim.ToUpper()

                                'Formula Check
                                If Strings.Left(FormulaString, 1) = "=" And IsErrorShow1 = False Then
                                    ' This has the same single-prompt behaviour as the name
                                    ' column: only the first formula in the sheet is reported.
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                        IsErrorShow1 = False
                                        Exit For
                                    Else
                                        IsErrorShow1 = True

                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Formula value , Formula is not allowed", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                End If

                                ' Each of the ElseIf branches below handles one column from this
                                ' shared case. The formula check above runs for all of them first.
                                If ac = 20 + NewSectionColno Then

                                    ' Reason A requires a certificate number.
                                    If UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText)) = "A" Then
                                        If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Certificate Number", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    ElseIf UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText)) = "B" Then
                                        If DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText) <> "" Then
                                            ' CDate runs only when column 14 is non-blank, but it
                                            ' is not guarded by IsDate. A non-date text in the
                                            ' deduction date throws and ends the run in the Catch.
                                            If CDate(DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) >= CDate("01/10/2015") Then
                                                ' The certificate must start with G or H and be
                                                ' exactly 10 characters long. "G000000001" passes,
                                                ' "G00001" fails, and a blank certificate also fails
                                                ' once the date rule applies.
                                                If Not ((Strings.Left(UCase(DBNullToStr(sheet.Cells(i, ac).DisplayText)), 1) = "G" Or Strings.Left(UCase(DBNullToStr(sheet.Cells(i, ac).DisplayText)), 1) = "H") And Len(DBNullToStr(sheet.Cells(i, ac).DisplayText)) = 10) Then
                                                    TotalError = TotalError + 1
                                                    sheet.Cells(i, ac).FillColor = Color.Red
                                                    ' This dialog appears once for each failing row.
                                                    ' Beside the list entry, each failure also adds one
                                                    ' to TotalError directly.
                                                    MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbCrLf & "15G : G000000001 & for 15H : H000000001)" & vbCrLf & "(Leave blank till allotted by Income Tax Dept)")
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Certificate Number", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                End If
                                            End If
                                        End If
                                    End If


                                ElseIf ac = 21 + NewSectionColno Then
                                    ' Anything other than A or B is cleared first. From AccYear
                                    ' 2026 the cleared, blank cell is then listed as an error.
                                    ' Earlier years accept it without an error.
                                    If DBNullToStr(sheet.Cells(i, ac).DisplayText).Trim <> "A" And DBNullToStr(sheet.Cells(i, ac).DisplayText).Trim <> "B" Then
                                        ' Any text other than exactly "A" or "B", lower case
                                        ' included, is cleared. So "a" becomes blank rather than
                                        ' being upper-cased.
                                        sheet.Cells(i, ac).SetValue("")
                                    End If

                                    If Val(MdlMain.AccYear) >= 2026 Then
                                        If DBNullToStr(sheet.Cells(i, ac).DisplayText).Trim <> "A" And DBNullToStr(sheet.Cells(i, ac).DisplayText).Trim <> "B" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid TDS rate of ITD/DTAA", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    End If
                                ElseIf ac = 22 + NewSectionColno Then

                                    Assessmentname = ""
                                    DeducteeNatureOfRemittanceCurrent = ""
                                    ' The six address parts are joined with single spaces. Each
                                    ' step trims before joining, so blank middle parts collapse.
                                    ' Example: "FLAT 1", "", "MAIN ST", "", "", "" gives "FLAT 1
                                    ' MAIN ST " with one trailing space. All six blank gives a
                                    ' single space, not "", so tests of Assessmentname = "" do not
                                    ' match. Only tests on Trim(Assessmentname) see it as empty.
                                    ' Columns 31 and 34 to 36 of the same row run later and read
                                    ' this value.
                                    Assessmentname = UCase(DBNullToStr(sheet.Cells(i, 25 + NewSectionColno).DisplayText))
                                    Assessmentname = Trim(Assessmentname) & " " & DBNullToStr(sheet.Cells(i, 26 + NewSectionColno).DisplayText).ToUpper()
                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 27 + NewSectionColno).DisplayText))
                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 28 + NewSectionColno).DisplayText))
                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 29 + NewSectionColno).DisplayText))
                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 30 + NewSectionColno).DisplayText))
                                    SectionCodeCurrent = UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText))
                                    Dim remitStatus As String = ""
                                    If i = 5 Then
                                        DeducteeNatureOfRemittanceCurrent = ""
                                    End If
                                    ' The nature is taken as typed, without trimming or case
                                    ' change. The tests below trim it and compare with upper-case
                                    ' texts.
                                    DeducteeNatureOfRemittanceCurrent = DBNullToStr(sheet.Cells(i, ac).DisplayText)

                                    If Val(MdlMain.AccYear) >= 2026 Then
                                        ' The array is Integer and is filled from string literals
                                        ' by conversion. CInt on column 2 throws if that cell is
                                        ' not numeric, which ends the run in the Catch.
                                        ' CheckSectionRemittnce returns the text "False" on a
                                        ' mismatch, and remitStatus is reused below for
                                        ' placeholder PANs.
                                        Dim lstIncYr As Integer() = {"1040", "1041", "1042", "1043", "1044", "1045", "1046", "1048", "1049", "1050", "1051", "1052", "1053", "1054", "1055", "1056", "1057"}

                                        If lstIncYr.Contains(CInt(sheet.Cells(i, 2).Value.ToString())) Then

                                            remitStatus = CheckSectionRemittnce(CInt(sheet.Cells(i, 2).Value.ToString()), DeducteeNatureOfRemittanceCurrent)
                                            If remitStatus = "False" Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        End If
                                    End If

                                    If AccYear > 2012 Then
                                        ' This reads the same cleaned PAN cell that column 19
                                        ' read, so the value does not change within a row. For
                                        ' AccYear 2012 and earlier, the value from column 19 is
                                        ' what columns 31 and 34 to 36 compare.
                                        DeducteeReference = DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)
                                        ' 194LC is exempt from the nature check. 196D may leave
                                        ' the nature blank. Every other section needs a nature.
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then

                                            If DBNullToStr(sheet.Cells(i, 0).DisplayText) = "196D" Then
                                                If (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("INTEREST PAYMENT")) And (Trim(DeducteeNatureOfRemittanceCurrent) <> "DIVIDEND") Then
                                                End If
                                            Else
                                                ' A nature made only of spaces is not empty here, so
                                                ' it passes this test even though the trimmed
                                                ' comparisons below see it as blank.
                                                If DeducteeNatureOfRemittanceCurrent = "" Then
                                                    sheet.Cells(i, ac).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                                End If
                                            End If
                                        End If
                                        ' The 111A nature is refused before AccYear 2019.
                                        If Trim(DeducteeNatureOfRemittanceCurrent) = UCase("SHORT TERM CAPITAL GAINS U/S 111A") AndAlso AccYear < 2019 Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If

                                        ' The following nested tests apply only to sections other
                                        ' than 194LC, with a nature entered and a placeholder PAN.
                                        If Not DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194LC" Then
                                            If Not DeducteeNatureOfRemittanceCurrent = "" Then
                                                If DeducteeReference = "PANNOTAVBL" Or
                                                    DeducteeReference = "PANINVALID" Or
                                                    DeducteeReference = "PANAPPLIED" Then

                                                    If AccYear >= 2026 Then
                                                        If remitStatus = "False" Then
                                                            ' In the new layout, a placeholder PAN whose nature
                                                            ' failed the section match is an error only when the
                                                            ' rate is below 20.
                                                            If Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20 Then

                                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                            End If

                                                        End If
                                                    Else
                                                        If (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES")) And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("LONG TERM CAPITAL GAINS")) And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("SHORT TERM CAPITAL GAINS")) And (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("INTEREST PAYMENT")) And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> "ROYALTY") And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> "DIVIDEND") And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)")) And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB")) And
                                                            (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC")) Then
                                                            ' Before the new layout, from AccYear 2016, natures
                                                            ' outside the listed set are an error when the rate
                                                            ' is below 20.
                                                            If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20 Then

                                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                            End If
                                                        Else
                                                            If (Trim(DeducteeNatureOfRemittanceCurrent) = UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES")) Or
                                                                (Trim(DeducteeNatureOfRemittanceCurrent) = UCase("LONG TERM CAPITAL GAINS")) Or (Trim(DeducteeNatureOfRemittanceCurrent) = UCase("SHORT TERM CAPITAL GAINS")) Or
                                                                (Trim(DeducteeNatureOfRemittanceCurrent) = UCase("INTEREST PAYMENT")) Or (Trim(DeducteeNatureOfRemittanceCurrent) = "ROYALTY") Or (Trim(DeducteeNatureOfRemittanceCurrent) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)")) Or
                                                                (Trim(DeducteeNatureOfRemittanceCurrent).ToUpper() = "DIVIDEND") Or
                                                                (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB")) Or
                                                                (Trim(DeducteeNatureOfRemittanceCurrent) <> UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC")) Then
                                                                If (AccYear >= 2013 And Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20) Then
                                                                    Assessmentname = UCase(DBNullToStr(sheet.Cells(i, 25 + NewSectionColno).DisplayText))
                                                                    Assessmentname = Trim(Assessmentname) & " " & DBNullToStr(sheet.Cells(i, 26 + NewSectionColno).DisplayText).ToUpper()
                                                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 27 + NewSectionColno).DisplayText))
                                                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 28 + NewSectionColno).DisplayText))
                                                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 29 + NewSectionColno).DisplayText))
                                                                    Assessmentname = Trim(Assessmentname) & " " & UCase(DBNullToStr(sheet.Cells(i, 30 + NewSectionColno).DisplayText))
                                                                    If (Trim(DeducteeNatureOfRemittanceCurrent) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)")) Then
                                                                        If (Trim(Assessmentname) = "" Or DBNullToStr(sheet.Cells(i, 34 + NewSectionColno).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 35 + NewSectionColno).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 36 + NewSectionColno).DisplayText) = "") Then

                                                                            sheet.Cells(i, ac).FillColor = Color.White
                                                                        Else

                                                                            sheet.Cells(i, ac).FillColor = Color.Red
                                                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                                        End If
                                                                    Else
                                                                        ' Below a rate of 20 with a placeholder PAN, natures
                                                                        ' other than "other income" need the address and
                                                                        ' columns 34 to 36 all filled. Assessmentname is
                                                                        ' rebuilt just above for this test.
                                                                        If (Trim(Assessmentname) = "" Or DBNullToStr(sheet.Cells(i, 34 + NewSectionColno).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 35 + NewSectionColno).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 36 + NewSectionColno).DisplayText) = "") Then

                                                                            sheet.Cells(i, ac).FillColor = Color.Red
                                                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Nature of remittance", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                                        End If
                                                                    End If

                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If



                                ElseIf ac = 24 + NewSectionColno Then
                                    If DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" Then
                                        ' A blank country is listed as an error, but the cell is
                                        ' not coloured.
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Country", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If


                                ElseIf ac = 31 + NewSectionColno Then
                                    ' Val reads the rate's leading number and gives 0 for a blank
                                    ' rate, so a blank rate counts as below 20 and enters the
                                    ' address check.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then
                                            If Val(MdlMain.AccYear) >= 2026 Then
                                                ' Assessmentname here is the value built at column
                                                ' 22 of this same row. The new layout compares the
                                                ' code returned by GetRemittanceCode; older years
                                                ' compare the nature text.
                                                DeducteeNatureOfRemittanceCurrent = GetRemittanceCode(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            Else
                                                DeducteeNatureOfRemittanceCurrent = DBNullToStr(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            End If
                                            ' Only placeholder PANs are checked. For any other PAN
                                            ' the address cells keep whatever fill they had.
                                            If DeducteeReference = "PANNOTAVBL" Or DeducteeReference = "PANINVALID" Or DeducteeReference = "PANAPPLIED" Then
                                                If UCase(DeducteeNatureOfRemittanceCurrent) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                ElseIf Trim(Assessmentname) = "" Then

                                                    ' All six address cells and column 31 are coloured
                                                    ' so the whole address block stands out, but only
                                                    ' one error is listed, against column 31.
                                                    sheet.Cells(i, 25 + NewSectionColno).FillColor = Color.Red
                                                    sheet.Cells(i, 26 + NewSectionColno).FillColor = Color.Red
                                                    sheet.Cells(i, 27 + NewSectionColno).FillColor = Color.Red
                                                    sheet.Cells(i, 28 + NewSectionColno).FillColor = Color.Red
                                                    sheet.Cells(i, 29 + NewSectionColno).FillColor = Color.Red
                                                    sheet.Cells(i, 30 + NewSectionColno).FillColor = Color.Red
                                                    sheet.Cells(i, 31 + NewSectionColno).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Deductee Addresss", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                Else
                                                    ' A complete address turns the seven cells white,
                                                    ' which removes red left by an earlier run.
                                                    sheet.Cells(i, 25 + NewSectionColno).FillColor = Color.White
                                                    sheet.Cells(i, 26 + NewSectionColno).FillColor = Color.White
                                                    sheet.Cells(i, 27 + NewSectionColno).FillColor = Color.White
                                                    sheet.Cells(i, 28 + NewSectionColno).FillColor = Color.White
                                                    sheet.Cells(i, 29 + NewSectionColno).FillColor = Color.White
                                                    sheet.Cells(i, 30 + NewSectionColno).FillColor = Color.White
                                                    sheet.Cells(i, 31 + NewSectionColno).FillColor = Color.White
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf ac = 34 + NewSectionColno Then

                                    Dim DeducteeTelephoneSTD As String = DBNullToStr(sheet.Cells(i, ac).DisplayText)
                                    SectionCodeCurrent = UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText))
                                    ' This uses the same gate as column 31: AccYear 2016 or later,
                                    ' a rate below 20 (blank counts as 0) and a section other than
                                    ' 194LC.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then

                                            ' In the new layout the nature becomes a code, so the
                                            ' test below accepts either "19" or the older text.
                                            If Val(MdlMain.AccYear) >= 2026 Then
                                                DeducteeNatureOfRemittanceCurrent = GetRemittanceCode(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            Else
                                                DeducteeNatureOfRemittanceCurrent = DBNullToStr(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            End If
                                            If DeducteeReference = "PANNOTAVBL" Or DeducteeReference = "PANINVALID" Or DeducteeReference = "PANAPPLIED" Then
                                                If UCase(DeducteeNatureOfRemittanceCurrent) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or DeducteeNatureOfRemittanceCurrent = "19" Then
                                                    ' 194LC is exempt. For a placeholder PAN with a rate
                                                    ' below 20, column 34 and the address are both
                                                    ' required, unless the nature is DIVIDEND. Columns
                                                    ' 35 and 36 follow the same rule below.
                                                    If DeducteeTelephoneSTD = "" Or Assessmentname = "" Then
                                                        sheet.Cells(i, ac).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Email id", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                    Else
                                                        sheet.Cells(i, ac).FillColor = Color.White
                                                    End If
                                                Else
                                                    ' With a nature other than "other income", DIVIDEND
                                                    ' is the only nature that skips this requirement.
                                                    If Trim(DeducteeNatureOfRemittanceCurrent) <> "DIVIDEND" Then

                                                        If DeducteeTelephoneSTD = "" Or Assessmentname = "" Then
                                                            sheet.Cells(i, ac).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Email id", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                        Else
                                                            sheet.Cells(i, ac).FillColor = Color.White
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If
                                ElseIf ac = 35 + NewSectionColno Then
                                    Dim DeducteeTelephoneNo As String = DBNullToStr(sheet.Cells(i, ac).DisplayText)
                                    SectionCodeCurrent = UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText))
                                    ' This uses the same gate and nature tests as column 34,
                                    ' applied to the value in column 35.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then

                                            If Val(MdlMain.AccYear) >= 2026 Then
                                                DeducteeNatureOfRemittanceCurrent = GetRemittanceCode(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            Else
                                                DeducteeNatureOfRemittanceCurrent = DBNullToStr(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            End If
                                            If DeducteeReference = "PANNOTAVBL" Or DeducteeReference = "PANINVALID" Or DeducteeReference = "PANAPPLIED" Then
                                                If UCase(DeducteeNatureOfRemittanceCurrent) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or DeducteeNatureOfRemittanceCurrent = "19" Then
                                                    ' This follows the column 34 rule.
                                                    If DeducteeTelephoneNo = "" Or Assessmentname = "" Then
                                                        sheet.Cells(i, ac).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid ContactNo", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                    Else
                                                        sheet.Cells(i, ac).FillColor = Color.White
                                                    End If
                                                Else
                                                    If Trim(DeducteeNatureOfRemittanceCurrent) <> "DIVIDEND" Then
                                                        If DeducteeTelephoneNo = "" Or Assessmentname = "" Then
                                                            sheet.Cells(i, ac).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid ContactNo", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                        Else
                                                            sheet.Cells(i, ac).FillColor = Color.White
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf ac = 36 + NewSectionColno Then
                                    Dim DeducteeTINOrUINNumber As String = DBNullToStr(sheet.Cells(i, ac).DisplayText)
                                    ' This uses the same gate and nature tests as column 34,
                                    ' applied to the value in column 36.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then

                                            If Val(MdlMain.AccYear) >= 2026 Then
                                                DeducteeNatureOfRemittanceCurrent = GetRemittanceCode(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            Else
                                                DeducteeNatureOfRemittanceCurrent = DBNullToStr(sheet.Cells(i, 22 + NewSectionColno).DisplayText)
                                            End If
                                            If DeducteeReference = "PANNOTAVBL" Or DeducteeReference = "PANINVALID" Or DeducteeReference = "PANAPPLIED" Then
                                                If UCase(DeducteeNatureOfRemittanceCurrent) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or DeducteeNatureOfRemittanceCurrent = "19" Then
                                                    ' This follows the column 34 rule.
                                                    If DeducteeTINOrUINNumber = "" Or Assessmentname = "" Then
                                                        sheet.Cells(i, ac).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid TIN_UID", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                    Else
                                                        sheet.Cells(i, ac).FillColor = Color.White
                                                    End If
                                                Else
                                                    If Trim(DeducteeNatureOfRemittanceCurrent) <> "DIVIDEND" Then

                                                        If DeducteeTINOrUINNumber = "" Or Assessmentname = "" Then
                                                            sheet.Cells(i, ac).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid TIN_UID", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                                        Else
                                                            sheet.Cells(i, ac).FillColor = Color.White
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf ac = 37 + NewSectionColno Then
                                    ' This column may be filled only for 194N. When filled, it
                                    ' must equal the amount of payment exactly.
                                    If DBNullToStr(sheet.Cells(i, ac).DisplayText) <> "" Then
                                        ' For sections other than 194N any entry here is an error,
                                        ' whatever its amount.
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194N" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    End If
                                    If DBNullToStr(sheet.Cells(i, ac).DisplayText) <> "" Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194N" Then
                                            ' The comparison is numeric, so "100000.00" equals
                                            ' "100000", but any difference, even a fraction, is
                                            ' flagged.
                                            If DBNullTodouble(sheet.Cells(i, ac).DisplayText) <> DBNullTodouble(sheet.Cells(i, 5 + NewSectionColno).DisplayText) Then
                                                sheet.Cells(i, ac).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                            End If
                                        End If
                                    End If
                                ElseIf ac = 38 + NewSectionColno Then
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText))
                                    If DBNullToStr(sheet.Cells(i, ac).DisplayText) <> "" Then
                                        ' For sections other than 194NF, any entry in column 38 is
                                        ' an error.
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194NF" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    End If
                                    ' For 194NF exactly one of columns 38 and 39 must be filled. A
                                    ' filled column 38 must equal the amount of payment. It also
                                    ' needs a rate of at least 1.5 unless the reason is M.
                                    If ((DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) <> "") And (DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) <> "")) And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        ' With both columns filled, each of the two column cases
                                        ' lists its own entry, so the row gets two errors.
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount , Please fill amount either in column (AM) or (AN) for respective section", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    ElseIf (DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) = "" And DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) <> "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        ' Exactly one filled column turns this cell white,
                                        ' removing red from an earlier run before the amount and
                                        ' rate tests below.
                                        sheet.Cells(i, ac).FillColor = Color.White
                                    ElseIf (DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) = "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, ac).FillColor = Color.White
                                    ElseIf DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        ' With both columns blank for 194NF, this cell is flagged,
                                        ' and column 39 flags its own blank cell too.
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount can't be blank, Please fill amount either in column (AM) or (AN) for respective section", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If

                                    If (((DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) <> "") And (DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) = "")) And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF") Then
                                        ' Only when column 38 alone is filled must it equal the
                                        ' amount of payment from column 5 plus the offset.
                                        If (DBNullTodouble(sheet.Cells(i, ac).DisplayText) <> DBNullTodouble(sheet.Cells(i, 5 + NewSectionColno).DisplayText)) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    End If
                                    ' For example, a 194NF amount in column 38 at rate 1 is
                                    ' flagged unless the reason is M; rate 1.5 or more passes.
                                    If (DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) <> "" And Val(DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 1.5) And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Rate", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    End If

                                ElseIf ac = 39 + NewSectionColno Then
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells(i, 19 + NewSectionColno).DisplayText))
                                    ' Column 39 mirrors column 38. Any entry outside 194NF is an
                                    ' error, exactly one of the two must be filled, and a lone
                                    ' entry must equal the amount of payment.
                                    If DBNullToStr(sheet.Cells(i, ac).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194NF" Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                    If ((DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) <> "") And (DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) <> "")) And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount , Please fill amount either in column (AO) or (AP) for respective section", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                    ElseIf (DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) = "" And DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) <> "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, ac).FillColor = Color.White
                                    ElseIf (DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) = "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, ac).FillColor = Color.White
                                    ElseIf DBNullToStr(sheet.Cells(i, ac).DisplayText) = "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Amount can't be blank, Please fill amount either in column (AO) or (AP) for respective section", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If
                                    If (DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 38 + NewSectionColno).DisplayText) = "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF") Then
                                        If (DBNullTodouble(sheet.Cells(i, ac).DisplayText) <> DBNullTodouble(sheet.Cells(i, 5 + NewSectionColno).DisplayText)) Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Amount of cash withdrawa in excess of  1 crore should be same to amount of payment/ credit", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                        End If
                                    End If
                                    ' Here the minimum rate is 3.75 instead of 1.5. A 194NF amount
                                    ' in column 39 at rate 2 is flagged unless the reason is M.
                                    If DBNullToStr(sheet.Cells(i, 39 + NewSectionColno).DisplayText) <> "" And Val(DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 3.75 And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells(i, ac).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Rate", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")
                                    End If


                                ElseIf ac = 40 + NewSectionColno Then
                                    ' A blank or non-date payment date is skipped by IsDate before
                                    ' Year runs. From payment year 2023 on, the opt-out column is
                                    ' required.
                                    If IsDate(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) AndAlso Year(DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= 2023 Then
                                        ' The opt-out cell is compared without trimming, so a cell
                                        ' holding only a space counts as filled.
                                        If sheet.Cells(i, ac).DisplayText = "" Then
                                            sheet.Cells(i, ac).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, (sheet.Cells(i, ac).DisplayText.ToString()), "Invalid Whether deductee opting out of taxation regime u/s 115BAC (1A)", (sheet.Cells(i, ac).GetReferenceA1().ToString), "0")

                                        End If
                                    End If
                                End If


                        End Select

                    Next ac
                    iDeducteeInfo = iDeducteeInfo + 1 'Current Deductee Number being checked.

                    ' One DataTable row is added for each sheet row checked, whether or not it has
                    ' errors.
                    DT.Rows.Add(newRow)

                Next i

                ' AcceptChanges sets every row added in this run from Added to Unchanged. Code
                ' that later looks for Added rows in DT finds none.
                If oldBottomRowIndex > 0 Then
                    DT.AcceptChanges()
                End If
                ' oldBottomRowIndex + 1 is the row after the last data row, which holds the "End
                ' of Data" marker when counting stopped there. Zero figures in columns 15 and 17
                ' of that row are blanked.
                If Val(Trim(sheet.Cells(oldBottomRowIndex + 1, 15 + NewSectionColno).DisplayText.ToString())) = 0 Then
                    sheet.Cells(oldBottomRowIndex + 1, 15 + NewSectionColno).SetValue("")
                End If
                If Val(Trim(sheet.Cells(oldBottomRowIndex + 1, 17 + NewSectionColno).DisplayText.ToString())) = 0 Then
                    sheet.Cells(oldBottomRowIndex + 1, 17 + NewSectionColno).SetValue("")
                End If

                ' This ends the batch update opened before the challan scan. The stray-row path
                ' and the premium exit each close it on their own.
                workbook.EndUpdate()
                ' This reads row index 2 directly. The count is raised to 1 only when it is still
                ' zero and columns 0, 4 and 6 (plus the offset for the last two) are all filled.
                If dlTotalNoDeductee = 0 AndAlso (Trim(sheet.Cells(2, 0).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 6 + NewSectionColno).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 4 + NewSectionColno).DisplayText.ToString()) <> "") Then
                    dlTotalNoDeductee = 1
                End If

                ' This closes the waiting display that StartWaiting opened for the rows. It runs
                ' after EndUpdate, so the sheet is repainted first.
                FinishWaiting()

                CreateLog("ValidateDeductee Checking.. End", "Excel 27Q", "ValidateDeductee")

                ' No counted rows gives one error and a message. The row loop has already run over
                ' nothing.
                If dlTotalNoDeductee < 1 Then
                    TotalError = TotalError + 1
                    ' The message is shown after the waiting display has closed and the end entry
                    ' has been logged.
                    MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
                End If
            End If

        Catch ex As Exception
            ' This message shows zero-based indices. The next one shows the row and column
            ' 1-based, as they appear in the sheet.
            MsgBox("R:" & i & ",C" & ac)
            ' The batch update and the waiting display are closed here, because the normal closing
            ' calls after the row loop were skipped.
            workbook.EndUpdate()
            FinishWaiting()
            ' This message names the failing row and column 1-based, with the deductee name and
            ' PAN from that row and the exception text.
            MsgBox("Error in Deductee Details - Row No:" & i + 1 & ",Column no : " & ac + 1 & ",  Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & "  , Error Type : " & ex.Message)
        End Try
    End Sub

End Class
