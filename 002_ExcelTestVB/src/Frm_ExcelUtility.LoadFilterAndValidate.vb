Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraRichEdit.Layout
Imports System.Math
Imports System.Net.Mail
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Net.Http

Imports WatiN.Core

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filters the deductee or collectee sheet on one column, chosen by form type and by
    ''' Columnvalue (PARTY NAME, PAN or CHALLANNO), then selects and scrolls to that column's header
    ''' cell. Columnvalue picks both the filter column and the cell selected at the end.
    ''' </summary>
    Sub SearchDeducteebyFilter(ByVal searchvalue As String, ByVal Columnvalue As String)
        Dim Rng As DevExpress.Spreadsheet.Range
        Dim ActiveRange As String = ""
        ' Drops any earlier filter first, so the new criterion replaces the old one instead of
        ' stacking on it.
        sheet.AutoFilter.Disable()
        ' Paired with FinishWaiting at the end; nothing in between catches errors, so an exception
        ' skips FinishWaiting.
        StartWaiting("Please Wait ..............")
        If FormName = "24Q" Then
            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
            End With

            ' The filter is anchored on the header row 2, so data rows start at row 3.
            Rng = sheet.Range("A2:Q2")
            sheet.AutoFilter.Apply(Rng)
            If Columnvalue = "PARTY NAME" Then
                ActiveRange = "E2"

                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(4)
                ' Wrapping in asterisks turns the search into a contains-match: "RAM" becomes
                ' "*RAM*", which matches "SRIRAM TRADERS". Challan numbers below are not wrapped,
                ' so they must match the whole cell.
                searchvalue = "*" & searchvalue & "*"
                ' The second criterion is the blank filter, and the final False joins the two with
                ' OR, so rows with an empty cell in this column stay visible along with the
                ' matches.
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "PAN" Then
                ActiveRange = "D2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(3)
                searchvalue = "*" & searchvalue & "*"
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "CHALLANNO" Then
                ActiveRange = "L2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(11)
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            End If
        ElseIf FormName = "26Q" Then

            ' Unlike 24Q, 27Q and the collectee forms, 26Q activates the sheet named in
            ' strSheetname through workbook rather than the control's document.
            workbook.Worksheets.ActiveWorksheet = workbook.Worksheets(strSheetname)
            Rng = sheet.Range("A2:U2")
            sheet.AutoFilter.Apply(Rng)
            If Columnvalue = "PARTY NAME" Then
                ' Val reads the leading number of AccYear, so "2026-27" gives 2026 and uses the
                ' newer column layout. An empty or non-numeric year gives 0 and falls to the older
                ' layout.
                If Val(AccYear) >= 2026 Then
                    ActiveRange = "G2"
                    Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(6)
                    searchvalue = "*" & searchvalue & "*"
                    Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                Else
                    ActiveRange = "E2"
                    Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(4)
                    searchvalue = "*" & searchvalue & "*"
                    Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                End If

            ElseIf Columnvalue = "PAN" Then
                If Val(AccYear) >= 2026 Then
                    ActiveRange = "E2"
                    Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(4)
                    searchvalue = "*" & searchvalue & "*"
                    Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                Else
                    ActiveRange = "C2"
                    Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(2)
                    searchvalue = "*" & searchvalue & "*"
                    Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                End If

            ElseIf Columnvalue = "CHALLANNO" Then
                If Val(AccYear) >= 2026 Then
                    ActiveRange = "U2"
                    Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(20)
                    ' No wildcards, so the challan number must equal the cell text exactly.
                    Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                Else
                    ActiveRange = "S2"
                    Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(18)
                    Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                End If

            End If
        ElseIf FormName = "27Q" Then

            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
            End With

            Rng = sheet.Range("A2:U2")
            sheet.AutoFilter.Apply(Rng)
            If Columnvalue = "PARTY NAME" Then
                ActiveRange = "G2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(6)
                searchvalue = "*" & searchvalue & "*"
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "PAN" Then
                ActiveRange = "E2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(4)
                searchvalue = "*" & searchvalue & "*"
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "CHALLANNO" Then
                ActiveRange = "U2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(20)
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            End If
        Else
            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Collectee Details")
            End With

            Rng = sheet.Range("A2:V2")
            sheet.AutoFilter.Apply(Rng)
            If Columnvalue = "PARTY NAME" Then
                ActiveRange = "G2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(6)
                searchvalue = "*" & searchvalue & "*"
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "PAN" Then
                ActiveRange = "E2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(4)
                searchvalue = "*" & searchvalue & "*"
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "CHALLANNO" Then
                ActiveRange = "V2"
                Dim Column As DevExpress.Spreadsheet.AutoFilterColumn = sheet.AutoFilter.Columns(21)
                Column.ApplyCustomFilter(searchvalue, FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            End If
        End If

        ' FreezeRows(0) freezes the top row of the active sheet.
        SpreadsheetControl1.ActiveWorksheet.FreezeRows(0)
        SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(ActiveRange)
        ' Scrolling follows selection, so the header of the filtered column is brought into view
        ' even when the sheet was scrolled far away.
        SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
        FinishWaiting()
    End Sub
    ''' <summary>
    ''' Turns on filter dropdowns for the deductee or collectee header row and for the challan sheet
    ''' header row 4, with each form's own column span. It then sorts the deductee sheet by the
    ''' filter column at offset 18, except for 24Q, whose filter range is narrower.
    ''' </summary>
    Sub DeducteeFilter()
        Dim Rng As DevExpress.Spreadsheet.Range
        Dim ChallanRng As DevExpress.Spreadsheet.Range
        If FormName = "24Q" Then
            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
            End With
            Rng = sheet.Range("A2:Q2")
            ' The challan sheet's header sits on row 4, not row 2 as on the deductee sheet.
            ChallanRng = sheetChallan.Range("A4:X4")
        ElseIf FormName = "26Q" Then

            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
            End With
            Rng = sheet.Range("A2:U2")
            ChallanRng = sheetChallan.Range("A4:Y4")
        ElseIf FormName = "27Q" Then
            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
            End With
            Rng = sheet.Range("A2:AK2")
            ChallanRng = sheetChallan.Range("A4:Y4")
        Else
            With SpreadsheetControl1.Document

                .Worksheets.ActiveWorksheet = .Worksheets("Collectee Details")
            End With
            Rng = sheet.Range("A2:V2")
            ChallanRng = sheetChallan.Range("A4:Y4")
        End If

        sheet.AutoFilter.Apply(Rng)

        sheetChallan.AutoFilter.Apply(ChallanRng)
        ' The False argument asks for ascending order.
        If FormName <> "24Q" Then sheet.AutoFilter.SortState.Sort(18, False)

    End Sub
    ''' <summary>
    ''' Removes filters from both the deductee and challan sheets. Wrapping the work in
    ''' BeginUpdate/EndUpdate lets the control redraw once rather than after each change.
    ''' </summary>
    Sub ClearDeducteeFilter()

        SpreadsheetControl1.BeginUpdate()
        sheet.AutoFilter.Disable()
        sheetChallan.AutoFilter.Disable()
        ' Processes pending window messages before the control resumes drawing.
        System.Windows.Forms.Application.DoEvents()
        SpreadsheetControl1.EndUpdate()
    End Sub
    ''' <summary>
    ''' Sets up layout, timers and the background worker when the form opens.
    ''' </summary>
    Private Sub Frm_ExcelUtility_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsCDBlock = False
        ' Stores a fresh instance of this form in the shared Obj_Frm_ExcelUtility variable; it is
        ' a separate object from the one being loaded.
        Obj_Frm_ExcelUtility = New Frm_ExcelUtility()
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)

        CreateLog("start -2 -C", "Main_load", "")

        Label6.Text = FormName
        BtnImportDeductor.Visible = True
        BtnImportChallanfromITPortal.Visible = True
        Me.Text = ""
        Me.WindowState = FormWindowState.Maximized
        pnlErrorList.Visible = False
        BtnCertificateDetail.Visible = False
        ' Sizes are read after maximising, so the panel fills the maximised window minus 60 pixels
        ' for the controls below it.
        Panel1.Width = Me.Width
        Panel1.Height = Me.Height - 60

        groupBox2.Height = 55
        LVErrorList.Width = groupBox2.Width - 20
        pnlErrorList.Width = groupBox2.Width - 20
        ' The close label is placed at a fixed 1310-pixel offset from the error list, not relative
        ' to the list's width.
        LblClose.Left = LVErrorList.Left + 1310

        ' Both timers tick every 100 ms from load onward.
        Timer1.Interval = 100
        Timer1.Enabled = True
        GroupBox3.Left = groupBox1.Left + GroupBox3.Left + 100


        Me.BringToFront()

        Timer_OfflineMode.Interval = 100
        Timer_OfflineMode.Enabled = True
        Timer_OfflineMode.Start()

        ' RunWorkerAsync throws if the worker is already running, so it is only started when idle.
        If bwLiveUpdate.IsBusy <> True Then
            ' Start the asynchronous operation.
            bwLiveUpdate.RunWorkerAsync()

        End If
        BtnViewReturn.Width = 106
        WebLogin.Visible = False
        ' The web login menu item is shown only when webapp.ini exists in the application's
        ' startup folder.
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\webapp.ini") = True Then
            WebLogin.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the "Deductor Details" sheet of FileName through the ACE OLE DB provider and hands the
    ''' rows to FillReoDeductor. It also saves the workbook's sheet list in dtSheets for
    ''' FillDataChallan.
    ''' </summary>
    Private Sub FillDeductorDetails()
        Try
            Dim dtData As New DataTable
            Using cn As New OleDbConnection
                Dim Extension As String = Path.GetExtension(FileName)
                Dim SheetName As String = "Deductor Details"

                ' HDR=YES makes the provider take the sheet's first row as column names, so the
                ' first data row becomes dtData's row 0.
                cn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & FileName & ";Extended Properties='Excel 12.0 Xml;HDR=YES;'"
                WriteErrorLog("Step 1 ", "\Log.txt")
                cn.Open()

                WriteErrorLog("Step 2", "\Log.txt")

                ' The schema table lists each sheet as a table whose name ends in "$", e.g.
                ' "Deductor Details$".
                dtSheets = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
                ' The connection can be closed here because a data adapter opens a closed
                ' connection for Fill and closes it again.
                cn.Close()

                WriteErrorLog("Step 3", "\Log.txt")

                'validating whether the Deductor Details sheet exists in excel (or) not
                If dtSheets.Select().ToList().Exists(Function(sheet) sheet("TABLE_NAME").ToString().Replace("'", "") = "Deductor Details$") Then

                    Using cmd As New OleDbCommand
                        cmd.CommandText = "Select * from [" & SheetName & "$] "
                        cmd.Connection = cn

                        Using sda As New OleDbDataAdapter
                            sda.SelectCommand = cmd

                            dtData = New DataTable
                            sda.Fill(dtData)
                            WriteErrorLog("Step 4", "\Log.txt")

                        End Using
                    End Using
                End If
            End Using
            ' An empty sheet or a missing sheet both skip FillReoDeductor.
            If dtData.Rows.Count > 0 Then

                FillReoDeductor(dtData)
                dtData = Nothing
                System.GC.Collect()

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub FillReoDeductor(ByVal DT As DataTable)
    End Sub

    ''' <summary>
    ''' Reads the "Challan Details" sheet the same way as the deductor read, but it checks the sheet
    ''' against dtSheets instead of querying the schema again. If dtSheets has not been filled yet,
    ''' the check throws and the message box shows the error.
    ''' </summary>
    Private Sub FillDataChallan()
        Try
            Dim dtData As New DataTable
            Using cn As New OleDbConnection
                Dim Extension As String = Path.GetExtension(FileName)
                Dim SheetName As String = "Challan Details"

                cn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & FileName & ";Extended Properties='Excel 12.0 Xml;HDR=YES;'"
                WriteErrorLog("Step 1 ", "\Log.txt")

                WriteErrorLog("Step 3", "\Log.txt")

                'validating whether the Challan Details sheet exists in excel (or) not
                If dtSheets.Select().ToList().Exists(Function(sheet) sheet("TABLE_NAME").ToString().Replace("'", "") = "Challan Details$") Then

                    Using cmd As New OleDbCommand
                        cmd.CommandText = "Select * from [" & SheetName & "$] "
                        cmd.Connection = cn

                        Using sda As New OleDbDataAdapter
                            sda.SelectCommand = cmd

                            dtData = New DataTable
                            sda.Fill(dtData)
                            WriteErrorLog("Step 4", "\Log.txt")

                        End Using
                    End Using
                End If
            End Using
            ' The rows read here are released without being passed on.
            If dtData.Rows.Count > 0 Then
                dtData = Nothing
                System.GC.Collect()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ValidateData(ByVal dr As DataRow, ByVal i As Integer)

    End Sub


    ''' <summary>
    ''' Writes the text "0.00" into a deductee cell whose value renders as empty. On Error Resume
    ''' Next means any failure while reading or writing leaves the cell as it was, without an error.
    ''' </summary>
    Sub ifValueIsZero(ByVal r As Double, ByVal c As Double)
        On Error Resume Next

        If Len((sheet.Cells(r, c).Value.ToString)) = 0 Then
            sheet.Cells(r, c).Value = "0.00"
        End If
    End Sub
    ''' <summary>
    ''' Same blank-to-"0.00" rule, applied to the challan sheet.
    ''' </summary>
    Sub ifValueIsZeroChallan(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If Len((sheetChallan.Cells(r, c).Value.ToString)) = 0 Then
            sheetChallan.Cells(r, c).Value = "0.00"
        End If
    End Sub
    ''' <summary>
    ''' Same blank-to-"0.00" rule, applied to the salary sheet.
    ''' </summary>
    Sub ifValueIsZeroSalary(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If Len((SheetSalary.Cells(r, c).Value.ToString)) = 0 Then
            SheetSalary.Cells(r, c).Value = "0.00"
        End If
    End Sub

    ''' <summary>
    ''' Marks a challan amount cell red when it is empty or negative. Blank cells are first set to
    ''' "0.00" and then pass.
    ''' </summary>
    Sub CheckAmountChallan(ByVal r As Double, ByVal c As Double)
        ifValueIsZeroChallan(r, c)
        ' DisplayText is read after the zero-fill, so a cell that was blank now reads "0.00".
        CurrentVal = DBNullToStr(sheetChallan.Cells(r, c).DisplayText)
        If Len(CurrentVal) > 0 Then
            ' Text that is not a number, such as "abc", is painted red, and so is a number below
            ' zero, such as "-150.00".
            If Not IsNumeric(CurrentVal) Then

                sheetChallan.Cells(r, c).FillColor = Color.Red

            Else
                If Val(CurrentVal) < 0 Then
                    sheetChallan.Cells(r, c).FillColor = Color.Red
                End If
            End If
        Else
            ' Only reached when the cell still shows nothing after the zero-fill, for example when
            ' that write failed.
            sheetChallan.Cells(r, c).FillColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Checks one deductee amount from CellValue, an array of row values indexed by column. Blank
    ''' or negative amounts are painted red. Non-numeric ones are painted red and also listed in the
    ''' error list.
    ''' </summary>
    Sub CheckAmount26Q(ByVal r As Double, ByVal c As Double, CellValue() As String)
        ifValueIsZero(r, c)
        ' The value comes from the array captured by the caller, not from the sheet. A blank entry
        ' is therefore still marked red even though ifValueIsZero has just written "0.00" into the
        ' cell.
        CurrentVal = CellValue(c)

        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then

                sheet.Cells(r, c).FillColor = Color.Red
                ' r + 1 turns the zero-based row index into the row number the user sees. The
                ' cell's A1 reference is passed along with it.
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Amount ", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

            Else
                ' Negative amounts are coloured but not added to the error list.
                If Val(CurrentVal) < 0 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                End If
            End If
        Else
            sheet.Cells(r, c).FillColor = Color.Red
        End If
    End Sub
End Class
