' Stand-in for DevExpress Spreadsheet (not to be had here): cell ranges, cells, A1 references and
' a small formula evaluator (numbers, cell references, + - * /, parentheses and SUM).
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace DevExpress.Spreadsheet

    ''' <summary>
    ''' A rectangle of cells on one sheet (zero-based, inclusive). Reading gives the top-left
    ''' cell's value; writing a value, formula, fill or format sets every cell.
    ''' </summary>
    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Property TopRowIndex As Integer
        Friend ReadOnly Property LeftColumnIndex As Integer
        Public ReadOnly Property BottomRowIndex As Integer
        Friend ReadOnly Property RightColumnIndex As Integer

        Friend Sub New(sheet As Worksheet, top As Integer, left As Integer, bottom As Integer, right As Integer)
            Me.Sheet = sheet
            TopRowIndex = top
            LeftColumnIndex = left
            BottomRowIndex = bottom
            RightColumnIndex = right
        End Sub

        ''' <summary>The cell at these offsets from the range's top-left cell.</summary>
        Default Public ReadOnly Property Item(rowOffset As Integer, columnOffset As Integer) As Cell
            Get
                Return New Cell(Sheet, TopRowIndex + rowOffset, LeftColumnIndex + columnOffset)
            End Get
        End Property

        Public Property Value As CellValue
            Get
                Return Sheet.ValueAt(TopRowIndex, LeftColumnIndex)
            End Get
            Set(value As CellValue)
                Dim raw As Object = If(value Is Nothing, Nothing, value.Raw)
                Dim isDate As Boolean = value IsNot Nothing AndAlso value.IsDate
                ForEachCell(Sub(r, c) Sheet.SetRaw(r, c, raw, isDate))
            End Set
        End Property

        ''' <summary>Sets text, numbers (any numeric type), truth values or dates; Nothing, DBNull and "" empty the cell.</summary>
        Public Sub SetValue(value As Object)
            Dim raw As Object = CellText.ToRaw(value)
            Dim isDate As Boolean = TypeOf value Is Date OrElse (TypeOf value Is CellValue AndAlso DirectCast(value, CellValue).IsDate)
            ForEachCell(Sub(r, c) Sheet.SetRaw(r, c, raw, isDate))
        End Sub

        ''' <summary>The text the top-left cell shows, through its number format.</summary>
        Public ReadOnly Property DisplayText As String
            Get
                Return Sheet.DisplayTextAt(TopRowIndex, LeftColumnIndex)
            End Get
        End Property

        ''' <summary>
        ''' The formula ("=...") of the top-left cell, empty for a constant. Setting a formula on
        ''' several cells moves its relative references along, as filling down does.
        ''' </summary>
        Public Property Formula As String
            Get
                Dim d As CellData = Sheet.GetData(TopRowIndex, LeftColumnIndex)
                If d Is Nothing Then Return ""
                Return d.Formula
            End Get
            Set(value As String)
                If value Is Nothing OrElse Not value.StartsWith("=") Then
                    SetValue(value)
                    Return
                End If
                ForEachCell(Sub(r, c) Sheet.SetFormulaAt(r, c, FormulaEvaluator.Shift(value, r - TopRowIndex, c - LeftColumnIndex)))
            End Set
        End Property

        Public Property FillColor As Color
            Get
                Dim d As CellData = Sheet.GetData(TopRowIndex, LeftColumnIndex)
                Return If(d Is Nothing, Color.Empty, d.Fill)
            End Get
            Set(value As Color)
                ForEachCell(Sub(r, c) Sheet.SetFillAt(r, c, value))
            End Set
        End Property

        Public Property NumberFormat As String
            Get
                Dim d As CellData = Sheet.GetData(TopRowIndex, LeftColumnIndex)
                Return If(d Is Nothing, "", d.NumberFormat)
            End Get
            Set(value As String)
                ForEachCell(Sub(r, c) Sheet.SetFormatAt(r, c, value))
            End Set
        End Property

        ''' <summary>"D5" for one cell, "A2:Q2" for more.</summary>
        Public Function GetReferenceA1() As String
            Dim first As String = A1.CellName(TopRowIndex, LeftColumnIndex)
            If TopRowIndex = BottomRowIndex AndAlso LeftColumnIndex = RightColumnIndex Then Return first
            Return first & ":" & A1.CellName(BottomRowIndex, RightColumnIndex)
        End Function

        ''' <summary>Copies the source cells' values (not formulas or formats) here, from the top-left cell on.</summary>
        Public Sub CopyFrom(source As Range, options As PasteSpecial)
            ' options is not read, so only values are copied whatever is passed, whereas
            ' DevExpress's PasteSpecial has further members that choose formats, formulas and
            ' other parts to copy.
            Dim values As New List(Of Tuple(Of Integer, Integer, CellValue))
            For r As Integer = source.TopRowIndex To source.BottomRowIndex
                For c As Integer = source.LeftColumnIndex To source.RightColumnIndex
                    values.Add(Tuple.Create(r - source.TopRowIndex, c - source.LeftColumnIndex, source.Sheet.ValueAt(r, c)))
                Next
            Next
            For Each v As Tuple(Of Integer, Integer, CellValue) In values
                Sheet.SetRaw(TopRowIndex + v.Item1, LeftColumnIndex + v.Item2, v.Item3.Raw, False)
            Next
        End Sub

        ''' <summary>Removes values, formulas and formats.</summary>
        Public Sub Clear()
            ForEachCell(Sub(r, c) Sheet.ClearAt(r, c))
        End Sub

        Private Sub ForEachCell(action As Action(Of Integer, Integer))
            For r As Integer = TopRowIndex To BottomRowIndex
                For c As Integer = LeftColumnIndex To RightColumnIndex
                    action(r, c)
                Next
            Next
        End Sub
    End Class

    ''' <summary>Every range handed out is a CellRange.</summary>
    Public Class CellRange
        Inherits Range

        Friend Sub New(sheet As Worksheet, top As Integer, left As Integer, bottom As Integer, right As Integer)
            MyBase.New(sheet, top, left, bottom, right)
        End Sub
    End Class

    ''' <summary>A single cell.</summary>
    Public Class Cell
        Inherits CellRange

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
            MyBase.New(sheet, row, column, row, column)
        End Sub
    End Class

    ''' <summary>All cells of a sheet; also reachable by A1 name.</summary>
    Public Class CellCollection
        Inherits CellRange

        Friend Sub New(sheet As Worksheet)
            MyBase.New(sheet, 0, 0, A1.MaxRow, A1.MaxColumn)
        End Sub

        Default Public Overloads ReadOnly Property Item(reference As String) As Cell
            Get
                Dim box() As Integer = A1.Parse(reference)
                Return New Cell(Sheet, box(0), box(1))
            End Get
        End Property
    End Class

    ''' <summary>Ranges of a sheet by A1 reference.</summary>
    Public Interface IRangeProvider
        Default ReadOnly Property Item(reference As String) As Range
    End Interface

    Friend Class RangeProvider
        Implements IRangeProvider

        Private ReadOnly m_Sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            m_Sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(reference As String) As Range Implements IRangeProvider.Item
            Get
                Dim box() As Integer = A1.Parse(reference)
                If box(0) = box(2) AndAlso box(1) = box(3) Then Return New Cell(m_Sheet, box(0), box(1))
                Return New CellRange(m_Sheet, box(0), box(1), box(2), box(3))
            End Get
        End Property
    End Class

    ''' <summary>A1 names: "B7" is row 6, column 1.</summary>
    Friend Module A1
        Friend Const MaxRow As Integer = 1048575
        Friend Const MaxColumn As Integer = 16383
        Private ReadOnly s_Cell As New Regex("^\$?([A-Za-z]{1,3})\$?([0-9]+)$")

        Friend Function ColumnName(column As Integer) As String
            Dim name As String = ""
            Dim n As Integer = column + 1
            While n > 0
                name = ChrW(AscW("A"c) + (n - 1) Mod 26) & name
                n = (n - 1) \ 26
            End While
            Return name
        End Function

        Friend Function CellName(row As Integer, column As Integer) As String
            Return ColumnName(column) & (row + 1).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>"C5" or "A2:Q2" (with or without $) as {top, left, bottom, right}.</summary>
        Friend Function Parse(reference As String) As Integer()
            Dim parts() As String = reference.Trim().Split(":"c)
            Dim first() As Integer = ParseCell(parts(0))
            Dim last() As Integer = If(parts.Length > 1, ParseCell(parts(1)), first)
            Return {Math.Min(first(0), last(0)), Math.Min(first(1), last(1)), Math.Max(first(0), last(0)), Math.Max(first(1), last(1))}
        End Function

        Friend Function ParseCell(name As String) As Integer()
            Dim m As Match = s_Cell.Match(name.Trim())
            If Not m.Success Then Throw New ArgumentException("Not a cell reference: " & name)
            Dim column As Integer = 0
            For Each ch As Char In m.Groups(1).Value.ToUpperInvariant()
                column = column * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return {Integer.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture) - 1, column - 1}
        End Function
    End Module

    ''' <summary>
    ''' Works out simple formulas: numbers, cell references, + - * /, parentheses and SUM over
    ''' cells and ranges. Anything else gives no value (the formula text is still kept).
    ''' </summary>
    Friend Class FormulaEvaluator
        Private Shared ReadOnly s_Reference As New Regex("\G\$?[A-Za-z]{1,3}\$?[0-9]+(:\$?[A-Za-z]{1,3}\$?[0-9]+)?(?![A-Za-z0-9_(])")
        Private Shared ReadOnly s_Relative As New Regex("(?<![A-Za-z0-9_$])(\$?)([A-Za-z]{1,3})(\$?)([0-9]+)(?![A-Za-z0-9_(])")
        Private ReadOnly m_Sheet As Worksheet
        Private ReadOnly m_Text As String
        Private m_Pos As Integer

        Private Sub New(sheet As Worksheet, text As String)
            m_Sheet = sheet
            m_Text = text
        End Sub

        ''' <summary>The formula's value as a Double, or Nothing when it cannot be worked out here.</summary>
        Friend Shared Function Evaluate(sheet As Worksheet, formula As String) As Object
            ' Any exception here, such as an unknown function, yields Nothing and the cell keeps
            ' no value, whereas DevExpress puts an error value in the cell.
            Try
                Dim ev As New FormulaEvaluator(sheet, formula.Substring(1))
                Dim result As Double = ev.ParseSum()
                ev.SkipSpaces()
                ' A division by zero leaves Infinity or NaN here, so the formula gets no value,
                ' where DevExpress gives the #DIV/0! error value.
                If ev.m_Pos < ev.m_Text.Length OrElse Double.IsNaN(result) OrElse Double.IsInfinity(result) Then Return Nothing
                Return result
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Moves the relative references of a formula by rows and columns ("M4" one row down is "M5").</summary>
        Friend Shared Function Shift(formula As String, rows As Integer, columns As Integer) As String
            If rows = 0 AndAlso columns = 0 Then Return formula
            Return s_Relative.Replace(formula,
                Function(m)
                    Dim cell() As Integer = A1.ParseCell(m.Groups(2).Value & m.Groups(4).Value)
                    Dim col As String = If(m.Groups(1).Value = "$", m.Groups(2).Value, A1.ColumnName(cell(1) + columns))
                    Dim row As Integer = If(m.Groups(3).Value = "$", cell(0), cell(0) + rows) + 1
                    Return m.Groups(1).Value & col & m.Groups(3).Value & row.ToString(CultureInfo.InvariantCulture)
                End Function)
        End Function

        Private Function ParseSum() As Double
            Dim value As Double = ParseProduct()
            Do
                SkipSpaces()
                If Peek() = "+"c Then
                    m_Pos += 1
                    value += ParseProduct()
                ElseIf Peek() = "-"c Then
                    m_Pos += 1
                    value -= ParseProduct()
                Else
                    Return value
                End If
            Loop
        End Function

        Private Function ParseProduct() As Double
            Dim value As Double = ParseFactor()
            Do
                SkipSpaces()
                If Peek() = "*"c Then
                    m_Pos += 1
                    value *= ParseFactor()
                ElseIf Peek() = "/"c Then
                    m_Pos += 1
                    value /= ParseFactor()
                Else
                    Return value
                End If
            Loop
        End Function

        Private Function ParseFactor() As Double
            SkipSpaces()
            Dim ch As Char = Peek()
            If ch = "-"c Then
                m_Pos += 1
                Return -ParseFactor()
            ElseIf ch = "+"c Then
                m_Pos += 1
                Return ParseFactor()
            ElseIf ch = "("c Then
                m_Pos += 1
                Dim inner As Double = ParseSum()
                Expect(")"c)
                Return inner
            ElseIf Char.IsDigit(ch) OrElse ch = "."c Then
                Dim start As Integer = m_Pos
                While m_Pos < m_Text.Length AndAlso (Char.IsDigit(m_Text(m_Pos)) OrElse m_Text(m_Pos) = "."c)
                    m_Pos += 1
                End While
                Return Double.Parse(m_Text.Substring(start, m_Pos - start), CultureInfo.InvariantCulture)
            ElseIf m_Text.Length - m_Pos >= 4 AndAlso String.Compare(m_Text.Substring(m_Pos, 4), "SUM(", StringComparison.OrdinalIgnoreCase) = 0 Then
                m_Pos += 4
                Return ParseSumArguments()
            End If
            Dim m As Match = s_Reference.Match(m_Text, m_Pos)
            If m.Success AndAlso Not m.Groups(1).Success Then
                m_Pos += m.Length
                Return NumberAt(A1.ParseCell(m.Value))
            End If
            Throw New FormatException("Unsupported formula")
        End Function

        ''' <summary>SUM's arguments up to ")": ranges add their numbers (text is skipped), other arguments their value.</summary>
        Private Function ParseSumArguments() As Double
            Dim total As Double = 0
            Do
                SkipSpaces()
                If Peek() = ")"c Then Exit Do
                Dim m As Match = s_Reference.Match(m_Text, m_Pos)
                Dim afterRef As Integer = m_Pos + m.Length
                While afterRef < m_Text.Length AndAlso m_Text(afterRef) = " "c
                    afterRef += 1
                End While
                If m.Success AndAlso afterRef < m_Text.Length AndAlso (m_Text(afterRef) = ","c OrElse m_Text(afterRef) = ")"c) Then
                    m_Pos += m.Length
                    Dim box() As Integer = A1.Parse(m.Value)
                    For r As Integer = box(0) To box(2)
                        For c As Integer = box(1) To box(3)
                            Dim d As CellData = m_Sheet.GetData(r, c)
                            If d IsNot Nothing AndAlso TypeOf d.Value Is Double Then total += CDbl(d.Value)
                        Next
                    Next
                Else
                    total += ParseSum()
                End If
                SkipSpaces()
                If Peek() = ","c Then m_Pos += 1
            Loop
            Expect(")"c)
            Return total
        End Function

        ''' <summary>A cell as a number: empty is 0, text must read as a number.</summary>
        Private Function NumberAt(cell() As Integer) As Double
            Dim d As CellData = m_Sheet.GetData(cell(0), cell(1))
            If d Is Nothing OrElse d.Value Is Nothing Then Return 0
            If TypeOf d.Value Is Double Then Return CDbl(d.Value)
            If TypeOf d.Value Is Boolean Then Return If(CBool(d.Value), 1, 0)
            Return Double.Parse(CStr(d.Value), NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        Private Function Peek() As Char
            If m_Pos < m_Text.Length Then Return m_Text(m_Pos)
            Return ChrW(0)
        End Function

        Private Sub SkipSpaces()
            While m_Pos < m_Text.Length AndAlso m_Text(m_Pos) = " "c
                m_Pos += 1
            End While
        End Sub

        Private Sub Expect(ch As Char)
            SkipSpaces()
            If Peek() <> ch Then Throw New FormatException("Expected " & ch)
            m_Pos += 1
        End Sub
    End Class

End Namespace
