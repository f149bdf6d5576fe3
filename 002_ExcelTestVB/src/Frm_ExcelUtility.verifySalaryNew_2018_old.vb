' Validates, and partly recomputes, the salary rows of the "SalaryDetailsNew" sheet in the form's
' spreadsheet control. A single method walks each row from the third sheet row down and visits
' columns 0 to 79 in ascending order, each column having its own case. Failing cells are painted
' red and reported through AddErrorInList with the one-based row number and the cell's A1 address.
' Several columns are rewritten in place: text is trimmed and uppercased, and total columns are
' overwritten from CalculateTotal or CalculateSubstract, so later columns read totals written
' earlier in the same pass. Local variables carry a Y/N answer, a declared PAN count and the last
' PAN read from one column to the next, so the order of the cases must be kept; the accounting
' year from the deductor sheet switches limits and turns the landlord, lender and pension checks
' on only above 2015.
Option Explicit On

Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Windows
Imports System.Windows.Forms
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports Microsoft.Win32
Imports unvell.ReoGrid
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.DataFormat

Imports System.Windows.Forms.ListViewItem
Imports Newtonsoft

Imports Newtonsoft.Json
Imports System.Web.Services.Protocols
Imports WatiN.Core
Imports Newtonsoft.Json.Linq
Imports System.Xml.Serialization
Imports System.Net.Http
Imports System.ComponentModel.Design

Imports RegistrationCommn.RegistrationCommn
Imports Controllar.Controllar
Imports ExtExpress

