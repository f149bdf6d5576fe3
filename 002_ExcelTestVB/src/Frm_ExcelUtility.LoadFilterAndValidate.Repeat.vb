' Drives column searches, filter set-up, form start-up, workbook reading and amount checks for a
' spreadsheet editor of 24Q, 26Q, 27Q and other-form returns. FormName decides which detail sheet
' is made active and how wide the header range is that the DevExpress AutoFilter is laid over. The
' shared fields sheet and sheetChallan are the worksheets that get filtered, cleared and checked.
' Workbook reading goes through the ACE OLE DB provider: FillDeductorDetails loads the workbook's
' sheet list into dtSheets and FillDataChallan reuses it, so the deductor read must run first. The
' cell-check helpers write "0.00" into blank amount cells before testing them and paint failing
' cells red.
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.Formula
Imports System.IO
Imports DevExpress.Spreadsheet
Imports System
Imports System.Data
Imports System.Data.OleDb

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filters the detail sheet on one column and then moves the selection to that column's header
    ''' cell. For "PARTY NAME" and "PAN" the text is wrapped in asterisks, so "ABC" becomes "*ABC*"
    ''' and matches anywhere in the cell. For "CHALLANNO" the whole cell must match. Any other
    ''' Columnvalue applies no column filter.
    ''' </summary>
    Public Sub SearchDeducteebyFilter(ByVal searchvalue As String, ByVal Columnvalue As String)
        Dim DRrange As Range

        ' Holds an A1 cell reference, not a sheet name; it is the cell selected and scrolled to at
        ' the end.
        Dim sheetname As String = ""
        ' clear filter
        sheet.AutoFilter.Disable()
        StartWaiting("Please Wait ..............")

        Dim dataColumn As AutoFilterColumn
        If FormName = "24Q" Then
            With SpreadsheetControl1.Document
                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
                DRrange = sheet.Range("A2:Q2")
                sheet.AutoFilter.Apply(DRrange)
                If Columnvalue = "PARTY NAME" Then
                    sheetname = "E2"
                    ' AutoFilter column indexes count from 0 at the first column of the applied
                    ' range, A, so index 4 is column E, which matches the E2 cell that gets
                    ' selected.
                    dataColumn = sheet.AutoFilter.Columns(4)
                    searchvalue = "*" + searchvalue + "*"
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

                ElseIf Columnvalue = "PAN" Then
                    sheetname = "D2"
                    dataColumn = sheet.AutoFilter.Columns(3)
                    searchvalue = "*" + searchvalue + "*"
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                ElseIf Columnvalue = "CHALLANNO" Then
                    sheetname = "L2"
                    dataColumn = sheet.AutoFilter.Columns(11)
                    ' No asterisks are added here, so only challan cells equal to the search text
                    ' stay visible.
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                End If
            End With
        ElseIf FormName = "26Q" Then

            ' For 26Q the sheet is looked up by strSheetname on MdlMain.workbook instead of by the
            ' fixed "Deductee Details" name the other forms use.
            MdlMain.workbook.Worksheets.ActiveWorksheet = MdlMain.workbook.Worksheets(strSheetname)

            DRrange = sheet.Range("A2:U2")
            sheet.AutoFilter.Apply(DRrange)
            If Columnvalue = "PARTY NAME" Then
                ' Val reads the leading number of AccYear, so 2026 or later puts the party name in
                ' column G (index 6). Earlier years use column E (index 4) and select E3 rather
                ' than E2.
                If Val(AccYear) >= 2026 Then
                    sheetname = "G2"
                    dataColumn = sheet.AutoFilter.Columns(6)
                Else
                    sheetname = "E3"
                    dataColumn = sheet.AutoFilter.Columns(4)
                End If

                searchvalue = "*" + searchvalue + "*"
                dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

            ElseIf Columnvalue = "PAN" Then
                ' The same year split applies: PAN is column E (index 4) from 2026 on and column C
                ' (index 2) before that.
                If Val(AccYear) >= 2026 Then
                    sheetname = "E2"
                    dataColumn = sheet.AutoFilter.Columns(4)
                Else
                    sheetname = "C2"
                    dataColumn = sheet.AutoFilter.Columns(2)
                End If

                searchvalue = "*" + searchvalue + "*"
                dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
            ElseIf Columnvalue = "CHALLANNO" Then
                ' Challan number is column U (index 20) from 2026 on and column S (index 18)
                ' before that.
                If Val(AccYear) >= 2026 Then
                    sheetname = "U2"
                    dataColumn = sheet.AutoFilter.Columns(20)
                Else
                    sheetname = "S2"
                    dataColumn = sheet.AutoFilter.Columns(18)
                End If

                dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
            End If
        ElseIf FormName = "27Q" Then
            With SpreadsheetControl1.Document
                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
                DRrange = sheet.Range("A2:U2")
                sheet.AutoFilter.Apply(DRrange)
                If Columnvalue = "PARTY NAME" Then
                    sheetname = "G2"
                    dataColumn = sheet.AutoFilter.Columns(6)
                    searchvalue = "*" + searchvalue + "*"
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

                ElseIf Columnvalue = "PAN" Then
                    sheetname = "E2"
                    dataColumn = sheet.AutoFilter.Columns(4)
                    searchvalue = "*" + searchvalue + "*"
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                ElseIf Columnvalue = "CHALLANNO" Then
                    sheetname = "U2"
                    dataColumn = sheet.AutoFilter.Columns(20)
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                End If
            End With
        Else
            ' Any other FormName works on "Collectee Details" with the range running to V. The
            ' challan number there sits one column further right, at V (index 21).
            With SpreadsheetControl1.Document
                .Worksheets.ActiveWorksheet = .Worksheets("Collectee Details")
                DRrange = sheet.Range("A2:V2")
                sheet.AutoFilter.Apply(DRrange)
                If Columnvalue = "PARTY NAME" Then
                    sheetname = "G2"
                    dataColumn = sheet.AutoFilter.Columns(6)
                    searchvalue = "*" + searchvalue + "*"
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)

                ElseIf Columnvalue = "PAN" Then
                    sheetname = "E2"
                    dataColumn = sheet.AutoFilter.Columns(4)
                    searchvalue = "*" + searchvalue + "*"
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                ElseIf Columnvalue = "CHALLANNO" Then
                    sheetname = "V2"
                    dataColumn = sheet.AutoFilter.Columns(21)
                    dataColumn.ApplyCustomFilter(CType(searchvalue, FilterValue), FilterComparisonOperator.Equal, FilterValue.FilterByBlank, FilterComparisonOperator.Equal, False)
                End If
            End With

        End If

        ' After filtering, the selection jumps to the searched column's header cell on whichever
        ' worksheet the branch above made active, and the view scrolls to it.
        SpreadsheetControl1.ActiveWorksheet.FreezeRows(0)
        SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(sheetname)
        SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
        FinishWaiting()
    End Sub


    ''' <summary>
    ''' Lays filters over the detail sheet's header row and over row 4 of the challan sheet, with
    ''' each range's width chosen by FormName. 27Q gets the widest detail range, A to AK.
    ''' </summary>
    Public Sub DeducteeFilter()
        Dim DRrange As Range
        Dim crangeChallan As Range
        With SpreadsheetControl1.Document
            If FormName = "24Q" Then

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
                DRrange = sheet.Range("A2:Q2")

                crangeChallan = sheetChallan.Range("A4:X4")
            ElseIf FormName = "26Q" Then

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
                DRrange = sheet.Range("A2:U2")
                crangeChallan = sheetChallan.Range("A4:Y4")
            ElseIf FormName = "27Q" Then

                .Worksheets.ActiveWorksheet = .Worksheets("Deductee Details")
                DRrange = sheet.Range("A2:AK2")
                crangeChallan = sheetChallan.Range("A4:Y4")
            Else
                .Worksheets.ActiveWorksheet = .Worksheets("Collectee Details")
                DRrange = sheet.Range("A2:V2")
                crangeChallan = sheetChallan.Range("A4:Y4")
            End If
            ' Both filters are applied whatever the form, so sheet and sheetChallan must already
            ' point to loaded worksheets.
            sheet.AutoFilter.Apply(DRrange)
            sheetChallan.AutoFilter.Apply(crangeChallan)

        End With

        ' Sorts the detail sheet ascending by filter column index 18, which is column S. The 24Q
        ' range A2:Q2 has no such column.
        If FormName <> "24Q" Then sheet.AutoFilter.SortState.Sort(18, False)
    End Sub

    ''' <summary>
    ''' Removes the filters from both sheets inside BeginUpdate/EndUpdate, so the control redraws
    ''' once rather than once per change.
    ''' </summary>
    Public Sub ClearDeducteeFilter()
        With SpreadsheetControl1.Document
            SpreadsheetControl1.BeginUpdate()
            sheet.AutoFilter.Disable()
            sheetChallan.AutoFilter.Disable()
        End With
        ' Processes pending window messages while control updates are still suspended.
        Application.DoEvents()
        SpreadsheetControl1.EndUpdate()
    End Sub

    Private Sub Frm_ExcelUtility_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        IsCDBlock = False

        ' Stores a separate, newly created form in MdlMain rather than Me, so code that reaches
        ' the form through Obj_Frm_ExcelUtility works on that other object.
        MdlMain.Obj_Frm_ExcelUtility = New Frm_ExcelUtility
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)
        MdlMain.CreateLog("start -2 -C", "Main_load", "")
        Label6.Text = ""

        BtnImportDeductor.Visible = True
        BtnImportChallanfromITPortal.Visible = True

        Me.Text = ""
        Me.WindowState = FormWindowState.Maximized

        pnlErrorList.Visible = False

        BtnCertificateDetail.Visible = False
        ' Panel and list widths are derived from the form and group box sizes, with the panel
        ' leaving 60 pixels at the bottom.
        Panel1.Width = Me.Width
        Panel1.Height = Me.Height - 60
        groupBox2.Height = 55
        LVErrorList.Width = groupBox2.Width - 20

        pnlErrorList.Width = groupBox2.Width - 20
        ' The close label sits a fixed 1310 pixels to the right of the error list's left edge.
        LblClose.Left = LVErrorList.Left + 1310
        Timer1.Interval = 100
        Timer1.Enabled = True

        ' Shifts GroupBox3 right from its designer position by groupBox1's left edge plus 100
        ' pixels.
        GroupBox3.Left = groupBox1.Left + GroupBox3.Left + 100
        Me.BringToFront()

        Timer_OfflineMode.Interval = 100
        Timer_OfflineMode.Enabled = True
        Timer_OfflineMode.Start()

        ' RunWorkerAsync throws if the worker is already running, so it is started only when idle.
        If Not bwLiveUpdate.IsBusy = True Then
            bwLiveUpdate.RunWorkerAsync()
        End If
        BtnViewReturn.Width = 106
        WebLogin.Visible = False
        ' The web login control shows only when webapp.ini exists in the application's startup
        ' folder.
        If (File.Exists(Application.StartupPath + "\webapp.ini")) Then
            WebLogin.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the "Deductor Details" sheet of the workbook at FileName into a DataTable through ACE
    ''' OLE DB and passes a non-empty result to FillReoDeductor. HDR=YES makes the sheet's first row
    ''' supply the column names.
    ''' </summary>
    Private Sub FillDeductorDetails()
        Try
            Dim DT As DataTable = New DataTable()
            Using Connection As New OleDbConnection()
                Dim Extension As String = Path.GetExtension(FileName)
                Dim sheet1 As String = "Deductor Details"
                Connection.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & FileName & ";Extended Properties='Excel 12.0 Xml;HDR=YES;'"

                UtilityFunction.WriteErrorLog("Step 1 ", "\" & "Log.txt")

                ' The connection is opened only to list the workbook's sheets into the shared
                ' dtSheets field, which FillDataChallan later reads.
                Connection.Open()
                UtilityFunction.WriteErrorLog("Step 2", "\" & "Log.txt")
                dtSheets = Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
                Connection.Close()
                UtilityFunction.WriteErrorLog("Step 3", "\" & "Log.txt")

                Dim dtExcelSheets As List(Of DataRow) = dtSheets.Select().ToList()

                ' OLE DB reports sheet names ending in "$" and quotes names that contain spaces,
                ' so the quotes are stripped before comparing. If the sheet is absent, DT stays an
                ' empty table and nothing is filled.
                If dtExcelSheets.Exists(Function(sheet) sheet("TABLE_NAME").ToString().Replace("'", "") = "Deductor Details$") Then
                    Using cmd As New OleDbCommand()
                        cmd.CommandText = "Select * from [" + sheet1 + "$] "
                        cmd.Connection = Connection

                        Using sda As New OleDbDataAdapter()
                            sda.SelectCommand = cmd
                            DT = New DataTable()
                            ' Fill opens the closed connection itself and closes it again when
                            ' done.
                            sda.Fill(DT)
                            UtilityFunction.WriteErrorLog("Step 4", "\" & "Log.txt")
                        End Using
                    End Using
                End If

            End Using
            If DT.Rows.Count > 0 Then
                FillReoDeductor(DT)
                DT = Nothing
                GC.Collect()
            End If
        Catch ex As Exception
            ' Any failure, such as a missing provider or an unreadable file, ends up here as a
            ' message box and nothing is filled.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub FillReoDeductor(ByVal DT As DataTable)

    End Sub
    ''' <summary>
    ''' Reads "Challan Details" the same way but never opens the connection for the sheet list. It
    ''' depends on dtSheets already being filled by FillDeductorDetails; when dtSheets is Nothing
    ''' the call fails into the message box.
    ''' </summary>
    Private Sub FillDataChallan()
        Try

            Dim DT As DataTable = New DataTable()
            Using Connection As New OleDbConnection()
                Dim Extension As String = Path.GetExtension(FileName)
                Dim sheet1 As String = "Challan Details"
                Connection.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & FileName & ";Extended Properties='Excel 12.0 Xml;HDR=YES;'"

                UtilityFunction.WriteErrorLog("Step 1 ", "\" & "Log.txt")

                UtilityFunction.WriteErrorLog("Step 3", "\" & "Log.txt")

                Dim dtExcelSheets As List(Of DataRow) = dtSheets.Select().ToList()

                If dtExcelSheets.Exists(Function(sheet) sheet("TABLE_NAME").ToString().Replace("'", "") = "Challan Details$") Then
                    Using cmd As New OleDbCommand()
                        cmd.CommandText = "Select * from [" + sheet1 + "$] "
                        cmd.Connection = Connection

                        Using sda As New OleDbDataAdapter()
                            sda.SelectCommand = cmd
                            DT = New DataTable()
                            sda.Fill(DT)
                            UtilityFunction.WriteErrorLog("Step 4", "\" & "Log.txt")
                        End Using
                    End Using
                End If

            End Using
            If DT.Rows.Count > 0 Then
                DT = Nothing
                GC.Collect()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub ValidateData(ByVal dr As DataRow, ByVal i As Integer)

    End Sub


    ''' <summary>
    ''' Writes "0.00" into a cell of sheet whose value text is empty. CInt rounds halves to even, so
    ''' r = 2.5 reads row 2 and r = 3.5 reads row 4. Under On Error Resume Next every error is
    ''' ignored, and an error raised while testing the condition continues into the assignment line.
    ''' </summary>
    Public Sub ifValueIsZero(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If Len(sheet.Cells(CInt(r), CInt(c)).Value.ToString) = 0 Then
            sheet.Cells(CInt(r), CInt(c)).Value = "0.00"
        End If
    End Sub
    ''' <summary>
    ''' Same as ifValueIsZero, on sheetChallan.
    ''' </summary>
    Public Sub ifValueIsZeroChallan(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If Len(sheetChallan.Cells(CInt(r), CInt(c)).Value.ToString) = 0 Then
            sheetChallan.Cells(CInt(r), CInt(c)).Value = "0.00"
        End If
    End Sub

    ''' <summary>
    ''' Same as ifValueIsZero, on SheetSalary.
    ''' </summary>
    Public Sub ifValueIsZeroSalary(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If Len(SheetSalary.Cells(CInt(r), CInt(c)).Value.ToString) = 0 Then
            SheetSalary.Cells(CInt(r), CInt(c)).Value = "0.00"
        End If
    End Sub


    ''' <summary>
    ''' Defaults a blank challan amount to "0.00", then checks the cell's displayed text. The cell
    ''' is painted red when that text is empty, not a number, or below zero. A cell that passes
    ''' keeps its current fill.
    ''' </summary>
    Public Sub CheckAmountChallan(ByVal r As Double, ByVal c As Double)
        ifValueIsZeroChallan(r, c)
        ' DisplayText is the formatted text as shown, so the check is made on what the user sees
        ' rather than on the stored value.
        CurrentVal = UtilityFunction.DBNullToStr(sheetChallan.Cells(CInt(r), CInt(c)).DisplayText)
        If Len(CurrentVal) > 0 Then
            ' Text that is not a number, such as "12abc", is painted red, and so is a number below
            ' zero, such as "-50.00".
            If IsNumeric(CurrentVal) = False Then
                sheetChallan.Cells(CInt(r), CInt(c)).FillColor = Color.Red
            ElseIf Val(CurrentVal) < 0 Then
                sheetChallan.Cells(CInt(r), CInt(c)).FillColor = Color.Red
            End If
        Else
            sheetChallan.Cells(CInt(r), CInt(c)).FillColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Checks a deductee amount taken from the CellValue array, indexed by column, rather than
    ''' re-reading the cell. A blank entry in the array is painted red even though ifValueIsZero has
    ''' just written "0.00" into the cell.
    ''' </summary>
    Public Sub CheckAmount26Q(ByVal r As Double, ByVal c As Double, ByVal CellValue As String())
        ifValueIsZero(r, c)
        CurrentVal = CellValue(CInt(c))
        If Len(CurrentVal) > 0 Then
            If IsNumeric(CurrentVal) = False Then
                sheet.Cells(CInt(r), CInt(c)).FillColor = Color.Red
                ' Only non-numeric text is added to the error list. The row is passed as r + 1
                ' because cell indexes start at 0, so r = 4 is reported as row 5.
                AddErrorInList("Deductee Detail", CInt(r + 1), sheet.Cells(CInt(r), CInt(c)).DisplayText.ToString, "Invalid Amount ", sheet.Cells(CInt(r), CInt(c)).GetReferenceA1.ToString, "0")
            ElseIf Val(CurrentVal) < 0 Then
                ' A negative amount such as "-50" is marked red but is not added to the error
                ' list.
                sheet.Cells(CInt(r), CInt(c)).FillColor = Color.Red
            End If
        Else
            sheet.Cells(CInt(r), CInt(c)).FillColor = Color.Red

        End If

    End Sub

End Class
