Imports System.IO
Imports DevExpress.Spreadsheet


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Sub ValidateDeductee27EQ()
        tmpExptDeducteeSrNo = 0

        ' Declared outside the row loop, but only read in the column 8+N case after being set in
        ' the same row iteration, so a value left from an earlier row is never used.
        Dim dDateProcessing As String = ""
        Dim dVarYear As Double = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim strPan As String = ""

        Try
            ' These totals are class members, so they are zeroed at the start of every run.
            ' TotalError is raised only by three explicit increments below (a missing deduction
            ' date, checked twice, and too many TDS decimals). Every other failure is recorded
            ' only through AddErrorInList.
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0
            iDeducteeInfo = 0

            ' From 2026 the sheet has two extra columns after column 1, so every column from the
            ' PAN onward is addressed as its base index plus NewSectionColno, while columns 0 and
            ' 1 keep fixed indices. For example, the PAN sits at index 2 in the old layout and at
            ' index 4 in the new one. strSheetname is the sheet name passed to every
            ' AddErrorInList call below.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Collectee Details")
                'From 2026 onwards the Collectee Details sheet has additional columns
                NewSectionColno = 2
                strSheetname = "New Collectee Details"   'For Error Logging Purpose
            Else
                sheet = workbook.Worksheets("Collectee Details")
                NewSectionColno = 0
                strSheetname = "Collectee Details"   'For Error Logging Purpose
            End If

            Dim No_OfRow As Integer = 0

            sheetChallan = workbook.Worksheets("Challan Details")

            ' Batches the many fill and value writes below; the matching EndUpdate comes after the
            ' row loop.
            workbook.BeginUpdate()


            ' Last used row plus 100 is only a ceiling. The loop below ends at the first row whose
            ' column A text is blank.
            Dim totalChallanRow As Integer = sheetChallan.GetDataRange().BottomRowIndex + 100

            ' Rebuilt on every run. The key is the Challan sheet row index and the value is the
            ' serial number parsed from column A.
            ChallanNoList = New Dictionary(Of String, Integer)()


            ' Reading starts at row index 3 (Excel row 4), so the rows above it are never added.
            For xy As Integer = 3 To totalChallanRow


                If sheetChallan.Cells(xy, 0).DisplayText = "" Then
                    Exit For
                End If

                ' The Integer row index becomes the String key, and row indices are unique, so Add
                ' cannot meet a duplicate key. Val parses only leading digits: "12A" gives 12 and
                ' text with no leading number gives 0.
                ChallanNoList.Add(xy, Val(sheetChallan.Cells(xy, 0).DisplayText))
            Next
            Dim dr As DevExpress.Spreadsheet.Range
            ' Counts consecutive rows from index 1. A row ends the count only when column 0 and
            ' the name column (4+N) are both blank after trimming, so a row with only one of them
            ' filled still counts.
            dr = sheet.GetDataRange()
            No_OfRow = 0
            For i = 1 To dr.BottomRowIndex

                If Trim(sheet.Cells(i, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString) = "" Then
                    Exit For
                End If
                No_OfRow = No_OfRow + 1
            Next
            ' Row index 1 is included in this count but is not validated below. For example, if
            ' rows 1 to 51 are filled, the count is 51 while the validation loop covers rows 2 to
            ' 51.
            TotalDeducteeCount = No_OfRow
            ' Above 50,000 counted rows, premium status is decided here. Only a non-premium sheet
            ' above 100,000 rows is stopped; non-premium sheets from 50,001 to 100,000 rows carry
            ' on.
            If TotalDeducteeCount > 50000 Then
                Dim isPremium As Boolean = False
                If System.IO.File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                    Dim file As New System.IO.StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                    ' VB converts the first line to Boolean: "True" or "False" in any case, or a
                    ' number (0 is False). Any other text throws, and the outer Catch reports it.
                    isPremium = file.ReadLine()
                End If
                If isPremium = False Then
                    ' Reached when the settings file is absent or its first line converts to
                    ' False. The result of PostDeducteeDetails replaces the flag; it gets the
                    ' assessee label text, the last character of nQuarter (for example "3" from
                    ' "Q3"), FormName and the row count.
                    Dim log = PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                    isPremium = log
                End If
                IsPremiumClient = isPremium

                If isPremium Then

                Else
                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        Exit Sub
                    End If
                End If
            End If
            ' Reset on every run, whatever the row count.
            IsDeducteeExcess1Lakh = False


            ' If row index 3 (Excel row 4) is blank in column 1 while the next row has a value,
            ' that row is marked for deletion in red across columns 1 to 5, and no other
            ' validation runs in this call. In the 2026 layout, column 1 is the extra section
            ' column.
            If Trim(sheet.Cells(3, 1).DisplayText.ToString) = "" And Trim(sheet.Cells(4, 1).DisplayText.ToString) <> "" Then
                sheet.Cells(3, 1).Value = "Delete This Row"
                For i = 1 To 5
                    sheet.Cells(3, i).FillColor = Color.Red
                Next
            Else

                CreateLog("ValidateDeductee Checking.. start", "Excel 27EQ", "ValidateDeductee")
                ' The table is built only when rows were counted. The validation loop runs from 2,
                ' so with a count below 2 it never touches DT. Each validated row adds one
                ' DataRow, filled by the TDS, surcharge, cess, total, deposited and challan cases.
                If No_OfRow > 0 Then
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
                End If

                ' i is the zero-based sheet row. Error entries report i + 1, the Excel row number;
                ' for example, index 2 is Excel row 3.
                For i = 2 To No_OfRow
                    Dim dr1 As DataRow
                    dr1 = DT.NewRow()

                    ' Reloaded from column 11+N in the column 8+N, 9+N and 15+N cases, so each
                    ' case sees the tax value as it stands when that column is reached.
                    Dim nTaxtoBeDeposited As Double = 0

                    ' Set to the data-row count so far. For rows 2 to 51 it ends at 50.
                    dlTotalNoDeductee = i - 1


                    ' Each row in this range already passed the counting test on column 0 or 4+N,
                    ' so this exit acts as a guard. A row that exits here is not added to DT.
                    If Trim(sheet.Cells(i, 0).DisplayText.ToString) = "" And
                        Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString) = "" And
                        Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString) = "" _
                        Then
                        Exit For
                    Else
                        ' Columns are visited in ascending order, and each cell is first reset to
                        ' white so highlights from an earlier run do not persist. The reset also
                        ' clears a red fill that an earlier column in the same row put on this
                        ' cell. The range ends at 37, which is column 35+N in the 2026 layout. In
                        ' the old layout, columns 36 and 37 match no case and get only the white
                        ' reset.
                        For j = 0 To 37
                            sheet.Cells(i, j).FillColor = Color.White

                            Select Case j
                                Case 0
                                    sheet.Cells(i, j).FillColor = Color.White
                                    ' An empty section is an error; otherwise
                                    ' CheckSectionDeductee27EQ decides.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Section.", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    Else
                                        CheckSectionDeductee27EQ(i, j)

                                    End If

                                    ' The trim and upper-case happen after the checks, so the
                                    ' checks see the raw text. Later cases that read column 0 in
                                    ' this row see the normalised value.
                                    sheet.Cells(i, j).SetValue(Trim(sheet.Cells(i, j).DisplayText.ToString).ToUpper())

                                Case 1
                                    ' There are three layouts of this column by year. From 2026,
                                    ' the section is checked and the party code goes to column
                                    ' 1+N. From 2023 to 2025, the code is this column itself.
                                    ' Before 2023, CheckDeducteeCode handles it.
                                    If CDbl(AccYear) >= 2026 Then
                                        If Not GetNewSection2025_Form27EQ(i, sheet.Cells(i, 0).DisplayText) Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            ' The message text is built from the header in row 0
                                            ' of column 1.
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid " + sheet.Cells(0, j).DisplayText.ToString, sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If

                                        Dim panVal As String = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText))

                                        ' For the three placeholder PAN values, "10" is filled in
                                        ' only when the code cell is empty; an existing code is
                                        ' left alone.
                                        If panVal = "PANNOTAVBL" Or panVal = "PANAPPLIED" Or panVal = "PANINVALID" Then
                                            Dim Code = "10"
                                            If UtilityFunction.DBNullToStr(sheet.Cells(i, j + NewSectionColno).DisplayText).Trim = "" Then
                                                sheet.Cells(i, j + NewSectionColno).Value = Code
                                            End If
                                        Else
                                            ' Whatever CheckPartyStatus returns is written back,
                                            ' except "Invalid" or an empty string, which leave the
                                            ' cell as it is.
                                            Dim Code As String = CheckPartyStatus(i, j + NewSectionColno, panVal)
                                            If Code <> "Invalid" And Code <> "" Then
                                                sheet.Cells(i, j + NewSectionColno).SetValue(Code)
                                            End If
                                        End If

                                    ElseIf CDbl(AccYear) >= 2023 Then
                                        ' Same rule as the 2026 branch, but the PAN is read from
                                        ' the fixed column 2 and the code is written into column 1
                                        ' itself.
                                        Dim panVal As String = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 2).DisplayText))

                                        If panVal = "PANNOTAVBL" Or panVal = "PANAPPLIED" Or panVal = "PANINVALID" Then
                                            Dim Code = "10"
                                            If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText).Trim = "" Then
                                                sheet.Cells(i, j).SetValue(Code)
                                            End If
                                        Else
                                            Dim Code As String = CheckPartyStatus(i, j, panVal)
                                            If Code <> "Invalid" And Code <> "" Then
                                                sheet.Cells(i, j).SetValue(Code)
                                            End If
                                        End If
                                    Else
                                        ' Accounting years before 2023 use the older deductee-code
                                        ' check.
                                        CheckDeducteeCode(i, j)

                                    End If
                                Case 2 + NewSectionColno 'Pan

                                    ' The PAN is trimmed and upper-cased in the cell before it is
                                    ' checked. Later columns in this row, such as the reason and
                                    ' non-resident checks, compare it exactly against the
                                    ' placeholder values and rely on this.
                                    sheet.Cells(i, j).SetValue(Trim(sheet.Cells(i, j).DisplayText.ToString).ToUpper())
                                    If IsValidPAN(UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText))) = False Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid PAN", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' This is independent of IsValidPAN, so a 12-character PAN can
                                    ' produce two error entries.
                                    If Len(UCase(sheet.Cells(i, j).DisplayText)) > 10 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid PAN - PAN is more than 10 digit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                Case 3 + NewSectionColno 'Pan Ref

                                    ' The fill is matched by its KnownColor name, so only a fill
                                    ' that reports the known color Red is reset before CheckPanRef
                                    ' runs.
                                    If sheet.Cells(i, j).FillColor.ToKnownColor().ToString().ToUpper() = "RED" Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    End If

                                    CheckPanRef(i, j)

                                Case 4 + NewSectionColno 'Deductee Name
                                    ' A blank name is flagged; there is no other format check
                                    ' here.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Deductee Name", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                Case 5 + NewSectionColno
                                    ' An empty cell in this column is defaulted to "0.00"; any
                                    ' other value is kept as is.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).SetValue("0.00")
                                    End If

                                Case 6 + NewSectionColno 'Credit/Payment

                                    ' An empty amount fails both this check and the zero check
                                    ' below, so it gets two error entries.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' Only non-negative amounts are added to dlDeducteeTotal. A
                                    ' negative value such as "-200" is neither summed nor caught
                                    ' by the zero check.
                                    If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) >= 0 Then
                                        dlDeducteeTotal = dlDeducteeTotal + UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText)
                                    End If
                                    If Val(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                Case 7 + NewSectionColno
                                    sheet.Cells(i, j).FillColor = Color.White
                                    ' The date must be present and pass IsValidDate. Later columns
                                    ' call CDate on this text, so unparseable text throws there
                                    ' and the Catch block ends the whole run, reporting this row
                                    ' and that column.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    Else
                                        If IsValidDate(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) = False Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If

                                Case 8 + NewSectionColno

                                    ' The reference date is 31 March of the year after AccYear;
                                    ' for example, AccYear 2024 gives "31/03/2025". The hard-coded
                                    ' date strings passed to CDate here and below are read by the
                                    ' current culture, so they assume a day/month/year format.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, 15 + NewSectionColno).DisplayText) <> "" Then
                                        dVarYear = Val(AccYear) + 1
                                        dDateProcessing = "31/03/" & dVarYear
                                    End If
                                    nTaxtoBeDeposited = Val(sheet.Cells(i, 11 + NewSectionColno).DisplayText.ToString)
                                    ' The flag is filled only when it is empty; a value the user
                                    ' entered is kept. A deduction date equal to the reference
                                    ' date gives "Y" before 2010 and "N" from 2010. Any other date
                                    ' gives "N".
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        If sheet.Cells(i, 15 + NewSectionColno).DisplayText <> "" And nTaxtoBeDeposited > 0 Then
                                            If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 15 + NewSectionColno).DisplayText)) = CDate(dDateProcessing) Then
                                                If CDbl(AccYear) < 2010 Then
                                                    sheet.Cells(i, j).SetValue("Y")
                                                Else
                                                    sheet.Cells(i, j).SetValue("N")
                                                End If
                                            Else
                                                sheet.Cells(i, j).SetValue("N")
                                            End If
                                        ElseIf sheet.Cells(i, 15 + NewSectionColno).DisplayText = "" And nTaxtoBeDeposited > 0 Then
                                            sheet.Cells(i, 15 + NewSectionColno).FillColor = Color.Red
                                            TotalError = TotalError + 1

                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, 15 + NewSectionColno).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells(i, 15 + NewSectionColno).GetReferenceA1().ToString(), "0")
                                        End If

                                    End If

                                Case 9 + NewSectionColno 'Rate

                                    If sheet.Cells(i, j).FillColor.ToKnownColor().ToString().ToUpper() = "RED" Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    End If

                                    ' An empty rate is defaulted to "0.0000" before
                                    ' CheckRateAmount runs.
                                    If sheet.Cells(i, j).DisplayText = "" Then
                                        sheet.Cells(i, j).SetValue("0.0000")
                                    End If

                                    CheckRateAmount(i, j)

                                    nTaxtoBeDeposited = Val(sheet.Cells(i, 11 + NewSectionColno).DisplayText.ToString)

                                    Dim RateType As String = UtilityFunction.DBNullToStr(sheet.Cells(i, 0).DisplayText)
                                    Dim RateAmount As String = UtilityFunction.DBNullToStr(sheet.Cells(i, 9 + NewSectionColno).DisplayText)
                                    ' The two exemption flags come from columns 29+N and 31+N and
                                    ' are trimmed and upper-cased. They are compared below only
                                    ' against "YES" and "NO" respectively.
                                    Dim HigherLowerDedRate As String = UtilityFunction.DBNullToStr(sheet.Cells(i, 29 + NewSectionColno).DisplayText).Trim.ToUpper
                                    Dim LowerDedCertExist As String = UtilityFunction.DBNullToStr(sheet.Cells(i, 31 + NewSectionColno).DisplayText).Trim.ToUpper
                                    Dim HigherDedStatus As String = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 20 + NewSectionColno).DisplayText))
                                    Dim PanType As String = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText))
                                    If CDbl(AccYear) > 2016 Then
                                        ' Minimum rates apply to placeholder PANs: P needs at
                                        ' least 5 and Q or O at least 10. R needs at least 1 and
                                        ' other sections at least 5, unless column 29+N is "YES"
                                        ' or column 31+N is "NO".
                                        If PanType = "PANNOTAVBL" Or PanType = "PANINVALID" Or PanType = "PANAPPLIED" Then 'only for this pan types
                                            If RateType.Trim.ToUpper = "P" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) < 5 Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf RateType.Trim.ToUpper = "Q" Or RateType.Trim.ToUpper = "O" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) < 10 Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf RateType.Trim.ToUpper = "R" And HigherLowerDedRate <> "YES" And LowerDedCertExist <> "NO" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) < 1 Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) < 5 And HigherLowerDedRate <> "YES" And LowerDedCertExist <> "NO" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                            ' For R, the threshold depends on the payment date.
                                            ' Before 01/04/2021 any rate above 1 is an error. From
                                            ' that date, a rate below 1 without an exemption flag
                                            ' is an error, so it is logged a second time.
                                            If RateType.Trim.ToUpper = "R" Then

                                                If CDate(Trim(sheet.Cells(i, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2021") Then
                                                    If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) > 1 Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                Else
                                                    If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) < 1 And HigherLowerDedRate <> "YES" And LowerDedCertExist <> "NO" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If

                                            End If

                                            ' This check ignores the exemption flags: any section
                                            ' other than P, Q, O or R with a rate below 5 is
                                            ' flagged.
                                            If RateType.Trim.ToUpper <> "P" And RateType.Trim.ToUpper <> "Q" _
                                                    And RateType.Trim.ToUpper <> "O" And RateType.Trim.ToUpper <> "R" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) < 5 Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If

                                        ElseIf CDbl(AccYear) >= 2021 Then
                                            ' This applies to ordinary PANs from 2021. The
                                            ' section's rate from GetHigherTCSRate27EQ is raised
                                            ' to at least 5; a returned 1 becomes 5.
                                            Dim HigherDedRate As Double = GetHigherTCSRate27EQ(sheet.Cells(i, 0).DisplayText.Trim)

                                            If HigherDedRate < 5 Then HigherDedRate = 5


                                            ' The raised rate is enforced only when the reason
                                            ' column (20+N) is "I" and the payment date is on or
                                            ' after 01/07/2021. For example, a rate of 2 against a
                                            ' floor of 5 is an error.
                                            If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText)) >= CDate("01/07/2021") _
                                                And HigherDedStatus.ToUpper = "I" _
                                                And Val(sheet.Cells(i, j).DisplayText.Trim) < HigherDedRate Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Higher deduction rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If


                                        End If 'end of PAN type check

                                    End If 'If CDbl(AccYear) > 2016 

                                    ' A zero rate is an error when column 12+N holds a positive
                                    ' amount.
                                    If Val(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0 Then
                                        If Val(sheet.Cells(i, 12 + NewSectionColno).DisplayText.ToString) > 0 Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                Case 10 + NewSectionColno 'Remarks
                                    ' The remarks column is always cleared, whatever was entered.
                                    sheet.Cells(i, j).SetValue("")

                                Case 11 + NewSectionColno 'Tax Deducted
                                    ' Empty becomes "0.00" before CheckAmount runs. The TDS value
                                    ' goes into DT before the decimal check.
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).SetValue("0.00")
                                    End If
                                    CheckAmount(i, j)
                                    dr1("TDS") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)

                                    ' InStr is 1-based, so more than two decimals is detected when
                                    ' the length minus 2 exceeds the dot position. "12.345" has
                                    ' length 6 and the dot at 3, so 4 > 3 and it fails. "12.34"
                                    ' gives 3, which is not > 3, so it passes.
                                    If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                        If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            ' This is the only amount check that also increments
                                            ' TotalError.
                                            TotalError = TotalError + 1
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid TDS", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                Case 12 + NewSectionColno 'Surcharge
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).SetValue("0.00")
                                    End If
                                    CheckAmount(i, j)
                                    ' Same two-decimal rule as the TDS column. The surcharge value
                                    ' goes into DT after the check.
                                    If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                        If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Surcharge", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    dr1("Surcharge") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)

                                Case 13 + NewSectionColno 'Education Cess
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).SetValue("0.00")
                                    End If
                                    ' Same default, CheckAmount and two-decimal rule as the TDS
                                    ' column.
                                    CheckAmount(i, j)
                                    If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                        If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Education Cess", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    dr1("EducationCess") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)

                                Case 14 + NewSectionColno 'Total
                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).SetValue("0.00")
                                    End If

                                    sheet.Cells(i, j).FillColor = Color.White

                                    ' Any entered total is overwritten with columns 11+N, 12+N and
                                    ' 13+N added together; for example, 100 + 0 + 4 gives 104.
                                    ' Those columns were already defaulted to "0.00" earlier in
                                    ' the row.
                                    sheet.Cells(i, j).SetValue(UtilityFunction.DBNullTodecimal(sheet.Cells(i, 11 + NewSectionColno).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(i, 12 + NewSectionColno).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(i, 13 + NewSectionColno).DisplayText))

                                    ' Accumulates the recomputed column 14+N totals across all
                                    ' rows.
                                    dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells(i, j).DisplayText.ToString())

                                    CheckAmount(i, j)
                                    ' A zero total is an error only when the rate column is
                                    ' positive.
                                    If Val(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0 Then
                                        If Val(sheet.Cells(i, 9 + NewSectionColno).DisplayText.ToString) > 0 Then   'Rate > 0 Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                        If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    dr1("TotalTaxDeducted") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)

                                Case 15 + NewSectionColno 'Date on which tax was deducted

                                    nTaxtoBeDeposited = Val(sheet.Cells(i, 11 + NewSectionColno).DisplayText.ToString)
                                    ' The deduction date is blanked whenever the rate or the tax
                                    ' is zero.
                                    If Val(sheet.Cells(i, 9 + NewSectionColno).DisplayText.ToString) = 0 _
                                        Or nTaxtoBeDeposited = 0 Then

                                        sheet.Cells(i, j).SetValue("")

                                    End If

                                    ' The order matters. With rate 0 but tax above 0, the date was
                                    ' just blanked and is then reported missing. Val reads only
                                    ' leading digits, so "15/06/2024" gives 15 and goes on to
                                    ' CheckQuarterDate, while text starting with a zero value is
                                    ' blanked.
                                    If nTaxtoBeDeposited > 0 And sheet.Cells(i, j).DisplayText.ToString = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        TotalError = TotalError + 1
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Val(sheet.Cells(i, j).DisplayText.ToString) = 0 Then
                                        sheet.Cells(i, j).SetValue("")


                                    ElseIf Val(sheet.Cells(i, 9 + NewSectionColno).DisplayText.ToString) = 0 Then
                                        sheet.Cells(i, j).SetValue("")


                                    Else
                                        'Code Checks Quarter Date
                                        CheckQuarterDate(i, j)
                                        'End checks Quarter Date
                                    End If
                                    ' Runs for every row at this column, whichever branch above
                                    ' was taken.
                                    CheckRateAmountNill(i)

                                Case 16 + NewSectionColno 'Total Tax Deposited

                                    sheet.Cells(i, j).FillColor = Color.White

                                    If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).SetValue("0.00")
                                    End If

                                    CheckAmount(i, j)

                                    ' The entered value is replaced by the same sum as the total
                                    ' column, after CheckAmount has already looked at the old
                                    ' value. checkDepositAmtValidation and the decimal check then
                                    ' see the recomputed sum.
                                    sheet.Cells(i, j).SetValue(UtilityFunction.DBNullTodecimal(sheet.Cells(i, 11 + NewSectionColno).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(i, 12 + NewSectionColno).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(i, 13 + NewSectionColno).DisplayText))
                                    checkDepositAmtValidation(i, j)
                                    If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                        If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    dr1("TotalTaxDeposited") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                                Case 17 + NewSectionColno
                                    sheet.Cells(i, j).FillColor = Color.White
                                    ' Bank code validation is left entirely to checkBankCode,
                                    ' after the fill reset.
                                    checkBankCode(i, j)

                                ' Matching this column does nothing beyond the white reset at the
                                ' top of the loop.
                                Case 18 + NewSectionColno
                                    'For Nill Challan Start
                                Case 19 + NewSectionColno
                                    sheet.Cells(i, j).FillColor = Color.White

                                    ' The nil-challan adjustment runs before the availability
                                    ' check, so IsChallanNoAvailable sees the adjusted value.
                                    SetZeroForNillChallan(i, j)

                                    'Checks Challan code entered in Challan Details
                                    If IsChallanNoAvailable(i, j) = False Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If Val(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) = 0 Then

                                        If Val(sheet.Cells(i, 9 + NewSectionColno).DisplayText.ToString) > 0 Then

                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")


                                        End If

                                    End If


                                    ' An empty serial number can collect up to three entries: not
                                    ' available, zero with a positive rate, and empty with a
                                    ' positive deposited amount.
                                    If Val(sheet.Cells(i, 16 + NewSectionColno).DisplayText) > 0 And UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                    End If

                                    ' Val gives a Double that is stored in the String column: "3"
                                    ' stays "3" and "abc" becomes "0".
                                    dr1("ChallanNo") = Val(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText))

                                Case 20 + NewSectionColno 'If you not Deduct at Higher Rate'
                                    If sheet.Cells(i, j).FillColor.ToKnownColor().ToString().ToUpper() = "RED" Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    End If

                                    ' PanCurrentVal2 is column 30+N, which is checked below for
                                    ' "NO" when the reason is "I".
                                    Dim PanCurrentVal2 As String = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 30 + NewSectionColno).DisplayText))
                                    If i = 3 Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    End If

                                    ' Assigning Val's Double to Integer rounds to the nearest even
                                    ' number, so TDS of 0.4 or 0.5 counts as 0 in the Amt = 0
                                    ' tests below. A value beyond the Integer range throws into
                                    ' the Catch block.
                                    Dim Amt As Integer = Val(sheet.Cells(i, 11 + NewSectionColno).DisplayText)

                                    Dim TypeOfPayment As String = UtilityFunction.DBNullToStr(sheet.Cells(i, 0).DisplayText)
                                    strPan = UtilityFunction.DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)
                                    CurrentVal = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 20 + NewSectionColno).DisplayText))

                                    ' In the 2026 layout, the reason code is checked against the
                                    ' section code read from the fixed column 2.
                                    If CDbl(AccYear) >= 2026 Then
                                        Dim SectionCode As String = ""
                                        SectionCode = sheet.Cells(i, 2).DisplayText

                                        ' strPan is compared exactly; the PAN column was already
                                        ' upper-cased earlier in this row. For placeholder PANs,
                                        ' any reason other than "C", including empty, is flagged.
                                        If strPan = "PANNOTAVBL" Or strPan = "PANINVALID" Or strPan = "PANAPPLIED" Then
                                            If CurrentVal <> "C" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            ElseIf CurrentVal = "" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                        ElseIf CurrentVal = "A" Or CurrentVal = "C" Then
                                            ' Each reason code is allowed only with its own list
                                            ' of section codes. A and C allow 1068 to 1092, B 1068
                                            ' to 1074, F 1086 to 1089, K and Y 1086 to 1087, and Z
                                            ' 1075 to 1085. An empty reason or any other code
                                            ' passes.
                                            If ({"1068", "1069", "1070", "1071", "1072", "1073", "1074", "1075", "1076", "1077", "1078", "1079", "1080", "1081", "1082", "1083", "1084", "1085", "1086", "1087", "1088", "1089", "1090", "1091", "1092"}.Contains(SectionCode)) = False Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf CurrentVal = "B" Then
                                            If ({"1068", "1069", "1070", "1071", "1072", "1073", "1074"}.Contains(SectionCode)) = False Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf CurrentVal = "F" Then
                                            If ({"1086", "1087", "1088", "1089"}.Contains(SectionCode)) = False Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                        ElseIf CurrentVal = "K" Or CurrentVal = "Y" Then
                                            If ({"1086", "1087"}.Contains(SectionCode)) = False Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf CurrentVal = "Z" Then
                                            If ({"1075", "1076", "1077", "1078", "1079", "1080", "1081", "1082", "1083", "1084", "1085"}.Contains(SectionCode)) = False Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                    Else
                                        ' For layouts before 2026, "C" is accepted only with a
                                        ' placeholder PAN. With a placeholder PAN and AccYear 2016
                                        ' or earlier, "C" is neither flagged nor reset.
                                        If CurrentVal = "C" Then
                                            If strPan = "PANNOTAVBL" Or strPan = "PANINVALID" Or strPan = "PANAPPLIED" Then

                                                If CDbl(AccYear) > 2016 Then  ' (14/02/2017 Pan code 10 start)
                                                    If CurrentVal = "C" Then
                                                        sheet.Cells(i, j).FillColor = Color.White
                                                    ElseIf CurrentVal = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    Else
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If
                                            Else
                                                ' Reason "C" with a real PAN is an error.
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf CurrentVal <> "" Then
                                            If PanCurrentVal2.ToUpper = "NO" And CurrentVal = "I" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            ElseIf CurrentVal <> "A" And CurrentVal <> "I" And TypeOfPayment.Trim.ToUpper <> "R" And Amt > 0 Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                            ' Sections O, P and Q accept only reasons D, E, F or
                                            ' C.
                                            If TypeOfPayment.Trim.ToUpper = "O" Or TypeOfPayment.Trim.ToUpper = "P" Or TypeOfPayment.Trim.ToUpper = "Q" Then
                                                If Not (CurrentVal = "D" Or CurrentVal = "E" Or CurrentVal = "F" Or CurrentVal = "C") Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf TypeOfPayment.Trim.ToUpper = "R" Then
                                                ' For section R with payment above 5,000,000 and
                                                ' zero Amt, the reason must be G or H. Otherwise,
                                                ' only "J" with a payment date before 01/10/2024 is
                                                ' rejected.
                                                If Val(sheet.Cells(i, 6 + NewSectionColno).DisplayText) > 5000000 And Amt = 0 Then

                                                    If Not (CurrentVal = "G" Or CurrentVal = "H") Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                Else
                                                    If CurrentVal = "J" And CDate(Trim(sheet.Cells(i, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/10/2024") Then
                                                        'Reason for lower deduction "J" is allowed from 01-Oct-2024 onwards (Form 15G / 15H amended)
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If

                                                End If
                                            ElseIf Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "F" _
                                                 Or CurrentVal = "G" Or CurrentVal = "H" Or CurrentVal = "I") Then
                                                ' Sections other than O, P, Q and R accept only
                                                ' reasons A, B, F, G, H or I.
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                        ' This R check runs even when the reason is empty. For
                                        ' example, payment 600,000 with TDS 0 and no reason is an
                                        ' error. A payment of 6,000,000 with reason "A" is flagged
                                        ' both here and above.
                                        If TypeOfPayment.Trim.ToUpper = "R" Then
                                            If Val(sheet.Cells(i, 6 + NewSectionColno).DisplayText) > 500000 And Amt = 0 _
                                                And Not (CurrentVal = "G" Or CurrentVal = "H") Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        End If


                                        ' Column 13+N was defaulted to "0.00" earlier in this row,
                                        ' so this block runs for every row in the layouts before
                                        ' 2026.
                                        If sheet.Cells(i, 13 + NewSectionColno).DisplayText.ToString <> "" Then
                                            ' For payments dated from 14/05/2020 up to, but not
                                            ' including, 01/04/2021, the rate must satisfy
                                            ' CheckNewTDSRate27EQ unless a reason is given.
                                            If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") _
                                                And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText)) < CDate("01/04/2021") Then

                                                If CheckNewTDSRate27EQ(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 9 + NewSectionColno).DisplayText.ToString) = False _
                                                    And CurrentVal = "" Then

                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                                End If

                                            ElseIf CheckNewTDSRate27EQBefore14May20(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 9 + NewSectionColno).DisplayText.ToString, AccYear) = False _
                                                    And CurrentVal = "" Then

                                                ' Payment dates outside that window, including those
                                                ' from 01/04/2021, are checked with
                                                ' CheckNewTDSRate27EQBefore14May20 and AccYear.
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If

                                        End If

                                    End If
                                ' Columns 22+N to 28+N and 35+N only get the red-fill reset; the
                                ' other columns in this group have their own branch below.
                                Case 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, _
                                     25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, _
                                     29 + NewSectionColno, 30 + NewSectionColno, 31 + NewSectionColno, 32 + NewSectionColno, _
                                     33 + NewSectionColno, 34 + NewSectionColno, 35 + NewSectionColno
                                    'Lower Deduction
                                    If sheet.Cells(i, j).FillColor.ToKnownColor().ToString().ToUpper() = "RED" Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    End If

                                    If j = 21 + NewSectionColno Then

                                        ' From 2013, reason "A" requires a certificate number in
                                        ' this column, and reason "B" clears it.
                                        If CDbl(AccYear) > 2012 Then
                                            If UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 20 + NewSectionColno).DisplayText)) = "A" Then
                                                If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 20 + NewSectionColno).DisplayText)) = "B" Then
                                                sheet.Cells(i, j).SetValue("")
                                            End If
                                        End If


                                    ElseIf j = 29 + NewSectionColno Then


                                        strPan = UtilityFunction.DBNullToStr(sheet.Cells(i, 2 + NewSectionColno).DisplayText)

                                        ' CurrentVal is a class member; here it is overwritten
                                        ' with this column's value. For placeholder PANs from
                                        ' 2017, the column must not be empty.
                                        CurrentVal = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText))

                                        If CDbl(AccYear) >= 2017 Then
                                            If UCase(strPan) = "PANNOTAVBL" Or UCase(strPan) = "PANINVALID" Or UCase(strPan) = "PANAPPLIED" Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Whether Collectee is Non -Resident", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                ElseIf UCase(CurrentVal) = "YES" Or UCase(CurrentVal) = "NO" Then
                                                    sheet.Cells(i, j).FillColor = Color.White
                                                End If
                                            End If
                                        End If

                                    ElseIf j = 30 + NewSectionColno Then

                                        If CDbl(AccYear) >= 2017 Then
                                            CurrentVal = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 30 + NewSectionColno).DisplayText))

                                            ' Column 29+N is compared with "YES" without
                                            ' upper-casing. When it matches, this column must be
                                            ' filled.
                                            If UtilityFunction.DBNullToStr(sheet.Cells(i, 29 + NewSectionColno).DisplayText) = "YES" Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Permanent Establishment in India", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                Else
                                                    sheet.Cells(i, j).FillColor = Color.White
                                                End If
                                            End If
                                        End If

                                    ElseIf j = 31 + NewSectionColno Then

                                        ' From payment dates of 01/10/2020, reasons F and G
                                        ' require "YES" or "NO" in this column, compared after
                                        ' trimming and upper-casing.
                                        If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText)) >= CDate("01/10/2020") Then

                                            Dim ToDValue As String = UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, 20 + NewSectionColno).DisplayText))

                                            If ToDValue = "F" Or ToDValue = "G" Then

                                                If (sheet.Cells(i, j).DisplayText.Trim.ToUpper <> "YES" And sheet.Cells(i, j).DisplayText.Trim.ToUpper <> "NO") Then

                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid whether TDS Deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If

                                    ElseIf j = 32 + NewSectionColno Then


                                        ' Any non-empty value must be numeric, whatever the date.
                                        If sheet.Cells(i, 32 + NewSectionColno).DisplayText <> "" _
                                           AndAlso Not IsNumeric(sheet.Cells(i, 32 + NewSectionColno).DisplayText) Then

                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                        End If

                                        If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText)) >= CDate("01/10/2020") Then


                                            ' From 01/10/2020, when column 31+N is "YES", the
                                            ' value must be present and at most 5 characters after
                                            ' trimming. When column 31+N is "NO", the value must
                                            ' be empty.
                                            If sheet.Cells(i, 31 + NewSectionColno).DisplayText.Trim.ToUpper = "YES" And sheet.Cells(i, j).DisplayText = "" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            ElseIf sheet.Cells(i, 31 + NewSectionColno).DisplayText.Trim.ToUpper = "YES" And sheet.Cells(i, j).DisplayText.Trim.Length > 5 Then



                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If

                                            If sheet.Cells(i, 31 + NewSectionColno).DisplayText.Trim.ToUpper = "NO" And sheet.Cells(i, j).DisplayText.Trim.Length > 0 Then
                                                sheet.Cells(i, j).FillColor = Color.Red

                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        End If


                                    ElseIf j = 33 + NewSectionColno Then

                                        If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText)) >= CDate("01/10/2020") Then

                                            ' The same "YES" means required and "NO" means empty
                                            ' rule as the challan number applies to this date.
                                            If sheet.Cells(i, 31 + NewSectionColno).DisplayText.Trim.ToUpper = "YES" And sheet.Cells(i, j).DisplayText = "" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Date of payment", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                            If sheet.Cells(i, 31 + NewSectionColno).DisplayText.Trim.ToUpper = "NO" And sheet.Cells(i, j).DisplayText <> "" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Date of payment", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    ElseIf j = 34 + NewSectionColno Then
                                        ' Only the year of the payment date is used. Any payment
                                        ' dated in 2023 or later needs this column filled.
                                        If (Year(CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 7 + NewSectionColno).DisplayText))) >= 2023) Then
                                            If sheet.Cells(i, j).DisplayText = "" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString, "Invalid Whether deductee opting out of taxation regime u/s 115BAC (1A)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                            End Select

                        Next

                    End If

                    ' Every validated row is counted and added to DT, whether or not it had
                    ' errors.
                    iDeducteeInfo = iDeducteeInfo + 1
                    DT.Rows.Add(dr1)
                Next

                'Service Tax / cess removal
                If Val(Trim(sheet.Cells(No_OfRow + 1, 14 + NewSectionColno).DisplayText.ToString)) = 0 Then sheet.Cells(No_OfRow + 1, 14 + NewSectionColno).SetValue("")
                ' Row No_OfRow + 1 is the row just past the last counted row; for example, a count
                ' of 51 means row index 52, Excel row 53. Its total and deposited cells are
                ' blanked when they read as zero.
                If Val(Trim(sheet.Cells(No_OfRow + 1, 16 + NewSectionColno).DisplayText.ToString)) = 0 Then sheet.Cells(No_OfRow + 1, 16 + NewSectionColno).SetValue("")

                ' Ends the batch opened by BeginUpdate before the Challan sheet was read.
                workbook.EndUpdate()

                ' dlTotalNoDeductee stays 0 only when the validation loop never ran. One example
                ' is row index 1 being blank in columns 0 and 4+N, which stops the count at 0. If
                ' row 2 still has a section, name and PAN, it is counted as a single entry.
                If dlTotalNoDeductee = 0 And Trim(sheet.Cells(2, 0).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 4 + NewSectionColno).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 2 + NewSectionColno).DisplayText.ToString) <> "" Then
                    dlTotalNoDeductee = 1
                End If
                ' This path and the Catch block both call FinishWaiting.
                FinishWaiting()
                CreateLog("ValidateDeductee Checking.. End", "Excel 27EQ", "ValidateDeductee")
            End If

        Catch ex As Exception
            ' Any exception stops the whole run after logging. Rows after the failing one are not
            ' validated.
            CreateLog(ex, "Excel 27EQ", "ValidateDeductee27EQ")
            FinishWaiting()
            ' i + 1 and j + 1 give the 1-based Excel row and column. If the exception comes before
            ' the column loop starts, they hold values from the earlier loops.
            MsgBox("Error in Collectee Details - Row No:" & i + 1 & ",column no : " & j + 1 & ", Collectee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & "  , Error Type : " & ex.Message)
            Exit Sub
        End Try
    End Sub


End Class
