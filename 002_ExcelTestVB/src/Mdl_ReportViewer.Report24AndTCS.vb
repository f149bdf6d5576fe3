' Keeps report settings in module-wide public fields and supplies helpers for building report
' output. The helpers turn a 1-based column number into spreadsheet column letters, format a
' numeric field of a DataRow as a two-decimal string, zero-pad a numeric string to a fixed width
' with an implied decimal point, and map two-digit ministry codes to names. The helpers share no
' state. Each works only on its arguments, though AddZero also rewrites its caller's string
' through ByRef.
Imports System.Math

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Newtonsoft
Imports System.Net.Mail


Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.Utils


Module Mdl_ReportViewer

    ''' <summary>
    ''' These four fields are public and module-level, so any code in the program can read or set
    ''' them. The report subs take parameters with the same names, which shadow these fields inside
    ''' those subs.
    ''' </summary>
    Public isrevised As String
    Public Receipt_No As String
    Public qurt As String
    Public Report As String

    '====================================================================================================================
    Sub Report_TCS(Report As String, Receipt_No As String, isrevised As String, qurt As String)
    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to letters in base 26 with no zero digit. Each pass peels
    ''' off the rightmost letter. For 28: (27 Mod 26)=1 gives "B" and n becomes 27\26=1; then 0
    ''' gives "A" and n becomes 0, so the result is "AB". For 26 the result is "Z". Zero or a
    ''' negative number returns an empty string.
    ''' </summary>
    Private Function GetExcelColAlpha(Col_index As Integer) As String
        Dim n As Integer = Col_index
        Dim Col_letter As String = String.Empty
        Dim Col_letter_num As Integer = 0

        While (n > 0)
            Col_letter_num = ((n - 1) Mod 26)
            Col_letter = Chr(Col_letter_num + 65) & Col_letter
            ' Subtracting the remainder before the integer division moves n to the next letter
            ' position.
            n = (n - Col_letter_num) \ 26
        End While
        Return Col_letter
    End Function

    ''' <summary>
    ''' Returns an empty string when there is no row or the table has no such column, rather than
    ''' raising an error.
    ''' </summary>
    Private Function FormatValue(ByVal row As DataRow, ByVal field As String) As String


        FormatValue = ""

        If (row Is Nothing) OrElse (Not row.Table.Columns.Contains(field)) Then
            Exit Function
        End If

        Dim lValue As Double
        ' Val parses only the leading numeric part of the value's text, so text that does not
        ' begin with a number becomes 0.
        lValue = Val(row(field))
        ' Only positive values get thousands separators. 1234.5 gives "1,234.50", while -1234.5
        ' gives "-1234.50" and zero gives "0.00".
        If lValue > 0 Then
            FormatValue = NullCheckString(lValue.ToString("#,##0.00"))
        Else
            FormatValue = NullCheckString(lValue.ToString("0.00"))
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Builds a fixed-width digit string from an amount. Both parameters are ByRef, so the caller's
    ''' string is overwritten with the cleaned, dot-free value. When the input is at least num
    ''' characters long, it is cut to its leftmost num characters, not padded.
    ''' </summary>
    Private Function AddZero(ByRef str_Renamed As String, ByRef num As Short) As String
        ' Hyphens are removed, so a negative amount comes out the same as its positive value.
        str_Renamed = Trim(Replace(str_Renamed, "-", ""))
        If Len(str_Renamed) < num Then
            ' Widths above 12 are treated as money fields. The value is first rounded to two
            ' decimals without group separators, so the decimal point can be dropped and the last
            ' two digits are the paise/cents.
            If num > 12 Then
                ' If this text is not numeric, FormatNumber raises a conversion error.
                str_Renamed = FormatNumber(str_Renamed, 2, , , TriState.False)
                If InStr(1, str_Renamed, ".") <= 0 Then str_Renamed = str_Renamed + ".00"
            End If
            str_Renamed = Replace(str_Renamed, ".", "")
            ' Padding is done by prefixing spaces and turning every space into "0". For "123.4"
            ' with num 15 this gives "12340" and then "000000000012340". Any space left inside the
            ' text also becomes "0".
            AddZero = If(Len(str_Renamed) >= num, Mid(str_Renamed, 1, num), Replace(Space(num - Len(str_Renamed)) + str_Renamed, " ", "0"))
        Else
            ' The length check above uses the text before its dot is removed. For "1234.5" with
            ' num 3, the text becomes "12345" and is then truncated to "123".
            str_Renamed = Replace(str_Renamed, ".", "")
            AddZero = If(Len(str_Renamed) >= num, Mid(str_Renamed, 1, num), Replace(Space(num - Len(str_Renamed)) + str_Renamed, " ", "0"))
        End If
    End Function

    Sub Report_24New_RTF_Heavy(Report As String, Receipt_No As String, isrevised As String, qurt As String)
    End Sub

    Sub Report_24New_RTF(Report As String, Receipt_No As String, isrevised As String, qurt As String)
    End Sub

    ''' <summary>
    ''' Matching is exact string comparison on two-digit codes. "1" without its leading zero,
    ''' Nothing, and any code not listed (codes 01 to 57 and 99) all return an empty string.
    ''' </summary>
    Function getMinistryName(ByVal MinistryCode As String) As String
        getMinistryName = ""
        If MinistryCode = "01" Then
            getMinistryName = "Agriculture"
        ElseIf MinistryCode = "02" Then
            getMinistryName = "Atomic Energy"
        ElseIf MinistryCode = "03" Then
            getMinistryName = "Fertilizers"
        ElseIf MinistryCode = "04" Then
            getMinistryName = "Chemicals and Petrochemicals"
        ElseIf MinistryCode = "05" Then
            getMinistryName = "Civil Aviation And Tourism"
        ElseIf MinistryCode = "06" Then
            getMinistryName = "Coal"
        ElseIf MinistryCode = "07" Then
            getMinistryName = "Consumer Affairs, Food and Public Distribution"
        ElseIf MinistryCode = "08" Then
            getMinistryName = "Commerce and Textiles"
        ElseIf MinistryCode = "09" Then
            getMinistryName = "Environment and Forests and Ministry of Earth Science"
        ElseIf MinistryCode = "10" Then
            getMinistryName = "External Affairs and Overseas Indian Affairs"
        ElseIf MinistryCode = "11" Then
            getMinistryName = "Finance"
        ElseIf MinistryCode = "12" Then
            getMinistryName = "Central Board of Direct Taxes"
        ElseIf MinistryCode = "13" Then
            getMinistryName = "Central Board of Excise and Customs"
        ElseIf MinistryCode = "14" Then
            getMinistryName = "Contoller of Aid Accounts and Audit"
        ElseIf MinistryCode = "15" Then
            getMinistryName = "Central Pension Accounting Office"
        ElseIf MinistryCode = "16" Then
            getMinistryName = "Food Processing Industries"

        ElseIf MinistryCode = "17" Then
            getMinistryName = "Health and Family Welfare"
        ElseIf MinistryCode = "18" Then
            getMinistryName = "Home Affairs and Development of North Eastern Region"
        ElseIf MinistryCode = "19" Then
            getMinistryName = "Human Resource Development"
        ElseIf MinistryCode = "20" Then
            getMinistryName = "Industry"
        ElseIf MinistryCode = "21" Then
            getMinistryName = "Information and Broadcasting"
        ElseIf MinistryCode = "22" Then
            getMinistryName = "Telecommunication and Information Technology"
        ElseIf MinistryCode = "23" Then
            getMinistryName = "Labour"
        ElseIf MinistryCode = "24" Then
            getMinistryName = "Law and Justice and Company Affairs"
        ElseIf MinistryCode = "25" Then
            getMinistryName = "Personnel, Public Grievances and Pensions"
        ElseIf MinistryCode = "26" Then
            getMinistryName = "Petroleum and Natural Gas"
        ElseIf MinistryCode = "27" Then
            getMinistryName = "Plannning, Statistics and Programme Implementation"

        ElseIf MinistryCode = "28" Then
            getMinistryName = "Power"
        ElseIf MinistryCode = "29" Then
            getMinistryName = "New and Renewable Energy"
        ElseIf MinistryCode = "30" Then
            getMinistryName = "Rural Development and Panchayati Raj"
        ElseIf MinistryCode = "31" Then
            getMinistryName = "Science And Technology"
        ElseIf MinistryCode = "32" Then
            getMinistryName = "Space"
        ElseIf MinistryCode = "33" Then
            getMinistryName = "Steel"
        ElseIf MinistryCode = "34" Then
            getMinistryName = "Mines"
        ElseIf MinistryCode = "35" Then
            getMinistryName = "Social Justice And Empowerment"
        ElseIf MinistryCode = "36" Then
            getMinistryName = "Tribal Affairs"
        ElseIf MinistryCode = "37" Then
            getMinistryName = "D/o Commerce (Supply Division)"
        ElseIf MinistryCode = "38" Then
            getMinistryName = "Shipping and Road Transport and Highways"
        ElseIf MinistryCode = "39" Then
            getMinistryName = "Urban Development, Urban Employment and Poverty Alleviation"
        ElseIf MinistryCode = "40" Then
            getMinistryName = "Water Resources"
        ElseIf MinistryCode = "41" Then
            getMinistryName = "President's Secretariat"
        ElseIf MinistryCode = "42" Then
            getMinistryName = "Lok Sabha Secretariat"
        ElseIf MinistryCode = "43" Then
            getMinistryName = "Rajya Sabha secretariat"
        ElseIf MinistryCode = "44" Then
            getMinistryName = "Election Commission"
        ElseIf MinistryCode = "45" Then
            getMinistryName = "Ministry of Defence (Controller General of Defence Accounts)"
        ElseIf MinistryCode = "46" Then
            getMinistryName = "Ministry of Railways"
        ElseIf MinistryCode = "47" Then
            getMinistryName = "Department of Posts"
        ElseIf MinistryCode = "48" Then
            getMinistryName = "Department of Telecommunications"
        ElseIf MinistryCode = "49" Then
            getMinistryName = "Andaman and Nicobar Islands Administration"

        ElseIf MinistryCode = "50" Then
            getMinistryName = "Chandigarh Administration"
        ElseIf MinistryCode = "51" Then
            getMinistryName = "Dadra and Nagar Haveli"
        ElseIf MinistryCode = "52" Then
            getMinistryName = "Goa , Daman And Diu"
        ElseIf MinistryCode = "53" Then
            getMinistryName = "Lakshadweep"
        ElseIf MinistryCode = "54" Then
            getMinistryName = "Pondicherry Administration"
        ElseIf MinistryCode = "55" Then
            getMinistryName = "Pay and Accounts Officers (Audit)"
        ElseIf MinistryCode = "56" Then
            getMinistryName = "Ministry of Non-conventional energy sources"

        ElseIf MinistryCode = "57" Then
            getMinistryName = "Government Of NCT of Delhi"

        ElseIf MinistryCode = "99" Then
            getMinistryName = "Others"

        Else
            getMinistryName = ""
        End If

        ' Returns the value held in the function-name variable, which the branches above have set.
        Return getMinistryName
    End Function


End Module
