Imports System.Reflection
Imports ExcelTestVB

' The main form's jobs on the workbook: the error list, search and filter, save.
<Settled>
Public Class MainFormTests
    ' Raises a form's handler as a click would; a Nothing sender is how the program calls save
    ' without its confirmation message.
    Friend Shared Sub Click(target As Form, handler As String, Optional sender As Object = "")
        target.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, {sender, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub DoubleClickingAnErrorGoesToItsCellAndTheListCloses()
        Dim main = MainProgramTests.Open("Errors26Q.xlsm", "26Q")
        main.VerifyData_Brasatia_ETDS()
        Dim panError = main.LVErrorList.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(4).Text = "Invalid PAN")
        main.Show()
        main.LVErrorList.FocusedItem = panError
        Click(main, "LVErrorList_DoubleClick")
        Assert.Equal("Deductee Details", main.SpreadsheetControl1.ActiveWorksheet.Name)
        Assert.Equal("C3", main.SpreadsheetControl1.ActiveWorksheet.SelectedCell.GetReferenceA1())
        Click(main, "LblClose_Click")
        Dim errorBox = CType(GetType(Frm_ExcelUtility).GetProperty("groupBox2", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), GroupBox)
        Assert.Equal(55, errorBox.Height)
        Assert.False(main.pnlErrorList.Visible)
        main.Dispose()
    End Sub

    Private Shared Function HiddenRows(sheet As DevExpress.Spreadsheet.Worksheet) As IEnumerable(Of Integer)
        Return CType(sheet.GetType().GetField("HiddenRows", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(sheet), IEnumerable(Of Integer))
    End Function

    ' The name combo fills from the sheet behind its placeholder; a search leaves only the
    ' matching deductee row in view, and Clear Search shows every row again.
    <Fact>
    Public Sub SearchingADeducteeFiltersTheSheetAndClearingShowsAll()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Click(main, "cboDeductee_Click")
        Assert.Equal({"MEERA MEHTA", "SURESH SHARMA", "Select Deductee"}, main.cboDeductee.Items.Cast(Of String).OrderBy(Function(x) x, StringComparer.Ordinal))
        main.rdoNameofParty.Checked = True
        main.cboDeductee.SelectedItem = "MEERA MEHTA"
        Click(main, "BtnSearch_Click")
        Assert.Equal({2}, HiddenRows(MdlMain.sheet))
        Click(main, "BtnClearSearch_Click")
        Assert.Empty(HiddenRows(MdlMain.sheet))
    End Sub

    ' On the 24Q sheet the name search selects the heading of the name column it filters (E).
    <Fact>
    Public Sub SearchingA24QDeducteeSelectsTheNameColumn()
        Dim main = MainProgramTests.Open("Regular24Q.xlsm", "24Q")
        Click(main, "cboDeductee_Click")
        main.rdoNameofParty.Checked = True
        main.cboDeductee.SelectedItem = "MEERA MEHTA"
        Click(main, "BtnSearch_Click")
        Assert.Equal({2}, HiddenRows(MdlMain.sheet))
        Assert.Equal("E2", main.SpreadsheetControl1.ActiveWorksheet.SelectedCell.GetReferenceA1())
    End Sub

    ' Filter puts a drop-down on each header cell of the deductee filter row; picking a name in
    ' it leaves only that deductee's rows in view, and Clear Filter shows every row again.
    <Fact>
    Public Sub PickingANameInTheFilterDropDownLeavesThatDeducteeAndClearFilterShowsAll()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        main.FilterMenuItem1.PerformClick()
        Dim grid = main.SpreadsheetControl1.Controls.OfType(Of DataGridView)().Single()
        Dim onMark As New DataGridViewCellMouseEventArgs(4, 1, grid.Columns(4).Width - 8, 8, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {onMark})
        Dim dropDown = CType(GetType(DevExpress.XtraSpreadsheet.SpreadsheetControl).GetField("m_FilterMenu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main.SpreadsheetControl1), ContextMenuStrip)
        Assert.Equal({"(All)", "MEERA MEHTA", "SURESH SHARMA"}, dropDown.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        dropDown.Items(1).PerformClick()
        Assert.Equal({"MEERA MEHTA"}, {2, 3}.Except(HiddenRows(MdlMain.sheet)).Select(Function(r) MdlMain.sheet.Cells(r, 4).DisplayText))
        Click(main, "ClearFilterMenuItem_Click")
        Assert.Empty(HiddenRows(MdlMain.sheet))
        main.Dispose()
    End Sub

    <Fact>
    Public Sub SaveWritesTheWorkbookBackToItsFile()
        Dim file As String = Path.Combine(Path.GetTempPath(), "save-" & Guid.NewGuid().ToString("N") & ".xlsm")
        IO.File.Copy(MainProgramTests.Sample("Regular26Q.xlsm"), file)
        Try
            Dim main As New Frm_ExcelUtility()
            main.SendOption(file, "26Q")
            MdlMain.sheet.Cells(2, 4).SetValue("SURESH KUMAR SHARMA")
            Assert.True(main.SpreadsheetControl1.Modified)
            Click(main, "btn_Save_Click", Nothing)
            Assert.False(main.SpreadsheetControl1.Modified)
            Dim reopened As New Frm_ExcelUtility()
            reopened.SendOption(file, "26Q")
            Assert.Equal("SURESH KUMAR SHARMA", MdlMain.sheet.Cells(2, 4).DisplayText)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
