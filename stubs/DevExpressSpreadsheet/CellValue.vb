' Stand-in for DevExpress Spreadsheet (not to be had here): cell values, the stored cell, filter
' values, and how a value is shown as text.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace DevExpress.Spreadsheet

    ''' <summary>
    ''' A cell's value: empty, text, a number or a truth value. Dates are numbers (days since
    ''' 1899-12-30) that remember they were dates, so ToString shows them as dd/MM/yyyy.
    ''' </summary>
    Public Class CellValue
        Friend ReadOnly Raw As Object
        Friend ReadOnly IsDate As Boolean

        Friend Sub New(raw As Object, isDate As Boolean)
            Me.Raw = raw
            Me.IsDate = isDate
        End Sub

        Public Overrides Function ToString() As String
            If IsDate AndAlso TypeOf Raw Is Double Then
                Return DateTime.FromOADate(CDbl(Raw)).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            End If
            Return CellText.Plain(Raw)
        End Function

        Public Shared Widening Operator CType(value As String) As CellValue
            Return New CellValue(CellText.ToRaw(value), False)
        End Operator

        Public Shared Widening Operator CType(value As Double) As CellValue
            Return New CellValue(value, False)
        End Operator

        Public Shared Widening Operator CType(value As Integer) As CellValue
            Return New CellValue(CDbl(value), False)
        End Operator

        Public Shared Widening Operator CType(value As Long) As CellValue
            Return New CellValue(CDbl(value), False)
        End Operator

        Public Shared Widening Operator CType(value As Decimal) As CellValue
            Return New CellValue(CDbl(value), False)
        End Operator

        Public Shared Widening Operator CType(value As Boolean) As CellValue
            Return New CellValue(value, False)
        End Operator

        Public Shared Widening Operator CType(value As Date) As CellValue
            Return New CellValue(value.ToOADate(), True)
        End Operator
    End Class

    ''' <summary>One criterion of a custom autofilter: a text with * and ? wildcards, or "blank".</summary>
    Public Class FilterValue
        Private ReadOnly m_Blank As Boolean
        Private ReadOnly m_Pattern As Regex

        Private Shared ReadOnly s_Blank As New FilterValue(True, Nothing)

        Private Sub New(blank As Boolean, text As String)
            m_Blank = blank
            If Not blank Then
                Dim pattern As String = "^" & Regex.Escape(text).Replace("\*", ".*").Replace("\?", ".") & "$"
                m_Pattern = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
        End Sub

        Public Shared ReadOnly Property FilterByBlank As FilterValue
            Get
                Return s_Blank
            End Get
        End Property

        Public Shared Widening Operator CType(value As String) As FilterValue
            Return New FilterValue(False, If(value, ""))
        End Operator

        ''' <summary>True when a cell showing this text meets the criterion.</summary>
        Friend Function Matches(text As String) As Boolean
            If m_Blank Then Return text.Trim() = ""
            Return m_Pattern.IsMatch(text)
        End Function
    End Class

    ''' <summary>What one cell holds. Dirty marks what changed since the file was loaded or saved.</summary>
    Friend Class CellData
        Friend Const DirtyContent As Integer = 1
        Friend Const DirtyFill As Integer = 2
        Friend Const DirtyFormat As Integer = 4
        Friend Const DirtyAll As Integer = 7

        ''' <summary>Nothing, String, Double or Boolean (for a formula: its last result).</summary>
        Friend Value As Object
        ''' <summary>"=..." or "".</summary>
        Friend Formula As String = ""
        Friend Fill As Color = Color.Empty
        ''' <summary>Excel number format code; "" is General.</summary>
        Friend NumberFormat As String = ""
        Friend Dirty As Integer

        Friend Function HasContent() As Boolean
            Return Value IsNot Nothing OrElse Formula <> ""
        End Function

        Friend Function IsBlank() As Boolean
            Return Not HasContent() AndAlso Fill.IsEmpty AndAlso NumberFormat = ""
        End Function

        Friend Function Copy() As CellData
            Dim d As New CellData()
            d.Value = Value
            d.Formula = Formula
            d.Fill = Fill
            d.NumberFormat = NumberFormat
            d.Dirty = CellData.DirtyAll
            Return d
        End Function
    End Class

    ''' <summary>Turns values into text the way the sheet shows them.</summary>
    Friend Module CellText
        Private ReadOnly s_Formats As New Dictionary(Of String, ExcelNumberFormat.NumberFormat)

        ''' <summary>Normalises what callers pass to SetValue or Value into Nothing, String, Double or Boolean.</summary>
        Friend Function ToRaw(value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is CellValue Then Return DirectCast(value, CellValue).Raw
            If TypeOf value Is String Then
                If CStr(value) = "" Then Return Nothing
                Return value
            End If
            If TypeOf value Is Boolean Then Return value
            If TypeOf value Is Date Then Return CDate(value).ToOADate()
            If TypeOf value Is Double OrElse TypeOf value Is Single OrElse TypeOf value Is Decimal OrElse
               TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Short OrElse TypeOf value Is Byte Then
                Return Convert.ToDouble(value)
            End If
            Return value.ToString()
        End Function

        ''' <summary>The value without number format: 1000 as "1000", 0.5 as "0.5".</summary>
        Friend Function Plain(raw As Object) As String
            If raw Is Nothing Then Return ""
            If TypeOf raw Is Double Then Return CDbl(raw).ToString("G15", CultureInfo.InvariantCulture)
            If TypeOf raw Is Boolean Then Return If(CBool(raw), "TRUE", "FALSE")
            Return raw.ToString()
        End Function

        ''' <summary>The text a cell shows: numbers through its number format, the rest as they are.</summary>
        Friend Function Display(d As CellData) As String
            If d Is Nothing OrElse d.Value Is Nothing Then Return ""
            If Not TypeOf d.Value Is Double Then Return Plain(d.Value)
            Dim nf As ExcelNumberFormat.NumberFormat = GetFormat(d.NumberFormat)
            If nf Is Nothing Then Return Plain(d.Value)
            Try
                Return nf.Format(CDbl(d.Value), CultureInfo.InvariantCulture, False)
            Catch ex As Exception
                Return Plain(d.Value)
            End Try
        End Function

        Friend Function IsDateFormat(format As String) As Boolean
            Dim nf As ExcelNumberFormat.NumberFormat = GetFormat(format)
            Return nf IsNot Nothing AndAlso nf.IsDateTimeFormat
        End Function

        ''' <summary>The parsed format, or Nothing for General, text and formats that do not parse.</summary>
        Private Function GetFormat(format As String) As ExcelNumberFormat.NumberFormat
            If format = "" OrElse format = "@" OrElse String.Equals(format, "General", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            SyncLock s_Formats
                Dim nf As ExcelNumberFormat.NumberFormat = Nothing
                If Not s_Formats.TryGetValue(format, nf) Then
                    nf = New ExcelNumberFormat.NumberFormat(format)
                    If Not nf.IsValid Then nf = Nothing
                    s_Formats(format) = nf
                End If
                Return nf
            End SyncLock
        End Function

        ''' <summary>
        ''' Format code of a built-in number format id (files store these ids without the code).
        ''' Id 14, the short date, is shown day first as the returns expect.
        ''' </summary>
        Friend Function BuiltInFormat(id As Integer) As String
            Select Case id
                Case 1 : Return "0"
                Case 2 : Return "0.00"
                Case 3 : Return "#,##0"
                Case 4 : Return "#,##0.00"
                Case 9 : Return "0%"
                Case 10 : Return "0.00%"
                Case 11 : Return "0.00E+00"
                Case 14 : Return "dd/mm/yyyy"
                Case 15 : Return "d-mmm-yy"
                Case 16 : Return "d-mmm"
                Case 17 : Return "mmm-yy"
                Case 18 : Return "h:mm AM/PM"
                Case 19 : Return "h:mm:ss AM/PM"
                Case 20 : Return "h:mm"
                Case 21 : Return "h:mm:ss"
                Case 22 : Return "dd/mm/yyyy h:mm"
                Case 49 : Return "@"
                Case Else : Return ""
            End Select
        End Function
    End Module

End Namespace
