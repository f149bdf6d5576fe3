Imports DevExpress.Spreadsheet
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor
Imports unvell.ReoGrid.Events
Imports Postactivity
Imports System.IO
Imports System.IO.StreamWriter


Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Security.Cryptography
Imports ExcelTestVB.DatabaseUtility
Imports DevExpress

Imports Newtonsoft
Imports Newtonsoft.Json
Imports WebControlCS
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports nrtftree_library
Imports unvell.ReoGrid.DataFormat
Imports System.Drawing
Imports unvell.ReoGrid.IO

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates each data row of the collectee sheet in place. It clears old red marks and
    ''' rewrites some cells: upper-casing, default zeros and recomputed totals. Failing cells are
    ''' painted red and each failure is recorded through AddErrorInList with a 1-based row number
    ''' and an A1 reference. The tax amounts of each row are collected into the shared table DT.
    ''' Shared counters and totals such as TotalDeducteeCount, dlDeducteeTotal,
    ''' dlTotalAmountofPayment and dlTotalNoDeductee are refreshed. Row indexes are zero-based: row
    ''' 0 holds the column titles and validation starts at row 2.
    ''' </summary>
    Private Sub ValidateDeductee27EQ()
        ' Shared counters and totals are reset here so that running validation again on the same
        ' workbook does not add to the figures of the previous run.
        tmpExptDeducteeSrNo = 0
        Dim strTalDate As String = ""
        Dim dlAssessmentYear As Double = 0.0
        Dim iRow As Integer = 0
        Dim iCol As Integer = 0
        Dim strPAN As String = ""

        Try
            ' TotalError is raised only at a few points below: a missing tax date and extra
            ' decimals in the tax amount. Most failures go only through AddErrorInList, so this
            ' count is not the number of entries recorded.
            TotalError = 0
            dlDeducteeTotal = 0.0

            dlTotalAmountofPayment = 0.0
            iDeducteeInfo = 0.0
            ' AccYear is read as a number. From 2026 the newer sheet layout is used, and
            ' NewSectionColno shifts every column after the first two by 2. For example, the PAN
            ' is read from column 2 under the older layout and from column 4 under the newer one,
            ' while columns 0 and 1 stay fixed.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Collectee Details")
                NewSectionColno = 2
                strSheetname = "New Collectee Details"
            Else
                sheet = workbook.Worksheets("Collectee Details")
                NewSectionColno = 0
                strSheetname = "Collectee Details"
            End If

            ' The challan sheet is read from the same named worksheet whichever collectee layout
            ' was chosen.
            sheetChallan = workbook.Worksheets("Challan Details")

            ' BeginUpdate makes the DevExpress workbook hold back redraws and recalculation until
            ' the matching EndUpdate. The loop below changes the fill colour and often the value
            ' of up to 38 cells per row.
            workbook.BeginUpdate()
            Dim rngChallan As Range = sheetChallan.GetDataRange()
            ' The scan bound is the last used row plus a margin of 100. The loop normally ends
            ' earlier, at the first challan row whose first cell is blank.
            Dim lstChallanRn As Integer = rngChallan.BottomRowIndex + 100
            ' ChallanNoList is rebuilt on every call. Its key is the zero-based index of a challan
            ' row written as a string, and its value is the numeric reading of that row's first
            ' cell. Each row is visited once, so Add never meets a duplicate key.
            ChallanNoList = New Dictionary(Of String, Integer)

            Dim d As Integer = 0
            Dim strChallan As String = ""
            Dim strChallanNo As String = ""
            Dim intChallanNo As Integer = 0
            ' Challan rows start at index 3, the fourth sheet row. Val reads only a leading
            ' number, so "12A" is stored as 12 and text with no leading digit is stored as 0.
            For d = 3 To lstChallanRn
                If sheetChallan.Cells(d, 0).DisplayText = "" Then
                    Exit For
                Else
                    ' The loop index goes in as the key through implicit conversion to String, so
                    ' row 5 gives the key "5".
                    strChallan = d
                    strChallanNo = sheetChallan.Cells(d, 0).DisplayText
                    intChallanNo = Val(strChallanNo)
                    ChallanNoList.Add(strChallan, intChallanNo)

                End If
            Next

            Dim lstUsedRange As Range = sheet.GetDataRange()

            Dim lstRow As Integer = 0
            ' BottomRowIndex of the data range gives the zero-based index of the last row holding
            ' any content, which bounds the count below.
            lstRow = lstUsedRange.BottomRowIndex

            Dim cntDeductee As Integer = 0

            ' Counting starts at row 1 and stops at the first row whose section cell (column 0)
            ' and name cell (column 4 plus the offset) are both blank. Rows further down are
            ' ignored even if they hold data. Every row from 1 up to the stop is counted, so the
            ' last row to validate has index cntDeductee. Example: rows 1 to 6 filled and row 7
            ' empty give cntDeductee = 6, and rows 2 to 6 are checked.
            For iRow = 1 To lstRow
                If Trim(sheet.Cells(iRow, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(iRow, 4 + NewSectionColno).DisplayText.ToString) = "" Then
                    Exit For
                End If
                cntDeductee = cntDeductee + 1
            Next

            ' TotalDeducteeCount keeps this count, row 1 included, for the subscription check
            ' below.
            TotalDeducteeCount = cntDeductee

            ' Above 50,000 rows the premium status is looked up. The first line of a settings file
            ' under the startup folder is converted by VB to Boolean, so it must read like "True"
            ' or "False"; other text makes the conversion throw, and the Catch handler reports it.
            ' If that gives False, mdlregistrationcheck.PostDeducteeDetails is asked, with the
            ' assessee name, the last character of nQuarter, the form name and the count.
            If TotalDeducteeCount > 50000 Then
                Dim blnChk As Boolean = False
                If File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                    Dim fs As StreamReader = New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                    blnChk = fs.ReadLine()
                End If
                If blnChk = False Then
                    blnChk = mdlregistrationcheck.PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If
                IsPremiumClient = blnChk
                ' Only counts above 100,000 without premium stop the run here. A count between
                ' 50,001 and 100,000 only sets IsPremiumClient, and validation goes on either way.
                If blnChk = False And TotalDeducteeCount > 100000 Then
                    MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                    ' Exit Sub leaves before any row is validated and before the closing log entry
                    ' is written.
                    Exit Sub
                End If
            End If

            IsDeducteeExcess1Lakh = False

            ' A blank column 1 in row 3 with a filled column 1 in row 4 is treated as a stray
            ' empty row. Its column 1 is overwritten with "Delete This Row", columns 1 to 5 are
            ' painted red, and the whole row validation in the Else branch is skipped for this
            ' run.
            If Trim(sheet.Cells(3, 1).DisplayText.ToString) = "" And Trim(sheet.Cells(4, 1).DisplayText.ToString) <> "" Then
                sheet.Cells(3, 1).Value = "Delete This Row"
                For iColorCol As Integer = 1 To 5
                    sheet.Cells(3, iColorCol).FillColor = Color.Red
                Next
            Else
                CreateLog("ValidateDeductee Checking.. start", "Excel 27EQ", "ValidateDeductee")

                ' The table is created only when at least one row was counted. The row loop below
                ' needs cntDeductee of at least 2 to run, so DT.NewRow is never reached without a
                ' table.
                If cntDeductee > 0 Then

                    ' DT gets one row per validated collectee row. The amount columns are filled
                    ' by the matching column cases below: tax, surcharge, cess, total deducted,
                    ' total deposited and challan serial.
                    DT = New System.Data.DataTable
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

                ' Rows 2 to cntDeductee are validated in order. Row 1 is counted above but is not
                ' checked here.
                For iRow = 2 To cntDeductee

                    ' A fresh row is built for each sheet row and added to DT after all 38 columns
                    ' are handled, so a row with errors is still added.
                    Dim adr As DataRow = DT.NewRow

                    Dim dlConcessionalAmount As Double = 0.0

                    ' dlTotalNoDeductee follows the number of data rows visited so far: at row 2
                    ' it is 1, and after row 6 it is 5.
                    dlTotalNoDeductee = (iRow - 1)
                    ' A row counts as empty only when section, PAN and name are all blank. Leaving
                    ' here ends the loop without adding adr for that row.
                    If Trim(sheet.Cells(iRow, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(iRow, 2 + NewSectionColno).DisplayText.ToString) = "" And Trim(sheet.Cells(iRow, 4 + NewSectionColno).DisplayText.ToString) = "" Then
                        Exit For
                    End If

                    ' Columns 0 to 37 are visited in this fixed order, and some cases read
                    ' neighbour columns that earlier cases have already rewritten. For example,
                    ' the flag case reads the tax date before the tax date case may clear it, and
                    ' the totals read tax, surcharge and cess after blanks there became "0.00".
                    ' Each cell is painted white first, so red marks from an earlier run vanish
                    ' and only failures found now stay red.
                    For iCol = 0 To 37
                        sheet.Cells(iRow, iCol).FillColor = Color.White
                        ' With offset 2, columns 2 and 3 match no case; with offset 0, columns 36
                        ' and 37 match none. Those cells are only repainted white.
                        Select Case iCol

                        Case 0
                            sheet.Cells(iRow, iCol).FillColor = Color.White
                            ' A blank section is an error. Otherwise CheckSectionDeductee27EQ
                            ' validates the value for this row and cell.
                            If (DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "") Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Section.", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            Else

                                CheckSectionDeductee27EQ(iRow, iCol)

                            End If
                            ' The section is written back trimmed and upper-cased in both
                            ' outcomes. Later cases of the row compare it with "P", "Q", "O" and
                            ' "R" after trimming and upper-casing it again themselves.
                            sheet.Cells(iRow, iCol).SetValue(Trim(sheet.Cells(iRow, iCol).DisplayText.ToString).ToUpper)

                        Case 1

                            ' Column 1 holds different data per layout. From 2026 it is checked by
                            ' GetNewSection2025_Form27EQ against the section text, and the party
                            ' status goes into column 1 plus the offset. For 2023 to 2025 the
                            ' party status sits in column 1 itself. Earlier years call
                            ' CheckDeducteeCode on column 1.
                            If AccYear >= 2026 Then
                                If GetNewSection2025_Form27EQ(iRow, sheet.Cells(iRow, 0).DisplayText) = False Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    ' The error text is built from the title in row 0 of the same
                                    ' column, so a change to that header changes the message.
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid " + sheet.Cells(0, iCol).DisplayText.ToString(), sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                                Dim PartyStatus As String = ""
                                Dim CurrVal As String = ""
                                CurrVal = UCase(DBNullToStr(sheet.Cells(iRow, 2 + NewSectionColno).DisplayText))
                                ' For the three placeholder PAN values the party status defaults
                                ' to "10". It is written only when the cell is blank, so a status
                                ' the user entered is kept.
                                If CurrVal = "PANNOTAVBL" Or CurrVal = "PANAPPLIED" Or CurrVal = "PANINVALID" Then
                                    PartyStatus = "10"

                                    If DBNullToStr(sheet.Cells(iRow, iCol + NewSectionColno).DisplayText).Trim = "" Then
                                        sheet.Cells(iRow, iCol + NewSectionColno).Value = PartyStatus
                                    End If


                                Else
                                    ' For any other PAN, CheckPartyStatus returns the status to
                                    ' write. A result of "Invalid" or "" leaves the cell as it
                                    ' was.
                                    PartyStatus = CheckPartyStatus(iRow, iCol + NewSectionColno, CurrVal)
                                    If PartyStatus <> "Invalid" And PartyStatus <> "" Then
                                        sheet.Cells(iRow, iCol + NewSectionColno).SetValue(PartyStatus)
                                    End If
                                End If

                            ElseIf AccYear >= 2023 Then
                                ' Same rule as the branch above but without the offset: the PAN is
                                ' read from column 2 and the status goes into column 1.
                                Dim PartyStatus As String = ""
                                Dim CurrVal As String = ""
                                CurrVal = UCase(DBNullToStr(sheet.Cells(iRow, 2).DisplayText))
                                If CurrVal = "PANNOTAVBL" Or CurrVal = "PANAPPLIED" Or CurrVal = "PANINVALID" Then
                                    PartyStatus = "10"

                                    If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText).Trim = "" Then
                                        sheet.Cells(iRow, iCol).SetValue(PartyStatus)
                                    End If
                                Else
                                    PartyStatus = CheckPartyStatus(iRow, iCol, CurrVal)
                                    If PartyStatus <> "Invalid" And PartyStatus <> "" Then
                                        sheet.Cells(iRow, iCol).SetValue(PartyStatus)
                                    End If
                                End If

                            Else
                                CheckDeducteeCode(iRow, iCol)
                            End If

                        Case 2 + NewSectionColno
                            ' The PAN is trimmed and upper-cased before checking. A failed
                            ' IsValidPAN and a length over 10 are recorded separately, so an
                            ' 11-character value can give two entries for the same cell.
                            sheet.Cells(iRow, iCol).SetValue(Trim(sheet.Cells(iRow, iCol).DisplayText.ToString).ToUpper)
                            If IsValidPAN(UCase(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))) = False Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid PAN", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If
                            If Len(UCase(sheet.Cells(iRow, iCol).DisplayText)) > 10 Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid PAN - PAN is more than 10 digit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If

                        Case 3 + NewSectionColno
                            ' Red from an earlier run is cleared before CheckPanRef decides the
                            ' colour of this cell.
                            If sheet.Cells(iRow, iCol).FillColor.ToKnownColor.ToString.ToUpper = "RED" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                            End If

                            CheckPanRef(iRow, iCol)

                        Case 4 + NewSectionColno
                            ' A blank name is the only failure checked for the name column.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Deductee Name", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If

                        Case 5 + NewSectionColno

                            ' A blank in column 5 plus offset becomes "0.00" without any error.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).SetValue("0.00")
                            End If

                        Case 6 + NewSectionColno
                            ' Amount paid or credited. A blank cell gives two entries: one for
                            ' being blank and one because Val of empty text is 0. A typed 0 gives
                            ' one entry.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If
                            ' Values DBNullTodouble reads as zero or more are added to
                            ' dlDeducteeTotal, whether or not the cell was flagged.
                            If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) >= 0.0 Then
                                dlDeducteeTotal = dlDeducteeTotal + DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText)
                            End If
                            If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If

                        Case 7 + NewSectionColno
                            sheet.Cells(iRow, iCol).FillColor = Color.White

                            ' The payment date must be present and pass IsValidDate. Later cases
                            ' parse this column with CDate, so text CDate cannot read throws, and
                            ' the run ends in the Catch handler, which names the row and the
                            ' column being checked at that moment.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            ElseIf IsValidDate(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = False Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If

                        Case 8 + NewSectionColno
                            ' strTalDate is 31 March of the year after AccYear; for example,
                            ' AccYear 2024 gives "31/03/2025". It is set only when the tax
                            ' collection date in column 15 plus offset is present. CDate reads
                            ' such literal dates under the current culture, so the day comes first
                            ' only where the culture puts it first.
                            If DBNullToStr(sheet.Cells(iRow, 15 + NewSectionColno).DisplayText) <> "" Then
                                dlAssessmentYear = Val(AccYear) + 1
                                strTalDate = "31/03/" & dlAssessmentYear
                            End If

                            Dim lAmount As Double = 0
                            lAmount = Val(sheet.Cells(iRow, 11 + NewSectionColno).DisplayText.ToString)
                            ' The flag is filled only when blank. With a positive amount in column
                            ' 11 plus offset, a tax date equal to that 31 March gives "Y" for
                            ' AccYear before 2010 and "N" otherwise, and any other date gives "N".
                            ' A positive amount without a tax date marks the date cell red and
                            ' raises TotalError. A zero amount leaves the flag blank.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                If sheet.Cells(iRow, 15 + NewSectionColno).DisplayText <> "" And lAmount > 0 Then
                                    If CDate(DBNullToStr(sheet.Cells(iRow, 15 + NewSectionColno).DisplayText)) = CDate(strTalDate) Then
                                        If AccYear < 2010 Then
                                            sheet.Cells(iRow, iCol).SetValue("Y")
                                        Else
                                            sheet.Cells(iRow, iCol).SetValue("N")
                                        End If
                                    Else
                                        sheet.Cells(iRow, iCol).SetValue("N")
                                    End If
                                ElseIf sheet.Cells(iRow, 15 + NewSectionColno).DisplayText = "" And lAmount > 0 Then
                                    sheet.Cells(iRow, 15 + NewSectionColno).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, 15 + NewSectionColno).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells(iRow, 15 + NewSectionColno).GetReferenceA1.ToString, "0")
                                End If
                            End If

                        Case 9 + NewSectionColno

                            If sheet.Cells(iRow, iCol).FillColor.ToKnownColor.ToString.ToUpper = "RED" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                            End If


                            ' A blank rate becomes "0.0000" before CheckRateAmount runs, so the
                            ' numeric tests below always see text.
                            If sheet.Cells(iRow, iCol).DisplayText = "" Then
                                sheet.Cells(iRow, iCol).SetValue("0.0000")
                            End If
                            CheckRateAmount(iRow, iCol)

                            Dim dlTotalAmount As Double = Val(sheet.Cells(iRow, 11 + NewSectionColno).DisplayText.ToString)
                            Dim strSection As String = DBNullToStr(sheet.Cells(iRow, 0).DisplayText)
                            Dim strCategory As String = ""
                            Dim Section206 As String = DBNullToStr(sheet.Cells(iRow, 9 + NewSectionColno).DisplayText)

                            ' Column 29 plus offset and column 31 plus offset act as exemptions: a
                            ' "YES" in the first or a "NO" in the second lifts some of the
                            ' minimum-rate tests below.
                            Dim strIs206AB As String = DBNullToStr(sheet.Cells(iRow, 29 + NewSectionColno).DisplayText).Trim().ToUpper
                            Dim strIndiaDeductee As String = DBNullToStr(sheet.Cells(iRow, 31 + NewSectionColno).DisplayText).Trim().ToUpper
                            Dim strClass As String = UCase(DBNullToStr(sheet.Cells(iRow, 20 + NewSectionColno).DisplayText))
                            Dim strStatus As String = UCase(DBNullToStr(sheet.Cells(iRow, 2 + NewSectionColno).DisplayText))

                            ' From AccYear 2017, rows with a placeholder PAN need a minimum rate
                            ' by section: P at least 5, Q or O at least 10, R at least 1, any
                            ' other section at least 5. The R limit and the other-section limit
                            ' apply unless an exemption is set. Example: section Q with rate 7
                            ' gives "Invalid Rate".
                            If AccYear > 2016 Then
                                If (strStatus = "PANNOTAVBL" Or strStatus = "PANINVALID" Or strStatus = "PANAPPLIED") Then
                                    If strSection.Trim().ToUpper = "P" Then
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 5 Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf strSection.Trim().ToUpper = "Q" Or strSection.Trim().ToUpper = "O" Then
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 10 Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf strSection.Trim().ToUpper = "R" And strIs206AB <> "YES" And strIndiaDeductee <> "NO" Then
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 1 Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    Else
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 5 And strIs206AB <> "YES" And strIndiaDeductee <> "NO" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If

                                    ' For section R the limit also depends on the payment date.
                                    ' Before 01/04/2021 a rate above 1 is an error; from that date
                                    ' a rate below 1 is an error unless exempt. A rate of exactly
                                    ' 1 passes in both periods.
                                    If strSection.Trim().ToUpper = "R" Then
                                        If CDate(Trim(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2021") Then
                                            If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) > 1 Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        Else
                                            If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 1 And strIs206AB <> "YES" And strIndiaDeductee <> "NO" Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        End If

                                    End If

                                    ' Sections other than P, Q, O and R meet the minimum of 5
                                    ' again here, this time without the exemptions. So such a row
                                    ' with an exemption and rate 3 gets one "Invalid Rate" entry,
                                    ' and without an exemption it gets two.
                                    If strSection.Trim().ToUpper <> "P" And strSection.Trim().ToUpper <> "Q" And strSection.Trim().ToUpper <> "O" And strSection.Trim().ToUpper <> "R" Then
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 5 Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If

                                ElseIf AccYear >= 2021 Then
                                    Dim dHigherRate As Double = GetHigherTCSRate27EQ(sheet.Cells(iRow, 0).DisplayText.Trim)
                                    If dHigherRate < 5 Then
                                        dHigherRate = 5
                                    End If
                                    If CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText)) >= CDate("01/07/2021") And strClass.ToUpper = "I" Then
                                        If Val(sheet.Cells(iRow, iCol).DisplayText.Trim()) < dHigherRate Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Higher deduction rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                            End If
                            ' A zero rate with a positive value in column 12 plus offset is an
                            ' error in every year.
                            If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 And Val(sheet.Cells(iRow, 12 + NewSectionColno).DisplayText.ToString) > 0 Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If

                        Case 10 + NewSectionColno
                            ' Column 10 plus offset is emptied on every run, whatever it held.
                            sheet.Cells(iRow, iCol).SetValue("")

                        Case 11 + NewSectionColno
                            ' Tax amount. A blank becomes "0.00" and CheckAmount runs. The value
                            ' goes into DT before the decimal test, so a flagged value is still
                            ' stored.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).SetValue("0.00")
                            End If
                            CheckAmount(iRow, iCol)
                            adr("TDS") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)




                            ' InStr gives the 1-based position of the point. "12.345" has length 6
                            ' with the point at 3, and 6 - 2 = 4 > 3, so more than two decimals is
                            ' an error. "12.34" gives 5 - 2 = 3, which passes. Of the decimal
                            ' tests in this method, only this one raises TotalError.
                            If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                If (Len(sheet.Cells(iRow, iCol).DisplayText.ToString)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid TDS", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                            End If
                        Case 12 + NewSectionColno
                            ' Same default, CheckAmount and two-decimal test as the tax column,
                            ' but the value is stored in DT after the test.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).SetValue("0.00")
                            End If
                            CheckAmount(iRow, iCol)
                            If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                If (Len(sheet.Cells(iRow, iCol).DisplayText.ToString)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Surcharge", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            adr("Surcharge") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                        Case 13 + NewSectionColno
                            ' Cess follows the surcharge pattern: blank becomes "0.00", then
                            ' CheckAmount, the decimal test and storage in DT.
                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).SetValue("0.00")
                            End If
                            CheckAmount(iRow, iCol)
                            If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                If (Len(sheet.Cells(iRow, iCol).DisplayText.ToString)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Education Cess", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            adr("EducationCess") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                        Case 14 + NewSectionColno

                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).SetValue("0.00")
                            End If

                            sheet.Cells(iRow, iCol).FillColor = Color.White
                            ' The total is recomputed from columns 11, 12 and 13 plus offset and
                            ' overwrites whatever was typed, including the blank default just set;
                            ' for example, 100, 0 and 4 give 104.
                            sheet.Cells(iRow, iCol).SetValue(DBNullTodecimal(sheet.Cells(iRow, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 12 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 13 + NewSectionColno).DisplayText))
                            ' The total is added to dlTotalAmountofPayment before CheckAmount and
                            ' the tests below, so a flagged total still counts. A zero total with
                            ' a positive rate is an error.
                            dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells(iRow, iCol).DisplayText.ToString)
                            CheckAmount(iRow, iCol)
                            If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 And Val(sheet.Cells(iRow, 9 + NewSectionColno).DisplayText.ToString) > 0 Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If
                            If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                If (Len(sheet.Cells(iRow, iCol).DisplayText.ToString)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            adr("TotalTaxDeducted") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                        Case 15 + NewSectionColno
                            Dim lAmount As Double = 0
                            lAmount = Val(sheet.Cells(iRow, 11 + NewSectionColno).DisplayText.ToString)
                            ' Tax collection date. It is cleared when the rate or the amount is
                            ' zero. If the rate is zero but the amount is positive, the clearing
                            ' makes the next test report a missing date and raise TotalError.
                            If Val(sheet.Cells(iRow, 9 + NewSectionColno).DisplayText.ToString) = 0 Or lAmount = 0 Then
                                sheet.Cells(iRow, iCol).SetValue("")
                            End If
                            If lAmount > 0 And sheet.Cells(iRow, iCol).DisplayText.ToString = "" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                TotalError = TotalError + 1
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            ElseIf Val(sheet.Cells(iRow, iCol).DisplayText.ToString) = 0 Then
                                sheet.Cells(iRow, iCol).SetValue("")
                            ElseIf Val(sheet.Cells(iRow, 9 + NewSectionColno).DisplayText.ToString) = 0 Then
                                sheet.Cells(iRow, iCol).SetValue("")
                            Else
                                CheckQuarterDate(iRow, iCol)
                            End If
                            ' CheckRateAmountNill runs for the row after every branch above, once
                            ' the date column has its final value.
                            CheckRateAmountNill(iRow)

                        Case 16 + NewSectionColno
                            sheet.Cells(iRow, iCol).FillColor = Color.White

                            If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                ' Deposited total. After the blank default and CheckAmount it is
                                ' overwritten with the same sum of columns 11, 12 and 13 plus
                                ' offset that the deducted total used. checkDepositAmtValidation
                                ' and the decimal test then run on that value.
                                sheet.Cells(iRow, iCol).SetValue("0.00")
                            End If


                            CheckAmount(iRow, iCol)
                            sheet.Cells(iRow, iCol).SetValue(DBNullTodecimal(sheet.Cells(iRow, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 12 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 13 + NewSectionColno).DisplayText))
                            checkDepositAmtValidation(iRow, iCol)

                            If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                If (Len(sheet.Cells(iRow, iCol).DisplayText.ToString)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            adr("TotalTaxDeposited") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                        Case 17 + NewSectionColno
                            sheet.Cells(iRow, iCol).FillColor = Color.White
                            ' checkBankCode decides the colour of this cell after it is reset to
                            ' white.
                            checkBankCode(iRow, iCol)

                        ' Column 18 plus offset is only repainted white by the loop.
                        Case 18 + NewSectionColno

                        Case 19 + NewSectionColno
                            sheet.Cells(iRow, iCol).FillColor = Color.White
                            ' Challan serial. SetZeroForNillChallan runs first. Then three
                            ' separate tests can each add an entry: IsChallanNoAvailable returning
                            ' False, a zero serial with a positive rate, and a blank serial with a
                            ' positive deposited total.
                            SetZeroForNillChallan(iRow, iCol)
                            If IsChallanNoAvailable(iRow, iCol) = False Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If

                            If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 And Val(sheet.Cells(iRow, 9 + NewSectionColno).DisplayText.ToString) > 0 Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If
                            If Val(sheet.Cells(iRow, 16 + NewSectionColno).DisplayText) > 0 And DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                            End If
                            ' The serial is stored in DT as its numeric reading through Val, so a
                            ' blank serial is stored as "0".
                            adr("ChallanNo") = Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))

                        Case 20 + NewSectionColno

                            ' Reason for lower or higher collection. CurrentVal is a shared field
                            ' that later column cases of the same row reassign. The PAN column was
                            ' upper-cased earlier in this row, so the placeholder comparisons
                            ' match whatever case was typed.
                            If sheet.Cells(iRow, iCol).FillColor.ToKnownColor.ToString.ToUpper = "RED" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                            End If

                            Dim strBenOwner As String = UCase(DBNullToStr(sheet.Cells(iRow, 30 + NewSectionColno).DisplayText))
                            If iRow = 3 Then
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                            End If
                            ' The tax amount is converted to Integer, so small values round down;
                            ' 0.4 becomes 0 and counts as no tax in the tests below.
                            Dim intValue As Integer = Val(sheet.Cells(iRow, 11 + NewSectionColno).DisplayText)
                            Dim strSectionCode As String = DBNullToStr(sheet.Cells(iRow, 0).DisplayText)
                            strPAN = DBNullToStr(sheet.Cells(iRow, 2 + NewSectionColno).DisplayText)

                            CurrentVal = UCase(DBNullToStr(sheet.Cells(iRow, 20 + NewSectionColno).DisplayText))
                            ' From 2026 the code in column 2, not shifted by the offset, is
                            ' matched against the reason. Placeholder PANs need "C", and any other
                            ' value, blank included, is flagged.
                            If AccYear >= 2026 Then

                                Dim strNewActCode As String = ""
                                Dim Sectioncode As String = ""


                                strNewActCode = sheet.Cells(iRow, 2).DisplayText
                                If strPAN = "PANNOTAVBL" Or strPAN = "PANINVALID" Or strPAN = "PANAPPLIED" Then
                                    If CurrentVal <> "C" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    ElseIf CurrentVal = "" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                Else
                                    ' For a real PAN the code is compared as text: A or C need a
                                    ' code from 1068 to 1092, B from 1068 to 1074, F from 1086 to
                                    ' 1089, K or Y 1086 or 1087, and Z from 1075 to 1085. Any
                                    ' other reason, or a blank, passes without a check here.
                                    If CurrentVal = "A" Or CurrentVal = "C" Then
                                        If Not (strNewActCode = "1068" Or strNewActCode = "1069" Or strNewActCode = "1070" Or strNewActCode = "1071" Or strNewActCode = "1072" Or strNewActCode = "1073" Or strNewActCode = "1074" Or strNewActCode = "1075" Or strNewActCode = "1076" Or strNewActCode = "1077" Or strNewActCode = "1078" Or strNewActCode = "1079" Or strNewActCode = "1080" Or strNewActCode = "1081" Or strNewActCode = "1082" Or strNewActCode = "1083" Or strNewActCode = "1084" Or strNewActCode = "1085" Or strNewActCode = "1086" Or strNewActCode = "1087" Or strNewActCode = "1088" Or strNewActCode = "1089" Or strNewActCode = "1090" Or strNewActCode = "1091" Or strNewActCode = "1092") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "B" Then
                                        If Not (strNewActCode = "1068" Or strNewActCode = "1069" Or strNewActCode = "1070" Or strNewActCode = "1071" Or strNewActCode = "1072" Or strNewActCode = "1073" Or strNewActCode = "1074") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "F" Then
                                        If Not (strNewActCode = "1086" Or strNewActCode = "1087" Or strNewActCode = "1088" Or strNewActCode = "1089") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf CurrentVal = "K" Or CurrentVal = "Y" Then
                                        If Not (strNewActCode = "1086" Or strNewActCode = "1087") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If

                                    ElseIf CurrentVal = "Z" Then
                                        If Not (strNewActCode = "1075" Or strNewActCode = "1076" Or strNewActCode = "1077" Or strNewActCode = "1078" Or strNewActCode = "1079" Or strNewActCode = "1080" Or strNewActCode = "1081" Or strNewActCode = "1082" Or strNewActCode = "1083" Or strNewActCode = "1084" Or strNewActCode = "1085") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If

                                    End If

                                End If


                            Else

                                ' Before 2026, "C" is accepted only with a placeholder PAN and
                                ' AccYear after 2016. With a real PAN it is an error, and with a
                                ' placeholder in 2016 or earlier it is left unchecked.
                                If CurrentVal = "C" Then
                                    If strPAN = "PANNOTAVBL" Or strPAN = "PANINVALID" Or strPAN = "PANAPPLIED" Then
                                        If AccYear > 2016 Then
                                            If CurrentVal = "C" Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                            ElseIf CurrentVal = "" Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            Else
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    Else
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                ElseIf CurrentVal <> "" Then
                                    If strBenOwner.ToUpper = "NO" And CurrentVal = "I" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    ElseIf CurrentVal <> "A" And CurrentVal <> "I" And strSectionCode.Trim().ToUpper <> "R" And intValue > 0 Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                    If strSectionCode.Trim().ToUpper = "O" Or strSectionCode.Trim().ToUpper = "P" Or strSectionCode.Trim().ToUpper = "Q" Then
                                        If Not (CurrentVal = "D" Or CurrentVal = "E" Or CurrentVal = "F" Or CurrentVal = "C") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf strSectionCode.Trim().ToUpper = "R" Then
                                        If Val(sheet.Cells(iRow, 6 + NewSectionColno).DisplayText) > 5000000 And intValue = 0 Then
                                            If Not (CurrentVal = "G" Or CurrentVal = "H") Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf CurrentVal = "J" And CDate(Trim(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/10/2024") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "F" Or CurrentVal = "G" Or CurrentVal = "H" Or CurrentVal = "I") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                ' This section R test runs whatever the reason, blank included,
                                ' with a lower limit: a payment over 500,000 with zero tax needs G
                                ' or H. Example: payment 600,000, tax 0 and a blank reason give an
                                ' error. A non-blank reason other than G or H over 5,000,000 gets
                                ' a second entry from the test above.
                                If strSectionCode.Trim().ToUpper = "R" Then
                                    If Val(sheet.Cells(iRow, 6 + NewSectionColno).DisplayText) > 500000 And intValue = 0 Then
                                        If Not (CurrentVal = "G" Or CurrentVal = "H") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                                ' A blank in column 13 plus offset was replaced by "0.00" earlier
                                ' in this row, so this test normally runs. With a blank reason,
                                ' section and rate go to CheckNewTDSRate27EQ for payments from
                                ' 14/05/2020 up to 31/03/2021, and to
                                ' CheckNewTDSRate27EQBefore14May20 for all other dates. A False
                                ' result is an error.
                                If sheet.Cells(iRow, 13 + NewSectionColno).DisplayText.ToString <> "" Then
                                    If CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText)) < CDate("01/04/2021") Then
                                        If CheckNewTDSRate27EQ(sheet.Cells(iRow, 0).DisplayText.ToString, sheet.Cells(iRow, 9 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    Else
                                        If CheckNewTDSRate27EQBefore14May20(sheet.Cells(iRow, 0).DisplayText.ToString, sheet.Cells(iRow, 9 + NewSectionColno).DisplayText.ToString, AccYear) = False And CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                            End If

                        ' Columns 21 to 35 plus offset share one case. Red is cleared first, and
                        ' the If chain below picks the column. Columns 22 to 28 and 35 plus offset
                        ' have no branch and get no further check.
                        Case 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, 25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, 29 + NewSectionColno, 30 + NewSectionColno, 31 + NewSectionColno, 32 + NewSectionColno, 33 + NewSectionColno, 34 + NewSectionColno, 35 + NewSectionColno
                            If sheet.Cells(iRow, iCol).FillColor.ToKnownColor.ToString.ToUpper = "RED" Then
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                            End If

                            If iCol = 21 + NewSectionColno Then

                                ' Certificate column: from AccYear 2013, reason "A" requires it
                                ' and reason "B" empties it.
                                If AccYear > 2012 Then
                                    If UCase(DBNullToStr(sheet.Cells(iRow, 20 + NewSectionColno).DisplayText)) = "A" Then

                                        If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf UCase(DBNullToStr(sheet.Cells(iRow, 20 + NewSectionColno).DisplayText)) = "B" Then
                                        sheet.Cells(iRow, iCol).SetValue("")
                                    End If

                                End If
                            ElseIf iCol = 29 + NewSectionColno Then
                                strPAN = DBNullToStr(sheet.Cells(iRow, 2 + NewSectionColno).DisplayText)
                                CurrentVal = UCase(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))
                                ' From 2017, placeholder PANs need this column filled. The value
                                ' is not restricted: YES or NO are repainted white, and other text
                                ' stays without an error.
                                If AccYear >= 2017 Then
                                    If UCase(strPAN) = "PANNOTAVBL" Or UCase(strPAN) = "PANINVALID" Or UCase(strPAN) = "PANAPPLIED" Then
                                        If CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Whether Collectee is Non -Resident", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        ElseIf UCase(CurrentVal) = "YES" Or UCase(CurrentVal) = "NO" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            ElseIf iCol = 30 + NewSectionColno Then
                                Dim strVal1 As String = ""
                                ' Column 30 plus offset is required when column 29 plus offset
                                ' reads exactly "YES". That text is not upper-cased here, so "yes"
                                ' does not trigger the rule.
                                If AccYear >= 2017 Then
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells(iRow, 30 + NewSectionColno).DisplayText))
                                    strVal1 = DBNullToStr(sheet.Cells(iRow, 29 + NewSectionColno).DisplayText)
                                    If strVal1 = "YES" Then
                                        If CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Permanent Establishment in India", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        Else
                                            sheet.Cells(iRow, iCol).FillColor = Color.White
                                        End If
                                    End If
                                End If
                            ElseIf iCol = 31 + NewSectionColno Then
                                ' For payments from 01/10/2020 with reason F or G, this column
                                ' must read YES or NO in any letter case.
                                If CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText)) >= CDate("01/10/2020") Then
                                    Dim Sectioncode As String = UCase(DBNullToStr(sheet.Cells(iRow, 20 + NewSectionColno).DisplayText))
                                    If Sectioncode = "F" Or Sectioncode = "G" Then
                                        If sheet.Cells(iRow, iCol).DisplayText.Trim().ToUpper <> "YES" And sheet.Cells(iRow, iCol).DisplayText.Trim().ToUpper <> "NO" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid whether TDS Deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            ElseIf iCol = 32 + NewSectionColno Then
                                ' Challan number for the flag in column 31 plus offset. Any
                                ' non-blank value must be numeric. From 01/10/2020, "YES" needs a
                                ' value of at most 5 characters and "NO" needs it blank.
                                If sheet.Cells(iRow, 32 + NewSectionColno).DisplayText <> "" Then
                                    If IsNumeric(sheet.Cells(iRow, 32 + NewSectionColno).DisplayText) = False Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                If CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText)) >= CDate("01/10/2020") Then
                                    If sheet.Cells(iRow, 31 + NewSectionColno).DisplayText.Trim().ToUpper = "YES" And sheet.Cells(iRow, iCol).DisplayText = "" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    ElseIf sheet.Cells(iRow, 31 + NewSectionColno).DisplayText.Trim().ToUpper = "YES" And sheet.Cells(iRow, iCol).DisplayText.Trim().Length > 5 Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                    If sheet.Cells(iRow, 31 + NewSectionColno).DisplayText.Trim().ToUpper = "NO" And sheet.Cells(iRow, iCol).DisplayText.Trim().Length > 0 Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If


                                End If
                            ElseIf iCol = 33 + NewSectionColno Then
                                ' Payment date for the same flag, from 01/10/2020: required with
                                ' "YES" and forbidden with "NO". Its format is not checked here.
                                If CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText)) >= CDate("01/10/2020") Then
                                    If sheet.Cells(iRow, 31 + NewSectionColno).DisplayText.Trim().ToUpper = "YES" And sheet.Cells(iRow, iCol).DisplayText = "" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date of payment", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                    If sheet.Cells(iRow, 31 + NewSectionColno).DisplayText.Trim().ToUpper = "NO" And sheet.Cells(iRow, iCol).DisplayText <> "" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date of payment", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            ElseIf iCol = 34 + NewSectionColno AndAlso Year(CDate(DBNullToStr(sheet.Cells(iRow, 7 + NewSectionColno).DisplayText))) >= 2023 Then
                                If sheet.Cells(iRow, iCol).DisplayText = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList(strSheetname, iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Whether deductee opting out of taxation regime u/s 115BAC (1A)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                            End If

                    End Select
                    Next

                    ' iDeducteeInfo, reset at the start, counts rows that went through all 38
                    ' columns.
                    iDeducteeInfo = iDeducteeInfo + 1

                    DT.Rows.Add(adr)
                Next

                ' Row cntDeductee + 1 is the first row after the counted block. Zero values in its
                ' deducted and deposited total columns are blanked; text with no leading number
                ' also reads as 0 through Val and is blanked too.
                If Val(Trim(sheet.Cells(cntDeductee + 1, 14 + NewSectionColno).DisplayText.ToString)) = 0 Then
                    sheet.Cells(cntDeductee + 1, 14 + NewSectionColno).SetValue("")

                End If

                If Val(Trim(sheet.Cells(cntDeductee + 1, 16 + NewSectionColno).DisplayText.ToString)) = 0 Then
                    sheet.Cells(cntDeductee + 1, 16 + NewSectionColno).SetValue("")

                End If

                ' EndUpdate releases the updates batched since BeginUpdate, so the sheet shows all
                ' colour and value changes at once.
                workbook.EndUpdate()
                ' When dlTotalNoDeductee is still 0 but row 2 holds section, name and PAN, it is
                ' set to 1. This fits a blank row 1: the count stops there with cntDeductee 0, so
                ' row 2 is never validated yet is counted here.
                If dlTotalNoDeductee = 0 And Trim(sheet.Cells(2, 0).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 4 + NewSectionColno).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 2 + NewSectionColno).DisplayText.ToString) <> "" Then
                    dlTotalNoDeductee = 1
                End If
                FinishWaiting()
                CreateLog("ValidateDeductee Checking.. End", "Excel 27EQ", "ValidateDeductee")
            End If
        Catch ex As Exception
            ' iRow and iCol are declared before Try, so they still hold the failing position. The
            ' message gives that row and column 1-based, with the row's name and PAN. Rows after
            ' the failing one are not validated.
            CreateLog(ex, "Excel 27EQ", "ValidateDeductee27EQ")
            FinishWaiting()
            MsgBox("Error in Collectee Details" & " - Row No:" & iRow + 1 & ",column no : " & iCol + 1 & ", Collectee name: " & Trim$(sheet.Cells(iRow, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim$(sheet.Cells(iRow, 2 + NewSectionColno).DisplayText) & "  , Error Type : " & ex.Message)
        End Try
    End Sub

End Class