Imports BrasatiaDownload.Ext
Imports System.Linq
Imports System.Array
Partial Public Class Frm_ExcelUtility
#Region "TDS Excel_26Q"
    ''' <summary>
    ''' Takes no arguments and returns nothing: its results are the fill colours and rewritten
    ''' values in the sheet, the entries added through AddErrorInList, and the fields iDeducteeInfo
    ''' and dlTotalNoDeductee. Many cases set a cell white before testing it, so a rerun clears
    ''' earlier red marks in those columns, but cases 2, 3 and 23 never set a colour themselves and
    ''' keep whatever the cell already had.
    ''' </summary>
    Public Sub verifySalaryNew_2018_old()
        ' i is the zero-based sheet row and z the zero-based column; both are declared Double and
        ' passed straight to Cells, so each use converts them to whole numbers.
        Dim i, z As Double
        ' YesNoFlag holds the Y/N answer that gates the following group of columns: column 48 sets
        ' it, 49 replaces it, then 59 and 69 replace it again. Column 48's assignment runs for
        ' every row, so a previous row's answer is always overwritten before any case reads it.
        Dim YesNoFlag As String = ""
        ' LndrPN1 to LndrPN4 keep the raw text of the landlord PAN columns 51, 53, 55 and 57, so
        ' that the name column right after each one (52, 54, 56, 58) can require a name only when
        ' a PAN was given.
        Dim LndrPN1 As String = ""
        Dim LndrPN2 As String = ""
        Dim LndrPN3 As String = ""
        Dim LndrPN4 As String = ""
        ' strChk plays the same role for the lender PAN columns 61, 63, 65 and 67 and the name
        ' column after each. Columns 70 to 76 also use it to hold the uppercased cell text they
        ' test.
        Dim strChk As String = ""

        ' lenderTotalCnt is the declared number of PANs. Column 50 sets it for the landlord group
        ' and column 60 replaces it for the lender group. Each PAN column compares it with its own
        ' position, so the second PAN is required only when the count is above 1, the third above
        ' 2, and the fourth only at 4.
        Dim lenderTotalCnt As Integer = 0
        ' dbl1 and dbl2 hold the two partial totals that columns 22 and 43 subtract, and both
        ' cases zero them before use.
        Dim dbl1 As Double = 0
        Dim dbl2 As Double = 0

        ' Reset before the Try, so the progress text starts at zero. It is raised once for each
        ' finished row.
        iDeducteeInfo = 0
        Try
            ' ReDim without Preserve discards whatever SalaryInf held and leaves a single element
            ' at index 0.
            SalaryRows = 0
            ReDim SalaryInf(SalaryRows)

            InitiateSalaryType()

            ' AccYear comes from the first four characters of the deductor sheet cell at row 30,
            ' column 1. Substring throws when that text is shorter than four characters. Text that
            ' cannot be read as a number fails either on this assignment or at the first numeric
            ' comparison, depending on the field's type. In every such case control lands in the
            ' Catch and nothing is checked.
            AccYear = sheetDeductor.Cells(30, 1).DisplayText.ToString.Substring(0, 4)
            ' workbook is taken from the control on each run, so the check always reads the
            ' document currently loaded in SpreadsheetControl1.
            workbook = SpreadsheetControl1.Document 'Get Work Book
            ' The sheet is looked up by the same name that every AddErrorInList call below reports
            ' as the sheet of the error.
            SheetSalary = workbook.Worksheets("SalaryDetailsNew") 'get Sheet

            ' The bottom row index of the sheet's data range is the inclusive upper bound of the
            ' row loop. If it is below 2, the loop body never runs and only the start and end log
            ' entries are written.
            Dim TotalDeducteeRows As Integer = SheetSalary.GetDataRange.BottomRowIndex
            CreateLog("ValidateSalary Checking.. start", "Excel 26Q", "ValidateSalary")

            ' Opens the waiting indicator. Both ways out of the Try close it: the normal end after
            ' the loop and the Catch.
            StartWaiting("")
            ' Rows 0 and 1 are never checked, so data starts at the third sheet row. The loop
            ' stops early at the first row where columns 0 and 3 are both blank after trimming,
            ' and rows below such a gap are not checked even if they hold data.
            For i = 2 To TotalDeducteeRows
                If Trim(SheetSalary.Cells(i, 0).DisplayText.ToString) = "" And Trim(SheetSalary.Cells(i, 3).DisplayText.ToString) = "" Then  'if deductee details empty
                    Exit For
                End If


                ' Set before the row is checked, as the zero-based row index minus 2. With data in
                ' rows 2, 3 and 4 and row 5 blank, its last value is 2, one less than the three
                ' rows checked; the same holds when the loop runs through to the bottom row.
                dlTotalNoDeductee = i - 2 'Set TotalRowCountDeductee
                ' iDeducteeInfo counts rows already finished, so while row 4 is being checked the
                ' text shows 2. The figure shown as the total is the bottom row index, not a count
                ' of rows.
                StartWaiting("Total Salary Details Row Is:" & TotalDeducteeRows & " Current Row Is:" & iDeducteeInfo)

                ' The cases depend on ascending column order. Totals written at 10, 18, 22, 25 and
                ' 36 are read by later total columns, and the flag, count and PAN variables are
                ' set by one column just before the next reads them. Values 77 to 79 match no case
                ' and do nothing.
                For z = 0 To 79
                    Select Case z
                        Case 0 'validate serial no.
                            ' White is set first, so a serial number that was red on an earlier
                            ' run is cleared once it is filled in. Only a blank value is rejected;
                            ' there is no numeric test.
                            SheetSalary.Cells(i, z).FillColor = Color.White
                            If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Employee Serial No .", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")

                            End If
                        Case 1  'validate PAN
                            ' The trimmed, uppercased text is written back before validation, so
                            ' the sheet is normalised even when IsValidPAN then rejects the value.
                            SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                            End If
                            ' CheckHigherRatePan runs for every row, whether or not the PAN passed
                            ' IsValidPAN.
                            CheckHigherRatePan(i, z)
                        Case 2
                            ' validate transectionCode
                            If Len(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) > 0 Then
                                ' Only non-empty values are rewritten through AddZero with a width
                                ' of 10. Blank cells stay blank, and this column never adds an
                                ' error entry here.
                                SheetSalary.Cells(i, z).SetValue(AddZero(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText), 10))
                            End If
                        Case 3
                            ' The value is always rewritten through xplaceName and is never
                            ' reported. Together with column 0, this is the column whose emptiness
                            ' ends the row loop.
                            SheetSalary.Cells(i, z).SetValue(xplaceName(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)))
                        Case 4
                            'Validate Employee category
                            If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Employee Category", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                            End If
                            ' The allowed values W, S, O and G are matched exactly, so a
                            ' lower-case "w" is rejected. A blank cell fails both this test and
                            ' the one above it, so it is reported twice.
                            If Not (UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "W" Or UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "S" Or UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "O" Or UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "G") Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Employee Category", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                            End If
                        Case 5, 6 'Validate date - paid or credited , date on which tax deducted /deposited
                            ' Both date columns share one message. A blank cell is reported
                            ' without calling IsValidDate, and a filled cell is reported once if
                            ' IsValidDate rejects it. Neither path turns a valid date white.
                            If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Date on which amount paid / credited", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                            Else
                                If Not IsValidDate(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Date on which amount paid / credited", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            End If

                        Case 7
                            'Validate Conditional  Gross
                            CheckAmountSalary(i, z)
                            ' Val reads the leading number of the text, so blank or non-numeric
                            ' text gives 0 and is reported as an invalid gross salary. A positive
                            ' value turns the cell white. A negative value reaches neither branch
                            ' and keeps whatever colour CheckAmountSalary left.
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) = 0 Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Gross Salary", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                            ElseIf Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) > 0 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                            End If
                        ' These columns only go through CheckAmountSalary. Column 10 is left out
                        ' of this list because its own case replaces it with a total.
                        Case 8, 9, 11, 12, 13, 14, 15, 16, 17
                            'AMOUNT NUMBER VALIDATION
                            CheckAmountSalary(i, z)
                        Case 10
                            'AMOUNT NUMBER VALIDATION  TOTAL Value 7 + 8 + 9 =10
                            CheckAmount(i, z)
                            ' The amount check sees the typed value, and only then is the cell
                            ' overwritten with CalculateTotal over columns 7, 8 and 9. Whatever
                            ' the user typed here is replaced on every run.
                            SheetSalary.Cells(i, z).SetValue(CalculateTotal(i, z, "7,8,9"))
                        Case 18
                            'AMOUNT NUMBER VALIDATION  TOTAL  = 12 + 13 + 14 + 15 + 16 + 17 = 18
                            CheckAmountSalary(i, z)
                            ' Same pattern as column 10: CheckAmountSalary sees the typed value,
                            ' and then the cell is replaced by the total of columns 12 to 17.
                            SheetSalary.Cells(i, z).SetValue(CalculateTotal(i, z, "12,13,14,15,16,17"))
                        ' The limit depends on the year. Exactly 2018 caps the value at 40000,
                        ' 2019 and later at 50000, and any earlier year skips the column
                        ' completely, including CheckAmountSalary. For 45000, AccYear 2018 reports
                        ' it and 2019 accepts it. The test is strictly greater, so 40000 itself
                        ' passes in 2018.
                        Case 19
                            'standard deduction 
                            If AccYear = 2018 Then
                                CheckAmountSalary(i, z)
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) > 40000 Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Standard deduction", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            ElseIf AccYear >= 2019 Then
                                CheckAmountSalary(i, z)
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) > 50000 Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Standard deduction", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            End If

                        ' Columns 20 and 21 are only checked here; they are read again as part of
                        ' the subtraction at column 22.
                        Case 20, 21
                            CheckAmountSalary(i, z)

                        Case 22
                            dbl1 = 0
                            dbl2 = 0
                            ' Column 22 becomes the total of 10 and 11 minus the total of 18 to
                            ' 21. Columns 10 and 18 were rewritten earlier in this pass, so the
                            ' fresh totals are used. With totals of 600000 and 150000, the cell
                            ' gets 450000.
                            dbl1 = CalculateTotal(i, z, "10,11")
                            dbl2 = CalculateTotal(i, z, "18,19,20,21")
                            SheetSalary.Cells(i, z).SetValue(Val(dbl1 - dbl2))

                        ' Only a lower bound applies: -250000 is reported, while -200000 itself
                        ' and any higher value pass. This case does not call CheckAmountSalary and
                        ' never sets white, so nothing here repaints a corrected cell.
                        Case 23
                            'two condition
                            If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) < -200000 Then
                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Income (or admissible loss) from house property", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                            End If
                        Case 24
                            'if negative income
                            CheckAmountSalary(i, z)
                        Case 25
                            'Verify Column CI
                            'Income Chargeable under the Head Salaries = Total3 + Total4 + Total5
                            CheckAmountSalary(i, z)
                            ' Column 25 is overwritten with the total of 22, 23 and 24. Column 22
                            ' was just written in this pass, while 23 and 24 are used as typed.
                            SheetSalary.Cells(i, z).SetValue(CalculateTotal(i, z, "22,23,24"))
                        Case 26
                            'Verify Column CJ
                            'deduction per year u/s 80C dec2013= 100000 and from jan2014 = 150000
                            CheckAmountSalary(i, z)
                            ' The cap switches on AccYear: above 2013 it is 150000, otherwise
                            ' 100000. A value of 120000 is reported for 2013 and accepted for
                            ' 2014. Neither branch sets the colour back to white.
                            If AccYear > 2013 Then
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) > 150000 Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Deduction in 80C", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)) > 100000 Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Deduction in 80C", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            End If

                        ' These nine columns are checked here and then summed into column 36,
                        ' together with column 26.
                        Case 27, 28, 29, 30, 31, 32, 33, 34, 35
                            'Verify Column 24_1 to 24_9
                            CheckAmountSalary(i, z)

                        Case 36
                            'Verify Column CK
                            CheckAmountSalary(i, z)
                            ' Column 36 is overwritten with the total of 26 to 35 after
                            ' CheckAmountSalary has seen the typed value. The column list has
                            ' spaces after some commas, and CalculateTotal receives it exactly as
                            ' written.
                            SheetSalary.Cells(i, z).SetValue(CalculateTotal(i, z, "26,27, 28, 29, 30, 31, 32, 33, 34, 35"))

                        ' Column 37 is overwritten by CalculateSubstract over columns 25 and 36,
                        ' both already rewritten in this pass. This column gets no amount check.
                        Case 37
                            'Verify Column CL
                            SheetSalary.Cells(i, z).SetValue(CalculateSubstract(i, z, "25,36"))

                        ' Only the amount check runs. These five columns are the inputs to the
                        ' subtraction at column 43.
                        Case 38, 39, 40, 41, 42
                            'validation only when Total>0
                            CheckAmountSalary(i, z)

                        Case 43
                            'Verify Column CN
                            dbl1 = 0
                            dbl2 = 0
                            ' Column 43 becomes the total of 38, 40 and 41 minus the total of 39
                            ' and 42; for example, 300000 and 50000 give 250000. None of these
                            ' inputs is rewritten earlier, so the typed values are used.
                            dbl1 = CalculateTotal(i, z, "38,40,41")
                            dbl2 = CalculateTotal(i, z, "39,42")
                            SheetSalary.Cells(i, z).SetValue(Val(dbl1 - dbl2))

                        Case 44, 45
                            CheckAmountSalary(i, z)

                        ' Column 46 is overwritten from columns 44, 45 and 75. Column 75 has not
                        ' been visited yet in this pass, and its case only tests it without
                        ' writing, so it is read as it stands in the sheet.
                        Case 46
                            'Verify Column CP
                            SheetSalary.Cells(i, z).SetValue(CalculateTotal(i, z, "44,45,75"))

                        ' Column 47 comes from CalculateSubstract over columns 43 and 46, both
                        ' written just before in this pass.
                        Case 47
                            'Verify Column CQ
                            SheetSalary.Cells(i, z).SetValue(CalculateSubstract(i, z, "43,46"))
                        ' The answer is stored in YesNoFlag for every year, but column 49 replaces
                        ' it before any later case reads it, so columns 50 to 58 follow column 49.
                        ' Above 2015 the value is compared through UCase, so "y" and "n" pass and
                        ' blank is reported.
                        Case 48 'dl27
                            'validation for only Asst year > 2016
                            YesNoFlag = SheetSalary.Cells(i, z).DisplayText
                            If AccYear > 2015 Then
                                If UCase(YesNoFlag) = "Y" Or UCase(YesNoFlag) = "N" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Whether tax deducted at higher rate", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            End If

                        ' This answer gates the landlord columns 50 to 58. With any answer other
                        ' than Y (in any case), those columns skip their required-value tests;
                        ' columns 51 to 58 still turn white above 2015, but column 50 keeps its
                        ' old colour.
                        Case 49
                            'validation for only Asst year > 2016
                            YesNoFlag = SheetSalary.Cells(i, z).DisplayText
                            If AccYear > 2015 Then
                                If UCase(YesNoFlag) = "Y" Or UCase(YesNoFlag) = "N" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Whether aggregate rent payment exceeds Rs. 1 lakh ", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                End If
                            End If

                        Case 50
                            ' Read for every year, and replaced at column 60 for the lender group.
                            ' Val turns blank or non-numeric text into 0, and the result is
                            ' rounded when stored in the Integer, so "2.6" becomes 3. Only 1 to 4
                            ' pass: 0, blank or 5 are reported, and only when column 49's answer
                            ' is Y.
                            lenderTotalCnt = Val(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                If UCase(YesNoFlag) = "Y" Then
                                    If (Val(lenderTotalCnt) > 0 And Val(lenderTotalCnt) < 5) Then
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    End If
                                End If
                            End If

                        Case 51 'dl28
                            'PAN of Landlord 1
                            LndrPN1 = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            SheetSalary.Cells(i, z).FillColor = Color.White
                            If AccYear > 2015 Then
                                If UCase(YesNoFlag) = "Y" Then
                                    If Val(lenderTotalCnt) > 0 Then
                                        If (LndrPN1 = "PANNOTAVBL" Or LndrPN1 = "PANINVALID" Or LndrPN1 = "PANAPPLIED") Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        ElseIf LndrPN1 <> "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Total No. of PAN of the landlord ", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        End If
                                        ' Any non-blank value other than GOVERNMENT, NONRESDENT
                                        ' and OTHERVALUE then goes to IsValidPAN. This test runs
                                        ' even when the test above has already reported the cell,
                                        ' so one cell can add two entries.
                                        If LndrPN1 <> "" And LndrPN1 <> "GOVERNMENT" And LndrPN1 <> "NONRESDENT" And LndrPN1 <> "OTHERVALUE" Then
                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Case 52
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    ' With answer Y, the first landlord's name is required
                                    ' whenever LndrPN1 is non-blank. The count is not consulted
                                    ' here, unlike the name columns 54, 56 and 58.
                                    If LndrPN1 <> "" Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Name of Landlord 1", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 53
                            'Verify PAN OF LANDLORD 2
                            LndrPN2 = ""
                            ' LndrPN2 is read before the cell is trimmed and uppercased, so the
                            ' comparisons below use the original text while IsValidPAN reads the
                            ' rewritten cell. The rewrite only happens when the answer is Y.
                            LndrPN2 = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                    If Val(lenderTotalCnt) > 1 Then
                                        ' Blank is reported when the count calls for a second PAN.
                                        ' A blank string is never one of the three listed values,
                                        ' so the outer test never excludes it. Those three values
                                        ' are not reported by this test, but they still reach
                                        ' IsValidPAN below.
                                        If Not (LndrPN2 = "PANNOTAVBL" Or LndrPN2 = "PANINVALID" Or LndrPN2 = "PANAPPLIED") Then
                                            If LndrPN2 = "" Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of Landlord 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                        If LndrPN2 <> "" And LndrPN2 <> "GOVERNMENT" And LndrPN2 <> "NONRESDENT" And LndrPN2 <> "OTHERVALUE" Then
                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                    ElseIf (Val(lenderTotalCnt) < 2 And LndrPN2 <> "") Then
                                        ' With a count of 0 or 1, any text in this column is
                                        ' reported. A second PAN therefore cannot be entered
                                        ' without raising the count in column 50; for example,
                                        ' count 1 with text here adds one entry.
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of Landlord 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")

                                    End If
                                End If
                            End If

                        Case 54
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    ' The second landlord's name is required only when a second
                                    ' PAN was given and the count is at least 2. A name without a
                                    ' PAN is not reported.
                                    If LndrPN2 <> "" And Val(lenderTotalCnt) > 1 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Name of Landlord 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If
                        Case 55
                            LndrPN3 = ""
                            ' Same rules as column 53, applied to the third landlord. The PAN is
                            ' required when the count is 3 or 4.
                            LndrPN3 = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                    If Val(lenderTotalCnt) > 2 Then
                                        If Not (LndrPN3 = "PANNOTAVBL" Or LndrPN3 = "PANINVALID" Or LndrPN3 = "PANAPPLIED") Then
                                            If LndrPN3 = "" Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of Landlord 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                        If LndrPN3 <> "" And LndrPN3 <> "GOVERNMENT" And LndrPN3 <> "NONRESDENT" And LndrPN3 <> "OTHERVALUE" Then
                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                    ElseIf (Val(lenderTotalCnt) < 3 And LndrPN3 <> "") Then
                                        ' With a count of 2 or less, any text in the third PAN
                                        ' column is reported; for example, count 2 with text here
                                        ' adds one entry.
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of Landlord 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")

                                    End If
                                End If
                            End If

                        ' The third landlord's name is required only when column 55 holds text and
                        ' the count is at least 3.
                        Case 56
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    If LndrPN3 <> "" And Val(lenderTotalCnt) > 2 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Name of Landlord 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 57
                            LndrPN4 = ""
                            ' Fourth landlord, same rules as column 53: the PAN is required only
                            ' at count 4, and any text with a lower count is reported.
                            LndrPN4 = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                    If Val(lenderTotalCnt) > 3 Then
                                        If Not (LndrPN4 = "PANNOTAVBL" Or LndrPN4 = "PANINVALID" Or LndrPN4 = "PANAPPLIED") Then
                                            If LndrPN4 = "" Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of Landlord 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                        If LndrPN4 <> "" And LndrPN4 <> "GOVERNMENT" And LndrPN4 <> "NONRESDENT" And LndrPN4 <> "OTHERVALUE" Then
                                            If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                SheetSalary.Cells(i, z).FillColor = Color.Red
                                                AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                            End If
                                        End If
                                    ElseIf (Val(lenderTotalCnt) < 4 And LndrPN4 <> "") Then
                                        ' Reached with a count of 3 or less and text in the fourth
                                        ' PAN column. A count above 4 never gets here, because
                                        ' column 50 has already reported it.
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of Landlord 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")

                                    End If
                                End If
                            End If

                        ' The fourth landlord's name is required only when column 57 holds text
                        ' and the count is 4.
                        Case 58
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    If LndrPN4 <> "" And Val(lenderTotalCnt) > 3 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Name of Landlord 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 59
                            If AccYear > 2015 Then
                                ' From here YesNoFlag holds this column's lender-interest
                                ' answer instead of the rent answer, and columns 60 to 68 follow
                                ' it. Moving or dropping this assignment would make the lender
                                ' checks follow the landlord flag.
                                YesNoFlag = ""
                                YesNoFlag = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                                ' Compared without UCase, so "y" or "n" is reported at this
                                ' column. The cases that follow apply UCase to YesNoFlag, so a
                                ' lower-case "y" still switches on the lender checks.
                                If YesNoFlag = "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Interest paid  to the lender under the head 'Income from house property'", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                ElseIf YesNoFlag <> "Y" And YesNoFlag <> "N" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Interest paid  to the lender under the head 'Income from house property'", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                                strChk = ""
                            End If
                        Case 60 ' number of the intrest paid 
                            ' Column 60 replaces the landlord count, and from here lenderTotalCnt
                            ' refers to lenders. It uses the same 1 to 4 range and the same Val
                            ' rounding as column 50. It is read for every row but tested only when
                            ' column 59 is Y.
                            lenderTotalCnt = Val(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                            If AccYear > 2015 Then
                                If UCase(YesNoFlag) = "Y" Then
                                    If (Val(lenderTotalCnt) > 0 And Val(lenderTotalCnt) < 5) Then
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Total No. of PAN of the lender", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    End If
                                End If
                            End If

                        Case 61
                            'PAN 5 of lender 2
                            strChk = ""
                            ' For the first lender, with answer Y and a count of at least 1, blank
                            ' is reported. Non-blank text is trimmed and uppercased in the sheet
                            ' and, unless it is GOVERNMENT, NONRESDENT or OTHERVALUE, must pass
                            ' IsValidPAN. A count of 0 reaches no test here, because column 60 has
                            ' already reported it.
                            strChk = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    If Val(lenderTotalCnt) > 0 Then
                                        If strChk <> "" Then
                                            SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                            If strChk <> "GOVERNMENT" And strChk <> "NONRESDENT" And strChk <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                                End If
                                            End If

                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        End If

                                    End If
                                End If
                            End If

                        Case 62
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    ' strChk still holds column 61's text because case 62 runs
                                    ' directly after case 61. The first lender's name is required
                                    ' only when that PAN was non-blank.
                                    If strChk <> "" Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid   Name of lender 1", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 63 ' 5_2, Pan of lender 1 Column: Pan(5)
                            strChk = ""
                            ' strChk is replaced with column 63's text, so from here it pairs with
                            ' the name column 64. The second lender's PAN is required at a count
                            ' of 2 or more, and any text with a smaller count is reported.
                            strChk = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    If Val(lenderTotalCnt) > 1 Then
                                        If strChk <> "" Then
                                            SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                            If strChk <> "GOVERNMENT" And strChk <> "NONRESDENT" And strChk <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                                End If
                                            End If

                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        End If

                                    ElseIf (Val(lenderTotalCnt) < 2 And strChk <> "") Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    End If
                                End If
                            End If

                        Case 64 ' 5_3, Name of lender 1 Column: Pan(5)

                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    ' The second lender's name needs both a PAN in column 63 and a
                                    ' count of at least 2. With either missing, the cell is only
                                    ' set white.
                                    If strChk <> "" And Val(lenderTotalCnt) > 1 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid   Name of lender 2", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 65 ' 5_4, Address
                            strChk = ""
                            ' Third lender, same pattern as column 63: required at a count of 3 or
                            ' more, and reported when filled with a smaller count. strChk now
                            ' pairs with column 66.
                            strChk = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    If Val(lenderTotalCnt) > 2 Then
                                        If strChk <> "" Then
                                            SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                            If strChk <> "GOVERNMENT" And strChk <> "NONRESDENT" And strChk <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                                End If
                                            End If

                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        End If

                                    ElseIf (Val(lenderTotalCnt) < 3 And strChk <> "") Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    End If
                                End If
                            End If

                        Case 66 '5_5 Name of lender 3
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    ' The third lender's name needs both text in column 65 and a
                                    ' count of at least 3.
                                    If strChk <> "" And Val(lenderTotalCnt) > 2 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid   Name of lender 3", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 67 ' 5_6, Address
                            strChk = ""
                            ' Fourth lender: the PAN is required only at count 4, any text with a
                            ' lower count is reported, and strChk now pairs with column 68.
                            strChk = UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText)
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    If Val(lenderTotalCnt) > 3 Then
                                        If strChk <> "" Then
                                            SheetSalary.Cells(i, z).SetValue(Trim(SheetSalary.Cells(i, z).DisplayText.ToString).ToUpper)
                                            If strChk <> "GOVERNMENT" And strChk <> "NONRESDENT" And strChk <> "OTHERVALUE" Then
                                                If IsValidPAN(UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))) = False Then
                                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                                End If
                                            End If

                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        End If

                                    ElseIf (Val(lenderTotalCnt) < 4 And strChk <> "") Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  PAN of lender 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    End If
                                End If
                            End If

                        Case 68 ' 5_6_1 Name of lender 4
                            If AccYear > 2015 Then
                                SheetSalary.Cells(i, z).FillColor = Color.White
                                If UCase(YesNoFlag) = "Y" Then
                                    ' The fourth lender's name is checked only when column 67
                                    ' holds text and the count is 4.
                                    If strChk <> "" And Val(lenderTotalCnt) > 3 Then
                                        If UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText) = "" Then
                                            SheetSalary.Cells(i, z).FillColor = Color.Red
                                            AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid   Name of lender 4", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                        Else
                                            SheetSalary.Cells(i, z).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                        Case 69
                            If AccYear > 2015 Then
                                ' YesNoFlag is replaced again, now by the pension-fund
                                ' answer, and columns 70 to 76 follow it. It is uppercased, so "y"
                                ' and "n" pass here.
                                YesNoFlag = ""
                                YesNoFlag = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If YesNoFlag = "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid   Whether contributions paid by the trustees", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                ElseIf YesNoFlag <> "Y" And YesNoFlag <> "N" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Whether contributions paid by the trustees", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                                strChk = ""
                            End If

                        Case 70
                            ' Columns 70 to 75 share one rule: with answer Y the cell must be
                            ' non-blank, and with N, blank or any invalid answer it must be blank.
                            ' Only presence is tested; the text is uppercased into strChk for the
                            ' test but not written back, and no date or number format is checked.
                            ' For example, answer N with any text in this column adds one entry.
                            strChk = ""
                            If AccYear > 2015 Then
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Name of superannuation fund", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    ' With any answer other than Y, a filled cell is reported. The
                                    ' trustee answer therefore also controls whether these columns
                                    ' may hold data at all.
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Name of superannuation fund", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If
                        Case 71
                            strChk = ""
                            If AccYear > 2015 Then
                                ' Same presence rule as column 70. Any non-blank text passes with
                                ' answer Y, whether or not it reads as a date.
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Date from which the employee has contributed", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Date from which the employee has contributed", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If
                        Case 72
                            strChk = ""
                            If AccYear > 2015 Then
                                ' Same presence rule as column 71; nothing compares this date with
                                ' the one in column 71.
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Date to which the employee has contributed", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid  Date to which the employee has contributed", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If

                        Case 73
                            strChk = ""
                            If AccYear > 2015 Then
                                ' Same presence rule. Column 76's total reads this column later in
                                ' the pass when the answer is Y.
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Contribution Amount", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Contribution Amount", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If

                        Case 74
                            strChk = ""
                            If AccYear > 2015 Then
                                ' Same presence rule. The text is not tested as a number or a
                                ' rate.
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Contribution Rate", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Contribution Rate", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If

                        Case 75
                            strChk = ""
                            If AccYear > 2015 Then
                                ' Same presence rule. Column 46 has already read this column
                                ' earlier in the same pass, before this test ran.
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Contribution amount of tax deducted", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Contribution amount of tax deducted", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If

                        Case 76
                            strChk = ""
                            If AccYear > 2015 Then
                                If UCase(YesNoFlag) = "Y" Then
                                    ' With the pension flag Y this cell is overwritten with the
                                    ' total of columns 25 and 73 before the presence check. The
                                    ' check below therefore looks at the computed value, not what
                                    ' was typed. With any other flag nothing is written, and any
                                    ' entered value is reported.
                                    SheetSalary.Cells(i, z).SetValue(CalculateTotal(i, z, "25,73"))
                                End If
                                ' With answer Y this reads the total just written, not the typed
                                ' text. With any other answer it reads the value as entered.
                                strChk = UCase(UtilityFunction.DBNullToStr(SheetSalary.Cells(i, z).DisplayText))
                                If UCase(YesNoFlag) = "Y" Then
                                    If strChk = "" Then
                                        SheetSalary.Cells(i, z).FillColor = Color.Red
                                        AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Gross total income including contribution repaid", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                    Else
                                        SheetSalary.Cells(i, z).FillColor = Color.White
                                    End If
                                ElseIf strChk <> "" Then
                                    SheetSalary.Cells(i, z).FillColor = Color.Red
                                    AddErrorInList("SalaryDetailsNew", i + 1, SheetSalary.Cells(i, z).DisplayText.ToString, "Invalid Gross total income including contribution repaid", SheetSalary.Cells(i, z).GetReferenceA1().ToString, "0")
                                Else
                                    SheetSalary.Cells(i, z).FillColor = Color.White
                                End If
                            End If

                    End Select
                Next
                ' Raised after all columns of the row are done, so the progress text always lags
                ' the current row by one.
                iDeducteeInfo += 1
            Next

            ' Reached only when the row loop ends without an exception. The red cells and error
            ' entries built up during the run stay in place after the indicator closes.
            FinishWaiting()
            CreateLog("verifySalary Checking.. End", "Excel 24Q", "verifySalaryNew24Q")

        Catch ex As Exception
            ' Any exception, for example from reading AccYear or from a conversion inside a case,
            ' stops the check at that cell. Later columns and rows are not validated, cells
            ' already rewritten keep their new values, and entries already added to the error list
            ' remain. The indicator is closed, the exception is logged under the form's name, and
            ' its message is shown.
            FinishWaiting()
            CreateLog(ex, Me.Name, "verifySalaryNew_2018")
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

#End Region

End Class
