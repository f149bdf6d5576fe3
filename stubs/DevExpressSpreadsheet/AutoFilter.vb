' Stand-in for DevExpress Spreadsheet (not to be had here): the worksheet autofilter (custom
' "equal" criteria with wildcards or blank) and its sort.
Namespace DevExpress.Spreadsheet

    ''' <summary>
    ''' The autofilter of one sheet. Apply takes the header row; the filtered rows are those below
    ''' it down to the sheet's last data row. Rows that fail a column's criteria are hidden.
    ''' </summary>
    Public Class SheetAutoFilter
        Friend ReadOnly Sheet As Worksheet
        Friend Area As Range

        Friend Sub New(sheet As Worksheet)
            Me.Sheet = sheet
            Columns = New AutoFilterColumnCollection(Me)
            SortState = New SortState(Me)
        End Sub

        Public ReadOnly Property Columns As AutoFilterColumnCollection
        Public ReadOnly Property SortState As SortState

        Public Sub Apply(range As Range)
            Area = New CellRange(Sheet, range.TopRowIndex, range.LeftColumnIndex, range.BottomRowIndex, range.RightColumnIndex)
            Columns.Clear()
            Refilter()
        End Sub

        Public Sub Disable()
            Clear()
            Sheet.Book.Changed()
        End Sub

        Friend Sub Clear()
            Area = Nothing
            Columns.Clear()
            Sheet.HiddenRows.Clear()
        End Sub

        Friend Function FirstDataRow() As Integer
            Return Area.BottomRowIndex + 1
        End Function

        Friend Function LastDataRow() As Integer
            Return Math.Max(Sheet.LastRow(False), Area.BottomRowIndex)
        End Function

        ''' <summary>Hides every data row that fails any column's criteria; shows the rest.</summary>
        Friend Sub Refilter()
            Sheet.HiddenRows.Clear()
            If Area IsNot Nothing Then
                Dim active As List(Of AutoFilterColumn) = Columns.Active()
                For row As Integer = FirstDataRow() To LastDataRow()
                    For Each column As AutoFilterColumn In active
                        If Not column.Matches(Sheet.DisplayTextAt(row, Area.LeftColumnIndex + column.Offset)) Then
                            Sheet.HiddenRows.Add(row)
                            Exit For
                        End If
                    Next
                Next
            End If
            Sheet.Book.Changed()
        End Sub
    End Class

    ''' <summary>The filter columns, by offset from the filter's first column.</summary>
    Public Class AutoFilterColumnCollection
        Private ReadOnly m_Filter As SheetAutoFilter
        Private ReadOnly m_Columns As New Dictionary(Of Integer, AutoFilterColumn)

        Friend Sub New(filter As SheetAutoFilter)
            m_Filter = filter
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As AutoFilterColumn
            Get
                Dim column As AutoFilterColumn = Nothing
                If Not m_Columns.TryGetValue(index, column) Then
                    column = New AutoFilterColumn(m_Filter, index)
                    m_Columns(index) = column
                End If
                Return column
            End Get
        End Property

        Friend Sub Clear()
            m_Columns.Clear()
        End Sub

        Friend Function Active() As List(Of AutoFilterColumn)
            Return m_Columns.Values.Where(Function(c) c.HasCriteria).ToList()
        End Function
    End Class

    ''' <summary>One filter column with up to two criteria joined by And or Or.</summary>
    Public Class AutoFilterColumn
        Private ReadOnly m_Filter As SheetAutoFilter
        Friend ReadOnly Offset As Integer
        Private m_First As FilterValue
        Private m_Second As FilterValue
        Private m_And As Boolean

        Friend Sub New(filter As SheetAutoFilter, offset As Integer)
            m_Filter = filter
            Me.Offset = offset
        End Sub

        Friend ReadOnly Property HasCriteria As Boolean
            Get
                Return m_First IsNot Nothing
            End Get
        End Property

        ''' <summary>Shows only rows whose cell in this column meets criteria1 and/or criteria2.</summary>
        Public Sub ApplyCustomFilter(criteria1 As FilterValue, operator1 As FilterComparisonOperator,
                                     criteria2 As FilterValue, operator2 As FilterComparisonOperator, criteriaAnd As Boolean)
            If m_Filter.Area Is Nothing Then Throw New InvalidOperationException("The autofilter is not applied.")
            m_First = criteria1
            m_Second = criteria2
            m_And = criteriaAnd
            m_Filter.Refilter()
        End Sub

        ''' <summary>Shows the rows again that this column's criteria hid.</summary>
        Friend Sub ClearCriteria()
            m_First = Nothing
            m_Second = Nothing
            m_Filter.Refilter()
        End Sub

        Friend Function Matches(text As String) As Boolean
            Dim first As Boolean = m_First.Matches(text)
            If m_Second Is Nothing Then Return first
            If m_And Then Return first AndAlso m_Second.Matches(text)
            Return first OrElse m_Second.Matches(text)
        End Function
    End Class

    ''' <summary>Sorting of the filtered rows.</summary>
    Public Class SortState
        Private ReadOnly m_Filter As SheetAutoFilter

        Friend Sub New(filter As SheetAutoFilter)
            m_Filter = filter
        End Sub

        ''' <summary>
        ''' Sorts the data rows of the filter range by the column at columnOffset: numbers before
        ''' text, blanks last. Only the filter's columns move; equal rows keep their order.
        ''' </summary>
        Public Sub Sort(columnOffset As Integer, descending As Boolean)
            Dim area As Range = m_Filter.Area
            If area Is Nothing Then Throw New InvalidOperationException("The autofilter is not applied.")
            Dim sheet As Worksheet = m_Filter.Sheet
            Dim first As Integer = m_Filter.FirstDataRow()
            Dim last As Integer = m_Filter.LastDataRow()
            Dim left As Integer = area.LeftColumnIndex
            Dim width As Integer = area.RightColumnIndex - left + 1
            ' Each row as {sort key, cells of the filter columns}; the key column may lie outside them.
            Dim rows As New List(Of Tuple(Of CellData, CellData()))
            For row As Integer = first To last
                Dim cells(width - 1) As CellData
                For c As Integer = 0 To width - 1
                    cells(c) = sheet.GetData(row, left + c)
                Next
                rows.Add(Tuple.Create(sheet.GetData(row, left + columnOffset), cells))
            Next
            Dim byBlank = rows.OrderBy(Function(r) r.Item1 Is Nothing OrElse r.Item1.Value Is Nothing)
            Dim sorted As List(Of Tuple(Of CellData, CellData()))
            If descending Then
                sorted = byBlank.ThenByDescending(Function(r) r.Item1, New ValueComparer()).ToList()
            Else
                sorted = byBlank.ThenBy(Function(r) r.Item1, New ValueComparer()).ToList()
            End If
            For i As Integer = 0 To sorted.Count - 1
                For c As Integer = 0 To width - 1
                    Dim d As CellData = sorted(i).Item2(c)
                    If d IsNot Nothing Then
                        sheet.PutData(first + i, left + c, d.Copy())
                    ElseIf sheet.GetData(first + i, left + c) IsNot Nothing Then
                        sheet.PutData(first + i, left + c, New CellData() With {.Dirty = CellData.DirtyAll})
                    End If
                Next
            Next
            m_Filter.Refilter()
        End Sub

        ''' <summary>Numbers, then text (not case-sensitive), then truth values, then blanks.</summary>
        Private Class ValueComparer
            Implements IComparer(Of CellData)

            Public Function Compare(x As CellData, y As CellData) As Integer Implements IComparer(Of CellData).Compare
                Dim vx As Object = If(x Is Nothing, Nothing, x.Value)
                Dim vy As Object = If(y Is Nothing, Nothing, y.Value)
                Dim kx As Integer = Kind(vx)
                Dim ky As Integer = Kind(vy)
                If kx <> ky Then Return kx.CompareTo(ky)
                If kx = 0 Then Return CDbl(vx).CompareTo(CDbl(vy))
                If kx = 1 Then Return String.Compare(CStr(vx), CStr(vy), StringComparison.CurrentCultureIgnoreCase)
                If kx = 2 Then Return CBool(vx).CompareTo(CBool(vy))
                Return 0
            End Function

            Private Shared Function Kind(value As Object) As Integer
                If value Is Nothing Then Return 3
                If TypeOf value Is Double Then Return 0
                If TypeOf value Is Boolean Then Return 2
                Return 1
            End Function
        End Class
    End Class

End Namespace
