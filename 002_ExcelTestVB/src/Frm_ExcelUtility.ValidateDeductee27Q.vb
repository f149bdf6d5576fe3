Imports DevExpress.XtraSpreadsheet.Commands

Imports unvell.ReoGrid
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Formula
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.Graphics
Imports unvell.ReoGrid.Rendering
Imports unvell.ReoGrid.Actions
Imports System.IO
Imports WebtelPostActivity
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Express

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates every deductee row of the Form 27Q workbook in one pass. Each checked cell is
    ''' reset to white and turned red when a rule fails, and a matching entry goes to
    ''' AddErrorInList. The method first picks the old or new deductee layout from AccYear,
    ''' loads the challan serial numbers, counts the data rows and may stop early on the
    ''' subscription limit. It then walks rows from index 2 and columns 0 to 44 in order, so
    ''' later columns read values that earlier columns of the same row have already normalised
    ''' or recomputed. Per-row tax figures go into DT, and running totals and counters are left
    ''' in form-level fields.
    ''' </summary>
    Private Sub ValidateDeductee27Q()
        ' Reset on every run; nothing else in this method reads or changes it.
        tmpExptDeducteeSrNo = 0
        ' strDeducteeAddress and strRemittanceValue are filled while the remittance column is checked. They are read
        ' again by later columns of the same row (address, email, contact, TIN), so they carry
        ' state across columns rather than serving as per-cell scratch values.
        Dim strDeducteeAddress As String = ""
        Dim strRemittanceValue As String = ""
        ' strEndDate is declared outside the row loop. Once any row with a tax-deduction date
        ' sets it to 31 March of the year after AccYear, it stays set for every later row of
        ' the run.
        Dim strEndDate As String = ""
        Dim finyrno As Double = 0
        Dim r As Integer = 0
        Dim c As Integer = 0
        ' PanRef holds the PAN text of the current row. It is assigned when the reason column
        ' and the remittance column are reached. The address, email, contact and TIN columns
        ' that follow in the same row rely on that earlier assignment.
        Dim PanRef As String = ""
        Dim IsUpdateBegun As Boolean = False

        Try
            ' TotalError, dlDeducteeTotal and dlTotalAmountofPayment are form-level
            ' accumulators. Clearing them here keeps a second run from adding onto the figures
            ' of the first.
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0

            ' iDeducteeInfo counts the rows the main loop has finished. It feeds the progress
            ' text and is raised once per row, after all of that row's columns are checked.
            iDeducteeInfo = 0
            sheet = workbook.Worksheets("Deductee Details")

            ' From AccYear 2026 the deductee data comes from a different sheet in which most
            ' fields sit two columns further right. Every field index below is written as a
            ' fixed number plus NewSectionColno, so one Select Case reaches the same field in
            ' both layouts. For example, the PAN field is column 2 in the old sheet and column
            ' 4 in the new one.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2
                ' strSheetname is passed to every error entry, so each listed error names the
                ' sheet that was actually checked.
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If

            ' BeginUpdate batches the many fill-colour and value changes below so the
            ' spreadsheet control does not redraw after each one. The EndUpdate after the row
            ' loop releases the batch, or the Finally on any other way out.
            workbook.BeginUpdate()
            IsUpdateBegun = True

            ' The challan sheet has the same name in both layouts, so it is looked up once,
            ' outside the layout choice.
            sheetChallan = workbook.Worksheets("Challan Details")

            Dim dri As Integer
            ' The bound only caps the scan. Reading stops earlier whenever a challan row with
            ' a blank column 0 is met.
            dri = sheetChallan.GetDataRange.BottomRowIndex + 100
            ' ChallanNoList is rebuilt from scratch on every run. Its key is the challan
            ' sheet's row index, so two rows with the same serial value do not collide.
            ChallanNoList = New Dictionary(Of String, Integer)

            ' Challan data starts at row index 3, and the rows above it are skipped as
            ' headers.
            For rr As Integer = 3 To dri
                If sheetChallan.Cells.Item(rr, 0).DisplayText = "" Then Exit For
                ' Val turns non-numeric serial text into 0 instead of raising an error.
                ChallanNoList.Add(rr, Val(sheetChallan.Cells.Item(rr, 0).DisplayText))
            Next

            Dim dataranges As DevExpress.Spreadsheet.Range = Nothing
            ' dri is reused here as the data-row counter: it is zeroed and then raised once
            ' for each deductee row from index 2 until the end marker.
            dataranges = sheet.GetDataRange()
            dri = 0
            For r = 2 To dataranges.BottomRowIndex

                ' A row ends the data when both the section (column 0) and the deductee name
                ' are blank; one filled cell keeps the row counted. The first such row gets
                ' End of Data in cyan in column 1, which shows on the sheet where counting
                ' stopped. With rows 2, 3 and 4 filled and row 5 blank, dri ends at 3.
                If Trim(sheet.Cells.Item(r, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText.ToString()) = "" Then
                    sheet.Cells.Item(r, 1).SetValue("End of Data")
                    sheet.Cells.Item(r, 1).FillColor = Color.Cyan
                    Exit For
                End If

                dri = dri + 1
            Next
            ' dlTotalNoDeductee and TotalDeducteeCount both hold the row count just found.
            dlTotalNoDeductee = dri

            TotalDeducteeCount = dlTotalNoDeductee
            ' Files above 50,000 deductees need a premium check. The first line of
            ' FilePrem.enc under Settings is converted to Boolean. When the file is absent or
            ' its line reads false, PostDeducteeDetails decides, given the assessee name, the
            ' last character of nQuarter, FormName and the count. Only a non-premium file
            ' above 100,000 stops here. For example, 75,000 rows continue either way, while
            ' 120,000 rows without premium end the method with a message.
            If TotalDeducteeCount > 50000 Then
                Dim ispre As Boolean = False
                If File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                    Dim objReader As New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                    ispre = (objReader.ReadLine())
                End If
                If ispre = False Then
                    ispre = PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If

                ' IsPremiumClient is assigned only when the count passes 50,000, so a smaller
                ' file leaves its earlier value in place.
                IsPremiumClient = ispre

                If ispre = False Then

                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        Return
                    End If
                End If
            End If

            ' After this step dri is one more than the number of data rows. Because data
            ' starts at index 2, that makes it the last data-row index: three rows at 2, 3 and
            ' 4 give dri = 4, and the main loop runs r = 2 To 4.
            dri = dri + 1

            ' IsDeducteeExcess1Lakh is only cleared here; no path in this method sets it True.
            IsDeducteeExcess1Lakh = False

            ' When row index 3 has an empty column 1 while row index 4 has a value there, row
            ' 3 is treated as a stray row. Columns 1 to 5 are painted red, Delete This Row is
            ' written into column 1, and the method stops without checking any deductee.
            If Trim(sheet.Cells.Item(3, 1).DisplayText.ToString()) = "" And Trim(sheet.Cells.Item(4, 1).DisplayText.ToString()) <> "" Then
                sheet.Cells.Item(3, 1).Value = "Delete This Row"
                For ii As Integer = 1 To 5
                    sheet.Cells.Item(3, ii).FillColor = Color.Red
                Next
                Exit Sub
            End If

            ' The start and end log entries bracket only the per-row checks. The early exits
            ' above and the Catch path write no end entry.
            CreateLog("ValidateDeductee Checking.. start", "Excel 27Q", "ValidateDeductee")

            ' DT holds one row per deductee with that row's tax figures, and it is recreated
            ' on every run. dri is at least 1 here, so the table always exists before the loop
            ' uses it. NoOfDeductee, InterestAmount and OtherAmount are never filled in this
            ' method.
            If dri > 0 Then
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

            ' remarkblank records that a formula cell has already been reported. Every formula
            ' check below requires it to be False and then sets it True. It is declared
            ' outside the row loop, so after the first formula cell is reported, later formula
            ' cells in the run get neither the message box nor an error entry.
            Dim remarkblank As Boolean
            remarkblank = False
            ' Rows run from index 2, the first row below the two header rows, to dri, the last
            ' data row worked out above.
            For r = 2 To dri

                ' dtDeductee is filled column by column and is appended to DT only after every
                ' column of the row has been checked. ck and ct are per-row scratch values
                ' read by the deduction-date and reason columns.
                Dim dtDeductee As DataRow = DT.NewRow()
                Dim ck As Double = 0
                Dim ct As Double = 0

                ' A second stop test guards the pass. A row whose columns 0, 4 and 6 are all
                ' blank ends the loop before it is counted or added to DT.
                If Trim(sheet.Cells.Item(r, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells.Item(r, 6).DisplayText.ToString()) = "" And Trim(sheet.Cells.Item(r, 4).DisplayText.ToString()) = "" Then
                    Exit For
                Else
                    ' The progress text shows dri - 1 as the total, which equals the data-row
                    ' count, and iDeducteeInfo as the rows already done. On the first of three
                    ' rows it reads Total Row Is:3 Current Row Is:0.
                    StartWaiting("Verifing Deductee - Total Row Is:" & dri - 1 & " Current Row Is:" & iDeducteeInfo)

                    ' Columns are visited strictly left to right, and the order matters. The
                    ' section and PAN are normalised to trimmed upper case before later
                    ' columns compare them. The tax totals are recomputed before the challan
                    ' column reads them.
                    For c = 0 To 44

                        Select Case c

                            Case 0

                                ' Each checked column first resets its fill to white, so a
                                ' cell corrected since the last run loses its old red mark. A
                                ' failing rule then paints it red again.
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                ' A blank section is reported directly; otherwise
                                ' CheckSectionDeductee27Q judges the section for this row.
                                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then
                                    sheet.Cells.Item(r, c).FillColor = System.Drawing.Color.Red

                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Section.", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                Else

                                    CheckSectionDeductee27Q(r, c)

                                End If

                                ' The section is written back as trimmed upper case after its
                                ' check. Every later column of the row compares it with codes
                                ' such as 194N, 194NF or 196D in that form.
                                sheet.Cells.Item(r, c).SetValue(Trim(sheet.Cells.Item(r, c).DisplayText.ToString()).ToUpper)
                            Case 1

                                ' From AccYear 2026, GetNewSection2025_Form27Q checks column 1
                                ' against the section in column 0. The error text takes its
                                ' label from the header in row 0. The status field then sits
                                ' at column 1 + NewSectionColno.
                                If CDbl(AccYear) >= 2026 Then

                                    Dim isValid As Boolean = GetNewSection2025_Form27Q(r, sheet.Cells.Item(r, 0).DisplayText)
                                    If (isValid = False) Then
                                        sheet.Cells.Item(r, c).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid " & sheet.Cells.Item(0, c).DisplayText.ToString(), sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If

                                    ' The PAN is upper-cased on reading because the PAN column
                                    ' itself is normalised only later in the pass.
                                    Dim strPAN As String = UCase(DBNullToStr(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText))
                                    Dim rstatus As String
                                    ' For the three PAN placeholder values the status is fixed
                                    ' at 10 and written only into a blank status cell, so a
                                    ' typed status is kept. For a real PAN, CheckPartyStatus
                                    ' gets the row, the status column and the PAN. Its result
                                    ' replaces the cell unless it is Invalid or empty.
                                    If strPAN = "PANNOTAVBL" Or strPAN = "PANAPPLIED" Or strPAN = "PANINVALID" Then

                                        rstatus = "10"
                                        If DBNullToStr(sheet.Cells.Item(r, 1 + NewSectionColno).DisplayText).Trim() = "" Then
                                            sheet.Cells.Item(r, 1 + NewSectionColno).Value = rstatus
                                        End If

                                    Else
                                        rstatus = CheckPartyStatus(r, 3, strPAN)
                                        If rstatus <> "Invalid" And rstatus <> "" Then
                                            sheet.Cells.Item(r, 1 + NewSectionColno).Value = rstatus

                                        End If
                                    End If

                                Else

                                    ' For AccYear 2023 to 2025 the same status rule is applied
                                    ' to column 1, where the old layout keeps the status.
                                    ' Earlier years use CheckDeducteeCode instead.
                                    If CDbl(AccYear) >= 2023 Then
                                        Dim strPAN As String = UCase(DBNullToStr(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText))
                                        Dim rstatus As String
                                        If strPAN = "PANNOTAVBL" Or strPAN = "PANAPPLIED" Or strPAN = "PANINVALID" Then

                                            rstatus = "10"
                                            If DBNullToStr(sheet.Cells.Item(r, c).DisplayText).Trim() = "" Then
                                                sheet.Cells.Item(r, c).Value = rstatus
                                            End If

                                        Else
                                            rstatus = CheckPartyStatus(r, c, strPAN)
                                            If rstatus <> "Invalid" And rstatus <> "" Then
                                                sheet.Cells.Item(r, c).Value = rstatus

                                            End If
                                        End If

                                    Else
                                        CheckDeducteeCode(r, c)
                                    End If
                                End If
                            ' PAN column. A value longer than 10 characters is reported, and
                            ' IsValidPAN runs as well, so one over-long PAN can produce two
                            ' entries.
                            Case 2 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White

                                If Len(UCase(sheet.Cells.Item(r, c).DisplayText)) > 10 Then
                                    sheet.Cells.Item(r, c).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid PAN - PAN is more than 10 digit", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If

                                ' IsValidPAN receives the upper-cased text, so a lower-case
                                ' PAN is judged in the form it is saved in just below.
                                If IsValidPAN(UCase(DBNullToStr(sheet.Cells.Item(r, c).DisplayText))) = False Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid PAN", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If

                                ' The PAN is stored back as trimmed upper case. The reason and
                                ' remittance columns later compare PanRef with PANNOTAVBL,
                                ' PANINVALID and PANAPPLIED without upper-casing it, and they
                                ' rely on this step.
                                sheet.Cells.Item(r, c).SetValue(Trim(sheet.Cells.Item(r, c).DisplayText.ToString()).ToUpper)

                            Case 3 + NewSectionColno

                                ' The PAN reference is only length-checked: more than 10
                                ' characters is reported, and a blank value passes.
                                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText).Length > 10 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid PAN Ref", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                            Case 4 + NewSectionColno
                                ' The deductee name must not be blank. Its formula check is
                                ' the pattern most columns share: a cell whose formula text
                                ' begins with = triggers a message box with the row, column,
                                ' name and PAN, and is then painted red and listed.
                                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Deductee Name", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ", Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Deductee Name, Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                            Case 5 + NewSectionColno
                                ' For the payment amount, a blank cell is reported here.
                                ' Because Val of a blank is 0, the zero test below reports it
                                ' a second time.
                                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount of payment/ credit", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                                ' Only non-negative amounts are added to dlDeducteeTotal. A
                                ' negative amount is left out of the total, and since its Val
                                ' is not 0, this column does not flag it either.
                                If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) >= 0 Then
                                    dlDeducteeTotal = dlDeducteeTotal + DBNullTodouble(sheet.Cells.Item(r, c).DisplayText)
                                End If
                                If Val(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)) = 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount of payment/ credit", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                                ' This formula check runs after the amount tests, so one
                                ' formula cell can carry both a zero-amount entry and a
                                ' formula entry.
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True

                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount of payment/ credit , Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                            Case (6 + NewSectionColno)
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                ' The payment date must be present and pass IsValidDate. Later
                                ' columns convert this cell with CDate, and a value CDate
                                ' cannot read ends the whole run through the Catch block.
                                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Date on which amount paid / credited", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                ElseIf IsValidDate(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)) = False Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Date on which amount paid / credited", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Date on which amount paid / credited, Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                            Case 7 + NewSectionColno

                                ' Whenever this row has a date of tax deduction, strEndDate
                                ' becomes 31/03 of AccYear + 1. For example, AccYear 2024
                                ' gives 31/03/2025.
                                If DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText) <> "" Then
                                    finyrno = Val(AccYear) + 1
                                    strEndDate = "31/03/" & finyrno

                                End If

                                ' In this column a formula is reported only by the message
                                ' box; no red fill and no list entry follow.
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                End If

                                ' A blank value here is filled in rather than reported, and
                                ' only once strEndDate is set and the row has a deduction date. It becomes Y only when the
                                ' deduction date equals strEndDate and AccYear is before 2010;
                                ' every other case writes N. With AccYear 2024 and a deduction
                                ' date of 31/03/2025 the cell still becomes N.
                                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" And strEndDate <> "" And DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText) <> "" Then

                                    If CDate(DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText)) = CDate(strEndDate) Then
                                        If CDbl(AccYear) < 2010 Then
                                            sheet.Cells.Item(r, c).Value = "Y"

                                        Else
                                            sheet.Cells.Item(r, c).Value = "N"

                                        End If
                                    Else
                                        sheet.Cells.Item(r, c).Value = "N"
                                    End If
                                End If
                            Case 8 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                ' Rate column. strReasonCode here holds the reason for lower or higher
                                ' deduction (column 19 + offset), not a PAN. SecCode is the
                                ' section already normalised by the first column.
                                Dim strReasonCode As String = UCase(sheet.Cells.Item(r, 19 + NewSectionColno).DisplayText)
                                Dim SecCode As String = DBNullToStr(sheet.Cells.Item(r, 0).DisplayText)
                                Dim nattStr As String = DBNullToStr(sheet.Cells.Item(r, c).DisplayText)
                                ' strRemittance, strEmail and strContactNo read columns 22, 34 and
                                ' 35 (plus offset), strAddressText this row's address, 25 to 30. When
                                ' all four are filled, the placeholder-PAN rule below does not
                                ' demand the minimum rate.
                                Dim strRemittance As String = DBNullToStr(sheet.Cells.Item(r, 22 + NewSectionColno).DisplayText)
                                Dim strEmail = DBNullToStr(sheet.Cells.Item(r, 34 + NewSectionColno).DisplayText)
                                Dim strContactNo = DBNullToStr(sheet.Cells.Item(r, 35 + NewSectionColno).DisplayText)
                                Dim strAddressText As String = ""
                                strAddressText = Trim(DBNullToStr(sheet.Cells.Item(r, 25 + NewSectionColno).DisplayText)) & " " & DBNullToStr(sheet.Cells.Item(r, 26 + NewSectionColno).DisplayText).ToUpper
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, 27 + NewSectionColno).DisplayText))
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, 28 + NewSectionColno).DisplayText))
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, 29 + NewSectionColno).DisplayText))
                                strAddressText = Trim(strAddressText) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, 30 + NewSectionColno).DisplayText))

                                ' CheckRateAmount runs on every row first. The tests after it
                                ' add rules tied to the PAN, the deposited total and the
                                ' higher-rate reason.
                                CheckRateAmount(r, c)

                                ' From AccYear 2010, a row with a PAN placeholder must carry a
                                ' rate of at least 20 unless columns 22, 34 and 35 (plus
                                ' offset) and the address are all filled. Rate 18 with column
                                ' 35 blank is reported; rate 18 with all four filled is not.
                                If CDbl(AccYear) > 2009 Then
                                    If UCase(DBNullToStr(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText)) = "PANNOTAVBL" Or UCase(DBNullToStr(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText)) = "PANINVALID" Or UCase(DBNullToStr(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText)) = "PANAPPLIED" Then
                                        If Not (strRemittance <> "" And strEmail <> "" And strContactNo <> "" And Trim(strAddressText) <> "") Then
                                            If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) < 20 Then
                                                sheet.Cells.Item(r, c).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Rate", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        End If
                                    End If
                                End If

                                ' A zero rate is reported when column 15 + offset already
                                ' holds a positive deposited total. That column is recomputed
                                ' later in this same row pass, so this test sees the value it
                                ' held before this run rewrote it.
                                If Val(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)) = 0 And Val(sheet.Cells.Item(r, 15 + NewSectionColno).DisplayText.ToString()) > 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Rate", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                                ' From AccYear 2021, sections outside the listed exceptions
                                ' are checked against GetHigherTDSRate27Q, whose result is
                                ' raised to at least 5 (a returned 2 becomes 5). The test
                                ' applies only when the payment date is on or after 01/07/2021
                                ' and the reason is J. In that case a rate of 4 against a
                                ' higher rate of 5 is reported.
                                If CDbl(AccYear) >= 2021 Then
                                    If SecCode <> "192A" And SecCode <> "194N" And SecCode <> "194LBC" And SecCode <> "194B" And SecCode <> "194BB" And SecCode <> "194NF" Then
                                        Dim higherrate As Double = GetHigherTDSRate27Q(sheet.Cells.Item(r, 0).DisplayText.Trim(), Val(sheet.Cells.Item(r, c).DisplayText.Trim()))
                                        If higherrate < 5 Then
                                            higherrate = 5
                                        End If
                                        If (IsDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) AndAlso CDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) >= CDate("01/07/2021") And strReasonCode.ToUpper() = "J") Then
                                            If Val(sheet.Cells.Item(r, c).DisplayText.Trim()) < higherrate Then
                                                sheet.Cells.Item(r, c).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Higher deduction rate", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If

                                        End If
                                    End If
                                End If
                                ' The rate column's formula check comes after all the rate
                                ' rules, which have already read the formula's displayed
                                ' result.
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Rate, Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                            Case 9 + NewSectionColno
                                ' The grossing-up indicator must be exactly Y or N after
                                ' trimming; a blank or a lower-case y is reported. CurrentVal
                                ' is a form-level field that later columns overwrite.
                                CurrentVal = ""
                                CurrentVal = DBNullToStr(sheet.Cells.Item(r, c).DisplayText)
                                If Trim(CurrentVal) <> "Y" And Trim(CurrentVal) <> "N" Then
                                    sheet.Cells.Item(r, c).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Grossing up Indicator", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                            Case 10 + NewSectionColno
                                ' TDS column. CheckAmount runs first, and the value is then
                                ' stored in DT before the decimal test, so a value flagged
                                ' below still goes into DT.
                                CheckAmount(r, c)
                                dtDeductee("TDS") = DBNullTodecimal(sheet.Cells.Item(r, c).DisplayText)

                                ' More than two decimals is detected by position. InStr gives
                                ' the 1-based place of the dot, and the length minus 2 must
                                ' not exceed it. For 123.45 the dot is at 4 and 6 - 2 = 4
                                ' passes; for 123.456, 7 - 2 = 5 > 4 is reported. Among the
                                ' decimal tests, only this one and the total-deducted one
                                ' raise TotalError directly.
                                If InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) > 0 Then
                                    If Len(sheet.Cells.Item(r, c).Value.ToString()) - 2 > InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        TotalError = TotalError + 1
                                        AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).Value.ToString(), "Invalid TDS,allowed only 2 decimal", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If
                                End If
                                ' For TDS the formula check follows the decimal test, which
                                ' has already worked on the formula's displayed result.
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid TDS, Formula is not allowed ", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                            Case 11 + NewSectionColno
                                ' Surcharge uses the same two-decimal test as TDS but takes
                                ' DisplayText on both sides, and it does not add to
                                ' TotalError.
                                CheckAmount(r, c)
                                If InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) > 0 Then
                                    If Len(sheet.Cells.Item(r, c).DisplayText.ToString()) - 2 > InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Surcharge", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If
                                End If

                                dtDeductee("Surcharge") = DBNullTodecimal(sheet.Cells.Item(r, c).DisplayText)

                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Surcharge, Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                            Case 12 + NewSectionColno
                                CheckAmount(r, c)
                                If InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) > 0 Then
                                    ' Education cess follows the surcharge pattern exactly,
                                    ' with its own message, and is stored in DT after its
                                    ' checks.
                                    If Len(sheet.Cells.Item(r, c).DisplayText.ToString()) - 2 > InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Education Cess", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If
                                End If
                                dtDeductee("EducationCess") = DBNullTodecimal(sheet.Cells.Item(r, c).DisplayText)

                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Education Cess, Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                            ' The total tax deducted is not taken from the sheet as typed. It
                            ' is overwritten with TDS + surcharge + cess from columns 10 to 12
                            ' (plus offset) before any check, so 1000, 20 and 40 make the cell
                            ' 1060.
                            Case 13 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                sheet.Cells.Item(r, c).SetValue(DBNullTodecimal(sheet.Cells.Item(r, 10 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells.Item(r, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells.Item(r, 12 + NewSectionColno).DisplayText))
                                ' dlTotalAmountofPayment accumulates this recomputed tax total
                                ' across rows; the payment amounts go into dlDeducteeTotal
                                ' instead.
                                dlTotalAmountofPayment += Val(sheet.Cells.Item(r, c).DisplayText.ToString())
                                CheckAmount(r, c)

                                ' CheckAmount and checkDedAmtValidation both see the
                                ' recomputed sum, not what the user typed.
                                checkDedAmtValidation(r, c)
                                If Val(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)) = 0 And Val(sheet.Cells.Item(r, 10).DisplayText.ToString()) > 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                                If InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) > 0 Then
                                    If Len(sheet.Cells.Item(r, c).Value.ToString()) - 2 > InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) Then
                                        TotalError = TotalError + 1
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).Value.ToString(), "Invalid Total Amount of tax deducted,allowed only 2 decimal", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If
                                End If
                                dtDeductee("TotalTaxDeducted") = DBNullTodecimal(sheet.Cells.Item(r, c).DisplayText)
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted, Formula is not allowed ", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                                ' The lower bound for tax is the rate applied to the payment
                                ' amount, rounded to whole units, minus one as a tolerance.
                                ' Math.Round without a mode rounds halves to even: amount
                                ' 12345 at rate 10 gives 1234.5, which rounds to 1234, so the
                                ' bound is 1233. A total of 1200 there is reported, while 1233
                                ' passes. A positive total with a zero rate, or a zero total
                                ' with a positive rate, is reported before the bound is
                                ' tested.
                                Dim trate As Double = Val(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)
                                Dim dPaymentAmount As Double = Val(sheet.Cells.Item(r, (5 + NewSectionColno)).DisplayText)
                                Dim tdsamtval As Double = 0
                                tdsamtval = Math.Round(dPaymentAmount * trate / 100, 0) - 1
                                If trate = 0 And Val(sheet.Cells.Item(r, c).DisplayText) > 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                ElseIf trate > 0 And Val(sheet.Cells.Item(r, c).DisplayText) = 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                ElseIf Val(sheet.Cells.Item(r, c).DisplayText) < tdsamtval Then

                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                            Case 14 + NewSectionColno
                                ' Date of tax deduction. ck is the TDS and ct the rate; if
                                ' either is zero the date is cleared, so a row that deducts
                                ' nothing carries no deduction date.
                                ck = Val(sheet.Cells.Item(r, (10 + NewSectionColno)).DisplayText.ToString())
                                ct = Val(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText.ToString())
                                If (ct = 0 Or ck = 0) Then
                                    sheet.Cells.Item(r, c).SetValue("")
                                End If
                                ' Val reads only the leading digits, so a date such as
                                ' 15/06/2024 counts as non-zero and a blank counts as zero. A
                                ' positive TDS with a blank date is reported. Otherwise a
                                ' blank date, or a date on a zero-rate row, is cleared.
                                If Val(sheet.Cells.Item(r, (10 + NewSectionColno)).DisplayText.ToString()) > 0 And Val(sheet.Cells.Item(r, c).DisplayText.ToString()) = 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Date on which tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                ElseIf Val(sheet.Cells.Item(r, c).DisplayText.ToString()) = 0 Then
                                    sheet.Cells.Item(r, c).SetValue("")

                                ElseIf Val(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText.ToString()) = 0 Then
                                    sheet.Cells.Item(r, c).SetValue("")
                                Else
                                    ' CheckQuarterDate is reached only for a filled date on a
                                    ' row whose rate and TDS are both non-zero.
                                    CheckQuarterDate(r, c)

                                End If

                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Date on which tax deducted, Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                            Case 15 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                ' The total tax deposited is recomputed with the same sum as
                                ' the deducted total. For a row that reaches this column, both
                                ' columns therefore hold the same figure.
                                sheet.Cells.Item(r, c).SetValue(DBNullTodecimal(sheet.Cells.Item(r, 10 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells.Item(r, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells.Item(r, 12 + NewSectionColno).DisplayText))
                                CheckAmount(r, c)

                                ' checkDepositAmtValidation runs on the recomputed figure,
                                ' after CheckAmount.
                                checkDepositAmtValidation(r, c)

                                If InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) > 0 Then
                                    If Len(sheet.Cells.Item(r, c).DisplayText.ToString()) - 2 > InStr(sheet.Cells.Item(r, c).DisplayText.ToString(), ".", CompareMethod.Binary) Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total tax deposited", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If
                                End If
                                dtDeductee("TotalTaxDeposited") = DBNullTodecimal(sheet.Cells.Item(r, c).DisplayText)
                                If Strings.Left(sheet.Cells.Item(r, c).Formula.ToString(), 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If

                                    remarkblank = True
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total tax deposited. Formula is not allowed ", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If
                                Dim trates As Double = Val(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)
                                Dim dPaymentAmount As Double = Val(sheet.Cells.Item(r, (5 + NewSectionColno)).DisplayText)
                                Dim totaltdsval As Double = 0
                                ' The same rate-times-amount bound used for the deducted total
                                ' is applied to the deposited total. Its entries carry the
                                ' deducted-total message text, so only the A1 reference tells
                                ' them apart.
                                totaltdsval = Math.Round(dPaymentAmount * trates / 100, 0) - 1
                                If trates = 0 And Val(sheet.Cells.Item(r, c).DisplayText) > 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                ElseIf trates > 0 And Val(sheet.Cells.Item(r, c).DisplayText) = 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                ElseIf Val(sheet.Cells.Item(r, c).DisplayText) < totaltdsval Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                            ' Column 16 + offset is handed to checkBankCode after the white
                            ' reset.
                            Case 16 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                checkBankCode(r, c)

                            ' Column 17 + offset has no row-level rule. Its only handling in
                            ' this method is the blanking of a zero value in the row after the
                            ' data, done after the loop.
                            Case 17 + NewSectionColno

                            Case 18 + NewSectionColno

                                sheet.Cells.Item(r, c).FillColor = Color.White
                                ' Challan serial column. SetZeroForNillChallan runs before the
                                ' lookup, so IsChallanNoAvailable sees its adjustments.
                                SetZeroForNillChallan(r, c)
                                If IsChallanNoAvailable(r, c) = False Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                                ' A serial is also required when the recomputed total tax (13
                                ' + offset) is positive and when the rate is positive. Each of
                                ' these tests adds its own entry, so one cell can be listed up
                                ' to three times.
                                If Val(sheet.Cells.Item(r, 13 + NewSectionColno).DisplayText) > 0 And DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If

                                If Val(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)) = 0 And Val(sheet.Cells.Item(r, 8 + NewSectionColno).DisplayText.ToString()) > 0 Then
                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                End If
                                ' Val of the serial is stored in the String column ChallanNo,
                                ' so 05 and 5 are stored alike.
                                dtDeductee("ChallanNo") = Val(DBNullToStr(sheet.Cells.Item(r, c).DisplayText))

                            Case 19 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                ct = Val(sheet.Cells.Item(r, (10 + NewSectionColno)).DisplayText.ToString())
                                ' pantype is read from column 23 with no offset in both
                                ' layouts. It matters only in the 2026 branch, where a value
                                ' of B lifts the missing-reason error.
                                Dim pantype As String = sheet.Cells.Item(r, 23).DisplayText

                                ' strSection is the section, which the first column has already
                                ' trimmed and upper-cased.
                                Dim strSection As String = DBNullToStr(sheet.Cells.Item(r, 0).DisplayText).Trim().ToUpper
                                PanRef = DBNullToStr(sheet.Cells.Item(r, (2 + NewSectionColno)).DisplayText)
                                ' CurrentVal is captured before any default is written. When a
                                ' blank reason is filled with C below, the remaining tests in
                                ' this row still treat the reason as blank.
                                CurrentVal = UCase(DBNullToStr(sheet.Cells.Item(r, 19 + NewSectionColno).DisplayText))

                                If CDbl(AccYear) >= 2026 Then

                                    Dim strNewActCode As String = ""
                                    ' In the 2026 layout, the code in column 2 decides which
                                    ' reason letters a real PAN may use.
                                    strNewActCode = sheet.Cells.Item(r, 2).DisplayText

                                    ' For a PAN placeholder the reason must be C: a blank is
                                    ' filled with C, and any other letter is reported.
                                    If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                        If CurrentVal = "" Then
                                            sheet.Cells.Item(r, c).SetValue("C")
                                        End If
                                        If CurrentVal <> "" Then
                                            If CurrentVal = "C" Then

                                            Else
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                            End If
                                        End If
                                    Else

                                        If CurrentVal = "A" Or CurrentVal = "C" Then
                                            If Not ({"1004", "1039", "1040", "1041", "1042", "1043", "1044", "1045", "1046", "1047", "1048", "1049", "1050", "1051", "1052", "1053", "1054", "1055", "1056", "1057", "1058", "1060", "1062", "1063", "1064", "1065", "1066", "1067"}.Contains(strNewActCode)) Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "G" Then
                                            If Not ({"1057"}.Contains(strNewActCode)) Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "H" Then
                                            If Not ({"1056"}.Contains(strNewActCode)) Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "I" Then
                                            If Not ({"1055"}.Contains(strNewActCode)) Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "N" Then
                                            If Not ({"1064", "1065"}.Contains(strNewActCode)) Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "O" Then
                                            If strNewActCode <> "1046" Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "Y" Then
                                            If Not ({"1004", "1058", "1059", "1062", "1063", "1066", "1067"}.Contains(strNewActCode)) Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf CurrentVal = "Z" Then
                                            If strNewActCode <> "1057" Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If

                                        Else
                                            ' Any other reason, blank included, falls back to
                                            ' CheckNewTDSRate26QBefore14May20 on the section and
                                            ' rate. A rejected rate with no reason is reported
                                            ' unless pantype is B. A letter outside the known
                                            ' set, such as X, is not reported by this branch.
                                            Dim IsValid As Boolean = CheckNewTDSRate26QBefore14May20(sheet.Cells.Item(r, 0).DisplayText.ToString(), sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText.ToString())
                                            If (IsValid = False And CurrentVal = "" And sheet.Cells.Item(r, (19 + NewSectionColno)).DisplayText.ToString().Trim() = "") Then
                                                If pantype.Trim() <> "B" Then
                                                    sheet.Cells.Item(r, (19 + NewSectionColno)).FillColor = Color.Red

                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Before 2026 the reason column runs several independent
                                    ' rule groups, and each can add its own entry for the same
                                    ' cell. The 194N rule applies only when column 10 + offset
                                    ' is zero, column 20 + offset is zero and column 16 +
                                    ' offset is blank. Then reason N is wrong for payments
                                    ' before 01/09/2019 and required for payments on or after
                                    ' that date.
                                    If (DBNullTodouble(sheet.Cells.Item(r, (10 + NewSectionColno)).DisplayText) = 0 And DBNullTodouble(sheet.Cells.Item(r, (20 + NewSectionColno)).DisplayText) = 0 And Trim(sheet.Cells.Item(r, (16 + NewSectionColno)).DisplayText.ToString()) = "") Then
                                        If strSection = "194N" Then
                                            If CurrentVal = "N" And CDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) < CDate("01/09/2019") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                            ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) >= CDate("01/09/2019") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If

                                        End If
                                    End If

                                    ' From AccYear 2020 these sections compare ct, the column
                                    ' 10 + offset value read at the top of this column, with
                                    ' fixed limits. 194LBA-A under 3.75, 194LBA-B under 7.5
                                    ' and 194LBA-C under 22.5 need O, A, G or Z; 196D(1A)
                                    ' under 10 needs H or A. For example, ct 5 on 194LBA-B
                                    ' with a blank reason is reported.
                                    If CDbl(AccYear) >= 2020 Then
                                        If strSection = "194LBA-A" And Val(ct) < 3.75 Then
                                            If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G" Or CurrentVal = "Z") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf strSection = "194LBA-B" And Val(ct) < 7.5 Then
                                            If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G" Or CurrentVal = "Z") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf strSection = "194LBA-C" And Val(ct) < 22.5 Then
                                            If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G" Or CurrentVal = "Z") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        ElseIf strSection = "196D(1A)" And Val(ct) < 10 Then
                                            If Not (CurrentVal = "H" Or CurrentVal = "A") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        End If
                                    End If
                                    ' From AccYear 2021 the 196D rule covers payments dated on
                                    ' or after 01/04/2021 with column 21 + offset blank. A
                                    ' zero rate needs reason B or I, and a rate above 0 but
                                    ' under 20 needs reason A. Rate 10 with reason B is
                                    ' reported.
                                    If CDbl(AccYear) >= 2021 Then
                                        Dim amt As Double = Val(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText.Trim())
                                        If strSection = "196D" Then
                                            If (CDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper() <> "B" And CurrentVal.ToUpper() <> "I" And amt = 0 And sheet.Cells.Item(r, 21 + NewSectionColno).DisplayText.Trim() = "") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            ElseIf (CDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper() <> "A" And amt > 0 And amt < 20 And sheet.Cells.Item(r, 21 + NewSectionColno).DisplayText.Trim() = "") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                            End If
                                        End If
                                    End If
                                    ' The 194NF rule mirrors the 194N rule, with reason M and
                                    ' the 01/07/2020 boundary. It applies when the rate, the
                                    ' challan serial (18 + offset) and column 16 + offset are
                                    ' all empty or zero.
                                    If (DBNullTodouble(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText) = 0 And DBNullTodouble(sheet.Cells.Item(r, (18 + NewSectionColno)).DisplayText) = 0 And Trim(sheet.Cells.Item(r, (16 + NewSectionColno)).DisplayText.ToString()) = "") Then
                                        If strSection = "194NF" Then
                                            If CurrentVal = "M" And CDate(DBNullToStr(sheet.Cells.Item(r, 6 + NewSectionColno).DisplayText)) < CDate("01/07/2020") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                            ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(DBNullToStr(sheet.Cells.Item(r, 6).DisplayText)) >= CDate("01/07/2020") Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If

                                        End If
                                    End If

                                    ' Before AccYear 2017, a placeholder PAN with a rate above
                                    ' 19 gets C written into a blank reason, and any non-blank
                                    ' reason other than C is reported. A blank reason with a
                                    ' rate of 19 or less is left alone. A real PAN may carry
                                    ' only A, B, D or G.
                                    If CDbl(AccYear) < 2017 Then

                                        If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                            If DBNullTodouble(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText) > 19 Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells.Item(r, c).SetValue("C")
                                                End If
                                            End If
                                            If CurrentVal <> "" Then
                                                If CurrentVal = "C" Then

                                                Else
                                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            End If

                                        Else

                                            If CurrentVal <> "" Then
                                                If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "D" And CurrentVal <> "G" Then
                                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            End If
                                        End If

                                    ElseIf CDbl(AccYear) > 2016 Then

                                        ' From AccYear 2017 the placeholder rule fills C
                                        ' whatever the rate. A real PAN's reason may be A, B,
                                        ' D, G, M, N, O, I, H or J, and a blank reason stays
                                        ' allowed.
                                        If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                            If CurrentVal = "" Then
                                                sheet.Cells.Item(r, c).SetValue("C")
                                            End If
                                            If CurrentVal <> "" Then
                                                If CurrentVal = "C" Then

                                                Else
                                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            End If

                                        Else

                                            If CurrentVal <> "" Then
                                                If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "D" And CurrentVal <> "G" And CurrentVal <> "M" And CurrentVal <> "N" And CurrentVal <> "O" And CurrentVal <> "I" And CurrentVal <> "H" And CurrentVal <> "J" Then
                                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            End If

                                        End If

                                    End If

                                    ' When a deduction date is present and the section is not
                                    ' 194NF, the rate is tested against the table for that
                                    ' date. CheckNewTDSRate26Q covers dates from 14/05/2020 up
                                    ' to but not including 01/04/2021, and
                                    ' CheckNewTDSRate26QBefore14May20 covers all other dates.
                                    ' A rate the table rejects with no reason given turns the
                                    ' reason cell red.
                                    If (sheet.Cells.Item(r, (14 + NewSectionColno)).DisplayText.ToString() <> "") Then
                                        If strSection <> "194NF" Then
                                            Dim validval As Boolean = True
                                            If CDate(DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And CDate(DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText)) < CDate("01/04/2021") Then
                                                validval = CheckNewTDSRate26Q(sheet.Cells.Item(r, 0).DisplayText.ToString(), sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText.ToString())
                                                If (validval = False And CurrentVal = "") Then
                                                    sheet.Cells.Item(r, (19 + NewSectionColno)).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            Else
                                                validval = CheckNewTDSRate26QBefore14May20(sheet.Cells.Item(r, 0).DisplayText.ToString(), sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText.ToString())
                                                If (validval = False And CurrentVal = "" And sheet.Cells.Item(r, (19 + NewSectionColno)).DisplayText.ToString().Trim() = "") Then
                                                    sheet.Cells.Item(r, (19 + NewSectionColno)).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            ' Columns 20 to 43 (plus offset) share one case. Each gets the
                            ' white reset and the formula check, and the If chain below then
                            ' picks the column-specific rules.
                            Case 20 + NewSectionColno, 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, 25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, 29 + NewSectionColno, 31 + NewSectionColno, 32 + NewSectionColno, 33 + NewSectionColno, 34 + NewSectionColno, 35 + NewSectionColno, 36 + NewSectionColno, 37 + NewSectionColno, 38 + NewSectionColno, 39 + NewSectionColno, 40 + NewSectionColno, 41 + NewSectionColno, 42 + NewSectionColno, 43 + NewSectionColno
                                sheet.Cells.Item(r, c).FillColor = Color.White
                                Dim ccv As String = sheet.Cells.Item(r, c).Formula.ToString()
                                Dim sectionCode As String = DBNullToStr(sheet.Cells.Item(r, 0).DisplayText).Trim().ToUpper

                                ' Formulas in these columns are caught before the
                                ' column-specific rules, which then read the formula's
                                ' displayed result.
                                If Strings.Left(ccv, 1) = "=" And remarkblank = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & r + 1 & _
                                        ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        remarkblank = False
                                        Exit For
                                    End If
                                    remarkblank = True

                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                    AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Formula value , Formula is not allowed", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                End If

                                ' Certificate number. It is required when the reason is A.
                                ' With reason B and a deduction date on or after 01/10/2015,
                                ' it must be 10 characters starting with G or H. Any other
                                ' value, blank included, raises TotalError, shows a format
                                ' message and is listed.
                                If c = 20 + NewSectionColno Then

                                    If UCase(DBNullToStr(sheet.Cells.Item(r, 19 + NewSectionColno).DisplayText)) = "A" Then
                                        If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then
                                            sheet.Cells.Item(r, c).FillColor = Color.Red
                                            AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                        End If
                                    ElseIf UCase(DBNullToStr(sheet.Cells.Item(r, 19 + NewSectionColno).DisplayText)) = "B" And DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText) <> "" Then
                                        If CDate(DBNullToStr(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText)) >= CDate("01/10/2015") Then
                                            If (Strings.Left(UCase(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)), 1) = "G" Or Strings.Left(UCase(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)), 1) = "H") And Len(DBNullToStr(sheet.Cells.Item(r, c).DisplayText)) = 10 Then

                                            Else

                                                TotalError = TotalError + 1
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                ' This message box appears for every failing row, in
                                                ' addition to the list entry, so a sheet with many
                                                ' bad certificates shows one box per row during the
                                                ' run.
                                                MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbCrLf & "15G : G000000001 & for 15H : H000000001)" & vbCrLf & "(Leave blank till allotted by Income Tax Dept)")
                                                AddErrorInList(strSheetname, r + 1, sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        End If
                                    End If

                                ElseIf c = 21 + NewSectionColno Then
                                    ' Anything other than A or B in column 21 + offset is
                                    ' cleared. Before 2026 the cell is left blank without an
                                    ' entry. From 2026 the cleared cell is then reported, so a
                                    ' typed X becomes blank and is listed, and a blank cell is
                                    ' listed too.
                                    If DBNullToStr(sheet.Cells.Item(r, c).DisplayText).Trim() <> "A" And DBNullToStr(sheet.Cells.Item(r, c).DisplayText).Trim() <> "B" Then
                                        sheet.Cells.Item(r, c).SetValue("")
                                    End If
                                    If Val(AccYear) >= 2026 Then
                                        If DBNullToStr(sheet.Cells.Item(r, c).DisplayText).Trim() <> "A" And DBNullToStr(sheet.Cells.Item(r, c).DisplayText).Trim() <> "B" Then

                                            sheet.Cells.Item(r, c).FillColor = Color.Red
                                            AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid TDS rate of ITD/DTAA", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                        End If
                                    End If
                                ElseIf c = 22 + NewSectionColno Then

                                    ' Nature of remittance. strDeducteeAddress joins columns 25 to 30
                                    ' (plus offset) in upper case with single spaces. It stays
                                    ' in the form-level field for the address, email, contact
                                    ' and TIN columns later in the row.
                                    strDeducteeAddress = ""
                                    strRemittanceValue = ""
                                    strDeducteeAddress = UCase(DBNullToStr(sheet.Cells.Item(r, (25 + NewSectionColno)).DisplayText))
                                    strDeducteeAddress = Trim(strDeducteeAddress) & " " & DBNullToStr(sheet.Cells.Item(r, (26 + NewSectionColno)).DisplayText).ToUpper
                                    strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (27 + NewSectionColno)).DisplayText))
                                    strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (28 + NewSectionColno)).DisplayText))
                                    strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (29 + NewSectionColno)).DisplayText))
                                    strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (30 + NewSectionColno)).DisplayText))
                                    Dim strLC As String = UCase(DBNullToStr(sheet.Cells.Item(r, 19 + NewSectionColno).DisplayText))
                                    Dim strTmp As String = ""
                                    ' strRemittanceValue holds the remittance text as typed. Most
                                    ' comparisons below trim it but do not upper-case it, so
                                    ' they match only text already typed in upper case.
                                    strRemittanceValue = DBNullToStr(sheet.Cells.Item(r, c).DisplayText)
                                    If Val(AccYear) >= 2026 Then
                                        ' From 2026, when column 2 holds one of the listed
                                        ' codes, CheckSectionRemittnce must accept the
                                        ' remittance for that code. It returns a string, and
                                        ' only the exact text False is reported. CInt on
                                        ' column 2 expects a number; any other value raises an
                                        ' exception that ends the run through the Catch block.
                                        If {1040, 1041, 1042, 1043, 1044, 1045, 1046, 1048, 1049, 1050, 1051, 1052, 1053, 1054, 1055, 1056, 1057}.Contains(CInt(sheet.Cells.Item(r, 2).Value.ToString())) Then
                                            If CheckSectionRemittnce(CInt(sheet.Cells.Item(r, 2).Value.ToString()), strRemittanceValue) = "False" Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                            End If
                                        End If
                                    End If
                                    ' From AccYear 2013, PanRef is refreshed from the PAN
                                    ' cell, and a blank remittance is reported for every
                                    ' section except 194LC and 196D.
                                    If CDbl(AccYear) > 2012 Then
                                        PanRef = DBNullToStr(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText)
                                        If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194LC" Then
                                            If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "196D" Then

                                            ElseIf strRemittanceValue = "" Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                            End If
                                        End If
                                        ' SHORT TERM CAPITAL GAINS U/S 111A is reported for
                                        ' AccYear before 2019 and accepted from 2019 on.
                                        If Trim(strRemittanceValue) = UCase("SHORT TERM CAPITAL GAINS U/S 111A") Then
                                            If CDbl(AccYear) < 2019 Then
                                                sheet.Cells.Item(r, c).FillColor = Color.Red
                                                AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                            End If
                                        End If
                                        If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194LC" Then
                                            If strRemittanceValue <> "" Then
                                                ' For placeholder PANs from 2026, a rate under 20
                                                ' with one of the listed codes from
                                                ' getRemittanceCode sets the form-level
                                                ' Remittanceflag. Nothing in this method clears it,
                                                ' so one such row leaves it True for the rest of the
                                                ' run.
                                                If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                                    If CDbl(AccYear) >= 2026 Then

                                                        strTmp = getRemittanceCode(Trim(sheet.Cells.Item(r, c).Value.ToString()))
                                                        If Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20 And (Trim(strTmp) = "21" Or Trim(strTmp) = "27" Or Trim(strTmp) = "31" Or Trim(strTmp) = "49" Or Trim(strTmp) = "52") Then
                                                            Remittanceflag = True
                                                        End If

                                                    ElseIf Trim(strRemittanceValue) <> UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES") And Trim(strRemittanceValue) <> UCase("LONG TERM CAPITAL GAINS") And Trim(strRemittanceValue) <> UCase("SHORT TERM CAPITAL GAINS") And Trim(strRemittanceValue) <> UCase("INTEREST PAYMENT") And Trim(strRemittanceValue) <> "ROYALTY" And Trim(strRemittanceValue) <> "DIVIDEND" And Trim(strRemittanceValue) <> UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") And Trim(strRemittanceValue) <> UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB") And Trim(strRemittanceValue) <> UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC") Then
                                                        ' Before 2026, for placeholder PANs whose remittance
                                                        ' is none of the listed natures, a rate under 20 is
                                                        ' reported from AccYear 2016.
                                                        If CDbl(AccYear) >= 2016 And Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20 Then
                                                            sheet.Cells.Item(r, c).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                        End If

                                                    ElseIf Trim(strRemittanceValue) = UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES") Or Trim(strRemittanceValue) = UCase("LONG TERM CAPITAL GAINS") Or Trim(strRemittanceValue) = UCase("SHORT TERM CAPITAL GAINS") Or Trim(strRemittanceValue) = UCase("INTEREST PAYMENT") Or Trim(strRemittanceValue) = "ROYALTY" Or Trim(strRemittanceValue) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or Trim(strRemittanceValue).ToUpper = "DIVIDEND" Or Trim(strRemittanceValue) <> UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB") Or Trim(strRemittanceValue) <> UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC") Then
                                                        If CDbl(AccYear) >= 2013 And Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20 Then
                                                            strDeducteeAddress = UCase(DBNullToStr(sheet.Cells.Item(r, (25 + NewSectionColno)).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & DBNullToStr(sheet.Cells.Item(r, (26 + NewSectionColno)).DisplayText).ToUpper
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (27 + NewSectionColno)).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (28 + NewSectionColno)).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (29 + NewSectionColno)).DisplayText))
                                                            strDeducteeAddress = Trim(strDeducteeAddress) & " " & UCase(DBNullToStr(sheet.Cells.Item(r, (30 + NewSectionColno)).DisplayText))
                                                            If Trim(strRemittanceValue) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                                If Trim(strDeducteeAddress) = "" Or DBNullToStr(sheet.Cells.Item(r, (34 + NewSectionColno)).DisplayText) = "" Or DBNullToStr(sheet.Cells.Item(r, (35 + NewSectionColno)).DisplayText) = "" Or DBNullToStr(sheet.Cells.Item(r, (36 + NewSectionColno)).DisplayText) = "" Then
                                                                    sheet.Cells.Item(r, c).FillColor = Color.White
                                                                Else
                                                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                                End If
                                                            Else
                                                                ' For natures other than OTHER INCOME, with a rate
                                                                ' under 20 from AccYear 2013, the remittance is
                                                                ' reported when any of columns 34, 35 or 36 (plus
                                                                ' offset) is blank.
                                                                If Trim(strDeducteeAddress) = "" Or DBNullToStr(sheet.Cells.Item(r, (34 + NewSectionColno)).DisplayText) = "" Or DBNullToStr(sheet.Cells.Item(r, (35 + NewSectionColno)).DisplayText) = "" Or DBNullToStr(sheet.Cells.Item(r, (36 + NewSectionColno)).DisplayText) = "" Then
                                                                    sheet.Cells.Item(r, c).FillColor = Color.Red
                                                                    AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Nature of remittance", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf c = 24 + NewSectionColno Then

                                    ' A blank country is listed without changing the fill, so
                                    ' the cell keeps the white fill from the reset above.
                                    If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" Then

                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Country", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If

                                ElseIf c = 31 + NewSectionColno Then
                                    ' Address columns apply to placeholder PANs with a rate
                                    ' under 20 from AccYear 2016, outside section 194LC. For a
                                    ' remittance other than OTHER INCOME, columns 25 to 31
                                    ' (plus offset) are painted together: red when strDeducteeAddress is
                                    ' empty, white otherwise.
                                    If ((CDbl(AccYear) >= 2016 And Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20)) Then
                                        If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194LC" Then
                                            If (Val(AccYear) >= 2026) Then

                                                ' From 2026, strRemittanceValue is replaced here by the code
                                                ' getRemittanceCode returns for the remittance text;
                                                ' before 2026 it is the text itself.
                                                strRemittanceValue = getRemittanceCode(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            Else
                                                strRemittanceValue = DBNullToStr(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            End If
                                            ' PanRef was last assigned in this row's remittance
                                            ' column, so this test reads the current row's PAN.
                                            If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                                If UCase(strRemittanceValue) <> UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    If Trim(strDeducteeAddress) = "" Then
                                                        sheet.Cells.Item(r, (25 + NewSectionColno)).FillColor = Color.Red
                                                        sheet.Cells.Item(r, (26 + NewSectionColno)).FillColor = Color.Red
                                                        sheet.Cells.Item(r, (27 + NewSectionColno)).FillColor = Color.Red
                                                        sheet.Cells.Item(r, (28 + NewSectionColno)).FillColor = Color.Red
                                                        sheet.Cells.Item(r, (29 + NewSectionColno)).FillColor = Color.Red
                                                        sheet.Cells.Item(r, (30 + NewSectionColno)).FillColor = Color.Red
                                                        sheet.Cells.Item(r, (31 + NewSectionColno)).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Deductee Addresss", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                    Else
                                                        sheet.Cells.Item(r, (25 + NewSectionColno)).FillColor = Color.White
                                                        sheet.Cells.Item(r, (26 + NewSectionColno)).FillColor = Color.White
                                                        sheet.Cells.Item(r, (27 + NewSectionColno)).FillColor = Color.White
                                                        sheet.Cells.Item(r, (28 + NewSectionColno)).FillColor = Color.White
                                                        sheet.Cells.Item(r, (29 + NewSectionColno)).FillColor = Color.White
                                                        sheet.Cells.Item(r, (30 + NewSectionColno)).FillColor = Color.White
                                                        sheet.Cells.Item(r, (31 + NewSectionColno)).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                ElseIf c = 34 + NewSectionColno Then
                                    ' Email column (34 + offset), under the same year, rate
                                    ' and section conditions. For placeholder PANs, a blank
                                    ' email is reported for OTHER INCOME, for code 19 on the
                                    ' 2026 path, and for any other remittance except DIVIDEND.
                                    ' CurrentValFC is read but not used.
                                    Dim strFBTIN As String = DBNullToStr(sheet.Cells.Item(r, c).DisplayText)
                                    Dim CurrentValFC As String = UCase(DBNullToStr(sheet.Cells.Item(r, (19 + NewSectionColno)).DisplayText))
                                    If ((CDbl(AccYear) >= 2016 And Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20)) Then
                                        If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194LC" Then
                                            If (Val(AccYear) >= 2026) Then

                                                strRemittanceValue = getRemittanceCode(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            Else
                                                strRemittanceValue = DBNullToStr(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            End If
                                            If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                                If UCase(strRemittanceValue) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or strRemittanceValue = "19" Then
                                                    If strFBTIN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Email id", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                    Else
                                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                                    End If

                                                ElseIf Trim(strRemittanceValue) <> "DIVIDEND" Then
                                                    If strFBTIN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Email id", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                                    Else
                                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf c = 35 + NewSectionColno Then
                                    ' The contact-number column applies the same rule as the
                                    ' email column, with its own message.
                                    Dim strFBTIN As String = DBNullToStr(sheet.Cells.Item(r, c).DisplayText)
                                    Dim CurrentValFC As String = UCase(DBNullToStr(sheet.Cells.Item(r, (19 + NewSectionColno)).DisplayText))
                                    If (CDbl(AccYear) >= 2016 And Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20) Then
                                        If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194LC" Then
                                            If (Val(AccYear) >= 2026) Then

                                                strRemittanceValue = getRemittanceCode(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            Else
                                                strRemittanceValue = DBNullToStr(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            End If
                                            If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then

                                                If UCase(strRemittanceValue) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or strRemittanceValue = "19" Then
                                                    If strFBTIN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid ContactNo", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                    Else
                                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                                    End If

                                                ElseIf Trim(strRemittanceValue) <> "DIVIDEND" Then
                                                    If strFBTIN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid ContactNo", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                    Else
                                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf c = 36 + NewSectionColno Then
                                    ' The TIN column applies the rule a third time. All three
                                    ' columns read PanRef and strDeducteeAddress as this row's reason and
                                    ' remittance columns left them.
                                    Dim strFBTIN As String = DBNullToStr(sheet.Cells.Item(r, c).DisplayText)
                                    If (CDbl(AccYear) >= 2016 And Val(DBNullToStr(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText)) < 20) Then
                                        If DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194LC" Then
                                            If (Val(AccYear) >= 2026) Then

                                                strRemittanceValue = getRemittanceCode(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            Else
                                                strRemittanceValue = DBNullToStr(sheet.Cells.Item(r, (22 + NewSectionColno)).DisplayText)

                                            End If
                                            If PanRef = "PANNOTAVBL" Or PanRef = "PANINVALID" Or PanRef = "PANAPPLIED" Then
                                                If UCase(strRemittanceValue) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or strRemittanceValue = "19" Then
                                                    If strFBTIN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid TIN_UID", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                    Else
                                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                                    End If

                                                ElseIf Trim(strRemittanceValue) <> "DIVIDEND" Then
                                                    If strFBTIN = "" Or strDeducteeAddress = "" Then
                                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid TIN_UID", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                                    Else
                                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                ElseIf c = 37 + NewSectionColno Then
                                    ' Column 37 + offset may hold a value only for section
                                    ' 194N, and there it must equal the payment amount. A 194N
                                    ' row with 500000 paid needs 500000 here.
                                    If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194N" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If
                                    If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194N" Then
                                        If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) <> DBNullTodouble(sheet.Cells.Item(r, 5 + NewSectionColno).DisplayText) Then
                                            sheet.Cells.Item(r, c).FillColor = Color.Red
                                            AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                        End If
                                    End If
                                ElseIf c = 38 + NewSectionColno Then
                                    ' Columns 38 and 39 (plus offset) belong to 194NF only,
                                    ' and exactly one of them must be filled. If both are
                                    ' filled, or both are blank, this cell is reported.
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells.Item(r, (19 + NewSectionColno)).DisplayText))
                                    If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If
                                    If (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) <> "") And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount , Please fill amount either in column (AM) or (AN) for respective section", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    ElseIf (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) = "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) <> "") And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.White

                                    ElseIf (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) = "") And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.White
                                    ElseIf DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount can't be blank, Please fill amount either in column (AM) or (AN) for respective section", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If
                                    ' When column 38 is the filled one, it must equal the
                                    ' payment amount. Its rate must also be at least 1.5
                                    ' unless the reason is M, so rate 1 with a blank reason is
                                    ' reported.
                                    If (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) = "") And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" And DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) <> DBNullTodouble(sheet.Cells.Item(r, 5 + NewSectionColno).DisplayText) Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If
                                    If (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) <> "" And DBNullTodouble(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText) < 1.5) And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Rate", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If

                                ElseIf c = 39 + NewSectionColno Then
                                    ' Column 39 mirrors column 38. With both blank on a 194NF
                                    ' row, each of the two cells gets its own entry.
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells.Item(r, (19 + NewSectionColno)).DisplayText))
                                    If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) <> "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If
                                    If ((DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) <> "")) And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount , Please fill amount either in column (AO) or (AP) for respective section", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    ElseIf (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) = "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) <> "") And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.White

                                    ElseIf (DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) = "") And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.White

                                    ElseIf DBNullToStr(sheet.Cells.Item(r, c).DisplayText) = "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Amount can't be blank, Please fill amount either in column (AO) or (AP) for respective section", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If

                                    ' When column 39 is the filled one, it must equal the
                                    ' payment amount.
                                    If DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) <> "" And DBNullToStr(sheet.Cells.Item(r, (38 + NewSectionColno)).DisplayText) = "" And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" Then
                                        If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) <> DBNullTodouble(sheet.Cells.Item(r, 5 + NewSectionColno).DisplayText) Then
                                            sheet.Cells.Item(r, c).FillColor = Color.Red
                                            AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Amount of cash withdrawa in excess of  1 crore should be same to amount of payment/ credit", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                        End If

                                    End If
                                    ' With column 39 filled, a rate under 3.75 is reported
                                    ' unless the reason is M. Rate 2 with a blank reason
                                    ' fails; rate 2 with M passes.
                                    If DBNullToStr(sheet.Cells.Item(r, (39 + NewSectionColno)).DisplayText) <> "" And DBNullTodouble(sheet.Cells.Item(r, (8 + NewSectionColno)).DisplayText) < 3.75 And DBNullToStr(sheet.Cells.Item(r, 0).DisplayText) = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red
                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Rate", sheet.Cells.Item(r, c).GetReferenceA1, "0")

                                    End If

                                ElseIf c = 40 + NewSectionColno AndAlso IsDate(DBNullToStr(sheet.Cells.Item(r, (6 + NewSectionColno)).DisplayText)) AndAlso Year(CDate(DBNullToStr(sheet.Cells.Item(r, (6 + NewSectionColno)).DisplayText))) >= 2023 Then
                                    ' The 115BAC(1A) opt-out indicator is required when the
                                    ' payment date falls in 2023 or later. AndAlso means the
                                    ' payment date is converted only when this column is
                                    ' reached, not for the other columns of the chain.
                                    If sheet.Cells.Item(r, c).DisplayText = "" Then
                                        sheet.Cells.Item(r, c).FillColor = Color.Red

                                        AddErrorInList(strSheetname, (r + 1), sheet.Cells.Item(r, c).DisplayText.ToString(), "Invalid Whether deductee opting out of taxation regime u/s 115BAC (1A)", sheet.Cells.Item(r, c).GetReferenceA1, "0")
                                    End If
                                End If

                        End Select

                    Next c
                    ' The row counter and the DT row are updated once every column of the row
                    ' has run.
                    iDeducteeInfo = iDeducteeInfo + 1

                    DT.Rows.Add(dtDeductee)
                End If

            Next
            ' AcceptChanges marks every added DT row as unchanged, so later readers see them
            ' as the table's baseline rather than pending additions.
            If dri > 0 Then
                DT.AcceptChanges()
            End If
            ' dri + 1 is the row just after the data, the one marked End of Data. A zero or
            ' blank value in columns 15 and 17 (plus offset) there is cleared, so no stray 0
            ' sits below the deductees.
            If Val(Trim(sheet.Cells.Item(dri + 1, 15 + NewSectionColno).DisplayText.ToString())) = 0 Then
                sheet.Cells.Item(dri + 1, 15 + NewSectionColno).SetValue("")
            End If
            If Val(Trim(sheet.Cells.Item(dri + 1, 17 + NewSectionColno).DisplayText.ToString())) = 0 Then
                sheet.Cells.Item(dri + 1, 17 + NewSectionColno).SetValue("")
            End If

            ' EndUpdate closes the batch opened before the challan scan, so all colour and
            ' value changes are drawn at once.
            workbook.EndUpdate()
            IsUpdateBegun = False

            ' If the count came out zero but row 2 has its section, payment date and name all
            ' filled, the file still counts as one deductee.
            If dlTotalNoDeductee = 0 And Trim(sheet.Cells.Item(2, 0).DisplayText.ToString()) <> "" And Trim(sheet.Cells.Item(2, 6 + NewSectionColno).DisplayText.ToString()) <> "" And Trim(sheet.Cells.Item(2, 4 + NewSectionColno).DisplayText.ToString()) <> "" Then
                dlTotalNoDeductee = 1

            End If
            ' FinishWaiting closes the progress display that StartWaiting updated row by row;
            ' the Catch path calls it as well before its messages.
            FinishWaiting()
            CreateLog("ValidateDeductee Checking.. End", "Excel 27Q", "ValidateDeductee")
            ' An empty file is counted as an error and reported in a message box after the
            ' progress display has closed.
            If dlTotalNoDeductee < 1 Then
                TotalError = TotalError + 1
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")

            End If
        Catch ex As Exception
            ' Any exception from any column lands here, for example a CDate or CInt on text it
            ' cannot convert. The zero-based row and column are shown first. A second message
            ' follows with one-based numbers, the name, the PAN and the exception text.
            ' Validation then stops for the whole sheet.
            MsgBox("R:" & r & ",C" & c)

            FinishWaiting()
            MsgBox("Error in Deductee Details - Row No:" & r + 1 & _
                   ",Column no : " & (c + 1) & ",  Deductee name: " & Trim(sheet.Cells.Item(r, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells.Item(r, 2 + NewSectionColno).DisplayText) & "" & _
                   "  , Error Type : " & ex.Message)
            Exit Sub
        Finally
            If IsUpdateBegun Then
                workbook.EndUpdate()
            End If
        End Try

    End Sub
End Class
