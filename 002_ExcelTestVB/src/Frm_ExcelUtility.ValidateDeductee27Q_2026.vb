Imports System.IO
Imports System.Math
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits Form

    ''' <summary>
    ''' Validates every data row of the Deductee Details sheet column by column, colouring bad cells
    ''' red, recording each problem through AddErrorInList, and copying the per-row amounts into DT.
    ''' It also rewrites some cells: it trims and uppercases values, fills defaults and recomputes
    ''' totals. Work runs inside one BeginUpdate/EndUpdate pair, and the Finally block closes it on
    ''' every exit path. Row index i is zero-based, so each error reports i + 1 as the sheet row.
    ''' </summary>
    Private Sub ValidateDeductee27Q_2026()
        ' Form-level counters and totals are reset here, so a repeated run does not add to the
        ' figures from the previous file.
        tmpExptDeducteeSrNo = 0
        Dim strDeducteeAddress As String = ""
        Dim RemStatus As String = ""
        Dim LCToDt As String = ""
        Dim QtrEndDt As Double = 0.0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim PANS As String = ""
        ' IsInUpdate tracks whether BeginUpdate is still open, so the Finally block calls
        ' EndUpdate only once. It matters after an early Exit Sub or an exception.
        Dim IsInUpdate As Boolean = False
        ' Any exception in the body ends the whole validation at once. The Catch reports the row
        ' and column that were being checked at that moment.
        Try
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0.0
            iDeducteeInfo = 0.0

            ' The worksheet names must match the workbook's tab names exactly. Both sheets are
            ' looked up by name.
            sheet = workbook.Worksheets("Deductee Details")
            ' BeginUpdate batches all the fills and values written below. It must be paired with
            ' EndUpdate, either at the normal end or in Finally.
            workbook.BeginUpdate()
            IsInUpdate = True
            sheetChallan = workbook.Worksheets("Challan Details")
            ' The loop bound is 100 rows past the challan sheet's data range. The loop really ends
            ' at the first row whose column 0 is blank, so the extra rows are only a margin.
            Dim ChallanTotRows As Integer = sheetChallan.GetDataRange().BottomRowIndex + 100
            ' The map is rebuilt on every run. The key is the row index as text and the value is
            ' the challan number read from column 0.
            ChallanNoList = New Dictionary(Of String, Integer)
            ' Challan rows are read from row index 3, one row below where the deductee scan starts
            ' at index 2.
            For raw As Integer = 3 To ChallanTotRows
                If sheetChallan.Cells(raw, 0).DisplayText = "" Then
                    Exit For
                Else
                    ' Keys are unique row indexes, so Add never meets a duplicate key. Val turns
                    ' non-numeric text into 0. For example, "5A" gives 5 and "A5" gives 0.
                    ChallanNoList.Add(CStr(raw), CInt(Val(sheetChallan.Cells(raw, 0).DisplayText)))
                End If
            Next
            ' IsExist is set only by the formula checks inside each column case. It is reset
            ' before every column.
            Dim IsExist As Boolean
            ' Not use bec sheet.GetUsedRange() and sheet.GetUsedRange().BottomRowIndex
            'Take the wrong answer.Row no 21 was available and empty so it is comes as last row
            Dim myRange As Range = sheet.GetDataRange()
            ' iTotalRows counts rows from index 2 down to the first row whose column 0 and column
            ' 6 are both blank.
            Dim iTotalRows As Integer = 0


            ' GetDataRange gives the last row that holds data. The loop stops early at the first
            ' fully blank section-and-name row.
            For i = 2 To myRange.BottomRowIndex
                ' A row counts as finished data only when both the section (column 0) and column 6
                ' are empty. One filled cell is enough to keep counting.
                If Trim((sheet.Cells(i, 0).DisplayText.ToString())) = "" And Trim((sheet.Cells(i, 6).DisplayText.ToString())) = "" Then
                    ' The first empty row is marked "End of Data" in cyan in column 1. If no empty
                    ' row lies inside the data range, no marker is written.
                    sheet.Cells(i, 1).SetValue("End of Data")
                    sheet.Cells(i, 1).FillColor = Color.Cyan
                    Exit For
                End If

                ' Example: data at indexes 2 to 6 with index 7 blank gives iTotalRows = 5, and
                ' index 7 gets the marker.
                iTotalRows = iTotalRows + 1
            Next
            ' Both counters take the count before the +1 applied below. They feed the subscription
            ' check and the final "at least one deductee" test.
            dlTotalNoDeductee = iTotalRows
            TotalDeducteeCount = dlTotalNoDeductee

            '************Validate Premium Subscription

            If TotalDeducteeCount > 50000 Then
                ' Status begins False. It becomes True only through the settings file or a
                ' successful PostDeducteeDetails call.
                Dim Status As Boolean = False
                ' The premium flag is looked up locally first, in the Settings folder under the
                ' application's start-up path.
                If System.IO.File.Exists(Application.StartupPath + "\Settings\FilePrem.enc") Then
                    Dim objReader As New StreamReader(Application.StartupPath + "\Settings\FilePrem.enc")
                    ' Only the first line of the file is read. It is assigned to a Boolean through
                    ' VB's implicit String-to-Boolean conversion.
                    Status = objReader.ReadLine
                    objReader.Close()
                End If
                ' If the local flag does not give True, the count is posted together with the
                ' assessee name, the last character of nQuarter and FormName. The call's return
                ' value becomes the status.
                If Status = False Then
                    Status = PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If
                ' IsPremiumClient is set only when there are more than 50,000 deductees. Below
                ' that count this method leaves it untouched.
                IsPremiumClient = Status

                ' Without premium status, 50,001 to 100,000 deductees still pass. Only a count
                ' above 100,000 stops the run.
                If Status = False Then
                    ' Exit Sub leaves with BeginUpdate still open. The Finally block sees
                    ' IsInUpdate = True and calls EndUpdate.
                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        Exit Sub
                    End If

                End If

            End If

            '*********************************
            'for when file field imported from Windows tax
            '                1-mentioned in first row;Delete this Row
            '                2-empty
            iTotalRows = iTotalRows + 1
            ' IsDeducteeExcess1Lakh is cleared on every run. This method does not set it anywhere
            ' else.
            IsDeducteeExcess1Lakh = False
            ' This layout check applies when column 1 is blank at row index 3 but filled at row
            ' index 4. In that case the row is marked for deletion, and none of the validation in
            ' the Else branch runs on this pass.
            If Trim((sheet.Cells(3, 1).DisplayText.ToString())) = "" And Trim((sheet.Cells(4, 1).DisplayText.ToString())) <> "" Then
                ' The marker text and the red fill on columns 1 to 5 of that row are the only
                ' output of this path. Finally still ends the update.
                sheet.Cells(3, 1).Value = "Delete This Row"
                For dd As Integer = 1 To 5
                    sheet.Cells(3, dd).FillColor = Color.Red
                Next
            Else
                '**********************

                CreateLog("ValidateDeductee Checking.. start", "Excel 27Q", "ValidateDeductee")

                ' After the increment above, iTotalRows is at least 1, so this block runs whenever
                ' this branch is reached.
                If iTotalRows > 0 Then
                    ' DT is rebuilt on every run. The rows are filled from columns 12, 13, 14, 15,
                    ' 17 and 20 in the matching cases further down.
                    DT = New DataTable
                    DT.Columns.Add("NoOfDeductee", GetType(Integer))
                    DT.Columns.Add("ChallanNo", GetType(String))
                    DT.Columns.Add("TDS", GetType(Decimal))
                    DT.Columns.Add("Surcharge", GetType(Decimal))
                    DT.Columns.Add("EducationCess", GetType(Decimal))
                    DT.Columns.Add("InterestAmount", GetType(Decimal))
                    DT.Columns.Add("OtherAmount", GetType(Decimal))
                    DT.Columns.Add("TotalTaxDeducted", GetType(Decimal))
                    DT.Columns.Add("TotalTaxDeposited", GetType(Decimal))

                    ' A helper column AX holds a relative formula for each row. With iTotalRows =
                    ' 6 the range is AX4:AX8, and AX5 gets =SUM(M5,N5,O5).
                    sheet.Range("AX4:AX" & (iTotalRows + 2).ToString()).Formula = "=SUM(M4,N4,O4)"
                    ' Pasting only the values writes the sum of M, N and O, the zero-based columns
                    ' 12 to 14, into column P (15) as plain numbers. No formulas remain there.
                    sheet.Range("P4:P" & (iTotalRows + 2).ToString()).CopyFrom(sheet.Range("AX4:AX" & (iTotalRows + 2).ToString()), PasteSpecial.Values)
                    ' Column R (17) receives the same sum, so the deducted total and the deposited
                    ' total start out equal before they are checked.
                    sheet.Range("R4:R" & (iTotalRows + 2).ToString()).CopyFrom(sheet.Range("AX4:AX" & (iTotalRows + 2).ToString()), PasteSpecial.Values)
                    ' The helper column is cleared after both copies, so no formulas are left in
                    ' AX.
                    sheet.Range("AX4:AX" & (iTotalRows + 2).ToString()).Clear()
                End If

                ' The row loop reuses i from the counting loop. The Catch relies on i and j to
                ' report where a failure happened.
                IsExist = False
                ' The loop runs from index 2 to the incremented count. Five counted rows give i =
                ' 2 to 6.
                For i = 2 To iTotalRows
                    ' One DataRow is created per sheet row. It is added to DT only at
                    ' PassblankPAN, after all columns have been visited.
                    Dim drow As DataRow = DT.NewRow()
                    Dim CDecuAmt As Double = 0.0
                    Dim CRateTaxDeduct As Double = 0.0

                    ' The loop ends early only when section, name (column 6) and PAN (column 4)
                    ' are all blank. This is stricter than the counting loop, which looked at two
                    ' columns.
                    If Trim((sheet.Cells(i, 0).DisplayText.ToString())) = "" And Trim((sheet.Cells(i, 6).DisplayText.ToString())) = "" And Trim((sheet.Cells(i, 4).DisplayText.ToString())) = "" Then
                        Exit For
                    End If

                    ' The & operator binds more loosely than -, so iTotalRows - 1 is worked out
                    ' first. With iTotalRows = 6 the text shows 5.
                    StartWaiting("Verifing Deductee - Total Row Is:" & iTotalRows - 1 & " Current Row Is:" & iDeducteeInfo)

                    ' Columns 0 to 44 are visited in ascending order. Columns 2, 19, 30 and 44
                    ' have no case and are not checked. Later cases read values that earlier cases
                    ' in the same row have already rewritten or set.
                    For j = 0 To 44
                        ' Because IsExist is cleared before every column, each formula cell can
                        ' raise its own prompt.
                        IsExist = False
                        Select Case j
                            Case 0

                                ' The fill is reset to white before the check, so a cell that was
                                ' red from an earlier run clears once its value is valid.
                                sheet.Cells(i, j).FillColor = Color.White
                                ' A blank section is reported here. Non-blank sections are checked
                                ' by CheckSectionDeductee27Q.
                                If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Section.", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                Else
                                    CheckSectionDeductee27Q(i, j)
                                End If
                                ' The section is written back trimmed and uppercased. Later cases
                                ' read column 0 from the sheet, so they see this normalised text,
                                ' for example "194lc " becomes "194LC".
                                sheet.Cells(i, j).SetValue(Trim((sheet.Cells(i, j).DisplayText.ToString())).ToUpper)
                            Case 1
                                ' for form 27Q of 2025

                                If AccYear >= 2026 Then

                                    ' For AccYear 2026 and later, column 1 is checked by
                                    ' GetNewSection2025_Form27Q against the section text in column
                                    ' 0.
                                    If Not GetNewSection2025_Form27Q(i, sheet.Cells(i, 0).DisplayText) Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        ' The error text takes the column title from header row 0,
                                        ' so renaming that header changes the message.
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid " & sheet.Cells(0, j).DisplayText.ToString, sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                End If


                            Case 3
                                ' From AccYear 2023 this column is taken from the value in column
                                ' 6. Earlier years use CheckDeducteeCode.
                                If AccYear >= 2023 Then
                                    ' The comparison uses the uppercased text, so lowercase
                                    ' placeholder words also match.
                                    Dim sValue As String = UCase(DBNullToStr(sheet.Cells(i, 6).DisplayText))
                                    Dim sValues As String
                                    ' For the three placeholder values, the literal "10" is
                                    ' written, but only when this cell is blank. A value that is
                                    ' already there is kept.
                                    If sValue = "PANNOTAVBL" Or sValue = "PANAPPLIED" Or sValue = "PANINVALID" Then

                                        sValues = "10"
                                        If DBNullToStr(sheet.Cells(i, j).DisplayText).Trim = "" Then
                                            sheet.Cells(i, j).Value = sValues
                                        End If

                                    Else
                                        ' Otherwise CheckPartyStatus supplies the value. It is
                                        ' written only when the result is neither "Invalid" nor
                                        ' empty.
                                        sValues = CheckPartyStatus(i, j, sValue)
                                        If sValues <> "Invalid" And sValues <> "" Then
                                            sheet.Cells(i, j).Value = sValues
                                        End If

                                    End If




                                Else

                                    CheckDeducteeCode(i, j)

                                End If

                            ' Column 4 holds the PAN. Several later cases compare it with the
                            ' three placeholder words.
                            Case 4

                                sheet.Cells(i, j).FillColor = Color.White
                                ' The length test runs on the text before it is trimmed, so
                                ' surrounding spaces count toward the 10-character limit.
                                If Len(UCase(sheet.Cells(i, j).DisplayText)) > 10 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid PAN - PAN is more than 10 digit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' This check is separate from the length test, so one cell can
                                ' produce two error entries.
                                If Not IsValidPAN(UCase(DBNullToStr(sheet.Cells(i, j).DisplayText))) Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid PAN", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                'added below statement for trim in excel file
                                sheet.Cells(i, j).SetValue(Trim((sheet.Cells(i, j).DisplayText.ToString())).ToUpper)
                            ' Column 5 fails only when it is longer than 10 characters. A blank
                            ' value passes.
                            Case 5
                                If DBNullToStr(sheet.Cells(i, j).DisplayText).Length > 10 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid PAN Ref", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 6 must not be blank. The formula check follows.
                            Case 6
                                If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Deductee Name", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' A cell's formula text starts with "=" only when it holds a
                                ' formula, so typed values never trigger this prompt.
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    ' The prompt gives 1-based row and column numbers, plus the
                                    ' name and PAN, so the user can find the cell.
                                    ' MessageBoxOptions.DefaultDesktopOnly shows it on the default
                                    ' desktop.
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    ' After the prompt, the cell is marked red and a formula error
                                    ' is recorded for it.
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Deductee Name, Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 7 is the payment amount. Cases 10, 15, 17, 39 and 40 read it.
                            Case 7
                                ' A blank amount also has a Val of 0, so it gets this entry and
                                ' the zero-amount entry below.
                                If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' Only non-negative amounts are added to dlDeducteeTotal. Negative
                                ' values are left out of the total.
                                If DBNullTodouble(sheet.Cells(i, j).DisplayText) >= 0 Then
                                    dlDeducteeTotal = dlDeducteeTotal + DBNullTodouble(sheet.Cells(i, j).DisplayText)
                                End If
                                ' Zero fails here. Text that Val cannot read, such as "abc", also
                                ' gives 0 and fails.
                                If Val(DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0.0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount of payment/ credit , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If

                            ' Column 8 is the payment date. Later cases pass it to CDate, and a
                            ' blank or unreadable date there throws into the Catch.
                            Case 8
                                'for Date of payment
                                sheet.Cells(i, j).FillColor = Color.White
                                ' Blank and unreadable dates give the same message. The ElseIf
                                ' keeps it to one entry per cell.
                                If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                ElseIf Not IsValidDate(DBNullToStr(sheet.Cells(i, j).DisplayText)) Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which amount paid / credited, Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If

                            ' Column 9 gets a default only when it is blank and column 16, the
                            ' deduction date, is filled.
                            Case 9
                                ' LCToDt is cleared for every row, so a year-end date built for
                                ' the previous row is not reused.
                                LCToDt = ""
                                If DBNullToStr(sheet.Cells(i, 16).DisplayText) <> "" Then
                                    ' The year end is built from AccYear + 1. With AccYear 2025 it
                                    ' is "31/03/2026". QtrEndDt converts to text without decimals.
                                    QtrEndDt = Val(AccYear) + 1
                                    ' CDate reads these strings with the current culture, so the
                                    ' day-first literals here and below assume a day-first
                                    ' culture.
                                    LCToDt = "31/03/" & QtrEndDt
                                End If
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                End If
                                ' An existing value in column 9 is never overwritten. Only blanks
                                ' receive a default.
                                If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" And LCToDt <> "" Then
                                    ' A deduction date on the year end gives "Y" only for AccYear
                                    ' before 2010. From 2010 on, both branches write "N".
                                    If CDate(DBNullToStr(sheet.Cells(i, 16).DisplayText)) = CDate(LCToDt) Then
                                        If AccYear < 2010 Then
                                            sheet.Cells(i, j).Value = "Y"
                                        Else
                                            sheet.Cells(i, j).Value = "N"
                                        End If
                                    Else
                                        sheet.Cells(i, j).Value = "N"
                                    End If
                                End If
                            ' Column 10 is the rate. Cases 15, 17, 20 and 21 also use it, and the
                            ' column 24 and address-related checks compare it with 20.
                            Case 10

                                sheet.Cells(i, j).FillColor = Color.White
                                ' CurrentValue is column 21, the lower/higher deduction reason,
                                ' read here for the higher-rate check.
                                Dim CurrentValue As String = UCase(sheet.Cells(i, 21).DisplayText)


                                ' MRPSection is the section as trimmed and uppercased by case 0,
                                ' since that case ran earlier for this row.
                                Dim MRPSection As String = DBNullToStr(sheet.Cells(i, 0).DisplayText)
                                Dim DesigCurrentCell As String = DBNullToStr(sheet.Cells(i, j).DisplayText)
                                ' The three locals read columns 24, 36 and 37. Together with the
                                ' joined text of columns 27 to 32, they decide whether the
                                ' under-20 rate rule applies.
                                Dim City As String = DBNullToStr(sheet.Cells(i, 24).DisplayText)
                                Dim Country As String = DBNullToStr(sheet.Cells(i, 36).DisplayText)
                                Dim PinCode As String = DBNullToStr(sheet.Cells(i, 37).DisplayText)
                                Dim strAddressText As String = ""

                                ' The six parts are joined with single spaces, trimming as they
                                ' go. The result is empty only when all six columns are blank.
                                strAddressText = Trim(DBNullToStr(sheet.Cells(i, 27).DisplayText)) & " " & DBNullToStr(sheet.Cells(i, 28).DisplayText).ToUpper
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells(i, 29).DisplayText))
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells(i, 30).DisplayText))
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells(i, 31).DisplayText))
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells(i, 32).DisplayText))

                                ' CheckRateAmount runs first. The extra rules below may add more
                                ' entries for the same cell.
                                CheckRateAmount(i, j)
                                ' This rule applies from AccYear 2010: a placeholder PAN needs a
                                ' rate of at least 20 unless all four parts checked below are
                                ' filled.
                                If AccYear > 2009 Then

                                    If UCase(DBNullToStr(sheet.Cells(i, 4).DisplayText)) = "PANNOTAVBL" Or UCase(DBNullToStr(sheet.Cells(i, 4).DisplayText)) = "PANINVALID" Or UCase(DBNullToStr(sheet.Cells(i, 4).DisplayText)) = "PANAPPLIED" Then
                                        Dim SectionPANS As String = DBNullToStr(sheet.Cells(i, 0).DisplayText).ToString()


                                        ' A single empty part among columns 24, 36, 37 and the
                                        ' joined text is enough for the rate rule to apply. For
                                        ' example, a missing column 37 with a rate of 10 is an
                                        ' error.
                                        If Not ((City) <> "" And (Country) <> "" And (PinCode) <> "" And Trim(strAddressText) <> "") Then
                                            If DBNullTodouble(sheet.Cells(i, j).DisplayText) < 20 Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                        End If

                                    End If
                                End If
                                ' A zero or blank rate is an error only when the deposited total
                                ' in column 17 is positive.
                                If Val(DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0.0 And Val(sheet.Cells(i, 17).DisplayText.ToString()) > 0.0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If

                                'higher tds deduction rate validations, section wise
                                'not for sections 192A, 194N, 194LBC, 194B, 194BB and 194NF
                                If AccYear >= 2021 AndAlso MRPSection <> "192A" And MRPSection <> "194N" And MRPSection <> "194LBC" And MRPSection <> "194B" And MRPSection <> "194BB" And MRPSection <> "194NF" Then
                                    ' The higher rate comes from GetHigherTDSRate27Q for this
                                    ' section and rate.
                                    Dim HTR As Double = GetHigherTDSRate27Q(sheet.Cells(i, 0).DisplayText.Trim(), Val(sheet.Cells(i, j).DisplayText.Trim()))
                                    ' The higher rate never goes below 5. A helper result of 2
                                    ' becomes 5.
                                    If HTR < 5 Then
                                        HTR = 5
                                    End If
                                    ' The check applies to payments dated on or after 01/07/2021
                                    ' with reason "J". Example: HTR 5 and rate 4 give an error.
                                    ' Because And evaluates every operand, CDate always runs and
                                    ' throws on a blank payment date.
                                    If (CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) >= CDate("01/07/2021") And CurrentValue.ToUpper = "J" And Val(sheet.Cells(i, j).DisplayText.Trim()) < HTR) Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Higher deduction rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                    End If
                                End If

                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate, Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If

                            ' The grossing-up indicator must be exactly "Y" or "N" after trimming.
                            ' The check is case-sensitive, so "y" fails.
                            Case 11

                                CurrentVal = ""
                                ' CurrentVal is a form-level field. Case 21 and column 40
                                ' overwrite it later for the same row.
                                CurrentVal = DBNullToStr(sheet.Cells(i, j).DisplayText)

                                If Trim(CurrentVal) <> "Y" And Trim(CurrentVal) <> "N" Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Grossing up Indicator", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                End If
                            ' Column 12 is the TDS amount. It is stored in DT before its decimals
                            ' are checked, so a bad value is still copied.
                            Case 12
                                CheckAmount(i, j)
                                '****
                                drow.Item("TDS") = DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                                If InStr((sheet.Cells(i, j).DisplayText.ToString()), ".") > 0 Then
                                    ' InStr gives the 1-based position of the point. For "12.345"
                                    ' the length is 6 and the point is at 3, and 6 - 2 > 3 flags
                                    ' it. "12.34" gives 3 > 3, which passes.
                                    If Len(sheet.Cells(i, j).Value.ToString()) - 2 > InStr((sheet.Cells(i, j).DisplayText.ToString()), ".") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        TotalError = TotalError + 1
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).Value.ToString(), "Invalid TDS,allowed only 2 decimal", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid TDS, Formula is not allowed ", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 13 gets the same amount and two-decimal checks, using the
                            ' displayed text for both the length and the point.
                            Case 13
                                CheckAmount(i, j)

                                If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                    If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Surcharge", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                ' The surcharge is stored after its check. An invalid value is
                                ' still recorded in DT.
                                drow.Item("Surcharge") = DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Surcharge, Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 14 gets the same rules, and the value is stored as
                            ' EducationCess.
                            Case 14
                                CheckAmount(i, j)
                                If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                    If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Education Cess", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                drow.Item("EducationCess") = DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Education Cess, Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 15 is always overwritten with columns 12 + 13 + 14, so any
                            ' value the user typed is replaced before the checks.
                            Case 15
                                sheet.Cells(i, j).FillColor = Color.White
                                sheet.Cells(i, j).SetValue(DBNullTodecimal(sheet.Cells(i, 12).DisplayText) + DBNullTodecimal(sheet.Cells(i, 13).DisplayText) + DBNullTodecimal(sheet.Cells(i, 14).DisplayText))
                                ' dlTotalAmountofPayment adds up this computed total for each row.
                                dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells(i, j).DisplayText.ToString())
                                CheckAmount(i, j)
                                ' checkDedAmtValidation runs after CheckAmount on the freshly
                                ' computed total.
                                checkDedAmtValidation(i, j)
                                ' A zero total with a positive rate is an error. The rate-based
                                ' test further down can add a second entry for the same cell.
                                If (Val(DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0.0) And Val(sheet.Cells(i, 10).DisplayText.ToString()) > 0.0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                    ' For the decimal test, the length comes from Value while the
                                    ' point position comes from DisplayText.
                                    If Len(sheet.Cells(i, j).Value.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                        TotalError = TotalError + 1
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).Value.ToString(), "Invalid Total Amount of tax deducted,allowed only 2 decimal", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                ' The stored total is the computed sum as displayed after the
                                ' checks above.
                                drow.Item("TotalTaxDeducted") = DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted, Formula is not allowed ", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' Rate and payment are read as numbers with Val, so blank or
                                ' unreadable cells count as 0.
                                Dim dRate As Double = Val(sheet.Cells(i, 10).DisplayText)
                                Dim dPaymentAmount As Double = Val(sheet.Cells(i, 7).DisplayText)
                                Dim dMinExpectedTax As Double = 0
                                ' The minimum is the rounded expected tax less 1. Payment 10000 at
                                ' rate 2 gives 200 - 1 = 199, so a total of 150 fails.
                                ' Math.Round(x, 0) rounds halves to even, so 12.5 becomes 12.
                                dMinExpectedTax = (Round(dPaymentAmount * dRate / 100, 0)) - 1
                                ' The first matching test wins. A positive total with a zero rate
                                ' is an error, and so is a zero total with a positive rate.
                                If dRate = 0 And Val(sheet.Cells(i, j).DisplayText) > 0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                ElseIf dRate > 0 And Val(sheet.Cells(i, j).DisplayText) = 0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                ElseIf (Val(sheet.Cells(i, j).DisplayText) < dMinExpectedTax) Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 16 is the deduction date. Earlier cases 9 and 10 have already
                            ' read it.
                            Case 16
                                ' Column 12 holds the TDS amount. The date is cleared when either
                                ' the TDS amount or the rate in column 10 is zero.
                                CDecuAmt = Val(sheet.Cells(i, 12).DisplayText.ToString())
                                CRateTaxDeduct = Val(sheet.Cells(i, 10).DisplayText.ToString())
                                ' Clearing here means that a row with no TDS or no rate never
                                ' keeps a deduction date.
                                If CRateTaxDeduct = 0 Or CDecuAmt = 0 Then
                                    sheet.Cells(i, j).SetValue("")
                                End If
                                ' Val reads only the leading digits, so any date that begins with
                                ' a number counts as present. Only a blank or non-numeric text
                                ' gives 0, which is an error when TDS is positive.
                                If (Val(sheet.Cells(i, 12).DisplayText.ToString()) > 0.0) And (Val(sheet.Cells(i, j).DisplayText.ToString()) = 0.0) Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                ElseIf Val(sheet.Cells(i, j).DisplayText.ToString()) = 0.0 Then
                                    sheet.Cells(i, j).SetValue("")

                                ElseIf Val(sheet.Cells(i, 10).DisplayText.ToString()) = 0.0 Then
                                    sheet.Cells(i, j).SetValue("")
                                Else

                                    ' CheckQuarterDate is reached only with a positive TDS amount,
                                    ' a positive rate and a date that starts with a number.
                                    CheckQuarterDate(i, j)

                                End If
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which tax deducted, Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            ' Column 17, the deposited total, is rebuilt from columns 12 to 14
                            ' exactly as column 15 was.
                            Case 17
                                sheet.Cells(i, j).FillColor = Color.White
                                ' Whatever the user typed in column 17 is replaced by the sum, so
                                ' deposited always equals deducted at this point.
                                sheet.Cells(i, j).SetValue(DBNullTodecimal(sheet.Cells(i, 12).DisplayText) + DBNullTodecimal(sheet.Cells(i, 13).DisplayText) + DBNullTodecimal(sheet.Cells(i, 14).DisplayText))
                                CheckAmount(i, j)
                                ' checkDepositAmtValidation sees the recomputed value, not the
                                ' original entry.
                                checkDepositAmtValidation(i, j)
                                If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                    If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                drow.Item("TotalTaxDeposited") = DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                                If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax deposited. Formula is not allowed ", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' Rate and payment are read again, and the same minimum of rounded
                                ' tax less 1 is applied to the deposited total.
                                Dim dRate As Double = Val(sheet.Cells(i, 10).DisplayText)
                                Dim dPaymentAmount As Double = Val(sheet.Cells(i, 7).DisplayText)
                                Dim dMinExpectedTax As Double = 0
                                ' Example: payment 5000 at rate 10 gives 500 - 1 = 499, so a
                                ' deposit of 400 fails.
                                dMinExpectedTax = (Round(dPaymentAmount * dRate / 100, 0)) - 1
                                If dRate = 0 And Val(sheet.Cells(i, j).DisplayText) > 0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                ElseIf dRate > 0 And Val(sheet.Cells(i, j).DisplayText) = 0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                ElseIf (Val(sheet.Cells(i, j).DisplayText) < dMinExpectedTax) Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If

                            ' Column 18 is checked by checkBankCode after the fill is reset.
                            Case 18
                                sheet.Cells(i, j).FillColor = Color.White
                                checkBankCode(i, j)
                            ' Column 20 is the challan serial number. Its fill is reset, then
                            ' several checks can each add an entry.
                            Case 20
                                sheet.Cells(i, j).FillColor = Color.White
                                ' SetZeroForNillChallan runs before the availability check, so any
                                ' value it writes is what IsChallanNoAvailable sees.
                                SetZeroForNillChallan(i, j)
                                ' IsChallanNoAvailable decides the lookup. ChallanNoList, built at
                                ' the start, holds the challan numbers from the Challan Details
                                ' sheet.
                                If IsChallanNoAvailable(i, j) = False Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' A positive deducted total needs a challan serial. A blank serial
                                ' is an error.
                                If (Val(sheet.Cells(i, 15).DisplayText)) > 0.0 And DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' A positive rate with a zero or blank serial is also an error, so
                                ' a blank serial can produce two or three entries.
                                If Val(DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0.0 And Val(sheet.Cells(i, 10).DisplayText.ToString()) > 0.0 Then
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' Val turns the serial into a number, which is stored in the
                                ' ChallanNo column as text. For example, "03" is stored as 3.
                                drow.Item("ChallanNo") = Val((DBNullToStr(sheet.Cells(i, j).DisplayText)))

                            ' Column 21 is the reason for lower or higher deduction. Several
                            ' separate rule groups below can each flag it.
                            Case 21

                                sheet.Cells(i, j).FillColor = Color.White

                                ' CRateTaxDeduct here holds column 12, the TDS amount, not column
                                ' 10.
                                CRateTaxDeduct = Val(sheet.Cells(i, 12).DisplayText.ToString())
                                ' SectionID is the trimmed, uppercased section from column 0.
                                Dim SectionID As String = DBNullToStr(sheet.Cells(i, 0).DisplayText).Trim.ToUpper
                                ' PANS is the PAN text as entered. The placeholder comparisons
                                ' below are case-sensitive.
                                PANS = DBNullToStr(sheet.Cells(i, 4).DisplayText)
                                ' CurrentVal is read once, before any "C" default is written in
                                ' this case. The checks that follow use this original value.
                                CurrentVal = UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText))

                                If i >= 5 Then
                                    sheet.Cells(i, j).FillColor = Color.White
                                End If
                                ' The 194N rule applies only with zero TDS, a zero column 22 and a
                                ' blank column 18.
                                If (DBNullTodouble(sheet.Cells(i, 12).DisplayText) = 0) And ((DBNullTodouble(sheet.Cells(i, 22).DisplayText)) = 0) And (Trim(sheet.Cells(i, 18).DisplayText.ToString()) = "") And SectionID = "194N" Then
                                    ' Before 01/09/2019, "N" is not allowed. On or after that
                                    ' date, "N" is required.
                                    If CurrentVal = "N" And CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) < CDate("01/09/2019") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) >= CDate("01/09/2019") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                ' From AccYear 2020, the 194LBA sub-sections compare column 12
                                ' with 3.75, 7.5 or 22.5. Below the limit, the reason must be "O",
                                ' "A" or "G".
                                If AccYear >= 2020 Then
                                    ' Example: 194LBA-B with 5 in column 12 and reason "D" is
                                    ' flagged. The same row with reason "A" passes.
                                    If SectionID = "194LBA-A" And CRateTaxDeduct < 3.75 Then
                                        If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf SectionID = "194LBA-B" And CRateTaxDeduct < 7.5 Then
                                        If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf SectionID = "194LBA-C" And CRateTaxDeduct < 22.5 Then
                                        If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf (SectionID = "196D(1A)" And CRateTaxDeduct < 10 And (CurrentVal <> "H" And CurrentVal <> "A")) Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                ' The 196D rules below use the rate in column 10 and apply to
                                ' payments dated 01/04/2021 or later.
                                If AccYear >= 2021 Then
                                    ' LDR is the rate in column 10, trimmed and read with Val.
                                    Dim LDR As Double = Val(sheet.Cells(i, 10).DisplayText.Trim())
                                    If SectionID = "196D" Then
                                        ' With a zero rate and a blank column 23, the reason must
                                        ' be "B" or "I".
                                        If (CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper <> "B" And CurrentVal.ToUpper <> "I" And LDR = 0 And sheet.Cells(i, 23).DisplayText.Trim = "") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        ElseIf (CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper <> "A" And (LDR > 0 And LDR < 20) And sheet.Cells(i, 23).DisplayText.Trim = "") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                End If

                                ' The 194NF rule needs a zero rate, a zero column 20 and a blank
                                ' deduction date. It then works like the 194N rule, using "M" and
                                ' 01/07/2020.
                                If (DBNullTodouble(sheet.Cells(i, 10).DisplayText) = 0) And ((DBNullTodouble(sheet.Cells(i, 20).DisplayText)) = 0) And (Trim(sheet.Cells(i, 16).DisplayText.ToString()) = "") And SectionID = "194NF" Then
                                    ' Before 01/07/2020, "M" is an error. On or after that date,
                                    ' "M" is required.
                                    If CurrentVal = "M" And CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) < CDate("01/07/2020") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText)) >= CDate("01/07/2020") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                'code addes for Year in which deductee opt for lower / higher deduction
                                If AccYear < 2017 Then
                                    ' Before AccYear 2017, a placeholder PAN with a rate above 19
                                    ' and a blank reason gets "C". Since CurrentVal still holds
                                    ' the blank, the test below does not flag it.
                                    If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                        ' A rate of exactly 19 or less leaves the blank reason
                                        ' unchanged.
                                        If DBNullTodouble(sheet.Cells(i, 10).DisplayText) > 19 AndAlso CurrentVal = "" Then
                                            sheet.Cells(i, j).SetValue("C")
                                        End If

                                        ' With a placeholder PAN, any reason other than blank or
                                        ' "C" is an error.
                                        If CurrentVal <> "" AndAlso CurrentVal <> "C" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf CurrentVal <> "" AndAlso CurrentVal <> "A" AndAlso CurrentVal <> "B" AndAlso CurrentVal <> "D" AndAlso CurrentVal <> "G" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                ElseIf AccYear > 2016 Then
                                    ' From AccYear 2017, a placeholder PAN with a blank reason
                                    ' always gets "C", whatever the rate.
                                    If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                        ' The write uses the original CurrentVal. The rate-table
                                        ' checks at the end of this case then see different
                                        ' values, as noted there.
                                        If CurrentVal = "" Then
                                            sheet.Cells(i, j).SetValue("C")
                                        End If
                                        ' A value that was already typed, other than "C", is an
                                        ' error. A "C" written just above passes.
                                        If CurrentVal <> "" AndAlso CurrentVal <> "C" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf CurrentVal <> "" AndAlso CurrentVal <> "A" AndAlso CurrentVal <> "B" AndAlso CurrentVal <> "D" AndAlso CurrentVal <> "G" AndAlso CurrentVal <> "M" AndAlso CurrentVal <> "N" AndAlso CurrentVal <> "O" AndAlso CurrentVal <> "I" AndAlso CurrentVal <> "H" AndAlso CurrentVal <> "J" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If

                                ' The rate-table check runs only when a deduction date is present
                                ' and the section is not 194NF.
                                If sheet.Cells(i, 16).DisplayText.ToString() <> "" AndAlso SectionID <> "194NF" Then
                                    ' Deduction dates from 14 May 2020 up to, but not including, 1
                                    ' April 2021 use the CheckNewTDSRate26Q table. Any other date
                                    ' uses the before-14-May table.
                                    If CDate(DBNullToStr(sheet.Cells(i, 16).DisplayText)) >= New Date(2020, 5, 14) And CDate(DBNullToStr(sheet.Cells(i, 16).DisplayText)) < New Date(2021, 4, 1) Then
                                        ' This branch tests only the original CurrentVal, so a "C"
                                        ' written above still counts as blank here.
                                        If (Not (CheckNewTDSRate26Q(sheet.Cells(i, 0).DisplayText.ToString(), sheet.Cells(i, 10).DisplayText.ToString())) And CurrentVal = "") Then
                                            sheet.Cells(i, 21).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    Else
                                        ' This branch also re-reads column 21. A "C" written above
                                        ' is no longer blank, so that row is not flagged here.
                                        If (Not (CheckNewTDSRate26QBefore14May20(sheet.Cells(i, 0).DisplayText.ToString(), sheet.Cells(i, 10).DisplayText.ToString())) And CurrentVal = "" And sheet.Cells(i, 21).DisplayText.ToString().Trim() = "") Then
                                            sheet.Cells(i, 21).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                End If
                                'code end for Year in which deductee opt for lower / higher deduction
                            Case 22, 23, 24, 25, 26, 27, 28, 29, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43
                                ' These columns share the fill reset and the formula check. The If
                                ' chain below adds rules for particular columns.
                                sheet.Cells(i, j).FillColor = Color.White
                                Dim SValueFormula As String = ""
                                ' SValue is the uppercased section. It is computed here but not
                                ' used by the branches below.
                                Dim SValue As String = UCase(DBNullToStr(sheet.Cells(i, 0).DisplayText)).Trim
                                ' SValueFormula holds the formula text, so the "=" test detects a
                                ' formula whatever value it displays.
                                SValueFormula = sheet.Cells(i, j).Formula.ToString
                                If Strings.Left(SValueFormula, 1) = "=" And IsExist = False Then

                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsExist = False
                                        GoTo PassblankPAN
                                    End If
                                    IsExist = True
                                    sheet.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Formula value , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                                ' Column 22 is the certificate number. Its rule depends on the
                                ' reason in column 21, which case 21 may have just set to "C".
                                If j = 22 Then

                                    ' Reason "A" needs a non-blank certificate number. Its format
                                    ' is not checked.
                                    If UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText)) = "A" Then
                                        If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If

                                    ElseIf UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText)) = "B" Then
                                        ' For reason "B", the format is enforced only when a
                                        ' deduction date exists and falls on or after 01/10/2015.
                                        If DBNullToStr(sheet.Cells(i, 16).DisplayText) <> "" AndAlso CDate(DBNullToStr(sheet.Cells(i, 16).DisplayText)) >= CDate("01/10/2015") Then
                                            ' The value passes when it starts with G or H, in
                                            ' either case, and is exactly 10 characters long.
                                            ' "G12345" fails on length.
                                            If (Strings.Left(UCase(DBNullToStr(sheet.Cells(i, j).DisplayText)), 1) = "G" Or Strings.Left(UCase(DBNullToStr(sheet.Cells(i, j).DisplayText)), 1) = "H") And Len(DBNullToStr(sheet.Cells(i, j).DisplayText)) = 10 Then
                                            Else
                                                ' This path also raises TotalError and shows a
                                                ' MsgBox describing the format, so the user sees one
                                                ' popup for each bad cell.
                                                TotalError = TotalError + 1
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbNewLine & "15G : G000000001 & for 15H : H000000001)" & vbNewLine & "(Leave blank till allotted by Income Tax Dept)", MsgBoxStyle.OkOnly)
                                                AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                ElseIf j = 23 Then
                                    ' Column 23 keeps only "A" or "B". The check is case-sensitive
                                    ' after trimming, so "a" is cleared to blank.
                                    If DBNullToStr(sheet.Cells(i, j).DisplayText).Trim <> "A" And DBNullToStr(sheet.Cells(i, j).DisplayText).Trim <> "B" Then
                                        sheet.Cells(i, j).SetValue("")
                                    End If


                                ElseIf j = 24 Then
                                    ' strDeducteeAddress and RemStatus are reset for every row.
                                    ' The checks on columns 33 and 36 to 38 depend on what this
                                    ' branch leaves in them.
                                    strDeducteeAddress = ""
                                    RemStatus = ""
                                    ' PANS is first set from column 21. When AccYear is above 2012
                                    ' it is replaced by the PAN from column 4.
                                    PANS = UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText))


                                    ' The nature-of-remittance rules apply only from AccYear 2013.
                                    If AccYear > 2012 Then
                                        ' RemStatus holds the text as entered. It is trimmed only
                                        ' in the comparisons, and they are case-sensitive against
                                        ' uppercase literals, so lowercase entries do not match.
                                        RemStatus = DBNullToStr(sheet.Cells(i, j).DisplayText)
                                        PANS = DBNullToStr(sheet.Cells(i, 4).DisplayText)
                                        ' Section 194LC is exempt from the blank and 196D checks
                                        ' below.
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then
                                            ' For 196D, only "INTEREST PAYMENT" or "DIVIDEND" is
                                            ' accepted.
                                            If DBNullToStr(sheet.Cells(i, 0).DisplayText) = "196D" Then
                                                ' UCase on a literal only makes the constant
                                                ' uppercase. The cell value itself is not uppercased
                                                ' here.
                                                If Trim(RemStatus) <> UCase("INTEREST PAYMENT") And Trim(RemStatus) <> "DIVIDEND" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf RemStatus = "" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                        ' The 111A short-term gains nature is rejected before
                                        ' AccYear 2019, for any section.
                                        If Trim(RemStatus) = UCase("SHORT TERM CAPITAL GAINS U/S 111A") Then
                                            If AccYear < 2019 Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                        ' The placeholder-PAN rules need a non-blank nature and a
                                        ' section other than 194LC.
                                        If (DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" AndAlso RemStatus <> "") Then
                                            ' The rules below apply only when the PAN is one of
                                            ' the three placeholder words.
                                            If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                                ' A nature outside the nine listed values is an
                                                ' error only from AccYear 2016 and with a rate below
                                                ' 20.
                                                If Trim(RemStatus) <> UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES") And Trim(RemStatus) <> UCase("LONG TERM CAPITAL GAINS") And Trim(RemStatus) <> UCase("SHORT TERM CAPITAL GAINS") And Trim(RemStatus) <> UCase("INTEREST PAYMENT") And Trim(RemStatus) <> "ROYALTY" And Trim(RemStatus) <> "DIVIDEND" And Trim(RemStatus) <> UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") And Trim(RemStatus) <> UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB") And Trim(RemStatus) <> UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC") Then
                                                    ' Example: AccYear 2020, rate 5 and nature
                                                    ' "COMMISSION" give an error. The same row at rate
                                                    ' 20 passes.
                                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 10).DisplayText)) < 20 Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                Else
                                                    ' This branch checks the same nine natures. Here
                                                    ' DIVIDEND is compared after ToUpper, while the
                                                    ' others are compared as entered.
                                                    If Trim(RemStatus) = UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES") Or Trim(RemStatus) = UCase("LONG TERM CAPITAL GAINS") Or Trim(RemStatus) = UCase("SHORT TERM CAPITAL GAINS") Or Trim(RemStatus) = UCase("INTEREST PAYMENT") Or Trim(RemStatus) = "ROYALTY" Or Trim(RemStatus) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or Trim(RemStatus).ToUpper() = "DIVIDEND" Or Trim(RemStatus) = UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB") Or Trim(RemStatus) = UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC") Then
                                                        ' For a listed nature with a rate below 20, the
                                                        ' address is built and checked against columns 36,
                                                        ' 37 and 38.
                                                        If AccYear >= 2013 And Val(DBNullToStr(sheet.Cells(i, 10).DisplayText)) < 20 Then
                                                            ' The address is joined from columns 27 to 32 the
                                                            ' same way as in case 10. It stays non-empty for
                                                            ' this row, and later columns read it.
                                                            strDeducteeAddress = UCase(DBNullToStr(sheet.Cells(i, 27).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & DBNullToStr(sheet.Cells(i, 28).DisplayText).ToUpper
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells(i, 29).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells(i, 30).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells(i, 31).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells(i, 32).DisplayText))
                                                            ' "OTHER INCOME" is handled with reversed logic from
                                                            ' the other listed natures.
                                                            If Trim(RemStatus) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                                ' For "OTHER INCOME", any empty part leaves the cell
                                                                ' white. An error is raised only when all four parts
                                                                ' are filled.
                                                                If Trim(strDeducteeAddress) = "" Or DBNullToStr(sheet.Cells(i, 36).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 37).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 38).DisplayText) = "" Then
                                                                    sheet.Cells(i, j).FillColor = Color.White
                                                                Else
                                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                                End If
                                                            Else
                                                                ' For the other listed natures, any empty part among
                                                                ' the address and columns 36, 37 and 38 is an error.
                                                                If Trim(strDeducteeAddress) = "" Or DBNullToStr(sheet.Cells(i, 36).DisplayText) = "" Or
                                                                    DBNullToStr(sheet.Cells(i, 37).DisplayText) = "" Or DBNullToStr(sheet.Cells(i, 38).DisplayText) = "" Then
                                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                                    AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf j = 26 Then
                                    ' A blank column 26 is recorded as an error, but no red fill
                                    ' is set.
                                    If DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Country", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                ElseIf j = 33 Then
                                    ' The address check on column 33 applies from AccYear 2016,
                                    ' with a rate below 20, for sections other than 194LC.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 10).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then
                                            RemStatus = DBNullToStr(sheet.Cells(i, 24).DisplayText)
                                            ' PANS and strDeducteeAddress keep the values set for
                                            ' this row by the column 24 branch. That relies on the
                                            ' ascending column order of the loop.
                                            If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                                If UCase(RemStatus) <> UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    ' strDeducteeAddress is non-empty only when the
                                                    ' listed-nature branch at column 24 built it. In
                                                    ' every other case the address columns are flagged
                                                    ' here.
                                                    If strDeducteeAddress = "" Then
                                                        sheet.Cells(i, 27).FillColor = Color.Red
                                                        sheet.Cells(i, 28).FillColor = Color.Red
                                                        sheet.Cells(i, 29).FillColor = Color.Red
                                                        sheet.Cells(i, 30).FillColor = Color.Red
                                                        sheet.Cells(i, 31).FillColor = Color.Red
                                                        sheet.Cells(i, 32).FillColor = Color.Red
                                                        sheet.Cells(i, 33).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Deductee Addresss", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, 27).FillColor = Color.White
                                                        sheet.Cells(i, 28).FillColor = Color.White
                                                        sheet.Cells(i, 29).FillColor = Color.White
                                                        sheet.Cells(i, 30).FillColor = Color.White
                                                        sheet.Cells(i, 31).FillColor = Color.White
                                                        sheet.Cells(i, 32).FillColor = Color.White
                                                        sheet.Cells(i, 33).FillColor = Color.White
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                                ElseIf j = 36 Then

                                    ' The local named LCPAN holds this column's own text, column
                                    ' 36, for the blank test.
                                    Dim LCPAN As String = DBNullToStr(sheet.Cells(i, j).DisplayText)
                                    Dim LCSection As String = UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText))

                                    ' This uses the same conditions as column 33: AccYear 2016 or
                                    ' later, a rate below 20, a section other than 194LC and a
                                    ' placeholder PAN.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 10).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then
                                            RemStatus = DBNullToStr(sheet.Cells(i, 24).DisplayText)
                                            ' PANS still holds the column 4 PAN written at column
                                            ' 24 for this row.
                                            If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                                ' For "OTHER INCOME", and for any nature except
                                                ' "DIVIDEND", this column and the built address must
                                                ' both be non-empty.
                                                If UCase(RemStatus) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    ' Example: a placeholder PAN, rate 10 and nature
                                                    ' "ROYALTY" with this cell blank is flagged. With
                                                    ' the cell filled and an address built at column 24,
                                                    ' it turns white.
                                                    If LCPAN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Email id", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    End If
                                                ElseIf Trim(RemStatus) <> "DIVIDEND" Then
                                                    If LCPAN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Email id", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf j = 37 Then
                                    ' Column 37 follows the same rule as column 36, with its own
                                    ' message.
                                    Dim LCPAN As String = DBNullToStr(sheet.Cells(i, j).DisplayText)
                                    Dim LCSection As String = UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText))
                                    ' The same AccYear, rate, section and PANS conditions apply. A
                                    ' "DIVIDEND" nature is skipped.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 10).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then
                                            RemStatus = DBNullToStr(sheet.Cells(i, 24).DisplayText)
                                            If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                                If UCase(RemStatus) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    If LCPAN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid ContactNo", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    End If
                                                ElseIf Trim(RemStatus) <> "DIVIDEND" Then
                                                    If LCPAN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid ContactNo", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf j = 38 Then
                                    ' Column 38 follows the same rule again, with the same
                                    ' exemptions.
                                    Dim LCPAN As String = DBNullToStr(sheet.Cells(i, j).DisplayText)
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(i, 10).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194LC" Then
                                            RemStatus = DBNullToStr(sheet.Cells(i, 24).DisplayText)
                                            If PANS = "PANNOTAVBL" Or PANS = "PANINVALID" Or PANS = "PANAPPLIED" Then
                                                If UCase(RemStatus) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    If LCPAN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid TIN_UID", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    End If
                                                ElseIf Trim(RemStatus) <> "DIVIDEND" Then
                                                    If LCPAN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid TIN_UID", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf j = 39 Then 'added Amount field for Cash Withdrawal

                                    ' Column 39 may be filled only for section 194N. In any other
                                    ' section a value is an error.
                                    If (DBNullToStr(sheet.Cells(i, j).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194N") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' For 194N, the amount must equal the payment in column 7,
                                    ' compared as numbers. "1000.0" and "1000" match.
                                    If (DBNullToStr(sheet.Cells(i, j).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194N" AndAlso (DBNullTodouble(sheet.Cells(i, j).DisplayText) <> DBNullTodouble(sheet.Cells(i, 7).DisplayText))) Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                ElseIf j = 40 Then
                                    'added Amount field for Cash Withdrawal
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells(i, 21).DisplayText))
                                    ' Column 40 may be filled only for section 194NF. In any other
                                    ' section a value is an error.
                                    If (DBNullToStr(sheet.Cells(i, j).DisplayText) <> "" And DBNullToStr(sheet.Cells(i, 0).DisplayText) <> "194NF") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' For 194NF, exactly one of columns 40 and 41 must be filled.
                                    ' Both filled is an error.
                                    If (DBNullToStr(sheet.Cells(i, 40).DisplayText) <> "") And (DBNullToStr(sheet.Cells(i, 41).DisplayText) <> "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount , Please fill amount either in column (AM) or (AN) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf (DBNullToStr(sheet.Cells(i, 40).DisplayText) = "") And (DBNullToStr(sheet.Cells(i, 41).DisplayText) <> "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    ElseIf (DBNullToStr(sheet.Cells(i, 40).DisplayText) <> "") And (DBNullToStr(sheet.Cells(i, 41).DisplayText) = "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    ElseIf (DBNullToStr(sheet.Cells(i, j).DisplayText) = "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount can't be blank, Please fill amount either in column (AM) or (AN) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' When only column 40 is filled, it must equal the payment in
                                    ' column 7.
                                    If (DBNullToStr(sheet.Cells(i, 40).DisplayText) <> "") And (DBNullToStr(sheet.Cells(i, 41).DisplayText) = "") And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" AndAlso (DBNullTodouble(sheet.Cells(i, j).DisplayText) <> DBNullTodouble(sheet.Cells(i, 7).DisplayText)) Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                    ' A filled column 40 with a rate below 1.5 is an error unless
                                    ' the reason is "M". For example, rate 1 with reason "N" is
                                    ' flagged.
                                    If (DBNullToStr(sheet.Cells(i, 40).DisplayText) <> "" And DBNullTodouble(sheet.Cells(i, 10).DisplayText) < 1.5 And DBNullToStr(sheet.Cells(i, 0).DisplayText) = "194NF" And CurrentVal <> "M") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                ElseIf j = 41 Then
                                    ' Column 41 is required when the payment date's year is 2023
                                    ' or later. A blank payment date skips the check.
                                    If DBNullToStr(sheet.Cells(i, 8).DisplayText) <> "" AndAlso Year(CDate(DBNullToStr(sheet.Cells(i, 8).DisplayText))) >= 2023 Then
                                        ' The test is on the raw DisplayText, so a value made only
                                        ' of spaces counts as filled.
                                        If sheet.Cells(i, j).DisplayText = "" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Whether deductee opting out of taxation regime u/s 115BAC (1A)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If

                                End If

                        End Select

                    Next
' Every row that is not stopped by the blank-row exit reaches this label, whether or not it had
' errors.
PassblankPAN:
                    ' iDeducteeInfo is the progress count shown in the waiting message.
                    iDeducteeInfo = iDeducteeInfo + 1
                    ' The row is added to DT even when it has errors. DT therefore holds one row
                    ' per checked sheet row.
                    DT.Rows.Add(drow)

                Next

                ' AcceptChanges marks all added rows as unchanged, so later code that reads DT
                ' sees no pending row states.
                If iTotalRows > 0 Then
                    DT.AcceptChanges()
                End If
                ' The row after the last checked one, iTotalRows + 1, has its column 15 total
                ' cleared when it reads as zero.
                If Val(Trim(sheet.Cells(iTotalRows + 1, 15).DisplayText.ToString)) = 0.0 Then
                    sheet.Cells(iTotalRows + 1, 15).SetValue("")
                End If
                ' Column 17 in that row is cleared the same way. With iTotalRows = 6 this is row
                ' index 7.
                If Val(Trim(sheet.Cells(iTotalRows + 1, 17).DisplayText.ToString)) = 0.0 Then
                    sheet.Cells(iTotalRows + 1, 17).SetValue("")
                End If

                ' EndUpdate is called here on the normal path, and clearing IsInUpdate stops
                ' Finally from calling it again.
                workbook.EndUpdate()
                IsInUpdate = False
                ' If the count is 0, it is set to 1 when row index 2 has a section, a name and a
                ' PAN.
                If dlTotalNoDeductee = 0 Then
                    ' This re-reads row index 2 after validation, so the trimmed and uppercased
                    ' values written earlier are the ones tested.
                    If Trim(sheet.Cells(2, 0).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 6).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 4).DisplayText.ToString) <> "" Then
                        dlTotalNoDeductee = 1
                    End If
                End If
                ' The waiting indicator started in the loop is closed before any message box.
                FinishWaiting()
                CreateLog("ValidateDeductee Checking.. End", "Excel 26Q", "ValidateDeductee")

                ' A count below 1 adds to TotalError and tells the user that at least one deductee
                ' is required.
                If dlTotalNoDeductee < 1 Then
                    TotalError = TotalError + 1
                    MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
                End If
            End If

        Catch ex As Exception

            ' The first message shows the raw zero-based i and j. The second one shows the same
            ' position in 1-based form.
            MsgBox("R:" & i & ",C" & j)
            FinishWaiting()
            ' The row's name and PAN are read again to build the message.
            MsgBox("Error in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 4).DisplayText) & "  , Error Type : " & ex.Message)
        Finally
            ' This matches the BeginUpdate at the start for early exits, exceptions and the
            ' delete-row path. It stays silent on the normal path because IsInUpdate is already
            ' False there.
            If IsInUpdate Then
                workbook.EndUpdate()
            End If
        End Try


    End Sub


End Class
