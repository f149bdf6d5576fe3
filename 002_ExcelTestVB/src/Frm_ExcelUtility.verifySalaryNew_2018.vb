' Checks and normalizes the SalaryDetailsNew worksheet of a DevExpress workbook one row at a time,
' visiting each column of a row from left to right. A rejected cell gets a red fill and an entry
' through AddErrorInList, which carries the sheet name, the one-based row number, the cell text, a
' message and the cell's A1 reference. Some cells are rewritten in place: text is trimmed or
' uppercased, and totals come from CalculateTotal or CalculateSubstract. The rules depend on the
' year read from the deductor sheet, on the regime answer in column 93, and on Y/N flags and
' counts carried forward from earlier columns of the same row.
Imports DevExpress.Spreadsheet
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs the whole salary check in one pass and leaves its results in shared state. That state
    ''' includes the red fills and error entries, the rewritten cells, iDeducteeInfo as the number
    ''' of rows visited, dlTotalNoSalary as the last row index visited, and isSalaryDetailsfound.
    ''' The shared fields workbook and sheetDeductor are read at the start, so they must be set
    ''' before the call. Any exception ends the pass at the failing cell. Rows after that cell stay
    ''' unchecked, and isSalaryDetailsfound keeps whatever value it had before.
    ''' </summary>
    Public Sub verifySalaryNew_2018()
        ' i and j are the zero-based row and column indexes handed to Cells. They are declared
        ' outside Try so the error handler can still report them. strYesNo, intNoOfHRA and
        ' strPartyPAN carry values from one column to later columns of the same row: the Y/N
        ' answers of columns 62, 63, 73 and 83, the landlord or lender count of columns 64 and 74,
        ' and the PAN last read from a landlord or lender column. Because columns run in order,
        ' each is set within the row before any check reads it.
        Dim i As Double, j As Double, strYesNo As String = "", strPartyPAN As String = "", strFieldValue As String = "", intNoOfHRA As Integer = 0
        ' These are scratch values for the two derived columns 23 and 57, each of which is one
        ' CalculateTotal result minus another. Both are zeroed before each use, so a figure left
        ' from column 23 never carries into column 57.
        Dim AllowanceTot As Double = 0, AllowTotNotOnlyUS10 As Double = 0
        ' Counts the rows visited in this pass. It rises by one only after every column of a row
        ' has been handled.
        iDeducteeInfo = 0
        Try
            ' The salary array is reset to a single element, index 0, before any row is read.
            ' SalaryRows and SalaryInf are shared with other members of the class, and nothing in
            ' this method fills them.
            SalaryRows = 0
            ReDim SalaryInf(SalaryRows)
            InitiateSalaryType()
            ' The accounting year is the first four characters of the text shown in cell B31 of
            ' the deductor sheet. DevExpress cell indexes are zero-based, so Cells(30, 1) is B31.
            ' If that text is shorter than four characters, Substring throws and control goes to
            ' the Catch block before any row is checked. Every year-dependent rule below compares
            ' this value with year numbers such as 2015, 2020 or 2023.
            AccYear = sheetDeductor.Cells(30, 1).DisplayText.ToString.Substring(0, 4)
            ' The salary sheet is looked up by name and kept in the shared SheetSalary field for
            ' the rest of the pass.
            SheetSalary = workbook.Worksheets("SalaryDetailsNew")
            ' GetDataRange covers the used area, so BottomRowIndex is the zero-based index of the
            ' last used row, and it bounds the row loop. If the used data ends at row index 1 or
            ' earlier, the loop never runs.
            Dim maxRows As Integer = SheetSalary.GetDataRange.BottomRowIndex
            ' Reset here so that isSalaryDetailsfound ends False when no row is visited.
            dlTotalNoSalary = 0
            Dim selectedValue As String = ""
            ' Row indexes 0 and 1, the first two sheet rows, are skipped. Data starts at index 2,
            ' which is row 3 in the sheet and in the error entries, since each entry passes i + 1.
            For i = 2 To maxRows
                ' The scan ends at the first row whose column A and column D (index 3) are both
                ' blank after trimming, even if filled rows follow further down. A row with only
                ' one of the two filled is still checked. In that case a missing serial number is
                ' reported by the column 0 check instead of stopping the loop.
                If Trim(SheetSalary.Cells(i, 0).DisplayText.ToString()) = "" And Trim(SheetSalary.Cells(i, 3).DisplayText.ToString()) = "" Then
                    Exit For
                End If
                ' Holds the index of the last row visited, not a count: if rows at indexes 2, 3
                ' and 4 are filled, it ends at 4. The only later use here is the test of whether
                ' it is above zero.
                dlTotalNoSalary = i
                ' Columns 0 to 94 of the row are visited in ascending order. A value computed or
                ' rewritten in one column is what later columns of the same row see. A derived
                ' column therefore reads its inputs to the left after they have been handled, but
                ' reads columns to its right before their own cases run.
                For j = 0 To 94
                    ' The regime answer in column 93 is read, trimmed and uppercased for every
                    ' column, so "yes", " Yes " and "YES" all compare equal to "YES". It is read
                    ' before column 93's own check runs. The regime tests in earlier columns
                    ' therefore use the raw answer even when column 93 is later flagged as blank.
                    ' A blank answer matches neither "YES" nor "NO", so it switches those tests
                    ' off.
                    selectedValue = SheetSalary.Cells(i, 93).DisplayText.Trim.ToUpper
                    ' Every cell in the row starts white. This clears any red fill left by an
                    ' earlier run, so a cell is red only if this pass flags it. Columns with no
                    ' rule of their own, such as 25 and 94, are only cleared.
                    SheetSalary.Cells(i, j).FillColor = Color.White
                    Select Case j
                        ' The serial number must be non-blank and numeric. IsNumeric accepts
                        ' signed and decimal text such as "-3" or "1.5", so only empty or
                        ' non-numeric text is flagged.
                        Case 0
                            SheetSalary.Cells(i, j).FillColor = Color.White
                            If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Employee Serial No .", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            ElseIf IsNumeric(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) = False Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Employee Serial No .", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                        ' The PAN is trimmed, uppercased and written back first, so both checks
                        ' below and any later reader see the normalized text. Text longer than ten
                        ' characters is flagged and then also goes through IsValidPAN, so one cell
                        ' can collect two errors. CheckHigherRatePan is called for every row,
                        ' whatever the outcome of these checks.
                        Case 1 'PAN 
                            SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                            If Len(UCase(SheetSalary.Cells(i, j).DisplayText)) > 10 Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid PAN - PAN is more than 10 digit", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            CheckHigherRatePan(i, j)
                        ' A non-blank reference shorter than ten characters is replaced by what
                        ' AddZero returns for a length of 10. Blank values and values of ten or
                        ' more characters are left as they are, and neither case is flagged.
                        Case 2 'Employee  Reference Number 
                            If Len(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) > 0 Then
                                If Len(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) < 10 Then
                                    SheetSalary.Cells(i, j).SetValue(AddZero(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText), 10))
                                End If
                            End If

                        Case 3
                            ' The cell text is replaced by the result of xplaceName. This column
                            ' is never flagged here, although together with column A it decides
                            ' where the row scan stops.
                            SheetSalary.Cells(i, j).SetValue(xplaceName(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)))
                        ' The category must be exactly one of the uppercase letters W, S, O or G,
                        ' and no uppercasing is done first, so "w" is flagged. A blank cell fails
                        ' both tests and gets two identical errors.
                        Case 4
                            If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Employee Category", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If Not (UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "W" Or UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "S" Or UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "O" Or UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "G") Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Employee Category", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                        ' Columns 5 and 6 are both required, and a blank one is flagged with the
                        ' same message. A filled one is trimmed and written back as text, but its
                        ' value is not parsed, so any non-blank text passes.
                        Case 5, 6
                            If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Date on which amount paid / credited", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            Else
                                SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()))
                            End If
                        Case 7 ' Value of Salary [17(1)]
                            ' Gross salary is flagged only when this column, column 8 and column
                            ' 87 all read as zero through Val. A row with salary 0 and perquisites
                            ' of 5000 therefore passes. A positive amount sets the fill to white.
                            ' A negative amount with another of the three columns non-zero falls
                            ' through both branches.
                            CheckAmountSalary(i, j)
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) = 0 And Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 8).DisplayText)) = 0 And Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 87).DisplayText)) = 0 Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Gross Salary", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            ElseIf Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) > 0 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            End If

                            ' The display text is parsed as Decimal. Text that does not parse,
                            ' such as a blank cell or letters, is treated as 0 here.
                            Dim varvalueSalR17_1 As Decimal = 0
                            Decimal.TryParse(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText), varvalueSalR17_1)
                            ' Amounts with a fractional part are rejected. For "45000.75",
                            ' Math.Truncate gives 45000, which differs from 45000.75, so the cell
                            ' is flagged. "45000" and "45000.00" both pass.
                            If Not (Math.Truncate(varvalueSalR17_1) = varvalueSalR17_1) Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Gross Salary in decimal amount", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")

                            End If

                        ' Perquisites get the same treatment as gross salary except for the zero
                        ' test. CheckAmountSalary runs first, then a fractional amount such as
                        ' "1200.5" is flagged while whole amounts pass.
                        Case 8 ' Value of perquisites under section 17(2 )
                            CheckAmountSalary(i, j)
                            Dim varvaluePeruR17_2 As Decimal = 0
                            Decimal.TryParse(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText), varvaluePeruR17_2)
                            If Not (Math.Truncate(varvaluePeruR17_2) = varvaluePeruR17_2) Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Value of perquisites in decimal amount", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")

                            End If

                        Case 9 'Gratuity 
                            CheckAmountSalary(i, j)
                        Case 10
                            CheckAmountSalary(i, j)
                            ' Column 10 is overwritten with CalculateTotal over columns 7, 8 and 9
                            ' of this row. Those columns were already handled in this pass, and
                            ' whatever was typed into column 10 is replaced. CheckAmountSalary
                            ' runs on the typed value before the overwrite.
                            SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "7,8,9"))
                        Case 11
                            CheckAmountSalary(i, j)
                        Case 12
                            CheckAmountSalary(i, j)
                            ' Column 12 is likewise replaced by CalculateTotal over columns 10 and
                            ' 11, and it reads column 10 just after that column was rewritten.
                            SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "10,11"))
                        ' Columns 14, 15, 16 and 18 only go through CheckAmountSalary and carry no
                        ' regime rule.
                        Case 14
                            CheckAmountSalary(i, j)
                        Case 15
                            CheckAmountSalary(i, j)
                        Case 16, 18
                            CheckAmountSalary(i, j)
                        Case 13, 17
                            CheckAmountSalary(i, j)
                            ' Columns 13 and 17 must not hold a positive amount in two regime
                            ' cases: year 2023 or later with NO in column 93, and years 2020 to
                            ' 2022 with YES. For example, 5000 here is flagged in 2024 with "no"
                            ' and in 2021 with "YES". It is not checked in 2024 with YES, or in
                            ' 2019 with either answer. This two-branch test recurs in many columns
                            ' below.
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If

                        Case 19
                            ' Column 19 is replaced by CalculateTotal over columns 13 to 18 and
                            ' 91. Column 91 comes later in the row, so this total reads it as it
                            ' stands before column 91's own case blanks it or fills in 0.00
                            ' further on in this pass.
                            SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "13,14,15,16,17,18,91"))
                        Case 20 'Standard deduction
                            CheckAmountSalary(i, j)
                            ' The cap on the standard deduction depends on the year. Amounts above
                            ' 40000 are flagged for year 2018. From 2019 on, only year 2024 or
                            ' later with NO in column 93 is capped, at 75000. Years before 2018
                            ' are capped at 50000. So 45000 is flagged in 2018 but passes in 2017,
                            ' and 80000 is flagged in 2025 with NO but not in 2025 with YES.
                            If AccYear = 2018 Then
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) > 40000 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Standard deduction", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2019 Then
                                If AccYear >= 2024 And selectedValue = "NO" Then
                                    If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) > 75000 Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Standard deduction", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            Else
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) > 50000 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Standard deduction", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            ' A separate test runs after the cap, and its first branch is empty,
                            ' so year 2023 or later with YES is exempt here. For years 2020 to
                            ' 2022 with YES, any positive standard deduction is flagged. Year 2023
                            ' or later with NO is limited only by the 75000 cap above, which
                            ' starts in 2024.
                            If AccYear >= 2023 And selectedValue = "YES" Then
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 21 'Any other income reported by the employee
                            ' Column 21 gets CheckAmountSalary and the same regime rule as columns
                            ' 13 and 17.
                            CheckAmountSalary(i, j)
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 23
                            AllowanceTot = 0
                            AllowTotNotOnlyUS10 = 0
                            ' Column 23 is CalculateTotal over columns 10 and 11 minus
                            ' CalculateTotal over columns 19 to 22. If the two totals come to
                            ' 900000 and 70000, the cell receives 830000. Column 12 is not read
                            ' here, even though it is also built from columns 10 and 11.
                            AllowanceTot = CalculateTotal(i, j, "10,11")
                            AllowTotNotOnlyUS10 = CalculateTotal(i, j, "19,20,21,22")
                            SheetSalary.Cells(i, j).SetValue(Val(AllowanceTot - AllowTotNotOnlyUS10))
                        ' Column 22 appears after column 23 in the Select but is reached first,
                        ' because the case is chosen by j and j rises one step at a time. That is
                        ' why all four columns subtracted for column 23 have already been handled.
                        ' This column gets CheckAmountSalary and the usual regime rule.
                        Case 22
                            CheckAmountSalary(i, j)
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 24 'Income under the head 'House property' reported by the employee
                            ' House property income may be negative. In the two regime cases any
                            ' negative amount is flagged; otherwise only a loss beyond 200000 is
                            ' flagged. For example, -150000 passes in year 2019, -250000 is
                            ' flagged in 2019, and -1000 is flagged in 2024 with NO. Positive
                            ' amounts are never flagged here, and this column gets no
                            ' CheckAmountSalary call.
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) < 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) < 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) < -200000 Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Income (or admissible loss) from house property", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                        ' Column 25 has no rule of its own. It is reset to white and read later by
                        ' the column 26 total.
                        Case 25
                        Case 26
                            CheckAmountSalary(i, j)
                            ' Column 26 is replaced by CalculateTotal over columns 23, 24 and 25,
                            ' so it picks up the column 23 value written earlier in this row.
                            ' CheckAmountSalary runs on the typed value before the overwrite.
                            ' Columns 51 and 90 read the new value later.
                            SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "23,24,25"))
                        Case 27
                            ' Column 27 is the gross figure that column 28 is compared against. It
                            ' gets CheckAmountSalary and the regime rule.
                            CheckAmountSalary(i, j)
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 28 'Deductible portion under section 80C
                            CheckAmountSalary(i, j)
                            ' Column 28 has three outcomes. In either regime case, any positive
                            ' amount is flagged and no other test runs. In every other case, the
                            ' amount is capped at 150000 for years after 2013 and must not exceed
                            ' column 27. With 120000 in column 27 and 130000 here, the cap passes
                            ' but the comparison fails. With 160000 here against 100000, both fail
                            ' and two errors are added.
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            Else
                                If AccYear > 2013 Then
                                    If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) > 150000 Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Deduction in 80C", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 27).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                    SheetSalary.Cells(i, j).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80C", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If

                        Case 29 'Deductible portion under section 80CCC
                            ' In a regime case, column 29 gets only the positive-amount rule.
                            ' CheckAmountSalary runs only when neither regime case applies.
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            Else : CheckAmountSalary(i, j)
                            End If
                        Case 31, 33 'Deductible portion under section 80CCD(1) and 80CCD(1B)
                            ' Columns 31 and 33 are the gross figures for columns 32 and 34. They
                            ' get CheckAmountSalary and the regime rule.
                            CheckAmountSalary(i, j)
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 35
                            ' Column 35 only goes through CheckAmountSalary, and column 36 is
                            ' compared against it.
                            CheckAmountSalary(i, j)

                        Case 30  'Deductible portion under section 80CCC
                            CheckAmountSalary(i, j)
                            ' The deductible amount in column 30 may not exceed column 29: 40000
                            ' against 50000 passes, while 60000 against 50000 is flagged. Val
                            ' reads blank text as 0, so a blank column 29 with a positive amount
                            ' here is flagged. The regime test runs afterwards and can turn a cell
                            ' that passed the comparison red again.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 29).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80CCC", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 32  'Deductible portion under section 80CCD(1)

                            CheckAmountSalary(i, j)
                            ' Column 32 is checked against column 31 the same way column 30 is
                            ' checked against column 29, and then the regime rule applies.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 31).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80CCD(1)", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 34 'Deductible portion under section 80CCD(1B)
                            CheckAmountSalary(i, j)
                            ' Column 34 may not exceed column 33, and then the regime rule
                            ' applies.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 33).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80CCD(1B)", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 36
                            ' Column 36 may not exceed column 35. This column has no regime rule
                            ' and no CheckAmountSalary call.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 35).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80CCD(1B)", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                        Case 37
                            ' Column 37 is the gross figure that column 38 is compared against. It
                            ' gets CheckAmountSalary and the regime rule.
                            CheckAmountSalary(i, j)
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 38 'Deductible portion under section 80D

                            ' Column 38 may not exceed column 37, and then the regime rule
                            ' applies. This column gets no CheckAmountSalary call.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 37).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80D", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 39
                            ' Columns 39, 41, 44 and 47 carry only the regime rule, with no
                            ' CheckAmountSalary call and no comparison.
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 40 'Deductible portion under section 80E

                            ' Column 40 may not exceed column 39, and then the regime rule
                            ' applies.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 39).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80E", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 41
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 42 'Qualifying Deduction under section 80G

                            ' Columns 41, 42 and 43 form a chain in which each may not exceed the
                            ' one before it. Values of 50000, 40000 and 20000 all pass, while
                            ' 50000, 60000 and 20000 flag column 42 only. Column 42 is compared
                            ' with column 41 here and column 43 with column 42 below, and each
                            ' comparison is followed by the regime rule.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 41).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Qualifying Deduction in 80G", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 43 'Deductible portion under section 80G
                            ' Column 43 closes the chain by being compared with the column 42
                            ' value checked just before it.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 42).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80G", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 44
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 45 'Qualifying Deduction under section 80TTA
                            ' Columns 44, 45 and 46 form the same kind of chain: column 45 may not
                            ' exceed column 44, and column 46 may not exceed column 45. Each
                            ' comparison is then followed by the regime rule. For example, 15000,
                            ' 12000 and 10000 pass, while 15000, 12000 and 13000 flag column 46.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 44).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Qualifying Deduction in 80TTA", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 46 'Deductible portion under section 80TTA
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 45).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Deduction in 80TTA", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 47
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 48
                            ' Column 48 is compared with column 47 only when neither regime case
                            ' applies. In a regime case only the positive-amount rule runs and the
                            ' comparison is skipped. So in year 2021 with YES, 5000 here is
                            ' flagged whatever column 47 holds. In year 2019, 5000 against 3000 in
                            ' column 47 is flagged.
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Qualifying Any Other Deduction", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            Else
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 47).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                    SheetSalary.Cells(i, j).FillColor = Color.White
                                Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Qualifying Any Other Deduction", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 49
                            If AccYear >= 2023 And selectedValue = "NO" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf AccYear >= 2020 And AccYear <= 2022 And selectedValue = "YES" Then
                                If Val(SheetSalary.Cells(i, j).DisplayText) > 0 Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            ElseIf Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, 48).DisplayText)) >= Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)) Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                            Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid deductible Any Other Deduction", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                            End If
                        Case 50
                            CheckAmountSalary(i, j)
                            ' Column 50 is replaced by CalculateTotal over the deductible columns
                            ' 28, 30, 32, 34, 36, 38, 40, 43, 46 and 49, all of which were handled
                            ' earlier in this row. The gross and qualifying columns between them
                            ' are left out. CheckAmountSalary runs on the typed value before the
                            ' overwrite.
                            SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "28,30, 32, 34, 36, 38, 40, 43, 46, 49"))
                        Case 51
                            ' Column 51 is replaced by CalculateSubstract over columns 26 and 50.
                            ' Both were rewritten earlier in this row, so the result reflects this
                            ' pass's values rather than anything typed there.
                            SheetSalary.Cells(i, j).SetValue(CalculateSubstract(i, j, "26,50"))
                        Case 52, 53, 54, 55, 56
                            ' Columns 52 to 56 only go through CheckAmountSalary, and they then
                            ' feed column 57.
                            CheckAmountSalary(i, j)
                        Case 57
                            AllowanceTot = 0
                            AllowTotNotOnlyUS10 = 0
                            ' Column 57 is CalculateTotal over columns 52, 54 and 55 minus
                            ' CalculateTotal over columns 53 and 56. It reuses the scratch
                            ' variables from column 23 after zeroing them. With totals of 120000
                            ' and 20000, the cell receives 100000.
                            AllowanceTot = CalculateTotal(i, j, "52,54,55")
                            AllowTotNotOnlyUS10 = CalculateTotal(i, j, "53,56")
                            SheetSalary.Cells(i, j).SetValue(Val(AllowanceTot - AllowTotNotOnlyUS10))
                        Case 58 ' Amount of tax relief under section 89(1) 
                            ' Column 58 only goes through CheckAmountSalary, and it is one of the
                            ' inputs to column 60.
                            CheckAmountSalary(i, j)
                        Case 59 'Reported amount of Tax deducted at source by previous employer
                            CheckAmountSalary(i, j)
                            Dim varvalueSalR22 As Decimal = 0
                            Decimal.TryParse(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText), varvalueSalR22)
                            ' Column 59 gets CheckAmountSalary and the same whole-number test as
                            ' gross salary: "8000.40" is flagged and "8000" passes.
                            If Not (Math.Truncate(varvalueSalR22) = varvalueSalR22) Then
                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Value of Reported amount of Tax deducted at source by previous employer in decimal amount", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")

                            End If
                        Case 60  'Total reported amount of tax deducted/deductible at source
                            ' Column 60 is replaced by CalculateTotal over columns 58, 59, 89 and
                            ' 92. Columns 89 and 92 come later in the row, so this total uses
                            ' their values from before their own cases run. Column 92 is
                            ' normalized to 0.00 or blank only afterwards.
                            SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "58,59,89,92"))
                        Case 61 'Balance of tax deductible/deducted at source by the present employer

                            ' Column 61 is replaced by CalculateSubstract over columns 57 and 60,
                            ' both of which were written earlier in this pass.
                            SheetSalary.Cells(i, j).SetValue(CalculateSubstract(i, j, "57,60"))
                        Case 62 'Whether tax deducted at higher rate
                            ' From year 2016 on, column 62 must read Y or N in either case. The
                            ' value is stored in strYesNo in every year, but column 63 replaces it
                            ' in the next step before anything reads it.
                            strYesNo = SheetSalary.Cells(i, j).DisplayText
                            If AccYear > 2015 Then
                                If UCase(strYesNo) = "Y" Or UCase(strYesNo) = "N" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.White

                                Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Whether tax deducted at higher rate", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 63 'Whether aggregate rent payment exceeds Rs. 1 lakh
                            ' Column 63 has the same Y/N rule. Its answer stays in strYesNo and
                            ' decides whether landlord columns 64 to 72 are checked. Any answer
                            ' other than Y or N, including a blank, is flagged here and also
                            ' switches those checks off.
                            strYesNo = SheetSalary.Cells(i, j).DisplayText
                            If AccYear > 2015 Then
                                If UCase(strYesNo) = "Y" Or UCase(strYesNo) = "N" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.White
                                Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Whether aggregate rent payment exceeds Rs. 1 lakh ", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If

                            End If
                        Case 64 'Total No. of PAN of the landlord 
                            ' The landlord count is read with Val and kept as an integer for
                            ' columns 65 to 72. When column 63 is Y, the count must be 1 to 4, so
                            ' "0", blank and "5" are all flagged. When column 63 is N, the count
                            ' is not checked and the later landlord columns skip their checks as
                            ' well.
                            intNoOfHRA = Val(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 0 And Val(intNoOfHRA) < 5 Then
                                        SheetSalary.Cells(i, j).FillColor = Color.White
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                        Case 65  'PAN of Landlord 1 
                            ' The landlord-1 PAN is stored in strPartyPAN before any check, and
                            ' the fill is reset to white in every year. The checks below run only
                            ' from year 2016 on, when column 63 is Y and the count is at least 1.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            SheetSalary.Cells(i, j).FillColor = Color.White

                            If AccYear > 2015 Then
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 0 Then
                                        ' For landlord 1, a blank cell and the three placeholder
                                        ' words PANNOTAVBL, PANINVALID and PANAPPLIED are all
                                        ' flagged. The comparison is case-sensitive and uses the
                                        ' text as typed, because this column is not uppercased
                                        ' first.
                                        If (strPartyPAN = "PANNOTAVBL" Or strPartyPAN = "PANINVALID" Or strPartyPAN = "PANAPPLIED") Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        ElseIf strPartyPAN = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                        ' Every value except blank and the three words GOVERNMENT,
                                        ' NONRESDENT and OTHERVALUE goes to IsValidPAN. That
                                        ' includes the placeholder words flagged just above, so a
                                        ' placeholder can collect a second error.
                                        If Not (strPartyPAN = "" Or strPartyPAN = "GOVERNMENT" Or strPartyPAN = "NONRESDENT" Or strPartyPAN = "OTHERVALUE") Then
                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Case 66  'Name of Landlord 1 
                            ' The landlord-1 name is required from 2016 on whenever column 63 is Y
                            ' and a landlord-1 PAN was given. The count is not consulted, so a PAN
                            ' typed alongside a count of 0 still makes the name required.
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    If strPartyPAN <> "" Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Name of Landlord 1", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 67  'PAN of Landlord 2 

                            strPartyPAN = ""
                            ' For landlord 2, strPartyPAN takes this column's raw text in place of
                            ' the landlord-1 PAN, before the cell itself is trimmed and
                            ' uppercased. The word comparisons below therefore use the text as
                            ' typed, while IsValidPAN reads the rewritten cell.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                    ' When the count is 2 or more, the PAN is required. The
                                    ' placeholder words skip the blank test, and any value other
                                    ' than blank, GOVERNMENT, NONRESDENT or OTHERVALUE is passed
                                    ' to IsValidPAN. With a count below 2, a filled landlord-2 PAN
                                    ' is flagged as one too many.
                                    If Val(intNoOfHRA) > 1 Then
                                        If Not (strPartyPAN = "PANNOTAVBL" Or strPartyPAN = "PANINVALID" Or strPartyPAN = "PANAPPLIED") Then
                                            If strPartyPAN = "" Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of Landlord 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        If Not (strPartyPAN = "" Or strPartyPAN = "GOVERNMENT" Or strPartyPAN = "NONRESDENT" Or strPartyPAN = "OTHERVALUE") Then

                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If

                                        End If
                                    ElseIf Val(intNoOfHRA) < 2 And strPartyPAN <> "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of Landlord 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If

                        Case 68  'Name of Landlord 2 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The landlord-2 name is required only when a landlord-2 PAN
                                    ' was given and the count is 2 or more. With a count of 1, an
                                    ' extra name is not flagged.
                                    If strPartyPAN <> "" And Val(intNoOfHRA) > 1 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Name of Landlord 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 69  'PAN of Landlord 3 

                            strPartyPAN = ""
                            ' Landlord 3 repeats the landlord-2 rules with a threshold of 3. The
                            ' PAN is required for a count of 3 or 4 and is flagged as extra for
                            ' any lower count. strPartyPAN now holds this column's raw text.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                    If Val(intNoOfHRA) > 2 Then
                                        If Not (strPartyPAN = "PANNOTAVBL" Or strPartyPAN = "PANINVALID" Or strPartyPAN = "PANAPPLIED") Then
                                            If strPartyPAN = "" Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of Landlord 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        If Not (strPartyPAN = "" Or strPartyPAN = "GOVERNMENT" Or strPartyPAN = "NONRESDENT" Or strPartyPAN = "OTHERVALUE") Then

                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If

                                        End If
                                    ElseIf Val(intNoOfHRA) < 3 And strPartyPAN <> "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of Landlord 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                        Case 70  'Name of Landlord 3 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The landlord-3 name is required when a landlord-3 PAN was
                                    ' given and the count is at least 3.
                                    If strPartyPAN <> "" And Val(intNoOfHRA) > 2 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Name of Landlord 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 71  'PAN of Landlord 4 
                            strPartyPAN = ""
                            ' Landlord 4 uses the same rules with a threshold of 4. The PAN is
                            ' required only for a count of 4 and is flagged as extra for any lower
                            ' count.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                    If Val(intNoOfHRA) > 3 Then
                                        If Not (strPartyPAN = "PANNOTAVBL" Or strPartyPAN = "PANINVALID" Or strPartyPAN = "PANAPPLIED") Then
                                            If strPartyPAN = "" Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of Landlord 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        If Not (strPartyPAN = "" Or strPartyPAN = "GOVERNMENT" Or strPartyPAN = "NONRESDENT" Or strPartyPAN = "OTHERVALUE") Then

                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                SheetSalary.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                            End If

                                        End If
                                    ElseIf Val(intNoOfHRA) < 4 And strPartyPAN <> "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of Landlord 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                        Case 72  'Name of Landlord 4 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The landlord-4 name is required when a landlord-4 PAN was
                                    ' given and the count is 4.
                                    If strPartyPAN <> "" And Val(intNoOfHRA) > 3 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Name of Landlord 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 73 ' Interest paid  to the lender 
                            If AccYear > 2015 Then
                                ' From this column on, strYesNo holds the column 73 answer, so
                                ' columns 74 to 82 depend on it instead of on column 63. A blank
                                ' answer and any text other than Y or N take different branches
                                ' but get the same message.
                                strYesNo = ""
                                ' Column 73 is uppercased for comparison, so "y" and "n" pass here
                                ' too. The later checks that read strYesNo uppercase it the same
                                ' way.
                                strYesNo = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)

                                If strYesNo = "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Interest paid  to the lender under the head 'Income from house property'", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                ElseIf (UCase(strYesNo) <> "Y" And UCase(strYesNo) <> "N") Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Interest paid  to the lender under the head 'Income from house property'", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                                ' strFieldValue is cleared here, and nothing reads it again until
                                ' column 84 assigns it afresh.
                                strFieldValue = ""
                            End If
                        Case 74 'Total No. of PAN of the lender 
                            ' The lender count replaces the landlord count in intNoOfHRA. When
                            ' column 73 is Y, it must be 1 to 4, as for landlords; otherwise it is
                            ' not checked.
                            intNoOfHRA = Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                            If AccYear > 2015 Then
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 0 And Val(intNoOfHRA) < 5 Then
                                        SheetSalary.Cells(i, j).FillColor = Color.White
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Total No. of PAN of the lender", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                        Case 75 'PAN of lender 1 
                            strPartyPAN = ""
                            ' The lender-1 PAN is required when column 73 is Y and the count is at
                            ' least 1. A filled PAN is trimmed and uppercased in the cell. Unless
                            ' its typed text is GOVERNMENT, NONRESDENT or OTHERVALUE, it must pass
                            ' IsValidPAN. Unlike the landlord columns, the placeholder words
                            ' PANNOTAVBL, PANINVALID and PANAPPLIED get no separate test here and
                            ' go to IsValidPAN like any other value.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 0 Then
                                        If strPartyPAN <> "" Then
                                            SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                            If strPartyPAN <> "GOVERNMENT" And strPartyPAN <> "NONRESDENT" And strPartyPAN <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 1", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 1", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                            End If
                        Case 76 'Name of lender 1 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The lender-1 name is required when a lender-1 PAN was given
                                    ' and column 73 is Y. The count is not consulted.
                                    If strPartyPAN <> "" Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid   Name of lender 1", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 77 'PAN of lender 2 
                            strPartyPAN = ""
                            ' Lender 2 follows the lender-1 rules once the count is 2 or more.
                            ' With a count below 2, a filled lender-2 PAN is flagged as extra.
                            ' strPartyPAN now holds this column's raw text for the name check that
                            ' follows.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 1 Then
                                        If strPartyPAN <> "" Then
                                            SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                            If strPartyPAN <> "GOVERNMENT" And strPartyPAN <> "NONRESDENT" And strPartyPAN <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf Val(intNoOfHRA) < 2 And strPartyPAN <> "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If

                        Case 78 'Name of lender 2 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The lender-2 name is required only when a lender-2 PAN was
                                    ' given and the count is 2 or more.
                                    If strPartyPAN <> "" And Val(intNoOfHRA) > 1 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid   Name of lender 2", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 79 'PAN of lender 3 
                            strPartyPAN = ""
                            ' The lender-3 PAN is required for a count of 3 or 4 and is flagged as
                            ' extra for any lower count. It gets the same tests as lenders 1 and
                            ' 2.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 2 Then
                                        If strPartyPAN <> "" Then
                                            SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                            If strPartyPAN <> "GOVERNMENT" And strPartyPAN <> "NONRESDENT" And strPartyPAN <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf Val(intNoOfHRA) < 3 And strPartyPAN <> "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                        Case 80 'Name of lender 3 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The lender-3 name is required when a lender-3 PAN was given
                                    ' and the count is at least 3.
                                    If strPartyPAN <> "" And Val(intNoOfHRA) > 2 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid   Name of lender 3", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 81 'PAN of lender 4 
                            strPartyPAN = ""
                            ' The lender-4 PAN is required only for a count of 4 and is flagged as
                            ' extra for any lower count.
                            strPartyPAN = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    If Val(intNoOfHRA) > 3 Then
                                        If strPartyPAN <> "" Then
                                            SheetSalary.Cells(i, j).SetValue(Trim(SheetSalary.Cells(i, j).DisplayText.ToString()).ToUpper)
                                            If strPartyPAN <> "GOVERNMENT" And strPartyPAN <> "NONRESDENT" And strPartyPAN <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf Val(intNoOfHRA) < 4 And strPartyPAN <> "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  PAN of lender 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                        Case 82 'Name of lender 4 
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, j).FillColor = Color.White
                                If UCase(strYesNo) = "Y" Then
                                    ' The lender-4 name is required when a lender-4 PAN was given
                                    ' and the count is 4.
                                    If strPartyPAN <> "" And Val(intNoOfHRA) > 3 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                            SheetSalary.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid   Name of lender 4", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                        Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 83 'Whether contributions paid by the trustees
                            If AccYear > 2015 Then
                                strYesNo = ""
                                ' strYesNo now holds the uppercased column 83 answer, which
                                ' governs columns 84 to 90 for the rest of the row. From 2016 on
                                ' the answer is required and must be Y or N, and because it is
                                ' uppercased, "y" is accepted.
                                strYesNo = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If strYesNo = "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid   Whether contributions paid by the trustees", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                ElseIf (strYesNo <> "Y" And strYesNo <> "N") Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Whether contributions paid by the trustees", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                                strFieldValue = ""
                            End If
                        Case 84 'Name of superannuation fund 
                            strFieldValue = ""
                            If AccYear > 2015 Then
                                ' From 2016 on, columns 84 to 89 share one rule tied to column 83:
                                ' with Y the cell must be filled, and otherwise it must be empty.
                                ' For example, N in column 83 with a fund name here is flagged,
                                ' and so is Y with a blank name. The value is uppercased only for
                                ' this test, and the cell itself is not rewritten.
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Name of superannuation fund", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Name of superannuation fund", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If

                        Case 85 'Date from which the employee has contributed
                            strFieldValue = ""
                            If AccYear > 2015 Then
                                ' The start date follows the column 84 rule. Any non-blank text
                                ' counts as filled, because the value is not parsed as a date.
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Date from which the employee has contributed", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Date from which the employee has contributed", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If

                        Case 86 'Date to which the employee has contributed
                            strFieldValue = ""
                            If AccYear > 2015 Then
                                ' The end date follows the same rule, and the two dates are not
                                ' compared with each other.
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Date to which the employee has contributed", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid  Date to which the employee has contributed", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If
                        Case 87 'Contribution Amount 
                            strFieldValue = ""
                            If AccYear > 2015 Then
                                ' The contribution amount follows the same filled-or-empty rule,
                                ' with no numeric test. It is also read by the gross salary test
                                ' in column 7 and by the column 90 total.
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Contribution Amount", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Contribution Amount", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If

                        Case 88 'Contribution Rate
                            strFieldValue = ""
                            If AccYear > 2015 Then
                                ' The contribution rate follows the same filled-or-empty rule,
                                ' with no range check.
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Contribution Rate", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Contribution Rate", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If

                        Case 89 'Contribution amount of tax deducted during the year 
                            strFieldValue = ""
                            If AccYear > 2015 Then
                                ' Column 89 follows the same filled-or-empty rule. Column 60 has
                                ' already read it earlier in the row, before this check.
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Contribution amount of tax deducted", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Contribution amount of tax deducted", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If
                        Case 90 'Gross total income including contribution repaid

                            strFieldValue = ""
                            If AccYear > 2015 Then
                                If UCase(strYesNo) = "Y" Then
                                    ' With Y in column 83, the cell is first overwritten by
                                    ' CalculateTotal over columns 26 and 87, so the emptiness test
                                    ' below sees the computed value rather than what was typed.
                                    ' With any other answer nothing is computed, and a value
                                    ' already in the cell is flagged.
                                    SheetSalary.Cells(i, j).SetValue(CalculateTotal(i, j, "26,87"))
                                End If
                                strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                                If UCase(strYesNo) = "Y" Then
                                    If strFieldValue = "" Then
                                        SheetSalary.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Gross total income including contribution repaid", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                    Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                    End If
                                ElseIf strFieldValue <> "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Gross total income including contribution repaid", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                Else : SheetSalary.Cells(i, j).FillColor = Color.White
                                End If
                            End If

                        Case 91 '10B
                            ' Column 91 is made to match the year. From 2023 on a blank cell is
                            ' set to "0.00", and before 2023 any value is cleared. A filled cell
                            ' from 2023 on and a blank cell before 2023 are left alone. Nothing in
                            ' this column is flagged.
                            strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                            If strFieldValue = "" And AccYear >= 2023 Then
                                SheetSalary.Cells(i, j).SetValue("0.00")
                            ElseIf strFieldValue <> "" And AccYear < 2023 Then
                                SheetSalary.Cells(i, j).SetValue("")
                            End If
                        Case 92 '10BC
                            ' Column 92 is normalized the same way with 2024 as the boundary:
                            ' blank becomes "0.00" from 2024 on, and any value is cleared before
                            ' 2024.
                            strFieldValue = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText))
                            If strFieldValue = "" And AccYear >= 2024 Then
                                SheetSalary.Cells(i, j).SetValue("0.00")
                            ElseIf strFieldValue <> "" And AccYear < 2024 Then
                                SheetSalary.Cells(i, j).SetValue("")
                            End If
                        Case 93
                            ' From 2020 on, the regime answer is required, but only a blank cell
                            ' is flagged. Any other text passes here, although only YES or NO,
                            ' after trimming and uppercasing, turns on the regime tests in earlier
                            ' columns.
                            If AccYear >= 2020 Then

                                If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, j).DisplayText) = "" Then
                                    SheetSalary.Cells(i, j).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, j).DisplayText.ToString, "Invalid Value", SheetSalary.Cells(i, j).GetReferenceA1.ToString, "0")
                                End If
                            End If
                    End Select
                Next

                ' The row is counted only after all its columns have been handled, so a row that
                ' throws partway through is not counted.
                iDeducteeInfo += 1
            Next

            ' FinishWaiting is called here on the normal path and again in the Catch block, so it
            ' runs however the pass ends.
            FinishWaiting()
            CreateLog("verifySalary Checking.. End", "Excel 24Q", "verifySalaryNew24Q")

            ' isSalaryDetailsfound becomes True once at least one row has been visited, because
            ' any visited row index is 2 or more. It is False when the first data row is blank in
            ' both column A and column D.
            If dlTotalNoSalary > 0 Then
                isSalaryDetailsfound = True
            Else
                isSalaryDetailsfound = False

            End If
        Catch ex As Exception
            ' On any exception the pass stops at the failing cell. FinishWaiting is called, the
            ' exception is logged with the form's name, and two message boxes follow.
            FinishWaiting()
            CreateLog(ex, Me.Name, "verifySalaryNew_2018")
            ' The first message shows the zero-based indexes of the failing cell, which are one
            ' less than the row and column numbers in the sheet: "R:4,C7" is row 5, column H. The
            ' error list entries, by contrast, use i + 1 as the row.
            MsgBox("R:" & i & ",C" & j)
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

End Class
