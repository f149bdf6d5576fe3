Imports DevExpress.Spreadsheet
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports System.IO
Imports DevExpress.XtraSpreadsheet
Imports Newtonsoft.Json

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates every deductee row of the workbook in one pass and fills form-level totals for
    ''' other methods of the form. It picks the deductee sheet for AccYear, loads the challan
    ''' serials, applies a row-count gate, counts the data rows, then walks each row. For each row
    ''' the cell text is copied into values(), a Select Case on the column index runs that column's
    ''' checks, and each failure paints the cell red and calls AddErrorInList with the one-based row
    ''' (i + 1) and the A1 reference. Totals and the DT table are filled along the way.
    ''' </summary>
    Private Sub ValidateDeductee26Q()
        tmpExptDeducteeSrNo = 0
        ' panType and strSection carry the current row's PAN and section from their own columns to
        ' the rate and reason checks further right. Each row overwrites them when its section and
        ' PAN columns are reached.
        Dim panType As String = ""
        Dim strSection As String = ""
        Dim dtyear As Date
        ' strDate and year1 build the year-end date string that is compared with the deduction
        ' date when column 7 + NewSectionColno is filled in by default.
        Dim strDate As String = ""
        Dim year1 As Double = 0
        Dim ifinlast1 As Integer = 0
        Dim i As Integer = 0, n As Integer = 0, nto As Integer
        ' IloopPageCount only ever holds whole numbers, so comparing it for equality with the
        ' integer CountLimit is exact.
        Dim IloopPageCount As Double
        ' Number of processed rows between working-set trims near the end of the row loop. r
        ' counts up to this value and is then set back to zero.
        Dim rzero As Integer = 150000
        Dim r As Double = 0
        ' Becomes True once the first formula warning has been acknowledged. Every formula check
        ' tests Not LastButtonClickOK, so from then on no further prompt appears and later formula
        ' cells are not marked for the rest of this run.
        Dim LastButtonClickOK As Boolean
        Dim IsUpdateBegun As Boolean = False
        Try
            ' These totals live on the form, so they are reset here. Without the reset, a second
            ' validation would add onto the figures from the previous run.
            Totalerror = 0
            dlDeducteeTotal = 0.00
            dlTotalAmountofPayment = 0.00
            iDeducteeInfo = 0.00
            TotalDeductee = 0
            ' The sheet layout depends on AccYear. The newer sheet has two extra columns ahead of
            ' the deductee data, so NewSectionColno (2 or 0) is added to every column index below.
            ' For example, the PAN sits in column 4 on the new sheet and in column 2 on the old
            ' one.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets.Item("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets.Item("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If

            ' VB array bounds are inclusive, so each array holds ColCount + 1 entries, one for
            ' each column index from 0 to ColCount. That is 0..25 on the old sheet and 0..27 on
            ' the new one.
            Dim ColCount = 25 + NewSectionColno
            Dim values(ColCount) As String
            Dim objValues(ColCount) As Object
            Dim AllFormaula(ColCount) As String
            ' Suspends spreadsheet redraw while a very large number of cell colours and values may
            ' be written. EndUpdate is called near the end of the normal path, or in the Finally.
            workbook.BeginUpdate()
            IsUpdateBegun = True

            sheetChallan = workbook.Worksheets.Item("Challan Details")
            ' Uses 100 rows past the bottom of the data range as a ceiling. The real stop is the
            ' first blank serial cell in column 0.
            Dim challancnt As Integer = sheetChallan.GetDataRange().BottomRowIndex + 100

            ' A new dictionary is built on every run, so serials from an earlier workbook are not
            ' carried over.
            ChallanNoList = New Dictionary(Of String, Integer)

            ' Challan rows start at row index 3. The key is the row index, converted to the
            ' dictionary's String key type, and the value is Val of the serial text: "5" gives 5,
            ' while non-numeric text gives 0. Row indexes are unique, so Add cannot meet a
            ' duplicate key here.
            For index = 3 To challancnt
                If (sheetChallan.Cells(index, 0).DisplayText = "") Then
                    Exit For
                End If
                ChallanNoList.Add(index, Val(sheetChallan.Cells(index, 0).DisplayText))
            Next

            ' BottomRowIndex is zero-based and includes the header rows, so this is not an exact
            ' deductee count. It drives the premium gate below. Under 100000, it also decides
            ' whether cell values and formulas are read for the formula checks.
            TotalDeducteeCount = sheet.GetDataRange.BottomRowIndex
            ' Above 50000 rows a premium flag is required. It is first read from the first line of
            ' a settings file through CBool, and text that is not a Boolean throws into the Catch
            ' at the end. If the flag is False, PostDeducteeDetails is asked, with the assessee
            ' name, the last character of nQuarter, FormName and the row count. Only above 100000
            ' rows does a missing flag stop validation. Between 50001 and 100000 rows the result
            ' is only stored in IsPremiumClient.
            If TotalDeducteeCount > 50000 Then
                Dim IsPremium As Boolean = False
                CreateLog("Before premium Checking.. start", "Excel 26Q", "ValidateDeductee")

                ' A missing settings file leaves IsPremium False, so control goes on to the
                ' PostDeducteeDetails call.
                If System.IO.File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                    Dim objWriter As New System.IO.StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                    IsPremium = CBool(objWriter.ReadLine())
                End If
                CreateLog("After premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                If IsPremium = False Then
                    IsPremium = PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If
                IsPremiumClient = IsPremium
                If IsPremium = False Then
                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        ' Leaves before any row is checked, so a file this large without the flag
                        ' gets no cell colours and no error entries.
                        Exit Sub
                    End If
                End If

            End If

            ' First pass: counts rows from index 2 until the data ends, without validating them.
            nto = 0
            Dim EndRow = sheet.Rows.LastUsedIndex

            For i = 2 To EndRow

                ' A row counts as blank when the section (column 0), the deductee name and the PAN
                ' are all empty after Trim. The first blank row found is labelled "End of Data" in
                ' column 1 and shaded cyan.
                If (Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "") And (Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "") And (Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString()) = "") Then
                    sheet.Cells(i, 1).SetValue("End of Data")
                    sheet.Cells(i, 1).FillColor = Color.Cyan
                    Dim row As Integer = i
                    ' Looks at this row and the five after it. If any of them has data, there is a
                    ' gap inside the data: a warning is shown, Exit For leaves only this inner
                    ' loop, and row holds the index of the row that has data.
                    For row = i To i + 5
                        If (Trim(sheet.Cells(row, 0).DisplayText.ToString()) = "") And (Trim(sheet.Cells(row, 4 + NewSectionColno).DisplayText.ToString()) = "") And (Trim(sheet.Cells(row, 2 + NewSectionColno).DisplayText.ToString()) = "") Then
                            sheet.Cells(i, 1).SetValue("End of Data")
                            sheet.Cells(i, 1).FillColor = Color.Cyan
                        Else
                            MessageBox.Show("Please check blank row within deductee details ", "Web-e-Tds", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Exit For
                        End If
                    Next
                    ' After a full inner loop, row is i + 6. If that row is blank as well,
                    ' counting stops, so the end of data is taken as seven blank rows in a row.
                    ' Otherwise i jumps to row and the outer Next moves past it.
                    If (Trim(sheet.Cells(row, 0).DisplayText.ToString()) = "") And (Trim(sheet.Cells(row, 4 + NewSectionColno).DisplayText.ToString()) = "") And (Trim(sheet.Cells(row, 2 + NewSectionColno).DisplayText.ToString()) = "") Then
                        Exit For
                    End If
                    i = row
                End If
                ' One is added on every pass, including the pass that found a blank group and
                ' jumped. nto is therefore the number of passes made, not a strict count of filled
                ' rows.
                nto = nto + 1
            Next i

            ' Both totals start from the first-pass count. dlTotalNoDeductee is overwritten again
            ' inside the row loop below.
            TotalDeductee = nto
            dlTotalNoDeductee = nto

            IsDeducteeExcess1Lakh = False
            ' If cell (3, 3) is empty while cell (4, 3) below it has text, row index 3 is marked
            ' "Delete This Row" and columns 1 to 5 are painted red. Row-by-row validation is then
            ' skipped entirely for this run.
            If Trim(sheet.Cells(3, 3).DisplayText.ToString()) = "" And Trim(sheet.Cells(4, 3).DisplayText.ToString()) <> "" Then
                sheet.Cells(3, 3).Value = "Delete This Row"
                For pno = 1 To 5
                    sheet.Cells(3, pno).FillColor = Color.Red
                Next
            Else

                CreateLog("ValidateDeductee Checking.. start", "Excel 26Q", "ValidateDeductee")

                Dim TANNo As String = sheet.Cells(3, 15 + NewSectionColno).DisplayText

                ' DT collects one row per deductee: the challan serial and the tax figures, under
                ' the column names below. Columns this method never assigns, such as NoOfDeductee,
                ' InterestAmount and OtherAmount, stay DBNull in every row.
                If nto >= 0 Then
                    DT = New DataTable()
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
                ' BeginLoadData turns off notifications and constraint checks while rows are
                ' added. EndLoadData near the end turns them back on.
                DT.BeginLoadData()

                ' Adds 100 rows of headroom to the loop bound. The loop normally ends earlier, at
                ' the first blank row.
                nto = nto + 100
                LastButtonClickOK = False
                ' The number of rows between progress refreshes grows with the file. For example,
                ' 3000 counted rows give nto 3100 and a refresh about every 500 rows; 120000 rows
                ' give a refresh about every 10000.
                If nto <= 50000 Then
                    CountLimit = 500
                ElseIf nto <= 100000 Then
                    CountLimit = 1000
                Else
                    CountLimit = 10000
                End If

                ifinlast1 = nto
                i = 2
                ' Second pass: validates rows from index 2 until the first blank row, or until i
                ' passes ifinlast1, whichever comes first.
                Do While i <= ifinlast1

                    ' Uses the same blank-row test as the counting pass. The first blank row ends
                    ' validation, so rows after a gap are never checked here, even though the
                    ' counting pass looked past the gap.
                    If (Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "") And (Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "") And (Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString()) = "") Then
                        sheet.Cells(i, 1).SetValue("End of Data")
                        sheet.Cells(i, 1).FillColor = Color.Cyan
                        Exit Do
                    End If

                    ' One DataRow per deductee. The TDS, surcharge, cess, total, deposited and
                    ' challan blocks fill its fields, and it is added to DT after the column loop.
                    Dim dr As DataRow = DT.NewRow()

                    ' Holds the number of rows before this one, so row index 2 gives 0. After the
                    ' loop it is i − 2 of the last row processed, and it is adjusted further
                    ' below.
                    dlTotalNoDeductee = i - 2
                    Dim stDepositedText = sheet.Cells(3, 15 + NewSectionColno).DisplayText
                    ' IloopPageCount starts at 0 and counts rows. When it reaches CountLimit, the
                    ' wait message is refreshed and DoEvents lets the form repaint, so a refresh
                    ' happens every CountLimit + 1 rows. The total shown is nto − 103: the
                    ' first-pass count plus 100, less 103.
                    If IloopPageCount = CountLimit Then
                        StartWaiting("Verifing Deductee -Total Row Is:" & (nto - 103).ToString & " Current Row Is:" & iDeducteeInfo.ToString)
                        IloopPageCount = 0.0
                        Application.DoEvents()
                    Else
                        IloopPageCount = IloopPageCount + 1
                    End If
                    Dim JHC As Integer = 0

                    ' Copies the display text of every column once per row, and all Case blocks
                    ' read these strings. A cell rewritten during this row, such as the total-tax
                    ' cell, is still seen with its old text by the later checks. The column 14 +
                    ' NewSectionColno block reads the sheet directly instead.
                    For JHC = 0 To ColCount
                        values(JHC) = sheet.Cells(i, JHC).DisplayText
                    Next
                    ' Values and formulas are read only for files under 100000 rows. Every formula
                    ' check has the same guard, so larger files skip these extra cell reads
                    ' entirely.
                    If TotalDeducteeCount < 100000 Then
                        For JHC = 0 To ColCount
                            objValues(JHC) = sheet.Cells(i, JHC).Value
                            ' AllFormaula keeps each cell's formula text so the formula checks can
                            ' test its first character without reading the cell again.
                            AllFormaula(JHC) = sheet.Cells(i, JHC).Formula
                        Next
                    End If
                    ' Walks the columns left to right, and the order matters. Column 0 sets
                    ' strSection and the PAN column sets panType, and the rate, reason and
                    ' certificate blocks further right rely on both already holding this row's
                    ' values.
                    For n = 0 To 25 + NewSectionColno
                        Dim dlTaxRate As Double = 0.00
                        Double.TryParse(values(8 + NewSectionColno), dlTaxRate)
                        Dim dlAmainToBeTaxed As Double = 0.00
                        Double.TryParse(values(NewSectionColno + 5), dlAmainToBeTaxed)
                        Dim dlCheckTDs As Double = 0.00
                        ' dlCheckTDs is the expected tax, rounded to whole units and lowered by
                        ' one when it is above 2, which gives a small tolerance. Example: amount
                        ' 10000 at rate 10 gives 1000, then 999; amount 20 at rate 10 gives 2,
                        ' which stays 2. Math.Round uses banker's rounding, so 2.5 becomes 2.
                        ' These values depend only on the row but are recomputed for every column.
                        Dim dlCorrectTDS As Double = dlAmainToBeTaxed * dlTaxRate / 100
                        dlCheckTDs = Math.Round(dlAmainToBeTaxed * dlTaxRate / 100, 0)
                        If dlCheckTDs > 2 Then
                            dlCheckTDs = dlCheckTDs - 1
                        End If

                        Dim dlTDS As Double = 0.00
                        ' dlTDS is the numeric value of whichever column is current, and text that
                        ' does not parse leaves 0. Only the payment-amount block uses it, where it
                        ' is that amount.
                        Double.TryParse(values(n), dlTDS)
                        Select Case n
                            Case 0
                                ' An empty section is an error; otherwise CheckSectionDeductee
                                ' checks the cell. Either way, strSection is then set from the
                                ' trimmed, upper-cased text and stays in force for the rest of
                                ' this row.
                                If values(n) = "" Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    ' Every error in this method follows the same pattern: the
                                    ' cell is painted red, and AddErrorInList receives the sheet
                                    ' name, the one-based row, the offending text, a message and
                                    ' the cell's A1 reference. A few blocks also increment
                                    ' TotalError themselves.
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Section.", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                Else
                                    CheckSectionDeductee(i, n)
                                End If
                                strSection = ""
                                strSection = Trim(values(n)).ToUpper
                            Case 1
                                ' On the new sheet, column 1 is checked by
                                ' GetNewSection2025_Form26Q against the section in column 0, with
                                ' the error text built from the header in row 0. CheckDeducteeCode
                                ' is then pointed at column 3 because the code column has moved
                                ' right. On the old sheet, CheckDeducteeCode runs on column 1. On
                                ' the new sheet, columns 2 and 3 have no Case of their own.
                                If AccYear >= 2026 Then
                                    If GetNewSection2025_Form26Q(i, values(0)) = False Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid " & sheet.Cells(0, n).DisplayText.ToString, sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                    CheckDeducteeCode(i, n + NewSectionColno)
                                Else
                                    CheckDeducteeCode(i, n)
                                End If

                            Case 2 + NewSectionColno
                                ' The length check and IsValidPAN are separate, so a PAN longer
                                ' than 10 characters that also fails IsValidPAN gets two error
                                ' entries.
                                If Len(UCase(values(n))) > 10 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid PAN - PAN is more than 10 digit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If IsValidPAN(UCase(values(n))) = False Then

                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid PAN", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                ' panType keeps the trimmed, upper-cased PAN for the rate and
                                ' reason checks later in this row, and the same text is written
                                ' back to the cell. Placeholder values such as "PANNOTAVBL",
                                ' "PANINVALID" and "PANAPPLIED" are compared against it further
                                ' on.
                                panType = ""
                                panType = UCase(Trim(values(n)))
                                sheet.Cells(i, n).SetValue(panType)
                            Case 3 + NewSectionColno 'PAN Ref no
                                ' A PAN reference longer than 10 characters is listed here, and
                                ' CheckPanRef then applies its own checks to the same cell.
                                If UtilityFunction.DBNullToStr(values(n)).Length > 10 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid PAN Ref", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                CheckPanRef(i, n)
                            Case 4 + NewSectionColno
                                If values(n) = "" Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Deductee Name", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If TotalDeducteeCount < 100000 Then
                                    ' Formula check shared by most columns. A cell whose formula
                                    ' starts with "=" triggers a one-time OK message giving the
                                    ' one-based row and column, the deductee name and the PAN. The
                                    ' result is compared with DialogResult.No: one path leaves the column
                                    ' loop, the other sets LastButtonClickOK and marks the cell.
                                    ' Once that flag is set, no further formula is reported in
                                    ' this run.
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Deductee Name , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 5 + NewSectionColno
                                ' An empty amount and an amount that parses to zero are reported
                                ' separately, so a blank cell gets two entries. Only non-negative
                                ' amounts are added to dlDeducteeTotal. The sum uses
                                ' DBNullTodouble, while the zero test uses the TryParse result in
                                ' dlTDS.
                                If values(n) = "" Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount of payment/ credit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If DBNullTodouble(values(n)) >= 0 Then
                                    dlDeducteeTotal = dlDeducteeTotal + DBNullTodouble(values(n))
                                End If
                                If dlTDS = 0 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount of payment/ credit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If TotalDeducteeCount < 100000 Then

                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then

                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True

                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Deductee Name , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    End If
                                End If

                            Case 6 + NewSectionColno
                                ' Empty payment dates and dates rejected by IsValidDate get the
                                ' same message.
                                If values(n) = "" Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Date on which amount paid / credited", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                ElseIf IsValidDate(values(n)) = False Then

                                    sheet.Cells(i, n).FillColor = Color.Red

                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Date on which amount paid / credited", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If

                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then

                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True

                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Date , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    End If
                                End If

                            Case 7 + NewSectionColno
                                ' The year-end date string is built from AccYear + 1 whenever the
                                ' deduction-date column (14 + NewSectionColno) is filled. strDate
                                ' keeps its value between rows, but it is compared only when that
                                ' column is filled, so by then it has been rebuilt for the current
                                ' row.
                                If values(14 + NewSectionColno) <> "" Then
                                    year1 = Val(AccYear) + 1
                                    strDate = "31/03/" & year1
                                End If

                                ' An empty column 7 + NewSectionColno is filled only when there is
                                ' a deduction date. It gets "Y" if that date equals the year-end
                                ' built above and AccYear is below the cutoff in the code,
                                ' otherwise "N". The cell text is turned into a Date by VB's
                                ' implicit conversion, so text that is not a date throws and ends
                                ' the run through the Catch.
                                If values(n) = "" And values(14 + NewSectionColno) <> "" Then
                                    dtyear = DBNullToStr(values(14 + NewSectionColno))

                                    If dtyear = strDate Then
                                        If AccYear < 2010 Then


                                            sheet.Cells(i, n).Value = "Y"
                                        Else

                                            sheet.Cells(i, n).Value = "N"
                                        End If
                                    Else

                                        sheet.Cells(i, n).Value = "N"
                                    End If

                                End If

                            Case 8 + NewSectionColno 'Rate
                                Dim stCat As String = values(8 + NewSectionColno)

                                ' CheckRateAmount26Q receives the whole values() row so it can
                                ' compare the rate with other columns. certNo here holds the
                                ' reason column (19 + NewSectionColno), upper-cased.
                                CheckRateAmount26Q(i, n, values)
                                Dim certNo As String = UCase(values(19 + NewSectionColno))
                                If AccYear > 2009 Then
                                    ' When the PAN column holds a placeholder value, minimum rates
                                    ' apply. For "194O", a payment date before the cutoff in the
                                    ' code is always an error, and otherwise the rate must be at
                                    ' least 1. "194Q" needs at least 5, and every other section
                                    ' needs at least 20. Example: a "194C" row with "PANNOTAVBL"
                                    ' at rate 10 is flagged.
                                    If panType = "PANNOTAVBL" Or panType = "PANINVALID" Or panType = "PANAPPLIED" Then
                                        If strSection = "194O" Then
                                            If CDate(Trim(values(6 + NewSectionColno))) < "01/04/2021" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            ElseIf DBNullTodouble(values(n)) < 1 Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf strSection = "194Q" Then
                                            If DBNullTodouble(values(n)) < 5 Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        Else
                                            If DBNullTodouble(values(n)) < 20 Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If

                                    ElseIf AccYear >= 2021 Then
                                        ' Applies only to rows with a real PAN, and sections in
                                        ' this exclusion list skip the check. GetHigherTDSRate26Q
                                        ' returns a higher rate for the section, the entered rate
                                        ' and the payment date, and that rate is raised to at
                                        ' least 5. A row with reason "U" and a payment date on or
                                        ' after the cutoff must carry at least that rate. Example:
                                        ' the helper returns 2, the floor makes it 5, and an
                                        ' entered rate of 4 is flagged.
                                        If strSection <> "192A" And strSection <> "194B" And strSection <> "194BB" And strSection <> "194N" And strSection <> "194LBC" And strSection <> "194B" And strSection <> "194BB" And strSection <> "194NF" Then

                                            Dim dlRate_n As Double = 0.00
                                            Double.TryParse(values(n).Trim(), dlRate_n)
                                            Dim dlHigherRate As Double = GetHigherTDSRate26Q(values(0).Trim(), dlRate_n, Trim(values(6 + NewSectionColno)))
                                            If dlHigherRate < 5 Then
                                                dlHigherRate = 5
                                            End If
                                            Dim dlAddedRate As Double = 0.00
                                            Double.TryParse(values(n).Trim(), dlAddedRate)
                                            If CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) >= "01/07/2021" And certNo.ToUpper = "U" And dlAddedRate < dlHigherRate Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Higher deduction rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If
                                End If

                                Dim TDSRate As Double = 0.00
                                Double.TryParse(values(n), TDSRate)

                                ' A zero or unparseable rate together with a positive total tax is
                                ' an error. The total is read from the copied text in column 13 +
                                ' NewSectionColno.
                                If TDSRate = 0.00 Then
                                    Dim NonFil As Double = 0.00
                                    Double.TryParse(values(13 + NewSectionColno), NonFil)
                                    If NonFil > 0 Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If

                                End If

                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 10 + NewSectionColno 'deduction amount
                                ' CheckAmount26Q runs first. The value is then stored in DT as
                                ' "TDS", whether or not it passes the checks.
                                CheckAmount26Q(i, n, values)

                                dr("TDS") = DBNullTodecimal(values(n))
                                ' Two-decimal rule used for all the tax columns. InStr gives the
                                ' one-based position of the point, and more than two digits after
                                ' it is an error. Example: "12.345" has length 6 and the point at
                                ' 3; 6 − 2 = 4 is greater than 3, so it is flagged. "12.34" gives
                                ' 3, which is not greater than 3, so it is accepted. This block
                                ' also increments TotalError directly.
                                If InStr(values(n), ".", CompareMethod.Binary) > 0 Then
                                    If Len(values(n).ToString()) - 2 > InStr(values(n), ".", CompareMethod.Binary) Then

                                        sheet.Cells(i, n).FillColor = Color.Red
                                        TotalError = TotalError + 1
                                        AddErrorInList(strSheetname, i + 1, values(n).ToString, "Invalid TDS, allowed in only 2 decimal", sheet.Cells(i, 10 + NewSectionColno).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid TDS , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 11 + NewSectionColno
                                CheckAmount26Q(i, n, values)
                                ' Same two-decimal rule as the TDS column. The value goes into DT
                                ' as "Surcharge" whatever the result.
                                If InStr(values(n), ".", CompareMethod.Binary) > 0 Then
                                    If Len(values(n)) - 2 > InStr(values(n), ".", CompareMethod.Binary) Then

                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Surcharge", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                dr("Surcharge") = DBNullTodecimal(values(n))
                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Surcharge , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 12 + NewSectionColno
                                CheckAmount26Q(i, n, values)
                                ' Same two-decimal rule. The value goes into DT as
                                ' "EducationCess".
                                If InStr(values(n), ".", CompareMethod.Binary) > 0 Then
                                    If Len(values(n)) - 2 > InStr(values(n), ".", CompareMethod.Binary) Then

                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Education Cess", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                dr("EducationCess") = DBNullTodecimal(values(n))
                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Education Cess , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 13 + NewSectionColno
                                ' Writes TDS + surcharge + cess into the total column, each
                                ' through Val, so blank cells count as 0. AmounttoBeTaxed and
                                ' every check below use values(n), which is the text copied before
                                ' this write.
                                sheet.Cells(i, n).SetValue(Val(values(10 + NewSectionColno)) + Val(values(11 + NewSectionColno)) + Val(values(12 + NewSectionColno)))
                                Dim AmounttoBeTaxed As Double = 0.0
                                Double.TryParse(values(n), AmounttoBeTaxed)
                                ' dlTotalAmountofPayment therefore sums this total-tax column
                                ' across rows, while the payment-amount column is summed into
                                ' dlDeducteeTotal in its own block.
                                dlTotalAmountofPayment = dlTotalAmountofPayment + AmounttoBeTaxed
                                Dim dlRateOfTax = 0.0
                                Double.TryParse(values(8 + NewSectionColno), dlRateOfTax)

                                CheckAmount26Q(i, n, values)

                                ' checkDedAmtValidation runs only on the old sheet layout.
                                If AccYear < 2026 Then
                                    checkDedAmtValidation(i, n)
                                End If

                                ' A zero total while both the rate and the expected tax are
                                ' positive is flagged. The chain further down can flag the same
                                ' cell a second time.
                                If AmounttoBeTaxed = 0 Then
                                    Dim dlDeductionRate As Double = 0.00
                                    Double.TryParse(values(8 + NewSectionColno), dlDeductionRate)
                                    If dlDeductionRate > 0 And dlCheckTDs > 0 Then

                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total Amount of tax deducted", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If

                                End If


                                If InStr(values(n), ".", CompareMethod.Binary) > 0 Then
                                    If Len(values(n).ToString()) - 2 > InStr(values(n), ".", CompareMethod.Binary) Then
                                        TotalError = TotalError + 1
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n).ToString, "Invalid Total Amount of tax deducted, allowed only 2 decimal", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                dr("TotalTaxDeducted") = DBNullTodecimal(values(n))
                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total Amount , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                                ' Final comparison of the total with dlCheckTDs; the first
                                ' matching branch wins. Both zero resets the fill to white, which
                                ' also clears a red set earlier in this block. A zero rate with a
                                ' positive total, or a positive rate with a zero total, is
                                ' flagged. A total more than about one below the expected figure
                                ' flags both the total and TDS cells. Example: amount 10000 at
                                ' rate 10 gives 999. A total of 990 gives 991 < 999 and is
                                ' flagged; 998 gives 999 and passes.
                                If Val(dlCheckTDs) = 0 And Math.Round(AmounttoBeTaxed) = 0 Then

                                    sheet.Cells(i, n).FillColor = Color.White
                                ElseIf Val(dlRateOfTax) = 0 And Math.Round(AmounttoBeTaxed) > 0 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total Amount of tax deducted", sheet.Cells(i, n).GetReferenceA1.ToString, "0")

                                ElseIf Val(dlRateOfTax) > 0 And AmounttoBeTaxed = 0 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total Amount of tax deducted", sheet.Cells(i, n).GetReferenceA1.ToString, "0")

                                ElseIf Math.Round(AmounttoBeTaxed, 0) + 1 < dlCheckTDs Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    ' Both the TDS cell and the total cell are painted and listed,
                                    ' so the user sees the pair that disagrees with rate times
                                    ' amount.
                                    sheet.Cells(i, 10 + NewSectionColno).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(10 + NewSectionColno), "Invalid TDS", sheet.Cells(i, 10 + NewSectionColno).GetReferenceA1.ToString, "0")
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total Amount of tax deducted", sheet.Cells(i, n).GetReferenceA1.ToString, "0")

                                End If

                            Case 14 + NewSectionColno
                                ' This block reads the live cells instead of values(). Val stops
                                ' at the first character that is not a digit, so a date beginning
                                ' with a day number yields that number and a blank yields 0. A
                                ' positive TDS with no date is an error. Otherwise the date is
                                ' blanked when Val reads it as 0 or when the rate is zero, so
                                ' zero-rate rows lose any deduction date. Any date that remains
                                ' goes to CheckQuarterDate.
                                If Val(sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString()) > 0 And Val(sheet.Cells(i, n).DisplayText.ToString()) = 0 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, n).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                Else
                                    If Val(sheet.Cells(i, n).DisplayText.ToString()) = 0 Then
                                        sheet.Cells(i, n).SetValue("")

                                    ElseIf Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) = 0 Then
                                        sheet.Cells(i, n).SetValue("")
                                    End If
                                    If sheet.Cells(i, n).DisplayText.ToString() <> "" Then
                                        CheckQuarterDate(i, n)
                                    End If
                                End If

                                If TotalDeducteeCount < 100000 Then
                                    ' The same one-time formula prompt as the other columns, but
                                    ' it reads the cell's own formula and text, because the cell
                                    ' may have been cleared just above.
                                    If Strings.Left(sheet.Cells(i, n).Formula.ToString(), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, n).DisplayText.ToString(), "Invalid Date , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 15 + NewSectionColno 'TDS Deposit
                                ' The deposited tax goes through CheckAmount26Q,
                                ' checkDepositAmtValidation and the two-decimal rule, applied to
                                ' the trimmed text, before the comparison below.
                                CheckAmount26Q(i, n, values)
                                checkDepositAmtValidation(i, n)

                                If InStr(values(n).Trim(), ".", CompareMethod.Binary) > 0 Then
                                    If Len(values(n).Trim()) - 2 > InStr(values(n).Trim(), ".", CompareMethod.Binary) Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total tax deposited", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If

                                End If
                                If TotalDeducteeCount < 100000 Then
                                    If Strings.Left(AllFormaula(n), 1) = "=" And Not LastButtonClickOK Then
                                        If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(values(4 + NewSectionColno)) & " , PAN No : " & Trim(values(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                            LastButtonClickOK = False
                                            Exit For
                                        Else
                                            LastButtonClickOK = True
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total tax , Formula is not allowed", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                                Dim dlDeposited As Double = 0.0
                                ' Text that does not parse leaves dlDeposited at 0. With a
                                ' positive rate, that 0 is flagged by the chain below.
                                Double.TryParse(values(n).Trim(), dlDeposited)


                                ' The same chain as for the total column, comparing the deposit
                                ' with dlCheckTDs and dlTaxRate. Both zero gives white, a
                                ' rate/amount mismatch in either direction is flagged, and a
                                ' deposit more than about one below the expected tax is flagged.
                                ' Example: expected 999 with a deposit of 995 gives 996 < 999, so
                                ' it is flagged.
                                If Val(dlCheckTDs) = 0 And Math.Round(dlDeposited) = 0 Then
                                    sheet.Cells(i, n).FillColor = Color.White
                                ElseIf Val(dlTaxRate) = 0 And Math.Round(dlDeposited) > 0 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total tax deposited", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                ElseIf Val(dlTaxRate) > 0 And dlDeposited = 0 Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total tax deposited", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                ElseIf Math.Round(dlDeposited) + 1 < dlCheckTDs Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Total tax deposited", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                ' The deposited value is stored in DT whatever the checks above
                                ' decided.
                                dr("TotalTaxDeposited") = DBNullTodecimal(values(15 + NewSectionColno))


                            Case 16 + NewSectionColno 'Bank code
                                ' Bank-code checks are left to checkBankCode. Column 17 +
                                ' NewSectionColno has no checks in this method.
                                checkBankCode(i, n)

                            Case 17 + NewSectionColno

                            Case 18 + NewSectionColno 'challan serial No.
                                ' SetZeroForNillChallan runs before the lookup and may rewrite the
                                ' cell, but values(n) still holds the text read at the start of
                                ' the row. IsChallanNoAvailable then checks the serial against the
                                ' challan sheet.
                                SetZeroForNillChallan(i, n)
                                If IsChallanNoAvailable(i, n) = False Then
                                    sheet.Cells(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                End If
                                Dim dlTDS_NoChallan As Double = 0.0

                                Double.TryParse(values(13 + NewSectionColno), dlTDS_NoChallan)
                                ' A positive total tax needs a challan serial. This can add a
                                ' second entry for a cell already flagged above.
                                If dlTDS_NoChallan > 0 Then
                                    If UtilityFunction.DBNullToStr(values(n)) = "" Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                Dim dlChallanNo As Double = 0.00
                                Double.TryParse(values(n), dlChallanNo)

                                ' A serial that parses to zero is flagged when both the expected
                                ' tax and the rate are positive. dlEnteredRate holds the rate
                                ' column.
                                If dlChallanNo = 0.00 Then
                                    If dlCheckTDs > 0 Then
                                        Dim dlEnteredRate As Double = 0.0
                                        Double.TryParse(values(8 + NewSectionColno), dlEnteredRate)
                                        If dlEnteredRate > 0 Then


                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If


                                    End If
                                End If

                                Dim dlChallanSerial As Double = 0.0
                                Dim dlRate As Double = 0.0
                                ' dlChallanSerial reads this challan column itself, and dlRate
                                ' reads the rate. When both are zero, ReturnNilChallan is set to
                                ' True. Nothing in this method sets it back to False, so one such
                                ' row leaves it True for the rest of the run.
                                Double.TryParse(values(18 + NewSectionColno), dlChallanSerial)
                                Double.TryParse(values(8 + NewSectionColno), dlRate)
                                If dlChallanSerial = 0 And dlRate = 0 Then
                                    ReturnNilChallan = True
                                End If

                                ' The challan serial is stored in DT through DBNullToStr of the
                                ' parsed number, not as the raw text.
                                dr("ChallanNo") = DBNullToStr(dlChallanNo)

                            Case 19 + NewSectionColno 'reason for lower 
                                Dim stPanType As String = panType
                                Dim stsection As String = ""
                                ' CurrentVal is a form-level field holding this row's upper-cased,
                                ' trimmed reason code. The certificate columns further right
                                ' assign it again.
                                CurrentVal = UCase(values(19 + NewSectionColno)).Trim()
                                ' New layout: the allowed reason codes depend on the section code
                                ' read live from column 2, not on strSection.
                                If AccYear >= 2026 Then
                                    stsection = sheet.Cells(i, 2).DisplayText
                                    ' For a placeholder PAN with a rate above 19, an empty reason
                                    ' is filled with "C" on the sheet. CurrentVal stays empty, so
                                    ' the checks below still see a blank reason for this row. Any
                                    ' non-empty reason other than "C" is an error.
                                    If panType = "PANNOTAVBL" Or panType = "PANINVALID" Or panType = "PANAPPLIED" Then

                                        If DBNullTodouble(values(8 + NewSectionColno)) > 19 Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, n).SetValue("C")
                                            End If
                                        End If
                                        If CurrentVal <> "" Then
                                            If CurrentVal <> "C" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If

                                        End If
                                    End If

                                    ' Each reason letter is allowed only with the codes listed for
                                    ' it, compared with column 2; any other code flags the reason
                                    ' cell. The branches are exclusive, so a blank reason matches
                                    ' none of the lists and reaches the last ElseIf.
                                    If CurrentVal = "A" Or CurrentVal = "C" Or CurrentVal = "E" Then
                                        If {"1004", "1005", "1006", "1008", "1009", "1011", "1012", "1013", "1014", "1015", "1016", "1017", "1018", "1019", "1020", "1021", "1022", "1023", "1024", "1026", "1027", "1028", "1029", "1030", "1031", "1033", "1034", "1035", "1037", "1038", "1058", "1059", "1060", "1061", "1062", "1063", "1064", "1065", "1066", "1067"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    ElseIf CurrentVal = "B" Then

                                        If {"1004", "1005", "1008", "1009", "1013", "1019", "1020", "1021", "1022", "1029", "1030"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    ElseIf CurrentVal = "D" Or CurrentVal = "Q" Then
                                        If {"1020", "1021", "1022"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    ElseIf CurrentVal = "N" Then
                                        If {"1064", "1065"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "O" Then
                                        If stsection <> "1015" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "P" Then
                                        If stsection <> "1029" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "S" Then
                                        If stsection <> "1031" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "T" Then
                                        If {"1023", "1024"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "Y" Then
                                        If {"1004", "1005", "1006", "1012", "1013", "1019", "1020", "1021", "1022", "1023", "1024", "1026", "1027", "1029", "1030", "1031", "1033", "1034", "1035", "1037", "1038", "1058", "1059", "1062", "1063", "1066", "1067"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "Z" Then
                                        If {"1005", "1006", "1008", "1017", "1019", "1023", "1024", "1026", "1027", "1028", "1029", "1045", "1046"}.Contains(stsection) = False Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    ElseIf CheckNewTDSRate26QBefore14May20(values(0), values(8 + NewSectionColno)) = False Then
                                        ' A reason that is none of the listed letters, including a
                                        ' blank one, falls through to
                                        ' CheckNewTDSRate26QBefore14May20 with the section and
                                        ' rate. If that check fails, a blank reason is flagged.
                                        If CurrentVal = "" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                ElseIf AccYear > 2009 Then

                                    ' Old layout from here on. For "194D" rows, the only case
                                    ' flagged in this block is reason "A" with no certificate
                                    ' number in column 20 + NewSectionColno.
                                    If strSection = "194D" And AccYear > 2016 Then
                                        If CurrentVal <> "" Then
                                            If CurrentVal <> "B" And CurrentVal <> "Y" And CurrentVal <> "Z" Then
                                                If CurrentVal = "A" And values(20 + NewSectionColno) = "" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' "194N" rows with zero rate, a zero challan serial and no
                                    ' deduction date must use reason "N" when the payment date is
                                    ' on or after the cutoff, and must not use it before. The date
                                    ' text goes through CDate, and the comparison with the literal
                                    ' is done as dates by implicit conversion.
                                    If DBNullTodouble(values(8 + NewSectionColno)) = 0 And DBNullTodouble(values(18 + NewSectionColno)) = 0 And Trim(values(14 + NewSectionColno)) = "" And strSection = "194N" Then
                                        If CurrentVal = "N" And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) < "01/09/2019" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) >= "01/09/2019" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                    ' The same rule for "194NF" rows with reason "M", using their
                                    ' own cutoff.
                                    If DBNullTodouble(values(8 + NewSectionColno)) = 0 And DBNullTodouble(values(18 + NewSectionColno)) = 0 And Trim(values(14 + NewSectionColno)) = "" And strSection = "194NF" Then
                                        If CurrentVal = "M" And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) < "01/07/2020" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) >= "01/07/2020" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                    ' Placeholder PAN: the same default-"C" and only-"C" rule as
                                    ' on the new layout, with the default written through Value.
                                    If panType = "PANNOTAVBL" Or panType = "PANINVALID" Or panType = "PANAPPLIED" Then
                                        If DBNullTodouble(values(8 + NewSectionColno)) > 19 Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, n).Value = "C"
                                            End If
                                        End If
                                        If CurrentVal <> "" Then
                                            If CurrentVal <> "C" Then


                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    Else
                                        ' Real PAN: a "194C" row at rate zero needs a reason other
                                        ' than "C" or blank.
                                        If DBNullTodouble(values(8 + NewSectionColno)) = 0 And strSection = "194C" Then
                                            If CurrentVal = "C" Or CurrentVal = "" Then

                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        ' Any reason that is not one of the listed letters is
                                        ' rejected, whatever the section.
                                        If CurrentVal <> "" Then

                                            If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "Y" And CurrentVal <> "T" And CurrentVal <> "S" And CurrentVal <> "Z" And CurrentVal <> "R" And CurrentVal <> "N" And CurrentVal <> "O" And CurrentVal <> "E" And CurrentVal <> "M" And CurrentVal <> "D" And CurrentVal <> "U" And CurrentVal <> "P" And CurrentVal <> "Q" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")

                                            End If
                                        End If

                                        If AccYear >= 2026 Then
                                            If strSection = "194JA" Or strSection = "194JB" Then
                                                If CurrentVal = "S" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                ElseIf CurrentVal = "Z" Then
                                                    If stsection <> "1005" And stsection <> "1006" And stsection <> "1008" And stsection <> "1017" And stsection <> "1019" And stsection <> "1023" And stsection <> "1024" And stsection <> "1026" And stsection <> "1027" And stsection <> "1028" And stsection <> "1029" And stsection <> "1045" And stsection <> "1046" Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                End If
                                            End If
                                            If CurrentVal = "Z" Then
                                                If stsection <> "1005" And stsection <> "1006" And stsection <> "1008" And stsection <> "1017" And stsection <> "1019" And stsection <> "1023" And stsection <> "1024" And stsection <> "1026" And stsection <> "1027" And stsection <> "1028" And stsection <> "1029" And stsection <> "1045" And stsection <> "1046" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            ElseIf CurrentVal = "A" Then
                                                sheet.Cells(i, n).FillColor = Color.White
                                            End If
                                        End If

                                        ' Section rules for the later AccYears of this chain.
                                        ' "194NF" with a positive rate must have no reason.
                                        ' "194LBA-A" and "194LBA-B" under 7.5 need O, A, E, U or
                                        ' Z. "194JA" under 1.5 needs a reason when the first
                                        ' branch does not catch the row. "194JB" at zero needs one
                                        ' of its listed letters, under 7.5 needs a reason, and at
                                        ' 7.5 or more inside the date window allows only U, A, B
                                        ' or S. The first match stops the ElseIf chain.
                                        If AccYear >= 2020 Then
                                            If strSection = "194NF" And Val(dlTaxRate) > 0 And CurrentVal <> "" Then

                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")

                                            End If

                                            Dim certNo = UCase(values(20 + NewSectionColno))
                                            If strSection = "194JA" And Val(dlTaxRate) = 0 And certNo = "" Then

                                                If Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "E" Or CurrentVal = "S" Or CurrentVal = "Y" Or CurrentVal = "U" Or CurrentVal = "P" Or CurrentVal = "Z") Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If

                                            ElseIf (strSection = "194LBA-A" Or strSection = "194LBA-B") And Val(dlTaxRate) < 7.5 Then
                                                If CurrentVal <> "O" And CurrentVal <> "A" And CurrentVal <> "E" And CurrentVal <> "U" And CurrentVal <> "Z" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If

                                            ElseIf strSection = "194JA" And Val(dlTaxRate) < 1.5 Then


                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If



                                            ElseIf strSection = "194JB" And Val(dlTaxRate) = 0 Then
                                                If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "E" And CurrentVal <> "S" And CurrentVal <> "Y" And CurrentVal <> "U" And CurrentVal <> "Z" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            ElseIf strSection = "194JB" And Val(dlTaxRate) < 7.5 Then

                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If

                                            ElseIf strSection = "194JB" And Val(dlTaxRate) >= 7.5 And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) >= "14/05/2020" And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) <= "31/03/2021" Then

                                                If CurrentVal <> "" Then
                                                    If CurrentVal <> "U" And CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "S" Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                End If
                                            End If

                                        ElseIf AccYear > 2011 Then

                                        Else
                                            ' At the lowest AccYears of this chain, reason "S" on
                                            ' "194J" is flagged.
                                            If strSection = "194J" Then
                                                If CurrentVal = "S" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        End If

                                        ' For "194A" rows with a real PAN, a zero rate needs a
                                        ' reason, and only R, A, B, D, U, P, Q or Y are accepted;
                                        ' an accepted reason resets the fill to white. Before this
                                        ' AccYear threshold, the block below flags a zero-rate
                                        ' "194A" row that has reason R, D or E.
                                        If AccYear >= 2018 Then
                                            If strSection = "194A" Then
                                                If stPanType = "PANNOTAVBL" Or stPanType = "PANINVALID" Or stPanType = "PANAPPLIED" Then
                                                    If DBNullTodouble(values(8 + NewSectionColno)) < 20 Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                ElseIf DBNullTodouble(values(8 + NewSectionColno)) = 0 And CurrentVal = "" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                ElseIf DBNullTodouble(values(8 + NewSectionColno)) = 0 Then
                                                    If CurrentVal = "R" Or CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "D" Or CurrentVal = "U" Or CurrentVal = "P" Or CurrentVal = "Q" Or CurrentVal = "Y" Then
                                                        sheet.Cells(i, n).FillColor = Color.White
                                                    Else
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                ElseIf DBNullTodouble(values(8 + NewSectionColno)) > 0 And DBNullTodouble(values(8 + NewSectionColno)) <= 10 And CurrentVal = "R" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        ElseIf AccYear < 2018 Then
                                            If strSection = "194A" Then
                                                If DBNullTodouble(values(8 + NewSectionColno)) = 0 Then
                                                    If CurrentVal = "R" Or CurrentVal = "D" Or CurrentVal = "E" Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                ElseIf DBNullTodouble(values(8 + NewSectionColno)) > 0 And DBNullTodouble(values(8 + NewSectionColno)) <= 10 And CurrentVal = "R" Then
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        End If

                                        ' "194J", "194JA" and "194JB" rows with a low rate and a
                                        ' blank reason are checked against a rate table chosen by
                                        ' payment date. Inside the date window CheckNewTDSRate26Q
                                        ' is asked, outside it CheckNewTDSRate26QBefore14May20; a
                                        ' failed check flags the reason cell.
                                        If AccYear >= 2017 Then
                                            If strSection = "194J" Or strSection = "194JA" Or strSection = "194JB" Then
                                                If stPanType = "PANNOTAVBL" Or stPanType = "PANINVALID" Or stPanType = "PANAPPLIED" Then
                                                    If DBNullTodouble(values(8 + NewSectionColno)) < 20 Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                ElseIf DBNullTodouble(values(8 + NewSectionColno)) = 2 And CurrentVal = "" And AccYear < 2020 Then
                                                    If CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) >= "14/05/2020" And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) < "01/04/2021" Then
                                                        If CheckNewTDSRate26Q(values(0), values(8 + NewSectionColno)) = False And CurrentVal = "" Then
                                                            sheet.Cells(i, n).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                        End If
                                                    ElseIf CheckNewTDSRate26QBefore14May20(values(0), values(8 + NewSectionColno)) = False And CurrentVal = "" Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                ElseIf DBNullTodouble(values(8 + NewSectionColno)) > 2 And DBNullTodouble(values(8 + NewSectionColno)) < 10 And CurrentVal = "" Then
                                                    If CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) >= "14/05/2020" And CDate(UtilityFunction.DBNullToStr(values(6 + NewSectionColno))) < "01/04/2021" Then
                                                        If CheckNewTDSRate26Q(values(0), values(8 + NewSectionColno)) = False And CurrentVal = "" Then
                                                            sheet.Cells(i, n).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                        End If
                                                    ElseIf CheckNewTDSRate26QBefore14May20(values(0), values(8 + NewSectionColno)) = False And CurrentVal = "" Then
                                                        sheet.Cells(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' Reason "Y" is never accepted for "194F".
                                        If CurrentVal = "Y" And strSection = "194F" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                        If AccYear > 2012 Then
                                        ElseIf strSection <> "" Then
                                            ' When AccYear is not above the threshold of the
                                            ' enclosing If, reason "Z" on any row with a section
                                            ' is painted red and counted in TotalError, without an
                                            ' AddErrorInList entry.
                                            If CurrentVal = "Z" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                TotalError = TotalError + 1
                                            End If
                                        End If
                                    End If

                                    If AccYear > 2012 Then
                                        ' Reason "A" is accepted only for the sections in this
                                        ' list. Any other section adds to TotalError and to the
                                        ' error list.
                                        If CurrentVal = "A" And Not (strSection = "193" Or strSection = "194NF" Or strSection = "194N-F" Or strSection = "194" Or strSection = "194O" Or strSection = "194A" Or strSection = "194C" Or strSection = "194D" Or strSection = "194G" Or strSection = "194H" Or strSection = "194IA" Or strSection = "194IB" Or strSection = "194JA" Or strSection = "194JB" Or strSection = "194J" Or strSection = "194LA" Or strSection = "194N" Or strSection = "194K" Or strSection = "194LBA-A" Or strSection = "194LBA-B" Or strSection = "194LBA" Or strSection = "194Q" Or strSection = "194R" Or strSection = "194S") Then
                                            TotalError = TotalError + 1
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If


                                    ' With a deduction date present, sections other than "194JA",
                                    ' "194JB" and "194NF" are checked against the rate table for
                                    ' that date. The newest table applies from the latest cutoff,
                                    ' CheckNewTDSRate26Q inside the middle window, and
                                    ' CheckNewTDSRate26QBefore14May20 otherwise. A failed check
                                    ' with a blank reason is an error. The red fill goes on the
                                    ' payment-date column in the first case and on the rate column
                                    ' in the other two, while the list entry points at the reason
                                    ' cell.
                                    If values(14 + NewSectionColno) <> "" Then
                                        If strSection <> "194JA" And strSection <> "194JB" And strSection <> "194NF" Then
                                            If CDate(UtilityFunction.DBNullToStr(values(14 + NewSectionColno))) >= "01/10/2024" Then
                                                If CheckNewTDSRate26QAfter01October24(values(0).Trim, values(8 + NewSectionColno).Trim) = False Then
                                                    If CurrentVal = "" Then
                                                        sheet.Cells(i, 6 + NewSectionColno).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")

                                                    End If
                                                End If
                                            ElseIf CDate(UtilityFunction.DBNullToStr(values(14 + NewSectionColno))) >= "14/05/2020" And CDate(UtilityFunction.DBNullToStr(values(14 + NewSectionColno))) < "01/04/2021" Then
                                                If CheckNewTDSRate26Q(values(0), values(8 + NewSectionColno)) = False Then

                                                    If CurrentVal = "" Then
                                                        sheet.Cells(i, 8 + NewSectionColno).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                End If
                                            Else
                                                If CheckNewTDSRate26QBefore14May20(values(0), values(8 + NewSectionColno)) = False Then
                                                    If CurrentVal = "" Then
                                                        sheet.Cells(i, 8 + NewSectionColno).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Earliest AccYears: only A, B, C, T, E, O, D and P are
                                    ' accepted as reasons. "194J" may not use "S", and "Z" is
                                    ' rejected on any row that has a section.
                                    If CurrentVal <> "" Then
                                        If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "C" And CurrentVal <> "T" And CurrentVal <> "E" And CurrentVal <> "O" And CurrentVal <> "D" And CurrentVal <> "P" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                    If strSection = "194J" Then
                                        If CurrentVal = "S" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                    If strSection <> "" Then
                                        If CurrentVal = "Z" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case 20 + NewSectionColno, 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, 25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, 29 + NewSectionColno
                                ' The certificate and cash-withdrawal columns are set to white on
                                ' every pass, so a fill left by an earlier validation is cleared
                                ' before the recheck. The Case lists indexes up to 29 +
                                ' NewSectionColno, but the column loop stops at 25 +
                                ' NewSectionColno.
                                sheet.Cells(i, n).FillColor = Color.White
                                Dim dlTaxratechk As String = values(8 + NewSectionColno)
                                Dim CertNochk As String = values(19 + NewSectionColno)
                                If n = (20 + NewSectionColno) Then
                                    CurrentVal = ""
                                    CurrentVal = UCase(values(n))

                                    ' A certificate number without a reason flags the reason cell,
                                    ' not the certificate cell.
                                    If CurrentVal <> "" And CertNochk = "" Then
                                        sheet.Cells(i, 19 + NewSectionColno).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(19 + NewSectionColno), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, 19 + NewSectionColno).GetReferenceA1.ToString, "0")
                                    End If

                                    ' "194JA" under rate 1.5 needs a certificate number unless the
                                    ' reason is E, S or Z. "194JB" under 7.5 needs one unless the
                                    ' reason is E, S, Y or Z. CertNochk is compared exactly as
                                    ' typed, without upper-casing.
                                    If AccYear >= 2020 Then
                                        If strSection = "194JA" And Val(dlTaxratechk) < 1.5 And CertNochk <> "E" And CertNochk <> "S" And CertNochk <> "Z" Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Certificate Number", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf strSection = "194JB" And Val(dlTaxratechk) < 7.5 And CertNochk <> "E" And CertNochk <> "S" And CertNochk <> "Y" And CertNochk <> "Z" Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Certificate Number", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If
                                    ' For sections other than "194JA", "194JB" and "194", reason
                                    ' "A", read live and upper-cased so a default "C" written
                                    ' above is seen, requires a certificate. On the old sheet,
                                    ' reason "B" outside "194J" with a deduction date on or after
                                    ' the cutoff requires a 10-character number starting with G or
                                    ' H. Each failing row also shows a message box and adds to
                                    ' TotalError, so many such rows mean many prompts.
                                    If strSection <> "194JA" And strSection <> "194JB" And strSection <> "194" Then
                                        If UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText) = "A" Then
                                            If values(n) = "" Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Invalid Certificate Number", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf UCase(values(19 + NewSectionColno)) = "B" And values(0).Trim().ToUpper() <> "194J" And values(14 + NewSectionColno) <> "" And Val(AccYear) < 2026 Then
                                            If CDate(values(14 + NewSectionColno)) >= "01/10/2015" Then
                                                If Not (Strings.Left(UCase(values(n)), 1) = "G" Or Strings.Left(UCase(UtilityFunction.DBNullToStr(values(n))), 1) = "H") Or Len(UtilityFunction.DBNullToStr(values(n))) <> 10 Then
                                                    TotalError = TotalError + 1
                                                    sheet.Cells(i, n).FillColor = Color.Red
                                                    MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbNewLine & "15G : G000000001 & for 15H : H000000001)" & vbNewLine & "(Leave blank till allotted by Income Tax Dept)")
                                                    AddErrorInList(strSheetname, i + 1, values(n), "Invalid Certificate Number", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        End If
                                    End If

                                ElseIf n = 21 + NewSectionColno Then
                                    ' Column 21 + NewSectionColno may be filled only for "194N",
                                    ' and there it must equal the payment amount. The text
                                    ' comparison and the DBNullTodouble comparison are separate,
                                    ' so one mismatch can produce two entries.
                                    If values(n) <> "" And values(0) <> "194N" Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                    If values(n) <> "" And values(0) = "194N" And UtilityFunction.DBNullToStr(values(n)) <> UtilityFunction.DBNullToStr(values(5 + NewSectionColno)) Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Amount of cash withdrawal in excess of Rs. 1 crore should be same to amount of payment/ credit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                    If values(n) <> "" And values(0) = "194N" Then
                                        If DBNullTodouble(values(n)) <> DBNullTodouble(values(5 + NewSectionColno)) Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If

                                ElseIf n = 22 + NewSectionColno Then
                                    ' Column 22 + NewSectionColno: any value outside "194N" is
                                    ' flagged. For "194NF", exactly one of columns 22 and 23 (+
                                    ' NewSectionColno) must be filled; both filled or both blank
                                    ' is flagged. A filled column 22 on "194NF" also needs a rate
                                    ' of at least 1.5 unless the reason is "M". For "194N" with
                                    ' only column 22 filled, the value must equal the payment
                                    ' amount.
                                    CurrentVal = UCase(values(19 + NewSectionColno))
                                    If values(n) <> "" And values(0) <> "194N" Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                    If values(22 + NewSectionColno) <> "" And values(23 + NewSectionColno) <> "" And values(0) = "194NF" Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    ElseIf values(22 + NewSectionColno) = "" And values(23 + NewSectionColno) <> "" And values(0) = "194NF" Then
                                    ElseIf values(22 + NewSectionColno) <> "" And values(23 + NewSectionColno) = "" And values(0) = "194NF" Then
                                    Else
                                        If values(n) = "" And values(0) = "194NF" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount can't be blank, Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                    If values(22 + NewSectionColno) <> "" And DBNullTodouble(values(8 + NewSectionColno)) < 1.5 And values(0) = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                    If values(22 + NewSectionColno) <> "" And values(23 + NewSectionColno) = "" And values(0) = "194N" Then
                                        If DBNullTodouble(values(n)) <> DBNullTodouble(values(5 + NewSectionColno)) Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If

                                ElseIf n = 23 + NewSectionColno Then

                                    CurrentVal = UCase(values(19 + NewSectionColno))
                                    ' On the new sheet this column holds the Form No. 121
                                    ' identifier. Reason "B" requires it, and its trimmed length
                                    ' must be exactly 26.
                                    If AccYear >= 2026 Then
                                        Dim dlFormNo121 As String = UCase(values(n))
                                        If CurrentVal = "B" And dlFormNo121 = "" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n).ToString, "Invalid Unique Identification Number of Form No. 121", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        ElseIf CurrentVal = "B" And dlFormNo121.Trim.Length <> 26 Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n).ToString, "Invalid Length of Unique Identification Number of Form No. 121", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If

                                    Else

                                        ' Old sheet: the same pattern as column 22. "194NF" rows
                                        ' that use column 23 need a rate of at least 3.75 unless
                                        ' the reason is "M", and a "194NF" row that fills only
                                        ' column 23 must match the payment amount.
                                        If values(n) <> "" And values(0) <> "194N" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                        If values(22 + NewSectionColno) <> "" And values(23 + NewSectionColno) <> "" And values(0) = "194NF" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        ElseIf values(22 + NewSectionColno) = "" And values(23 + NewSectionColno) <> "" And values(0) = "194NF" Then
                                        ElseIf values(22 + NewSectionColno) <> "" And values(23 + NewSectionColno) = "" And values(0) = "194NF" Then
                                        End If
                                        Dim dlTaxrate1 As Double = 0.00
                                        Double.TryParse(values(8 + NewSectionColno), dlTaxrate1)
                                        If values(23 + NewSectionColno) <> "" And dlTaxrate1 < 3.75 And values(0) = "194NF" And CurrentVal <> "M" Then
                                            sheet.Cells(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, values(n), "Invalid Rate", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                        If values(n) <> "" And values(22 + NewSectionColno) = "" And values(0) = "194NF" Then
                                            If DBNullTodouble(values(n)) <> DBNullTodouble(values(5 + NewSectionColno)) Then
                                                sheet.Cells(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, values(n), "Amount of cash withdrawa in excess of  1 crore should be same to amount of payment/ credit", sheet.Cells(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If

                                    End If
                                End If
                        End Select
                    Next n
                    ' Counts processed rows for the progress message and for the Catch below. The
                    ' DataRow is added even when its row had errors.
                    iDeducteeInfo = iDeducteeInfo + 1
                    DT.Rows.Add(dr)

                    ' Every rzero rows, the process working set is trimmed on Windows NT by
                    ' passing -1, -1 to SetProcessWorkingSetSize. This asks the system to remove
                    ' as many pages as it can from the working set. A failure is only logged, and
                    ' validation continues.
                    r = r + 1
                    If r = rzero Then
                        r = 0
                        Try
                            If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then

                                SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
                                CreateLog("Step -2 End ", "After SetProcessWorkingSetSize", "Import2627")
                            End If
                        Catch ex As Exception
                            CreateLog(ex.Message, "SetProcessWorkingSetSize ", "Import2627")
                        End Try

                    End If
                    ' Advanced by hand because this is a Do loop. The loop ends at the first blank
                    ' row or when i passes ifinlast1.
                    i = i + 1
                Loop

                ' Turns DataTable notifications back on and marks all loaded rows as unchanged.
                If nto > 0 Then
                    DT.EndLoadData()
                    DT.AcceptChanges()
                End If

                ' Blanks zero-valued total and deposited cells in row nto + 1. Here nto still
                ' includes the 100 added before the loop.
                If Val(Trim(sheet.Cells(nto + 1, 13 + NewSectionColno).DisplayText.ToString())) = 0 Then
                    sheet.Cells(nto + 1, 13 + NewSectionColno).SetValue("")
                End If
                If Val(Trim(sheet.Cells(nto + 1, 15 + NewSectionColno).DisplayText.ToString())) = 0 Then
                    sheet.Cells(nto + 1, 15 + NewSectionColno).SetValue("")
                End If
                ' A single data row at index 2 leaves dlTotalNoDeductee at 0 (i − 2). It is
                ' therefore set to 1 when that row has a section, a name and a PAN.
                If dlTotalNoDeductee = 0 Then

                    If Trim(sheet.Cells(2, 0).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 4 + NewSectionColno).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 2 + NewSectionColno).DisplayText.ToString()) <> "" Then
                        dlTotalNoDeductee = 1
                    End If
                End If


                CreateLog("ValidateDeductee Checking.. End", "Excel 26Q", "ValidateDeductee")
                ' Ends the batch update started at the top, so the sheet redraws with all the
                ' colours. Two forced collections with a finalizer wait between them then release
                ' memory held after a large run.
                workbook.EndUpdate()
                IsUpdateBegun = False
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()
            End If

        Catch errObj As Exception

            ' Any exception raised during validation lands here. The wait form is closed through
            ' FinishWaiting and the error is logged with the form name.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            CreateLog(errObj, Name, "ValidateDeductee26Q")
            FinishWaiting()
            ' For runs past 150000 processed rows, a flag and the challan and deductee counts are
            ' written to row 0, columns 52 to 54. The workbook is then saved through
            ' btn_Save_Click and the process exits, so the message below never appears in that
            ' case.
            If iDeducteeInfo > 150000 Then
                sheet.Cells(0, 52).SetValue("TRUE")
                sheet.Cells(0, 53).SetValue(dlTotalNoChallan)
                sheet.Cells(0, 54).SetValue(dlTotalNoDeductee)

                btn_Save_Click(Nothing, Nothing)
                Environment.Exit(0)
            End If
            ' Reports the failing position using i and n as they were when the exception was
            ' raised, both shown one-based, and lists it so the data does not pass as verified.
            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, n).DisplayText, errObj.Message, sheet.Cells(i, n).GetReferenceA1.ToString, "0")
            MsgBox("Error in Deductee Details - Row No:" & i + 1 & ",Column no : " & (n + 1) & ", Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & "  , Error Type : " & errObj.Message)
        Finally
            If IsUpdateBegun Then
                workbook.EndUpdate()
            End If
        End Try
    End Sub
End Class
