' Checks each data row of the "Salary Details New" worksheet against a rule for each of columns 0
' to 57. Failing cells are painted red and recorded through AddErrorInList, and derived amount
' columns are overwritten with totals and differences of earlier columns. Rows are read from index
' 2 until the first row whose columns 0 and 3 are both blank. The year taken from the deductor
' sheet picks the 80C limit and switches the yes/no, landlord, lender and superannuation checks on
' only above 2015. Columns are visited strictly left to right, and locals carry a flag, a PAN
' count and the last PAN from one column to the next, so reordering cases changes results.
Imports WebComm
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports unvell.ReoGrid
Imports System.IO.Compression
Imports System.Data.OleDb
Imports WatiN.Core
Imports System.Runtime.ExceptionServices
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the shared workbook and sheetDeductor, and sets the shared SheetSalary, AccYear,
    ''' iDeducteeInfo, SalaryRows, SalaryInf, dlTotalNoDeductee, dlTotalNoSalary and
    ''' isSalaryDetailsfound. Errors go out through AddErrorInList, and each call paints the sheet
    ''' again. Cells that pass are not always repainted white, so some red fills from earlier calls
    ''' can stay.
    ''' </summary>
    Sub verifySalaryNew()
        ' Declared outside the Try so the Catch block can report the row and column index that was
        ' being checked when the failure happened. Both are Doubles and are passed straight to
        ' Cells as indexes.
        Dim dlColumn As Double
        Dim dlRow As Double
        ' Holds, in turn, the answer of columns 29, 30, 40 and 50, and the last one written
        ' governs the columns after it. It is not cleared between rows, but columns 29 and 30
        ' rewrite it in every row before any check reads it.
        Dim yesNoFlag As String = ""
        ' Last PAN text read by a landlord or lender PAN column, which the name column just after
        ' it tests for emptiness. Column 32 rewrites it in every row regardless of year, so no
        ' value leaks from the previous row into column 33.
        Dim partyPAN As String = ""
        ' Scratch text. In columns 51 to 57 it holds the upper-cased cell text only so that it can
        ' be tested for blank.
        Dim LetterStatus As String = ""
        ' Landlord count from column 31, then lender count from column 41. Val returns a Double,
        ' and the assignment to Integer rounds to even, so "2.5" becomes 2 and "3.5" becomes 4.
        Dim totalPAN As Integer = 0
        ' Scratch sums for the two subtraction columns 12 and 24. Each is reset before use, so
        ' nothing carries over between rows.
        Dim leftTotal As Double = 0.0
        Dim rightTotal As Double = 0.0

        ' Restarted at zero because it counts the rows finished in this call. The progress text
        ' and the final isSalaryDetailsfound decision read it.
        iDeducteeInfo = 0
        SalaryRows = 0

        ' ReDim without Preserve drops whatever SalaryInf held and leaves one element at index 0,
        ' since SalaryRows was just set to 0.
        ReDim SalaryInf(SalaryRows)
        InitiateSalaryType()
        ' Takes the first four characters of the deductor sheet cell at row index 30, column index
        ' 1 (zero-based, so B31). For example, text beginning "2016" makes the later "> 2015"
        ' checks active. Text shorter than four characters makes Substring throw, and because this
        ' runs before the Try, that exception goes to the caller and not to the handler below.
        AccYear = sheetDeductor.Cells(30, 1).DisplayText.ToString().Substring(0, 4)
        ' The sheet is looked up by its exact name, so a workbook whose sheet is named differently
        ' fails at this point, outside the Try.
        SheetSalary = workbook.Worksheets("Salary Details New")
        ' LastRow is one less than the data range's bottom index, and the loop runs to LastRow +
        ' 1, so the bottom row itself is visited. For example, a bottom index of 10 gives LastRow
        ' 9 and row indexes 2 through 10.
        Dim LastRow As Integer = SheetSalary.GetDataRange().BottomRowIndex - 1
        Try
            CreateLog("ValidateSalary Checking.. start", "Excel 24Q", "verifySalaryNew")
            ' Every StartWaiting on this path is matched by FinishWaiting, both at the normal end
            ' and in the Catch block.
            StartWaiting("")
            ' Row indexes 0 and 1 are never read. Errors are reported as dlRow + 1, so row index 2
            ' is listed as row 3, the sheet's one-based row number.
            For dlRow = 2 To LastRow + 1
                ' The scan ends at the first row where both the serial number and the employee
                ' name are blank after trimming, even if other cells in that row hold data. Any
                ' rows below such a gap are not checked at all.
                If (Trim(SheetSalary.Cells(dlRow, 0).DisplayText.ToString()) = "" And Trim(SheetSalary.Cells(dlRow, 3).DisplayText.ToString()) = "") Then Exit For
                ' Set to the zero-based position of the current data row. After the loop both
                ' globals hold the count of checked rows minus one. When no row is checked they
                ' keep whatever value they had before.
                dlTotalNoDeductee = dlRow - 2
                dlTotalNoSalary = dlRow - 2
                ' iDeducteeInfo here is the number of rows already finished, so the first data row
                ' shows 0. The "total" shown is LastRow, which is one less than the bottom row
                ' index.
                StartWaiting("Total Salary Details Row Is:" & LastRow & " Current Row Is:" & iDeducteeInfo)
                ' Columns 58 to 60 have no Case, so they are visited but nothing happens to them.
                For dlColumn = 0 To 60
                    Select Case dlColumn
                        Case 0
                            ' A red fill left by an earlier call is cleared first, so this cell
                            ' stays red only if it fails again in this pass. Only columns 0 and 1
                            ' get this reset at entry.
                            If (SheetSalary.Cells(dlRow, dlColumn).FillColor.ToKnownColor().ToString().ToUpper() = "RED") Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                            End If
                            ' Each AddErrorInList call in this routine passes the sheet name, the
                            ' one-based row, the cell's text, a message, the cell's A1 reference
                            ' and "0". Here only emptiness is checked; the serial number's value
                            ' is not.
                            If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then        'SL No
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Employee Serial No .", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            End If
                        Case 1
                            If (SheetSalary.Cells(dlRow, dlColumn).FillColor.ToKnownColor().ToString().ToUpper() = "RED") Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                            End If
                            ' The PAN is upper-cased before IsValidPAN sees it, so case in the
                            ' cell does not matter. A passing PAN gets no white fill here; only
                            ' the reset above clears an old red.
                            If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid PAN", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            End If
                            ' Runs for every row after the format check, whether or not the PAN
                            ' was valid.
                            CheckHigherRatePan(dlRow, dlColumn)
                        Case 2
                            ' Only a non-empty cell is rewritten, with AddZero's result for the
                            ' width argument 10. Empty cells stay empty and are not reported.
                            If Len(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) > 0 Then
                                SheetSalary.Cells(dlRow, dlColumn).SetValue(AddZero(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText), 10))
                            End If
                        Case 3
                            ' Runs on every row, blank or not, so xplaceName may receive an empty
                            ' string. A blank name together with a blank serial number has already
                            ' ended the scan at the row test.
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(xplaceName(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)))  'Name of Employee
                        Case 4
                            ' A blank cell fails both this test and the allowed-code test below,
                            ' so one blank category yields two error entries with the same
                            ' message.
                            If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Employee Category", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            End If
                            ' Only the single codes W, S, O and G pass. Any other text, such as
                            ' "Worker", is reported here.
                            If Not (DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "W" Or DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "S" Or DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "O" Or DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "G") Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Employee Category", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            End If
                        Case 5, 6
                            ' Columns 5 and 6 share one message. A blank cell is reported once,
                            ' and IsValidDate is asked only about non-blank text.
                            If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Date on which amount paid / credited", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            Else
                                If IsValidDate(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) = False Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Date on which amount paid / credited", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 7                 'Taxable Amount
                            ' CheckAmountSalary runs first, then the value is tested with Val,
                            ' which reads leading digits only. "abc" gives 0 and is reported,
                            ' "1,000" gives 1 and passes, and a negative amount is neither
                            ' reported nor repainted here, so its fill is whatever
                            ' CheckAmountSalary left.
                            CheckAmountSalary(dlRow, dlColumn)
                            If Val(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) = 0 Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Taxable Amount", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            ElseIf Val(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) > 0 Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                            End If
                        Case 8
                            CheckAmountSalary(dlRow, dlColumn)
                        Case 9
                            ' Column 9 is checked with CheckAmount, like column 10, unlike the
                            ' CheckAmountSalary used elsewhere. The check sees the typed value,
                            ' and only then is the cell overwritten with CalculateTotal over
                            ' columns 7 and 8, which were themselves checked earlier in this row.
                            CheckAmount(dlRow, dlColumn)
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateTotal(dlRow, dlColumn, "7,8"))
                        Case 10
                            CheckAmount(dlRow, dlColumn)
                        Case 11
                            CheckAmountSalary(dlRow, dlColumn)
                        Case 12
                            CheckAmountSalary(dlRow, dlColumn)
                            ' Column 12 becomes column 9 minus the CalculateTotal of columns 10
                            ' and 11. Column 9 is read after it was rewritten above. For example,
                            ' 500000 in column 9 and 50000 from columns 10 and 11 writes 450000.
                            leftTotal = 0.0
                            leftTotal = CalculateTotal(dlRow, dlColumn, "10,11")
                            rightTotal = Val(DBNullToStr(SheetSalary.Cells(dlRow, 9).DisplayText))
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(Val(rightTotal - leftTotal))
                        ' Column 13 is neither checked nor rewritten, but column 14's total still
                        ' reads it.
                        Case 13
                        Case 14
                            CheckAmountSalary(dlRow, dlColumn)
                            ' Column 14 is overwritten with CalculateTotal over columns 12 and 13,
                            ' and column 12 was already recomputed in this row.
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateTotal(dlRow, dlColumn, "12,13"))
                        Case 15
                            CheckAmountSalary(dlRow, dlColumn)
                            ' The 80C ceiling depends on the year: above 2013 it is 150000,
                            ' otherwise 100000. For example, 120000 passes with a year of 2014 but
                            ' is reported with 2013.
                            If AccYear > 2013 Then
                                If Val(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) > 150000 Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Deduction in 80C", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If

                            Else
                                If Val(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) > 100000 Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Deduction in 80C", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 16
                            CheckAmountSalary(dlRow, dlColumn)
                            ' A fixed ceiling of 25000 with no year switch, so 25001 is always
                            ' reported.
                            If Val(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)) > 25000 Then
                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Deduction in Deduction 80CCG", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                            End If
                        Case 17
                            CheckAmountSalary(dlRow, dlColumn)
                        Case 18               'Total
                            CheckAmountSalary(dlRow, dlColumn)
                            ' Column 18 becomes the CalculateTotal of columns 15, 16 and 17 after
                            ' its own amount check, so the check sees the typed value and the
                            ' total replaces it.
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateTotal(dlRow, dlColumn, "15,16,17"))
                        Case 19
                            CheckAmountSalary(dlRow, dlColumn)
                            ' Column 19 comes from CalculateSubstract over columns 14 and 18, both
                            ' already rewritten earlier in this row.
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateSubstract(dlRow, dlColumn, "14,18"))
                        Case 20, 21, 22, 23
                            ' These four columns are only amount-checked. Column 24 below then
                            ' combines 20 to 22 with 23.
                            CheckAmountSalary(dlRow, dlColumn)
                        Case 24
                            ' Column 24 is not amount-checked itself. It becomes the
                            ' CalculateTotal of columns 20 to 22 minus column 23. For example,
                            ' 30000 from the total and 5000 in column 23 writes 25000.
                            leftTotal = 0.0
                            leftTotal = CalculateTotal(dlRow, dlColumn, "20,21,22")
                            rightTotal = Val(DBNullToStr(SheetSalary.Cells(dlRow, 23).DisplayText))
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(Val(leftTotal - rightTotal))
                        Case 25
                            CheckAmountSalary(dlRow, dlColumn)
                        Case 26
                            CheckAmountSalary(dlRow, dlColumn)
                        Case 27
                            CheckAmountSalary(dlRow, dlColumn)
                            ' Column 56 lies to the right and has not been processed for this row
                            ' yet. Its own case only repaints it and never rewrites it, so reading
                            ' it early gives the same value it would have later.
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateTotal(dlRow, dlColumn, "25,26,56"))
                        Case 28
                            CheckAmountSalary(dlRow, dlColumn)
                            ' Column 28 comes from CalculateSubstract over columns 24 and 27, both
                            ' rewritten just before in this row.
                            SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateSubstract(dlRow, dlColumn, "24,27"))
                        Case 29                'Whether tax deducted at higher rate
                            ' The whole cell text is kept, so after upper-casing "y" passes but
                            ' "Yes" is reported. For 2015 or earlier nothing is checked or
                            ' repainted.
                            yesNoFlag = SheetSalary.Cells(dlRow, dlColumn).DisplayText
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Or UCase(yesNoFlag) = "N" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Whether tax deducted at higher rate", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 30                'Whether aggregate rent payment exceeds Rs. 1 lakh
                            ' Only the first letter, upper-cased, is kept, so "Yes" or "no" pass
                            ' here, while column 29 compares its whole text. This value, not
                            ' column 29's, decides whether columns 31 to 39 are required. It stays
                            ' in yesNoFlag until column 40 replaces it.
                            yesNoFlag = Strings.Left(SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToUpper(), 1)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Or UCase(yesNoFlag) = "N" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Whether aggregate rent payment exceeds Rs. 1 lakh ", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 31    'Total No. of PAN of the landlord 
                            ' The count is read before the year and flag test, so columns 32 to 39
                            ' always see this row's value. Non-numeric text gives 0, and the count
                            ' must be 1 to 4, so 0 or 5 is reported when the landlord flag is Y.
                            totalPAN = Val(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If (AccYear > 2015 And UCase(yesNoFlag) = "Y") Then
                                If Val(totalPAN) > 0 And Val(totalPAN) < 5 Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 32   'PAN of Landlord 1

                            ' partyPAN keeps the landlord 1 PAN for the name check in column
                            ' 33.
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' With a count of 0 nothing in this column is checked, because
                                    ' column 31 has already reported the count.
                                    If Val(totalPAN) > 0 Then
                                        ' For landlord 1, the three placeholder texts are reported
                                        ' by name, as is a blank cell. Any other non-blank text is
                                        ' first painted white and then checked below.
                                        If partyPAN = "PANNOTAVBL" Or partyPAN = "PANINVALID" Or partyPAN = "PANAPPLIED" Then
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                            AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                        ElseIf partyPAN <> "" Then
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                        Else
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                            AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                        End If
                                        ' Non-blank text outside the three exempt values goes
                                        ' through IsValidPAN, including the three placeholders.
                                        ' One cell can therefore collect two error entries, and a
                                        ' white fill set just above can turn red again.
                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid PAN", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Case 33   'Name of Landlord 1
                            LetterStatus = Strings.Left(SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToUpper(), 1)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' The name is required whenever column 32 held any text, even
                                    ' if the count did not call for a landlord. A name with no PAN
                                    ' is never reported.
                                    If partyPAN <> "" Then
                                        If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                            AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Name of Landlord 1", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                        Else
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 34                 'pan of landlord 2
                            ' partyPAN is replaced for each landlord, so each name column
                            ' checks only against the PAN just before it.
                            partyPAN = ""
                            ' Read before the year test, so the name check in column 35 always
                            ' looks at this row's landlord 2 PAN.
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' Any count above 1 makes this column required; landlords 3
                                    ' and 4 in columns 36 and 38 need counts above 2 and 3. A count
                                    ' of 1 or less together with a filled cell is an error.
                                    If totalPAN > 1 Then
                                        ' Unlike landlord 1, the three placeholder texts are not
                                        ' reported by name here. This test only lets a blank cell
                                        ' through to the blank check, and the placeholders go on
                                        ' to the IsValidPAN step below.
                                        If partyPAN <> "PANNOTAVBL" And partyPAN <> "PANINVALID" And partyPAN <> "PANAPPLIED" Then
                                            If partyPAN = "" Then
                                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of Landlord 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid PAN", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                    ElseIf totalPAN < 2 And partyPAN <> "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of Landlord 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If
                        Case 35   'name of landlord 2
                            If AccYear > 2015 Then
                                ' The name is required whenever the PAN cell was filled, even when
                                ' that PAN was itself reported because the count was too small.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then
                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Name of Landlord 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If
                        Case 36     'pan of landlord 3
                            partyPAN = ""
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' Landlord 3 is required only for counts of 3 or 4. A filled
                                    ' cell with a count of 1 or 2 is reported by the ElseIf below.
                                    If totalPAN > 2 Then
                                        If partyPAN <> "PANNOTAVBL" And partyPAN <> "PANINVALID" And partyPAN <> "PANAPPLIED" Then
                                            If partyPAN = "" Then
                                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of Landlord 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid PAN", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                    ElseIf totalPAN < 3 And partyPAN <> "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of Landlord 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If
                        Case 37     'name of landlord 3
                            If AccYear > 2015 Then
                                ' Same rule as landlord 2's name: it is required only when column
                                ' 36 held text.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then
                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Name of Landlord 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If
                        Case 38          'pan of landlord 4
                            partyPAN = ""
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' Landlord 4 is required only when the count is exactly 4, the
                                    ' highest count column 31 accepts.
                                    If totalPAN > 3 Then
                                        If partyPAN <> "PANNOTAVBL" And partyPAN <> "PANINVALID" And partyPAN <> "PANAPPLIED" Then
                                            If partyPAN = "" Then
                                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of Landlord 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid PAN", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                    ElseIf totalPAN < 4 And partyPAN <> "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of Landlord 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If
                        Case 39                'name of landlord 4
                            If AccYear > 2015 Then
                                ' Same rule as the earlier landlord names, keyed on the PAN text
                                ' from column 38.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then

                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Name of Landlord 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If
                        Case 40          ' Interest paid  to the lender under the head 'Income from house property'
                            ' From this column on, yesNoFlag is the lender flag, so
                            ' columns 41 to 49 follow this cell and no longer the landlord answer
                            ' from column 30.
                            yesNoFlag = Strings.Left(SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToUpper(), 1)
                            ' When AccYear is above 2015, the first letter taken above is replaced
                            ' by the whole cell text and compared upper-cased, so "y" passes but
                            ' "Yes" is rejected here. For 2015 or less the first letter stays and
                            ' nothing is checked.
                            If AccYear > 2015 Then
                                yesNoFlag = ""
                                yesNoFlag = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                                If yesNoFlag = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Interest paid  to the lender under the head 'Income from house property'", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                ElseIf UCase(yesNoFlag) <> "Y" And UCase(yesNoFlag) <> "N" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Interest paid  to the lender under the head 'Income from house property'", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                Else
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                                LetterStatus = ""
                            End If
                        Case 41   'Total No. of PAN of the lender
                            ' The lender count replaces the landlord count, so columns 42 to 49
                            ' use this value. It is read through DBNullToStr, unlike column 31. It
                            ' must be 1 to 4 when the lender flag is Y, and rounding on assignment
                            ' works the same way.
                            totalPAN = Val(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                            If (AccYear > 2015 And UCase(yesNoFlag) = "Y") Then
                                If Val(totalPAN) > 0 And Val(totalPAN) < 5 Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Total No. of PAN of the lender", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 42   'PAN of lender 1

                            partyPAN = ""
                            ' partyPAN now holds the lender 1 PAN, which column 43 tests.
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            LetterStatus = Strings.Left(SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToUpper(), 1)
                            If AccYear > 2015 Then
                                ' Lender 1 is required when the count is above 0, and a blank cell
                                ' is reported. The placeholder texts are not reported by name
                                ' here; they are sent to IsValidPAN like any other non-exempt
                                ' text.
                                If (UCase(yesNoFlag) = "Y" And Val(totalPAN) > 0) Then
                                    If partyPAN <> "" Then
                                        If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                            If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 1", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 1", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If
                        Case 43            'name of lender 1
                            If AccYear > 2015 Then
                                ' The lender 1 name is required only when column 42 held text.
                                ' With a blank PAN, column 42 has already reported the row.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then

                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid   Name of lender 1", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If
                        Case 44 'PAN of lender 2
                            partyPAN = ""
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' Lenders 2 to 4 become required when the count reaches their
                                    ' number, and a blank cell is then an error. A filled cell
                                    ' with a smaller count is an error as well.
                                    If totalPAN > 1 Then
                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                            AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf totalPAN < 2 And partyPAN <> "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If
                        Case 45            'name of lender 2
                            If AccYear > 2015 Then
                                ' Keyed on the lender 2 PAN from column 44, so a filled PAN with a
                                ' count of 1, already reported, still makes the name required.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then
                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid   Name of lender 2", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If
                        Case 46 'PAN of lender 3
                            partyPAN = ""
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' Lender 3 is required only for counts of 3 or 4, and a filled
                                    ' cell with a smaller count is reported.
                                    If totalPAN > 2 Then
                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                            AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                        End If

                                    ElseIf totalPAN < 3 And partyPAN <> "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If
                        Case 47    'name of lender 3
                            If AccYear > 2015 Then
                                ' The lender 3 name follows the PAN read in column 46.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then
                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid   Name of lender 3", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If
                        Case 48     'PAN of lender 4
                            partyPAN = ""
                            partyPAN = DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(yesNoFlag) = "Y" Then
                                    ' Lender 4 is required only when the lender count is exactly
                                    ' 4.
                                    If totalPAN > 3 Then
                                        If partyPAN <> "" Then
                                            If Not (partyPAN = "GOVERNMENT" Or partyPAN = "NONRESDENT" Or partyPAN = "OTHERVALUE") Then
                                                If IsValidPAN(UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))) = False Then
                                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        Else
                                            SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                            AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                        End If


                                    ElseIf totalPAN < 4 And partyPAN <> "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  PAN of lender 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")

                                    End If
                                End If
                            End If
                        Case 49            'name of lender 4
                            If AccYear > 2015 Then
                                ' The lender 4 name follows the PAN read in column 48.
                                If (UCase(yesNoFlag) = "Y" And partyPAN <> "") Then
                                    If DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText) = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid   Name of lender 4", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                End If
                            End If

                        Case 50 'Whether contributions paid by the trustees
                            ' For 2015 or earlier the flag is not replaced and keeps column 40's
                            ' first letter. Columns 51 to 57 are gated by the same year test, so
                            ' they never read it in that case.
                            If AccYear > 2015 Then
                                yesNoFlag = ""
                                ' The text is upper-cased before comparing, so "y" and "n" pass
                                ' here as in column 40. From here on, yesNoFlag is the
                                ' trustee flag that columns 51 to 57 follow.
                                yesNoFlag = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If yesNoFlag = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid   Whether contributions paid by the trustees", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                ElseIf yesNoFlag <> "Y" And yesNoFlag <> "N" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                    AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Whether contributions paid by the trustees", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                Else
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                                LetterStatus = ""
                            End If
                        Case 51                   ' Name of superannuation fund
                            LetterStatus = ""
                            ' When the trustee flag is Y, a blank cell is reported and a filled
                            ' one is painted white. When the flag is not Y, a blank cell is
                            ' painted white and a filled one is left untouched. For example, with
                            ' flag N, a fund name that was red from an earlier call stays red.
                            If AccYear > 2015 Then
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Name of superannuation fund", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                            End If
                        Case 52      ' Date from which the employee has contributed
                            LetterStatus = ""
                            ' Only emptiness is checked. The text is not passed to IsValidDate,
                            ' unlike columns 5 and 6.
                            If AccYear > 2015 Then
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Date from which the employee has contributed", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                            End If
                        Case 53             ' Date to which the employee has contributed
                            LetterStatus = ""
                            ' Same rule as column 52: a non-blank value passes without any date
                            ' check.
                            If AccYear > 2015 Then
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid  Date to which the employee has contributed", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                            End If
                        Case 54               ' Contribution Amount
                            LetterStatus = ""
                            ' The contribution amount is only tested for emptiness. It is not
                            ' passed to CheckAmountSalary, and column 57 reads it into its total.
                            If AccYear > 2015 Then
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Contribution Amount", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                            End If
                        Case 55              ' Contribution rate
                            LetterStatus = ""
                            ' Only emptiness is checked. The rate is not tested as a number or a
                            ' range.
                            If AccYear > 2015 Then
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Contribution Rate", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If

                            End If
                        Case 56             ' Contribution amount of tax deducted
                            LetterStatus = ""
                            ' This column also feeds column 27's total earlier in the same row,
                            ' and this case only repaints it.
                            If AccYear > 2015 Then
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Contribution amount of tax deducted", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                            End If
                        Case 57              'Gross total income including contribution repaid
                            LetterStatus = ""
                            If AccYear > 2015 Then
                                ' When the flag is Y, the cell is first overwritten with the
                                ' CalculateTotal of columns 14 and 54. The emptiness check that
                                ' follows therefore looks at that written value, not the typed
                                ' one.
                                If UCase(yesNoFlag) = "Y" Then
                                    SheetSalary.Cells(dlRow, dlColumn).SetValue(CalculateTotal(dlRow, dlColumn, "14,54"))
                                End If
                                LetterStatus = UCase(DBNullToStr(SheetSalary.Cells(dlRow, dlColumn).DisplayText))
                                If UCase(yesNoFlag) = "Y" Then
                                    If LetterStatus = "" Then
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.Red
                                        AddErrorInList("Salary Details New", dlRow + 1, SheetSalary.Cells(dlRow, dlColumn).DisplayText.ToString(), "Invalid Gross total income including contribution repaid", SheetSalary.Cells(dlRow, dlColumn).GetReferenceA1().ToString(), "0")
                                    Else
                                        SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                    End If
                                ElseIf LetterStatus = "" Then
                                    SheetSalary.Cells(dlRow, dlColumn).FillColor = Color.White
                                End If
                            End If
                    End Select
                Next
                ' Incremented only after all columns of the row are done. The progress text and
                ' the found flag both read this count.
                iDeducteeInfo = iDeducteeInfo + 1

            Next

            ' iDeducteeInfo counts the processed rows, so the flag turns True once at least one
            ' data row was checked.
            If (iDeducteeInfo > 0) Then
                isSalaryDetailsfound = True
            Else
                isSalaryDetailsfound = False
            End If

            ' Closes the wait display opened at the start of the scan. The Catch block closes it
            ' too.
            FinishWaiting()
            CreateLog("verifySalaryNew Checking.. End", "Excel 24Q", "verifySalaryNew")
        Catch ex As Exception
            ' Rows checked before the failure keep their colors, error entries and rewritten
            ' values. isSalaryDetailsfound is not assigned on this path, so it keeps its previous
            ' value.
            FinishWaiting()
            CreateLog(ex, "Excel 24Q", "verifySalaryNew")
            ' Shows the zero-based indexes that were in use. For example, a failure at row index
            ' 5, column 12 shows "R:5,C12", which is sheet row 6 in one-based terms.
            MsgBox("R:" + CStr(dlRow) + ",C" + CStr(dlColumn))
            MsgBox(ex.Message.ToString)
        End Try

    End Sub
End Class
