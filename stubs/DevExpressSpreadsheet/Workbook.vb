' Stand-in for DevExpress Spreadsheet (not to be had here): the in-memory workbook, its sheet
' collections and the worksheet.
Imports System.Globalization

Namespace DevExpress.Spreadsheet

    ''' <summary>The document behind SpreadsheetControl.Document.</summary>
    Public Interface IWorkbook
        ReadOnly Property Worksheets As WorksheetCollection
        ReadOnly Property Sheets As SheetCollection
        Sub BeginUpdate()
        Sub EndUpdate()
        Function LoadDocument(fileName As String, format As DocumentFormat) As Boolean
        Sub SaveDocument(fileName As String)
        Sub SaveDocument(fileName As String, format As DocumentFormat)
    End Interface

    ''' <summary>
    ''' The workbook: an ordered list of sheets, the file as ClosedXML read it, and counters the
    ''' control watches (Version for any change, Layout for a new file or a sheet shown or hidden).
    ''' </summary>
    Friend Class WorkbookModel
        Implements IWorkbook

        Friend ReadOnly SheetList As New List(Of Worksheet)
        ''' <summary>The file as ClosedXML read it (it keeps the bytes it read from); Save writes into it.</summary>
        Friend Source As ClosedXML.Excel.XLWorkbook
        Friend Active As Worksheet
        Friend UpdateLevel As Integer
        Friend Version As Integer
        Friend Layout As Integer
        ''' <summary>Set by every change since the file was loaded; SpreadsheetControl.Modified.</summary>
        Friend Modified As Boolean

        ''' <summary>Raised when code or the user picks another sheet, or a file was loaded.</summary>
        Friend Event ActiveSheetChanged()
        ''' <summary>Raised when code selects a cell (scroll False) or scrolls to one (scroll True).</summary>
        Friend Event SelectionRequested(sheet As Worksheet, target As Range, scroll As Boolean)
        ''' <summary>Raised by EndUpdate when the last update level closes.</summary>
        Friend Event UpdateEnded()

        Friend Sub New()
            Worksheets = New WorksheetCollection(Me)
            Sheets = New SheetCollection(Me)
            SheetList.Add(New Worksheet(Me, "Sheet1"))
            Active = SheetList(0)
        End Sub

        Public ReadOnly Property Worksheets As WorksheetCollection Implements IWorkbook.Worksheets
        Public ReadOnly Property Sheets As SheetCollection Implements IWorkbook.Sheets

        Public Sub BeginUpdate() Implements IWorkbook.BeginUpdate
            UpdateLevel += 1
        End Sub

        Public Sub EndUpdate() Implements IWorkbook.EndUpdate
            If UpdateLevel > 0 Then UpdateLevel -= 1
            If UpdateLevel = 0 Then RaiseEvent UpdateEnded()
        End Sub

        ''' <summary>
        ''' Reads the file through ClosedXML. Sheets whose names were already there keep their
        ''' Worksheet objects (now holding the file's cells), so references held by callers stay live.
        ''' </summary>
        Public Function LoadDocument(fileName As String, format As DocumentFormat) As Boolean Implements IWorkbook.LoadDocument
            WorkbookFile.Load(Me, fileName)
            UpdateLevel = 0
            Layout += 1
            Changed()
            Modified = False
            RaiseEvent ActiveSheetChanged()
            Return True
        End Function

        Public Sub SaveDocument(fileName As String) Implements IWorkbook.SaveDocument
            WorkbookFile.Save(Me, fileName)
        End Sub

        Public Sub SaveDocument(fileName As String, format As DocumentFormat) Implements IWorkbook.SaveDocument
            WorkbookFile.Save(Me, fileName)
        End Sub

        Friend Sub Changed()
            Version += 1
            Modified = True
        End Sub

        Friend Sub SetActive(sheet As Worksheet)
            If sheet Is Active Then Return
            Active = sheet
            RaiseEvent ActiveSheetChanged()
        End Sub

        Friend Sub RequestSelection(sheet As Worksheet, target As Range, scroll As Boolean)
            RaiseEvent SelectionRequested(sheet, target, scroll)
        End Sub

        Friend Function FindSheet(name As String) As Worksheet
            For Each s As Worksheet In SheetList
                If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The worksheets by name, and the active one.</summary>
    Public Class WorksheetCollection
        Private ReadOnly m_Book As WorkbookModel

        Friend Sub New(book As WorkbookModel)
            m_Book = book
        End Sub

        ''' <summary>The sheet of that name (not case-sensitive); an unknown name throws.</summary>
        Default Public ReadOnly Property Item(name As String) As Worksheet
            Get
                Dim s As Worksheet = m_Book.FindSheet(name)
                If s Is Nothing Then Throw New ArgumentException("Worksheet not found: " & name)
                Return s
            End Get
        End Property

        Public Property ActiveWorksheet As Worksheet
            Get
                Return m_Book.Active
            End Get
            Set(value As Worksheet)
                m_Book.SetActive(value)
            End Set
        End Property
    End Class

    ''' <summary>All sheets of the workbook (here only worksheets).</summary>
    Public Class SheetCollection
        Private ReadOnly m_Book As WorkbookModel

        Friend Sub New(book As WorkbookModel)
            m_Book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Book.SheetList.Count
            End Get
        End Property
    End Class

    ''' <summary>The rows of a worksheet.</summary>
    Public Class RowCollection
        Private ReadOnly m_Sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            m_Sheet = sheet
        End Sub

        ''' <summary>Index of the last row holding a value, a formula or formatting; -1 if none.</summary>
        Public ReadOnly Property LastUsedIndex As Integer
            Get
                Return m_Sheet.LastRow(True)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One sheet: cells kept by row and column (zero-based), rows hidden by the autofilter,
    ''' frozen rows, the selected cell and column widths read from the file.
    ''' </summary>
    Public Class Worksheet
        Friend ReadOnly Book As WorkbookModel
        Friend ReadOnly Data As New Dictionary(Of Integer, Dictionary(Of Integer, CellData))
        Friend ReadOnly HiddenRows As New HashSet(Of Integer)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Integer)
        Friend FrozenRowCount As Integer

        Private m_Visibility As WorksheetVisibilityType = WorksheetVisibilityType.Visible
        Private m_Selected As DevExpress.Spreadsheet.Range

        Friend Sub New(book As WorkbookModel, name As String)
            Me.Book = book
            Me.Name = name
            Cells = New CellCollection(Me)
            Range = New RangeProvider(Me)
            Rows = New RowCollection(Me)
            AutoFilter = New SheetAutoFilter(Me)
            m_Selected = New Cell(Me, 0, 0)
        End Sub

        Public ReadOnly Property Name As String
        ''' <summary>All cells: Cells(row, column) zero-based, or Cells("B7").</summary>
        Public ReadOnly Property Cells As CellCollection
        ''' <summary>Ranges by A1 reference: Range("A2:Q2").</summary>
        Public ReadOnly Property Range As IRangeProvider
        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property AutoFilter As SheetAutoFilter

        ''' <summary>From A1 to the last row and column that hold a value or formula.</summary>
        Public Function GetDataRange() As CellRange
            Return New CellRange(Me, 0, 0, Math.Max(LastRow(False), 0), Math.Max(LastColumn(False), 0))
        End Function

        ''' <summary>Keeps rows 0 to rowOffset in view while scrolling.</summary>
        Public Sub FreezeRows(rowOffset As Integer)
            FrozenRowCount = rowOffset + 1
            Book.Changed()
        End Sub

        Public Property SelectedCell As DevExpress.Spreadsheet.Range
            Get
                Return m_Selected
            End Get
            Set(value As DevExpress.Spreadsheet.Range)
                m_Selected = value
                Book.RequestSelection(Me, value, False)
            End Set
        End Property

        Public Sub ScrollTo(target As DevExpress.Spreadsheet.Range)
            Book.RequestSelection(Me, target, True)
        End Sub

        Public Property VisibilityType As WorksheetVisibilityType
            Get
                Return m_Visibility
            End Get
            Set(value As WorksheetVisibilityType)
                If value = m_Visibility Then Return
                m_Visibility = value
                Book.Layout += 1
                Book.Changed()
            End Set
        End Property

        ''' <summary>Selection made in the grid by the user: no event back to the grid.</summary>
        Friend Sub SetSelectionQuiet(row As Integer, col As Integer)
            m_Selected = New Cell(Me, row, col)
        End Sub

        ''' <summary>Empties the sheet before a file is loaded into it.</summary>
        Friend Sub Reset(visibility As WorksheetVisibilityType)
            Data.Clear()
            HiddenRows.Clear()
            ColumnWidths.Clear()
            FrozenRowCount = 0
            m_Visibility = visibility
            m_Selected = New Cell(Me, 0, 0)
            AutoFilter.Clear()
        End Sub

        ' ---- cell storage ----

        Friend Function GetData(row As Integer, col As Integer) As CellData
            Dim cols As Dictionary(Of Integer, CellData) = Nothing
            If Not Data.TryGetValue(row, cols) Then Return Nothing
            Dim d As CellData = Nothing
            cols.TryGetValue(col, d)
            Return d
        End Function

        Friend Function EnsureData(row As Integer, col As Integer) As CellData
            Dim cols As Dictionary(Of Integer, CellData) = Nothing
            If Not Data.TryGetValue(row, cols) Then
                cols = New Dictionary(Of Integer, CellData)
                Data(row) = cols
            End If
            Dim d As CellData = Nothing
            If Not cols.TryGetValue(col, d) Then
                d = New CellData()
                cols(col) = d
            End If
            Return d
        End Function

        Friend Sub PutData(row As Integer, col As Integer, d As CellData)
            Dim cols As Dictionary(Of Integer, CellData) = Nothing
            If Not Data.TryGetValue(row, cols) Then
                cols = New Dictionary(Of Integer, CellData)
                Data(row) = cols
            End If
            cols(col) = d
        End Sub

        ''' <summary>Last row with a value or formula (or with any formatting too); -1 if none.</summary>
        Friend Function LastRow(withFormats As Boolean) As Integer
            Dim last As Integer = -1
            For Each pair As KeyValuePair(Of Integer, Dictionary(Of Integer, CellData)) In Data
                If pair.Key <= last Then Continue For
                For Each d As CellData In pair.Value.Values
                    If d.HasContent() OrElse (withFormats AndAlso Not d.IsBlank()) Then
                        last = pair.Key
                        Exit For
                    End If
                Next
            Next
            Return last
        End Function

        Friend Function LastColumn(withFormats As Boolean) As Integer
            Dim last As Integer = -1
            For Each cols As Dictionary(Of Integer, CellData) In Data.Values
                For Each pair As KeyValuePair(Of Integer, CellData) In cols
                    If pair.Key > last AndAlso (pair.Value.HasContent() OrElse (withFormats AndAlso Not pair.Value.IsBlank())) Then last = pair.Key
                Next
            Next
            Return last
        End Function

        Friend Function ValueAt(row As Integer, col As Integer) As CellValue
            Dim d As CellData = GetData(row, col)
            If d Is Nothing Then Return New CellValue(Nothing, False)
            Return New CellValue(d.Value, TypeOf d.Value Is Double AndAlso CellText.IsDateFormat(d.NumberFormat))
        End Function

        Friend Function DisplayTextAt(row As Integer, col As Integer) As String
            Return CellText.Display(GetData(row, col))
        End Function

        ''' <summary>Text to edit in the grid: the formula if there is one, else what the cell shows.</summary>
        Friend Function EditTextAt(row As Integer, col As Integer) As String
            Dim d As CellData = GetData(row, col)
            If d IsNot Nothing AndAlso d.Formula <> "" Then Return d.Formula
            Return CellText.Display(d)
        End Function

        Friend Sub SetRaw(row As Integer, col As Integer, raw As Object, isDate As Boolean)
            Dim d As CellData = EnsureData(row, col)
            d.Value = raw
            d.Formula = ""
            d.Dirty = d.Dirty Or CellData.DirtyContent
            If isDate AndAlso Not CellText.IsDateFormat(d.NumberFormat) Then
                d.NumberFormat = "dd/mm/yyyy"
                d.Dirty = d.Dirty Or CellData.DirtyFormat
            End If
            Book.Changed()
        End Sub

        ''' <summary>Keeps the formula text and, as its value, what the small evaluator makes of it.</summary>
        Friend Sub SetFormulaAt(row As Integer, col As Integer, formula As String)
            Dim d As CellData = EnsureData(row, col)
            d.Formula = formula
            d.Value = FormulaEvaluator.Evaluate(Me, formula)
            d.Dirty = d.Dirty Or CellData.DirtyContent
            Book.Changed()
        End Sub

        Friend Sub SetFillAt(row As Integer, col As Integer, color As Color)
            Dim d As CellData = EnsureData(row, col)
            d.Fill = color
            d.Dirty = d.Dirty Or CellData.DirtyFill
            Book.Changed()
        End Sub

        Friend Sub SetFormatAt(row As Integer, col As Integer, format As String)
            Dim d As CellData = EnsureData(row, col)
            d.NumberFormat = If(format, "")
            d.Dirty = d.Dirty Or CellData.DirtyFormat
            Book.Changed()
        End Sub

        Friend Sub ClearAt(row As Integer, col As Integer)
            If GetData(row, col) Is Nothing Then Return
            Dim d As New CellData()
            d.Dirty = CellData.DirtyAll
            PutData(row, col, d)
            Book.Changed()
        End Sub

        ''' <summary>
        ''' What the user typed: "=..." is a formula; in a cell not formatted as text, a number becomes
        ''' a number and a dd/MM/yyyy date a date; everything else stays text.
        ''' </summary>
        Friend Sub SetFromInput(row As Integer, col As Integer, text As String)
            Dim d As CellData = GetData(row, col)
            Dim format As String = If(d Is Nothing, "", d.NumberFormat)
            If text.Length > 1 AndAlso text.StartsWith("=") Then
                SetFormulaAt(row, col, text)
                Return
            End If
            If format <> "@" Then
                Dim number As Double
                If Double.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                    SetRaw(row, col, number, False)
                    Return
                End If
                Dim dateValue As Date
                If Date.TryParseExact(text.Trim(), {"dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dateValue) Then
                    SetRaw(row, col, dateValue.ToOADate(), True)
                    Return
                End If
            End If
            SetRaw(row, col, CellText.ToRaw(text), False)
        End Sub
    End Class

End Namespace
