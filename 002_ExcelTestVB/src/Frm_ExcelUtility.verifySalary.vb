' Checks and recalculates each row of the "Salary Details" worksheet in a DevExpress workbook.
' Every checked cell is painted white, or red when it fails, and each failure is added to the
' error list. verifySalary scans the rows and visits columns 0 to 25 in ascending order, so totals
' written into earlier columns are read by later formulas in the same pass. The Calculate helpers
' take a comma-separated list of column indices and read the display text of that row. The 194P
' variants read SheetSalary194P instead. The helpers depend on shared form state (AccYear,
' SheetSalary, iDeducteeInfo, isSalaryDetailsfound), so verifySalary must assign SheetSalary
' before they run.
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The AccYear read, the sheet lookup and the row count all happen before the Try, so a failure
    ''' there reaches the caller rather than the message box.
    ''' </summary>
    Sub verifySalary()
        Dim dbRowSalaryCount As Double
        Dim dbPaycolCount As Double
        Dim dlCalculatedAmt As Double
        Dim dlYearslab As Double
        dlCalculatedAmt = 0.0#
        dlYearslab = 0.0#
        ' iDeducteeInfo counts the rows fully checked in this run. It feeds the progress text and
        ' decides isSalaryDetailsfound.
        iDeducteeInfo = 0

        ' AccYear is at most the first four characters of the deductor cell; shorter text is
        ' taken whole.
        AccYear = Microsoft.VisualBasic.Left(sheetDeductor.Cells.Item(30, 1).DisplayText.ToString, 4)

        'Salary Details
        SheetSalary = workbook.Worksheets("Salary Details")

        Dim SalaryDetailsdRowCount As Integer
        ' BottomRowIndex is zero-based. Subtracting 1 here and looping to this value plus 1 makes
        ' the last pass land on the bottom row of the used range. For example, a range ending at
        ' sheet row 10 gives index 9, count 8 and rows 2 to 9.
        SalaryDetailsdRowCount = SheetSalary.GetDataRange.BottomRowIndex - 1

        Try
            CreateLog("ValidateSalary Checking.. start", "Excel 24Q", "ValidateSalary")
            StartWaiting("")
            ' Row indexes are zero-based, so 2 is the third sheet row. Errors report
            ' dbRowSalaryCount + 1, the row number as the sheet shows it.
            For dbRowSalaryCount = 2 To SalaryDetailsdRowCount + 1
                ' A row whose columns 0 and 3 are both blank ends the scan, and rows below it are
                ' not checked even if they are filled.
                If Trim(SheetSalary.Cells.Item(dbRowSalaryCount, 0).DisplayText.ToString()) = "" And Trim(SheetSalary.Cells.Item(dbRowSalaryCount, 3).DisplayText.ToString()) = "" Then
                    Exit For
                End If
                ' Both totals hold the current row's zero-based position among the data rows, so
                ' after a full scan they are one less than the number of checked rows. A blank
                ' first data row leaves them at their earlier values.
                dlTotalNoDeductee = dbRowSalaryCount - 2
                dlTotalNoSalary = dbRowSalaryCount - 2
                StartWaiting("Total Salary Details Row Is:" & SalaryDetailsdRowCount & " Current Row Is:" & iDeducteeInfo)
                ' The ascending order is required. Columns 10, 11, 13, 17, 18, 23 and 25 are
                ' written here and read by later cases in the same pass; for example, 11 uses the
                ' new 10 and 13 uses the new 11.
                For dbPaycolCount = 0 To 25
                    Select Case dbPaycolCount
                        Case 0 'Sr. No 
                            ' Each check first resets the fill to white, so a corrected cell loses
                            ' its earlier red mark. The error entry carries the sheet label, row
                            ' number, cell text, message, A1 reference and "0".
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.White
                            If DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "" Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Detail", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Employee Serial No .", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If
                        Case 1 'PAN
                            ' The trimmed, upper-cased text is written back before validation, so
                            ' the sheet keeps this form even when the PAN fails.
                            ' CheckHigherRatePan runs whether or not it is valid.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(Trim(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString()).ToUpper())
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.White
                            If Not IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText))) Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Detail", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If
                            CheckHigherRatePan(dbRowSalaryCount, dbPaycolCount)
                        Case 2 'AADHAAR
                            ' An empty cell stays empty. Any other text is replaced by the AddZero
                            ' result with 10.
                            If Len(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText)) > 0 Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(AddZero(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText), 10))
                            End If
                        Case 3 'Name
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.White
                            If DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "" Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Detail", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Name of Employee ", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            Else
                                ' A non-empty name is rewritten through xplaceName, which turns
                                ' dots into spaces and collapses runs of spaces, so "A.K.  Rao"
                                ' becomes "A K Rao".
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(xplaceName(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText)))
                            End If
                        Case 4 'Employee Category
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.White
                            If DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "" Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Detail", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Employee Category", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If

                            ' This test is case-sensitive and uses untrimmed text, so "w" or "W "
                            ' fails. An empty cell fails here as well, so it gets two entries.
                            If Not (DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "W" Or DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "S" Or DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "O" Or DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "G") Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Detail", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Employee Category", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If
                        Case 5, 6 'Amount Start 
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.White
                            ' Columns 5 and 6 are checked only for presence; their text is not
                            ' parsed as a date here.
                            If DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText) = "" Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Detail", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Date on which amount paid / credited", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If
                        Case 7   'Amount Areas
                            CheckAmountSalary(dbRowSalaryCount, dbPaycolCount)
                            ' Val reads this text without removing separators and stops at the
                            ' first comma, so "1,500" is read as 1. Zero or non-numeric text turns
                            ' the cell red, a positive value turns it white, and a negative value
                            ' keeps whatever colour CheckAmountSalary left.
                            If Val(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText)) = 0 Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("SalaryDetails", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Gross Salary", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            ElseIf Val(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText)) > 0 Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.White
                            End If
                        Case 8, 9   'Amount Areas
                            CheckAmountSalary(dbRowSalaryCount, dbPaycolCount)
                        Case 10
                            CheckAmountSalary(dbRowSalaryCount, dbPaycolCount)
                            ' CheckAmountSalary sees the value already in the cell, before it is
                            ' overwritten with column 8 plus column 9.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(CalculateTotal(dbRowSalaryCount, dbPaycolCount, "8,9"))
                        Case 11
                            CheckAmountSalary(dbRowSalaryCount, dbPaycolCount)
                            ' Column 11 becomes column 7 minus the freshly written column 10; for
                            ' example, 500,000 and 60,000 give 440000.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(CalculateSubstract(dbRowSalaryCount, dbPaycolCount, "7,10"))
                        Case 12

                        Case 13
                            CheckAmountSalary(dbRowSalaryCount, dbPaycolCount)
                            ' Column 12 has no case of its own, so it enters this sum as typed.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(CalculateTotal(dbRowSalaryCount, dbPaycolCount, "11,12"))
                        Case 14
                            ' A value above 100000 is marked red with an entry, but a value at or
                            ' below the limit is not reset to white. Separators are not removed,
                            ' so Val stops at the first comma.
                            If Val(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText)) > 100000 Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("SalaryDetails", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Gross Deduction in 80C", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If
                        Case 15
                            ' Same pattern as column 14, with a limit of 20000 and no reset to
                            ' white.
                            If Val(DBNullToStr(SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText)) > 20000 Then
                                SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).FillColor = Color.Red
                                AddErrorInList("Salary Details ", dbRowSalaryCount + 1, SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).DisplayText.ToString, "Invalid Deduction 80CCF", SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).GetReferenceA1.ToString, "0")
                            End If
                        Case 16

                        Case 17 'Amount Deduction 
                            ' Column 17 is the sum of deduction columns 14, 15 and 16, and column
                            ' 18 then takes column 13 minus it.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(CalculateTotal(dbRowSalaryCount, dbPaycolCount, "14,15,16"))
                        Case 18
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(CalculateSubstract(dbRowSalaryCount, dbPaycolCount, "13,17"))
                        Case 19, 20, 21
                        Case 22
                            CheckAmountSalary(dbRowSalaryCount, dbPaycolCount)
                        Case 23
                            dlCalculatedAmt = 0.0#
                            dlYearslab = 0.0
                            ' Separators are removed from column 22 before Val, unlike the checks
                            ' on columns 7, 14 and 15.
                            dlYearslab = Val(Replace(DBNullToStr(SheetSalary.Cells.Item(CInt(dbRowSalaryCount), 22).DisplayText), ",", ""))
                            dlCalculatedAmt = CalculateTotal(dbRowSalaryCount, dbPaycolCount, "19,20,21")
                            ' For example, columns 19, 20 and 21 of 10,000, 2,000 and 0 with
                            ' column 22 at "1,500" give 12000 - 1500 = 10500.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(Val(dlCalculatedAmt - dlYearslab))
                        Case 24

                        Case 25
                            ' Column 24 is read as typed, and column 25 becomes the new column 23
                            ' minus it.
                            SheetSalary.Cells.Item(dbRowSalaryCount, dbPaycolCount).SetValue(CalculateSubstract(dbRowSalaryCount, dbPaycolCount, "23,24"))
                    End Select
                Next
                ' The count rises only after all 26 columns of the row are handled, so a row cut
                ' short by an exception does not count.
                iDeducteeInfo = iDeducteeInfo + 1
            Next
            FinishWaiting()
            CreateLog("verifySalary Checking.. End", "Excel 24Q", "verifySalary")

            ' This is reached only when the loop ends without an exception. On failure the Catch
            ' leaves isSalaryDetailsfound at its earlier value. iDeducteeInfo counts the checked
            ' rows, so a single data row is enough.
            If iDeducteeInfo > 0 Then
                isSalaryDetailsfound = True
            Else
                isSalaryDetailsfound = False
            End If
        Catch ex As Exception
            ' An exception stops the scan at the current row. Cells already recoloured or
            ' rewritten stay changed, the waiting display is closed, and the message is shown.
            FinishWaiting()
            CreateLog(ex, "Excel 24Q", "verifySalary")
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Subtracts from the first listed column the sum of the next two, or of the next three when
    ''' AccYear is 2018 or later. Display text is read without removing separators.
    ''' </summary>
    Function CalculateSubstractNew(r As Double, c As Double, Columns As String) As Double
        On Error Resume Next
        Dim arr As Object
        Dim Add As Double
        arr = Split(Columns, ",")
        If AccYear >= 2018 Then
            ' If the list is too short for this branch, the statement raises and On Error Resume
            ' Next skips it, leaving Add at 0; "5,6,7" with a 2019 year returns column 5
            ' unchanged.
            Add = Val(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(1))).DisplayText)) + Val(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(2))).DisplayText)) + Val(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(3))).DisplayText))
        Else
            Add = Val(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(1))).DisplayText)) + Val(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(2))).DisplayText))
        End If

        CalculateSubstractNew = Val(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(0))).DisplayText)) - Val(Add)
    End Function

    ''' <summary>
    ''' Returns the first listed column minus the second, with separators removed from both; "13,17"
    ''' holding "50,000" and "15,000" gives 35000. If the statement raises, it is skipped and the
    ''' function returns 0.
    ''' </summary>
    Function CalculateSubstract(r As Double, c As Double, Columns As String) As Double
        On Error Resume Next
        Dim arr As Object
        arr = Split(Columns, ",")
        CalculateSubstract = Val(Replace(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(0))).DisplayText), ",", "")) - Val(Replace(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(1))).DisplayText), ",", ""))
    End Function

    ''' <summary>
    ''' Same subtraction as CalculateSubstract but read from SheetSalary194P, which must be assigned
    ''' before the call.
    ''' </summary>
    Function CalculateSubstract_194P(r As Double, c As Double, Columns As String) As Double
        On Error Resume Next
        Dim arr As Object
        arr = Split(Columns, ",")
        CalculateSubstract_194P = Val(Replace(DBNullToStr(SheetSalary194P.Cells.Item(CInt(r), CInt(arr(0))).DisplayText), ",", "")) - Val(Replace(DBNullToStr(SheetSalary194P.Cells.Item(CInt(r), CInt(arr(1))).DisplayText), ",", ""))
    End Function

    Function CalculateTotal(r As Double, c As Double, Columns As String) As Double
        On Error Resume Next
        Dim arr As Object
        Dim iLoop As Double
        arr = Split(Columns, ",")
        ' If one term raises, On Error Resume Next skips only that iteration, so the remaining
        ' columns still add to the total.
        For iLoop = 0 To UBound(arr)
            ' Thousands separators are removed before Val, so display text "1,500" adds
            ' 1500.
            CalculateTotal = CalculateTotal + Val(Replace(DBNullToStr(SheetSalary.Cells.Item(CInt(r), CInt(arr(iLoop))).DisplayText), ",", ""))
        Next
    End Function

    ''' <summary>
    ''' Same summing as CalculateTotal but over SheetSalary194P.
    ''' </summary>
    Function CalculateTotal194P(r As Double, c As Double, Columns As String) As Double
        On Error Resume Next
        Dim arr As Object
        Dim iLoop As Double
        arr = Split(Columns, ",")
        For iLoop = 0 To UBound(arr)
            CalculateTotal194P = CalculateTotal194P + Val(Replace(DBNullToStr(SheetSalary194P.Cells.Item(CInt(r), CInt(arr(iLoop))).DisplayText), ",", ""))
        Next
    End Function


    Private Sub CheckDateRange(r As Double, c As Double)
        Try
            Dim Startdt As Date
            Dim EndDt As Date
            Dim Dt As Date
            ' AccYear + 1 converts the text to a number before adding, so AccYear "2019" gives a
            ' range from 1-Apr-2019 to 31-Mar-2020.
            Startdt = "1-apr-" & AccYear
            EndDt = "31-mar-" & AccYear + 1
            ' The cell is read from sheet, not SheetSalary. Text that cannot convert to a Date
            ' raises, and the empty Catch ends the method quietly.
            Dt = DBNullToStr(sheet.Cells.Item(CInt(r), CInt(c)).DisplayText)
            If IsDate(Dt) Then
                If Dt >= Startdt And Dt <= EndDt Then
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Function SpaceReplace(sValue As String) As String
        On Error Resume Next
        ' Trim removes only spaces at the ends. Tabs, line feeds and carriage returns are then
        ' removed everywhere without a space in their place, so A, tab, B becomes "AB".
        SpaceReplace = Replace(Replace(Replace(Trim(sValue), vbTab, ""), vbLf, ""), vbCr, "")
    End Function

    Function xplaceName(sValue As String) As String
        On Error Resume Next
        Dim arr As Object
        ' Dots become spaces so initials separate. Splitting on single spaces gives an empty piece
        ' for each extra space, and the loop drops those pieces.
        If InStr(1, sValue, ".") > 0 Then
            arr = Split(Replace(sValue, ".", " "), " ")
        Else
            arr = Split(sValue, " ")
        End If
        Dim i As Double
        For i = 0 To UBound(arr)
            ' If the last piece is empty, as with a trailing dot or space, the trailing space is
            ' trimmed after the loop. "Ram." gives "Ram".
            If i = UBound(arr) And Len(Trim(arr(i))) <> 0 Then
                xplaceName = xplaceName & arr(i)
            ElseIf Len(Trim(arr(i))) <> 0 Then
                xplaceName = xplaceName & arr(i) & " "
            End If
        Next
        xplaceName = Trim(xplaceName)
    End Function

End Class
