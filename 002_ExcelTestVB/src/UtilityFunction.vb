' Shared helpers that turn raw cell or database values into strings, integers, decimals and dates,
' and append error messages to a log file. Each converter maps Nothing and DBNull to an empty or
' zero result, so callers never have to check for either. The date helpers move between
' day/month/year text and yyyyMMdd numbers in both directions, and ConvertlongtoDate reverses
' ConvertDateStrtoLong. Conversion failures never reach the caller: they become a default result,
' and logging errors are swallowed.
Imports Controllar
Imports DevExpress.Spreadsheet

Module UtilityFunction
#Region "Type conversion Functions"
    Public Function DBNullToStr(ByVal Value As Object) As String
        Dim result As String = String.Empty
        If Value Is Nothing Then
            result = ""
        Else
            If IsDBNull(Value) Then
                result = ""
            Else
                ' Only non-null values get here, and surrounding whitespace is trimmed.
                result = Convert.ToString(Value).Trim()
            End If
        End If
        Return result
    End Function

    Public Function DBNullToint(ByVal Value As Object) As Integer
        Dim result As Integer = 0
        If Value Is Nothing Then
            result = 0
        Else
            If IsDBNull(Value) Then
                result = 0
            Else
                Try
                    ' Values that cannot convert, such as the text "abc" or a number outside
                    ' Integer range, raise an exception that is ignored, so the result stays 0.
                    result = Convert.ToInt32(Value)
                Catch ex As Exception

                End Try
            End If
        End If
        Return result
    End Function
    Public Function DBNullTodouble(ByVal Value As Object) As Double
        Dim result As Double
        If Value Is Nothing Then
            result = 0
        Else
            If IsDBNull(Value) Then
                result = 0
            Else
                ' When parsing fails, TryParse sets the result to 0.
                Double.TryParse(Value.ToString(), result)
            End If
        End If
        Return result
    End Function
    Public Function DBNullTodecimal(ByVal Value As Object) As Decimal
        Dim result As Decimal
        If Value Is Nothing Then
            result = 0
        Else
            If IsDBNull(Value) Then
                result = 0
            Else
                Decimal.TryParse(Value.ToString(), result)
            End If
        End If
        Return result
    End Function
    Public Function DBNullToLong(ByVal Value As Object) As Long
        Dim result As Long
        If Value Is Nothing Then
            result = 0
        Else
            If IsDBNull(Value) Then
                result = 0
            Else
                ' Trimming first lets padded text such as " 42 " parse to 42.
                Long.TryParse(Value.ToString().Trim(), result)
            End If
        End If
        Return result
    End Function
    Function ConvertDateStrtoLong(ByVal datestr As String) As Long
        Dim result As Long = 0
        If Not String.IsNullOrEmpty(datestr) Then
            If datestr.Trim().Length > 0 Then
                ' The input is read as day, month and year. "25/12/2023" becomes "25122023", and
                ' the reordered "20231225" parses to 20231225. After the slashes are removed, any
                ' length other than 8, such as "1/2/2023", returns 0.
                Dim datestr2 As String = datestr.Replace("/", "").Replace("\", "")
                If datestr2.Trim().Length = 8 Then
                    Long.TryParse(datestr2.Substring(4, 4) + datestr2.Substring(2, 2) + datestr2.Substring(0, 2), result)
                End If
            End If
        End If
        Return result
    End Function
    Function AddDelimiter() As String
        On Error Resume Next
        Return "^"
    End Function
    ''' <summary>
    ''' Reverses ConvertDateStrtoLong: 20231225 gives "25/12/2023". A number with fewer than 8
    ''' digits gives an empty string.
    ''' </summary>
    Function ConvertlongtoDate(ByVal daten As Long) As String
        Dim str As String = ""
        Dim daten1 As String = daten.ToString()
        If Not String.IsNullOrEmpty(daten1) Then
            If daten1.Trim().Length >= 8 Then
                Dim d As String = daten1.Substring(6, 2)
                Dim m As String = daten1.Substring(4, 2)
                Dim y As String = daten1.Substring(0, 4)
                str = d & "/" & m & "/" & y
            End If
        End If
        Return str
    End Function
    Function ConvertNumbertoDate(ByVal daten As Double) As Date
        ' Now is the fallback when the text of the number is shorter than 8 characters.
        Dim result As Date = DateTime.Now
        Dim daten1 As String = daten.ToString()
        If Not String.IsNullOrEmpty(daten1) Then
            If daten1.Trim().Length >= 8 Then
                Dim d As String = daten1.Substring(6, 2)
                Dim m As String = daten1.Substring(4, 2)
                Dim y As String = daten1.Substring(0, 4)
                result = New Date(Convert.ToInt32(y), Convert.ToInt32(m), Convert.ToInt32(d))
            End If
        End If
        Return result
    End Function
    Public Function DBNullToint16(ByVal Value As Object) As Int16
        Dim result As Int16 = 0
        If Value Is Nothing Then
            result = 0
        Else
            If IsDBNull(Value) Then
                result = 0
            Else
                Try
                    result = Convert.ToInt16(Value)
                Catch ex As Exception

                End Try
            End If
        End If
        Return result
    End Function
    Public Function ConvertDateStrtoInt(ByVal datestr As String) As Integer
        Dim DefaultNumber As Integer = 0
        If Not String.IsNullOrEmpty(datestr) Then
            If datestr.Trim().Length > 0 Then
                Try
                    ' Date.Parse uses the current culture, so how the day and month are ordered
                    ' depends on the machine. An unparseable string falls through to 0.
                    Dim dt As Date = Date.Parse(datestr)
                    ' The padded parts join into yyyyMMdd, so 5 March 2024 gives 20240305.
                    Return Convert.ToInt32(dt.Year.ToString("#0000") + dt.Month.ToString("#00") + dt.Day.ToString("#00"))
                Catch
                End Try
            End If
        End If
        Return DefaultNumber
    End Function
#End Region

    ''' <summary>
    ''' Appends one "timestamp : message" line to a file in the application's startup folder. Any
    ''' error while writing is ignored, so logging never interrupts the caller.
    ''' </summary>
    Public Sub WriteErrorLog(ByVal ErrMsg As String, Optional logFilename As String = "\Log.txt")
        Try
            Dim writer As IO.StreamWriter
            writer = New IO.StreamWriter(Application.StartupPath & logFilename, True)
            writer.Write(DateTime.Now.ToString & " : " & ErrMsg & Environment.NewLine)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception

        End Try

    End Sub
End Module
