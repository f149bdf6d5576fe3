' Stand-in for DevExpress Spreadsheet (not to be had here): the spreadsheet control, showing the
' active worksheet in an editable grid with a strip of sheet tabs, and its option objects.
Imports System.Globalization
Imports System.Windows.Forms
Imports DevExpress.Spreadsheet

Namespace DevExpress.XtraSpreadsheet

    ''' <summary>
    ''' A grid (virtual mode: cells are read from the workbook as they are drawn) over the active
    ''' sheet, with a tab per visible sheet below it. What the user types goes into the cells;
    ''' fill colours show, frozen rows are frozen in the grid (Mono's grid does not keep them in
    ''' view when scrolling), and rows hidden by the autofilter are left out (the grid lists only
    ''' the sheet rows shown, and its row headers give their sheet numbers). Each header cell of
    ''' an applied autofilter carries a drop-down of its column's values. Changes
    ''' made by code appear at EndUpdate, when a sheet, cell or scroll position is picked, or
    ''' within 0.2 s.
    ''' </summary>
    Public Class SpreadsheetControl
        Inherits Control

        Private Const ExtraRows As Integer = 50
        Private Const MinRows As Integer = 100
        Private Const ExtraColumns As Integer = 4
        Private Const MinColumns As Integer = 26
        Private Shared ReadOnly SelectionColor As Color = Color.FromArgb(190, 215, 245)
        Private Const FilterMarkWidth As Integer = 16

        Private ReadOnly m_Book As New WorkbookModel()
        Private ReadOnly m_Grid As New DataGridView()
        Private ReadOnly m_Tabs As New ToolStrip()
        Private ReadOnly m_Timer As New Timer()
        Private ReadOnly m_FilterMenu As New ContextMenuStrip()
        ''' <summary>Sheet row shown in each grid row (ascending).</summary>
        Private m_RowMap As New List(Of Integer)
        Private m_Shown As Worksheet
        Private m_ShownVersion As Integer = -1
        Private m_ShownLayout As Integer = -1
        Private m_GridFrozen As Integer
        Private m_Moving As Boolean
        Private m_EditRow As Integer = -1
        Private m_EditColumn As Integer = -1
        Private m_Pending As DevExpress.Spreadsheet.Range
        Private m_PendingScroll As Boolean

        Public Sub New()
            m_Grid.Dock = DockStyle.Fill
            m_Grid.VirtualMode = True
            m_Grid.AllowUserToAddRows = False
            m_Grid.AllowUserToDeleteRows = False
            m_Grid.AllowUserToResizeRows = False
            m_Grid.SelectionMode = DataGridViewSelectionMode.CellSelect
            m_Grid.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            m_Grid.RowHeadersWidth = 60
            m_Grid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            m_Grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            m_Grid.RowTemplate.Height = 20
            m_Grid.BackgroundColor = SystemColors.Window
            m_Grid.DefaultCellStyle.SelectionBackColor = SelectionColor
            m_Grid.DefaultCellStyle.SelectionForeColor = SystemColors.ControlText
            m_Tabs.Dock = DockStyle.Bottom
            m_Tabs.GripStyle = ToolStripGripStyle.Hidden
            Controls.Add(m_Grid)
            Controls.Add(m_Tabs)

            AddHandler m_Grid.CellValueNeeded, AddressOf Grid_CellValueNeeded
            AddHandler m_Grid.CellValuePushed, AddressOf Grid_CellValuePushed
            AddHandler m_Grid.CellFormatting, AddressOf Grid_CellFormatting
            AddHandler m_Grid.CellBeginEdit, AddressOf Grid_CellBeginEdit
            AddHandler m_Grid.CellEndEdit, AddressOf Grid_CellEndEdit
            AddHandler m_Grid.CurrentCellChanged, AddressOf Grid_CurrentCellChanged
            AddHandler m_Grid.RowPostPaint, AddressOf Grid_RowPostPaint
            AddHandler m_Grid.Click, AddressOf Grid_Click
            AddHandler m_Grid.CellPainting, AddressOf Grid_CellPainting
            AddHandler m_Grid.CellMouseClick, AddressOf Grid_CellMouseClick
            AddHandler m_Book.ActiveSheetChanged, AddressOf Book_ActiveSheetChanged
            AddHandler m_Book.SelectionRequested, AddressOf Book_SelectionRequested
            AddHandler m_Book.UpdateEnded, AddressOf Book_UpdateEnded
            m_Timer.Interval = 200
            AddHandler m_Timer.Tick, AddressOf Timer_Tick
            SyncView()
        End Sub

        ''' <summary>The workbook; the same object for the control's whole life (LoadDocument refills it).</summary>
        Public ReadOnly Property Document As IWorkbook
            Get
                Return m_Book
            End Get
        End Property

        Public ReadOnly Property ActiveWorksheet As Worksheet
            Get
                Return m_Book.Active
            End Get
        End Property

        ''' <summary>Whether the workbook changed since it was loaded; saving does not clear it.</summary>
        Public Property Modified As Boolean
            Get
                Return m_Book.Modified
            End Get
            Set(value As Boolean)
                m_Book.Modified = value
            End Set
        End Property

        Public ReadOnly Property Options As New SpreadsheetControlOptions()

        Public Sub BeginUpdate()
            m_Book.BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            m_Book.EndUpdate()
        End Sub

        ''' <summary>Ends a cell edit in progress, keeping what was typed.</summary>
        Public Sub CloseCellEditor(mode As CellEditorEnterValueMode)
            ' mode is not read, so whatever has been typed is always committed to the cell being
            ' edited, where DevExpress acts on the mode passed.
            m_Grid.EndEdit()
        End Sub

        Public Sub SaveDocument(fileName As String)
            m_Grid.EndEdit()
            m_Book.SaveDocument(fileName)
        End Sub

        Public Sub SaveDocument(fileName As String, format As DevExpress.Spreadsheet.DocumentFormat)
            m_Grid.EndEdit()
            m_Book.SaveDocument(fileName, format)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            m_Grid.Focus()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ' Selections made before the control was shown are applied on the first tick.
            m_Pending = m_Book.Active.SelectedCell
            m_PendingScroll = False
            m_Timer.Start()
        End Sub

        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            m_Timer.Stop()
            MyBase.OnHandleDestroyed(e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                m_Timer.Dispose()
                m_FilterMenu.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' ---- keeping the grid in step with the workbook ----

        ''' <summary>Shows the active sheet: tabs, columns, the rows not hidden, frozen rows.</summary>
        Private Sub SyncView()
            Dim sheet As Worksheet = m_Book.Active
            Dim rebuild As Boolean = sheet IsNot m_Shown OrElse m_Book.Layout <> m_ShownLayout
            Dim reselect As Boolean = rebuild
            m_Moving = True
            Try
                If m_Book.Layout <> m_ShownLayout Then BuildTabs()
                For Each item As ToolStripItem In m_Tabs.Items
                    DirectCast(item, ToolStripButton).Checked = item.Tag Is sheet
                Next
                If rebuild Then
                    m_Grid.CancelEdit()
                    m_Grid.CurrentCell = Nothing
                    m_Grid.RowCount = 0
                    m_Grid.Columns.Clear()
                    m_RowMap.Clear()
                    m_GridFrozen = 0
                    m_Shown = sheet
                    m_ShownLayout = m_Book.Layout
                End If
                Dim columns As Integer = Math.Max(sheet.LastColumn(True) + 1 + ExtraColumns, MinColumns)
                While m_Grid.Columns.Count < columns
                    Dim index As Integer = m_Grid.Columns.Count
                    Dim column As New DataGridViewTextBoxColumn()
                    column.HeaderText = A1.ColumnName(index)
                    column.SortMode = DataGridViewColumnSortMode.NotSortable
                    Dim width As Integer = 0
                    column.Width = If(sheet.ColumnWidths.TryGetValue(index, width) AndAlso width > 4, width, 80)
                    m_Grid.Columns.Add(column)
                End While
                Dim rows As Integer = Math.Max(sheet.LastRow(True) + 1 + ExtraRows, MinRows)
                Dim map As New List(Of Integer)(rows)
                For row As Integer = 0 To rows - 1
                    If Not sheet.HiddenRows.Contains(row) Then map.Add(row)
                Next
                If Not map.SequenceEqual(m_RowMap) Then
                    Dim grown As Boolean = m_RowMap.Count <= map.Count AndAlso map.Take(m_RowMap.Count).SequenceEqual(m_RowMap)
                    If Not grown Then m_Grid.CurrentCell = Nothing
                    m_RowMap = map
                    m_Grid.RowCount = map.Count
                    If Not grown Then reselect = True
                End If
                Dim frozen As Integer = m_RowMap.TakeWhile(Function(r) r < sheet.FrozenRowCount).Count()
                If frozen <> m_GridFrozen Then
                    If m_GridFrozen > 0 Then m_Grid.Rows(0).Frozen = False
                    If frozen > 0 Then m_Grid.Rows(frozen - 1).Frozen = True
                    m_GridFrozen = frozen
                End If
                m_ShownVersion = m_Book.Version
            Finally
                m_Moving = False
            End Try
            If reselect Then MoveTo(sheet.SelectedCell, False)
            m_Grid.Invalidate()
        End Sub

        Private Sub BuildTabs()
            m_Tabs.Items.Clear()
            For Each sheet As Worksheet In m_Book.SheetList
                If sheet.VisibilityType <> WorksheetVisibilityType.Visible Then Continue For
                Dim button As New ToolStripButton(sheet.Name)
                button.Tag = sheet
                AddHandler button.Click, AddressOf Tab_Click
                m_Tabs.Items.Add(button)
            Next
        End Sub

        ''' <summary>Selects (or, with scroll, brings to the top-left) the target's first cell.</summary>
        Private Sub MoveTo(target As DevExpress.Spreadsheet.Range, scroll As Boolean)
            If target Is Nothing OrElse Not IsHandleCreated Then Return
            Dim row As Integer = m_RowMap.BinarySearch(target.TopRowIndex)
            Dim col As Integer = target.LeftColumnIndex
            If row < 0 OrElse col >= m_Grid.ColumnCount Then Return
            m_Moving = True
            Try
                If scroll Then
                    If row >= m_GridFrozen Then m_Grid.FirstDisplayedScrollingRowIndex = row
                    m_Grid.FirstDisplayedScrollingColumnIndex = col
                Else
                    m_Grid.CurrentCell = m_Grid(col, row)
                End If
            Catch ex As InvalidOperationException
                ' The grid refuses while it cannot leave the current cell; the selection stays in the sheet.
            Finally
                m_Moving = False
            End Try
        End Sub

        Private Sub Book_ActiveSheetChanged()
            If Not InvokeRequired Then SyncView()
        End Sub

        Private Sub Book_SelectionRequested(sheet As Worksheet, target As DevExpress.Spreadsheet.Range, scroll As Boolean)
            If sheet IsNot m_Book.Active Then Return
            If InvokeRequired Then
                m_Pending = target
                m_PendingScroll = scroll
                Return
            End If
            If sheet IsNot m_Shown OrElse m_Book.Version <> m_ShownVersion Then SyncView()
            MoveTo(target, scroll)
        End Sub

        Private Sub Book_UpdateEnded()
            If Not InvokeRequired Then SyncView()
        End Sub

        Private Sub Timer_Tick(sender As Object, e As EventArgs)
            If m_Book.Active IsNot m_Shown OrElse m_Book.Layout <> m_ShownLayout OrElse
               (m_Book.Version <> m_ShownVersion AndAlso m_Book.UpdateLevel = 0) Then SyncView()
            If m_Pending IsNot Nothing Then
                MoveTo(m_Pending, m_PendingScroll)
                m_Pending = Nothing
            End If
        End Sub

        Private Sub Tab_Click(sender As Object, e As EventArgs)
            m_Grid.EndEdit()
            m_Book.SetActive(DirectCast(DirectCast(sender, ToolStripButton).Tag, Worksheet))
        End Sub

        ' ---- the grid ----

        Private Sub Grid_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            If m_Shown Is Nothing OrElse e.RowIndex >= m_RowMap.Count Then Return
            Dim row As Integer = m_RowMap(e.RowIndex)
            If row = m_EditRow AndAlso e.ColumnIndex = m_EditColumn Then
                e.Value = m_Shown.EditTextAt(row, e.ColumnIndex)
            Else
                e.Value = m_Shown.DisplayTextAt(row, e.ColumnIndex)
            End If
        End Sub

        Private Sub Grid_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs)
            If m_Shown Is Nothing OrElse e.RowIndex >= m_RowMap.Count Then Return
            m_Shown.SetFromInput(m_RowMap(e.RowIndex), e.ColumnIndex, If(e.Value Is Nothing, "", e.Value.ToString()))
        End Sub

        Private Sub Grid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            m_EditRow = m_RowMap(e.RowIndex)
            m_EditColumn = e.ColumnIndex
        End Sub

        Private Sub Grid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
            m_EditRow = -1
            m_EditColumn = -1
        End Sub

        Private Sub Grid_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If m_Shown Is Nothing OrElse e.RowIndex < 0 OrElse e.RowIndex >= m_RowMap.Count OrElse e.ColumnIndex < 0 Then Return
            Dim d As CellData = m_Shown.GetData(m_RowMap(e.RowIndex), e.ColumnIndex)
            If d Is Nothing Then Return
            If Not d.Fill.IsEmpty Then
                e.CellStyle.BackColor = d.Fill
                ' A selected coloured cell keeps most of its colour, so a cell marked red still shows red.
                e.CellStyle.SelectionBackColor = Color.FromArgb((d.Fill.R * 3 + SelectionColor.R) \ 4, (d.Fill.G * 3 + SelectionColor.G) \ 4, (d.Fill.B * 3 + SelectionColor.B) \ 4)
            End If
            If TypeOf d.Value Is Double Then e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End Sub

        Private Sub Grid_CurrentCellChanged(sender As Object, e As EventArgs)
            If m_Moving OrElse m_Shown Is Nothing OrElse m_Grid.CurrentCell Is Nothing Then Return
            m_Shown.SetSelectionQuiet(m_RowMap(m_Grid.CurrentCell.RowIndex), m_Grid.CurrentCell.ColumnIndex)
        End Sub

        ''' <summary>Sheet row numbers (1-based, as the sheet shows them) in the row headers.</summary>
        Private Sub Grid_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)
            If e.RowIndex >= m_RowMap.Count Then Return
            Dim bounds As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, m_Grid.RowHeadersWidth - 4, e.RowBounds.Height)
            TextRenderer.DrawText(e.Graphics, (m_RowMap(e.RowIndex) + 1).ToString(CultureInfo.InvariantCulture), m_Grid.Font, bounds,
                                  SystemColors.ControlText, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
        End Sub

        Private Sub Grid_Click(sender As Object, e As EventArgs)
            OnClick(e)
        End Sub

        ' ---- autofilter drop-downs ----

        ''' <summary>The filter column offset of a grid cell in the header row of the applied autofilter, or -1.</summary>
        Private Function FilterOffset(rowIndex As Integer, columnIndex As Integer) As Integer
            If m_Shown Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= m_RowMap.Count OrElse columnIndex < 0 Then Return -1
            Dim area As DevExpress.Spreadsheet.Range = m_Shown.AutoFilter.Area
            If area Is Nothing OrElse m_RowMap(rowIndex) <> area.BottomRowIndex Then Return -1
            If columnIndex < area.LeftColumnIndex OrElse columnIndex > area.RightColumnIndex Then Return -1
            Return columnIndex - area.LeftColumnIndex
        End Function

        ''' <summary>Draws the cell, then a drop-down mark at its right edge.</summary>
        Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If FilterOffset(e.RowIndex, e.ColumnIndex) < 0 Then Return
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim mark As New Rectangle(e.CellBounds.Right - FilterMarkWidth - 2, e.CellBounds.Top + 2, FilterMarkWidth, e.CellBounds.Height - 5)
            e.Graphics.FillRectangle(SystemBrushes.Control, mark)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, mark)
            Dim middle As Integer = mark.Left + mark.Width \ 2
            Dim top As Integer = mark.Top + mark.Height \ 2 - 2
            e.Graphics.FillPolygon(SystemBrushes.ControlText, {New Point(middle - 4, top), New Point(middle + 4, top), New Point(middle, top + 4)})
            e.Handled = True
        End Sub

        ''' <summary>A click on the mark lists the column's values (from the filter's data rows) below it.</summary>
        Private Sub Grid_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            Dim offset As Integer = FilterOffset(e.RowIndex, e.ColumnIndex)
            If offset < 0 OrElse e.X < m_Grid.Columns(e.ColumnIndex).Width - FilterMarkWidth - 2 Then Return
            Dim filter As SheetAutoFilter = m_Shown.AutoFilter
            Dim values As New SortedSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
            For row As Integer = filter.FirstDataRow() To filter.LastDataRow()
                Dim text As String = m_Shown.DisplayTextAt(row, e.ColumnIndex)
                values.Add(If(text.Trim() = "", "", text))
            Next
            ' The menu lists each distinct shown value once plus (All), and a pick applies one
            ' Equal criterion, so a column keeps a single value at a time. DevExpress's autofilter
            ' drop-down instead offers a checked list, so several values can be kept at once,
            ' along with sort commands.
            m_FilterMenu.Items.Clear()
            m_FilterMenu.Tag = offset
            m_FilterMenu.Items.Add("(All)", Nothing, AddressOf FilterMenu_Click)
            For Each value As String In values
                Dim item As ToolStripItem = m_FilterMenu.Items.Add(If(value = "", "(Blanks)", value), Nothing, AddressOf FilterMenu_Click)
                item.Tag = If(value = "", FilterValue.FilterByBlank, CType(value, FilterValue))
            Next
            Dim cell As Rectangle = m_Grid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            m_FilterMenu.Show(m_Grid, cell.Left, cell.Bottom)
        End Sub

        ''' <summary>Filters the column on the value picked (equal), or clears its criteria for (All).</summary>
        Private Sub FilterMenu_Click(sender As Object, e As EventArgs)
            Dim column As AutoFilterColumn = m_Shown.AutoFilter.Columns(CInt(m_FilterMenu.Tag))
            Dim value As FilterValue = CType(DirectCast(sender, ToolStripItem).Tag, FilterValue)
            If value Is Nothing Then
                column.ClearCriteria()
            Else
                column.ApplyCustomFilter(value, FilterComparisonOperator.Equal, Nothing, FilterComparisonOperator.Equal, False)
            End If
        End Sub
    End Class

    ''' <summary>Settings the form designer gives the control (kept; the grid has its own).</summary>
    Public Class SpreadsheetControlOptions
        Public ReadOnly Property Import As New ImportOptions()
        Public Property Culture As CultureInfo = CultureInfo.CurrentCulture
        Public ReadOnly Property HorizontalScrollbar As New ScrollbarOptions()
        Public ReadOnly Property VerticalScrollbar As New ScrollbarOptions()
    End Class

    Public Class ImportOptions
        Public ReadOnly Property Csv As New CsvImportOptions()
        Public ReadOnly Property Txt As New TxtImportOptions()
    End Class

    Public Class CsvImportOptions
        Public Property Encoding As System.Text.Encoding = System.Text.Encoding.UTF8
    End Class

    Public Class TxtImportOptions
        Public Property Encoding As System.Text.Encoding = System.Text.Encoding.UTF8
    End Class

    Public Class ScrollbarOptions
        Public Property Visibility As SpreadsheetScrollbarVisibility = SpreadsheetScrollbarVisibility.Visible
    End Class

End Namespace
