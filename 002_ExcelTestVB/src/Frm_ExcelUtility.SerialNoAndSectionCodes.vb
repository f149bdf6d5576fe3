' Looks up an employee's serial number or PAN reference by PAN or by name in the form's in-memory
' salary tables, left-pads text with zeros to ten characters, and turns section text into
' three-character codes. DT_SalaryDetails is the main source for all four lookups, and
' DT_SalarySection194P is a second source used only by the PAN-to-serial lookup. The code only
' reads these tables, so they must hold the EmpPAN, EmpSerial, PANRef and EmpName columns before
' any lookup is called. The two section-code functions are independent mappings; nothing else in
' this part of the class calls them.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports DevExpress.Spreadsheet

Imports DevExpress.Office.Utils
Imports DevExpress.Office
Imports DevExpress.Utils
Imports Drg.Util.Extensions

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the serial for a PAN by checking DT_SalaryDetails first and DT_SalarySection194P
    ''' second, and returns 0 when neither holds the PAN. A row in the salary details therefore wins
    ''' over a row with the same PAN in the second table.
    ''' </summary>
    Private Function getSerialNoPAN(ByVal PAN As String) As Double
        Dim drSalaryDetails As DataRow()
        ' The PAN is trimmed and each single quote is doubled so it stays inside the quoted
        ' literal of the DataTable.Select filter; for example, O'K becomes EmpPAN = 'O''K'.
        drSalaryDetails = DT_SalaryDetails.Select("EmpPAN = '" & Replace(Trim(PAN), "'", "''") & "'")
        If drSalaryDetails.Length > 0 Then
            ' If several rows share the PAN, only the first row that Select returns is used.
            getSerialNoPAN = drSalaryDetails(0)("EmpSerial")
        Else
            getSerialNoPAN = 0

            If getSerialNoPAN = 0 Then
                Dim drSalarySection194P As DataRow()
                ' The second table is searched only after the first search has found nothing,
                ' using the same trimmed and quote-escaped filter.
                drSalarySection194P = DT_SalarySection194P.Select("EmpPAN = '" & Replace(Trim(PAN), "'", "''") & "'")
                If drSalarySection194P.Length > 0 Then
                    getSerialNoPAN = drSalarySection194P(0)("EmpSerial")
                Else
                    getSerialNoPAN = 0
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the PANRef of the first DT_SalaryDetails row whose EmpPAN equals the trimmed PAN.
    ''' Unlike getSerialNoPAN, it has no fallback to the 194P table, so a PAN found only there
    ''' yields an empty string.
    ''' </summary>
    Private Function getPANREFNoPAN(ByVal PAN As String) As String
        Dim drSalaryDetails As DataRow()

        drSalaryDetails = DT_SalaryDetails.Select("EmpPAN = '" & Replace(Trim(PAN), "'", "''") & "'")
        If drSalaryDetails.Length > 0 Then
            getPANREFNoPAN = drSalaryDetails(0)("PANRef")
        Else
            getPANREFNoPAN = ""
        End If
    End Function
    ''' <summary>
    ''' Scans DT_SalaryDetails row by row for a name match. When no row matches, the loop ends
    ''' without assigning a value, so the function returns the Double default of 0, the same "not
    ''' found" value that getSerialNoPAN uses.
    ''' </summary>
    Private Function getSerialNoName(ByVal name As String) As Double
        For Each r As DataRow In DT_SalaryDetails.Rows
            ' The match ignores case and leading or trailing spaces on both sides, so " ravi
            ' kumar" matches "RAVI KUMAR ". Inner spacing must still be identical.
            If UCase(Trim(r("EmpName"))) = UCase(Trim(name)) Then
                ' Exit Function stops at the first match, so duplicate names always resolve to the
                ' earliest row in table order.
                getSerialNoName = r("EmpSerial")
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Uses the same case-insensitive, trimmed name scan as getSerialNoName but returns PANRef.
    ''' With no match the String result is never assigned and comes back as Nothing, not the empty
    ''' string that getPANREFNoPAN returns.
    ''' </summary>
    Private Function getPANREFNoName(ByVal name As String) As String
        For Each r As DataRow In DT_SalaryDetails.Rows
            If UCase(Trim(r("EmpName"))) = UCase(Trim(name)) Then
                getPANREFNoName = r("PANRef")
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Left-pads a non-empty string with zeros up to ten characters. For example, "4521" has length
    ''' 4, so the loop runs 6 times and the result is "0000004521".
    ''' </summary>
    Private Function makeTenDigit(strinput As String) As String

        ' Any runtime error is skipped and execution carries on with the next statement.
        On Error Resume Next

        Dim i As Integer
        Dim str As String

        str = ""

        ' Empty input gets no padding at all, so an empty string comes back empty instead of as
        ' ten zeros.
        If Len(strinput) > 0 Then
            ' When the input already has ten or more characters, the upper bound is 0 or negative,
            ' so the loop body never runs and the input is returned unchanged, never cut down to
            ' ten characters.
            For i = 1 To 10 - Len(strinput)
                str = str & "0"
            Next
        Else
            str = ""
        End If

        makeTenDigit = str & strinput
    End Function

    ''' <summary>
    ''' Translates section text into a three-character code. Each comparison uses the trimmed,
    ''' upper-cased input, so " 194lba-b " gives "BA2". Any text not listed leaves the result
    ''' unassigned, and the caller receives Nothing.
    ''' </summary>
    Public Function getSectionCodeFY2013(section As String) As String
        ' Errors are skipped here as well, so a failure in the comparisons leaves the result as
        ' Nothing rather than raising an error.
        On Error Resume Next

        ' Every branch uses an exact equality test. The order of the branches therefore does not
        ' decide which one matches, because no input can equal two different literals.
        If UCase(Trim(section)) = "193" Then                              '193
            getSectionCodeFY2013 = "193"
        ElseIf UCase(Trim(section)) = "194N" Then                           '94N
            getSectionCodeFY2013 = "94N"
        ElseIf UCase(Trim(section)) = "194O" Then                           '94O
            getSectionCodeFY2013 = "94O"
        ElseIf UCase(Trim(section)) = "194BA" Then                           '94BA
            getSectionCodeFY2013 = "9BA"
        ElseIf UCase(Trim(section)) = "194R" Then                           '94R
            getSectionCodeFY2013 = "94R"
        ElseIf UCase(Trim(section)) = "194S" Then                           '94S
            getSectionCodeFY2013 = "94S"
        ElseIf UCase(Trim(section)) = "194Q" Then                           '94Q
            getSectionCodeFY2013 = "94Q"
        ElseIf UCase(Trim(section)) = "194NF" Or UCase(Trim(section)) = "194N-F" Then                         '4NF
            getSectionCodeFY2013 = "4NF"
        ElseIf UCase(Trim(section)) = "194LBA(A)" Or UCase(Trim(section)) = "194LBA-A" Then                         '194LBA(A)
            getSectionCodeFY2013 = "BA1"
        ElseIf UCase(Trim(section)) = "194LBA(B)" Or UCase(Trim(section)) = "194LBA-B" Then                         '194LBA(B)
            getSectionCodeFY2013 = "BA2"
        ElseIf UCase(Trim(section)) = "194LBA(C)" Or UCase(Trim(section)) = "194LBA-C" Then                         '194LBA(C)
            getSectionCodeFY2013 = "BA3"
        ElseIf UCase(Trim(section)) = "194JA" Then                           '4JA
            getSectionCodeFY2013 = "4JA"
        ElseIf UCase(Trim(section)) = "194JB" Then                           '4JB
            getSectionCodeFY2013 = "4JB"
        ElseIf UCase(Trim(section)) = "194" Then                           '194
            getSectionCodeFY2013 = "194"
        ElseIf UCase(Trim(section)) = "195" Then                           '195    'TDS Returns for Sec 195"
            getSectionCodeFY2013 = "195"
        ElseIf UCase(Trim(section)) = "196A" Then                           '196A
            getSectionCodeFY2013 = "96A"
        ElseIf UCase(Trim(section)) = "196B" Then                           '196B
            getSectionCodeFY2013 = "96B"
        ElseIf UCase(Trim(section)) = "196C" Then                           '196C
            getSectionCodeFY2013 = "96C"
        ElseIf UCase(Trim(section)) = "196D" Then                           '196D
            getSectionCodeFY2013 = "96D"
            '26is compliance 
            '----------------------
        ElseIf UCase(Trim(section)) = "194A" Then                           '94A
            getSectionCodeFY2013 = "94A"
        ElseIf UCase(Trim(section)) = "194B" Then                           '94B
            getSectionCodeFY2013 = "94B"
        ElseIf UCase(Trim(section)) = "194BB" Then                           '94BB
            getSectionCodeFY2013 = "4BB"
        ElseIf UCase(Trim(section)) = "194C" Then                           '94C   --
            getSectionCodeFY2013 = "94C"
        ElseIf UCase(Trim(section)) = "194D" Then                           '94D
            getSectionCodeFY2013 = "94D"
        ElseIf UCase(Trim(section)) = "194T" Then                           '94T  84904
            getSectionCodeFY2013 = "94T"
        ElseIf UCase(Trim(section)) = "194E" Then                           '94E
            getSectionCodeFY2013 = "94E"
        ElseIf UCase(Trim(section)) = "194EE" Then                           '4EE
            getSectionCodeFY2013 = "4EE"
        ElseIf UCase(Trim(section)) = "194F" Then                           '94F
            getSectionCodeFY2013 = "94F"
        ElseIf UCase(Trim(section)) = "194G" Then                           '94G
            getSectionCodeFY2013 = "94G"
        ElseIf UCase(Trim(section)) = "194H" Then                           '94H
            getSectionCodeFY2013 = "94H"
        ElseIf UCase(Trim(section)) = "194-IA" Then                           '194-IA
            getSectionCodeFY2013 = "9IA"
        ElseIf UCase(Trim(section)) = "194I" Or UCase(Trim(section)) = "194IA" Or UCase(Trim(section)) = "194IB" Then
            If UCase(Trim(section)) = "194IA" Then                           '4IA
                getSectionCodeFY2013 = "4IA"
            ElseIf UCase(Trim(section)) = "194IB" Then                           '4IB
                getSectionCodeFY2013 = "4IB"
            End If
        ElseIf UCase(Trim(section)) = "194J" Then                           '94J
            getSectionCodeFY2013 = "94J"
        ElseIf UCase(Trim(section)) = "194K" Then                           '94K
            getSectionCodeFY2013 = "94K"
            '----------

        ElseIf UCase(Trim(section)) = "194LA" Or UCase(Trim(section)) = "194L" Then                           '94L
            getSectionCodeFY2013 = "94L"

        ElseIf UCase(Trim(section)) = "194LB" Then                           '4LB   ---
            getSectionCodeFY2013 = "4LB"
        ElseIf UCase(Trim(section)) = "194LC" Then                           '4LC   ---
            getSectionCodeFY2013 = "4LC"
        ElseIf UCase(Trim(section)) = "194LBA" Then                           '4BA    ---
            getSectionCodeFY2013 = "4BA"
        ElseIf UCase(Trim(section)) = "194LBC" Then                           'LBC   ---
            getSectionCodeFY2013 = "LBC"
            '--
        ElseIf UCase(Trim(section)) = "194DA" Then                           '4DA    ---
            getSectionCodeFY2013 = "4DA"
        ElseIf UCase(Trim(section)) = "192A" Then
            getSectionCodeFY2013 = "2AA"
        ElseIf UCase(Trim(section)) = "194LBB" Then                           'LBB/94LBB   ---
            getSectionCodeFY2013 = "LBB"
            '----
        ElseIf UCase(Trim(section)) = "194IC" Then                           '4IC   ---
            getSectionCodeFY2013 = "4IC"
        End If
    End Function

    ''' <summary>
    ''' Holds its own copy of the mapping table. Every input listed in getSectionCodeFY2013 gives
    ''' the same code here, and an unlisted input also yields Nothing. An edit to one table has no
    ''' effect on the other.
    ''' </summary>
    Public Function getSectionCodeFY2026(section As String) As String
        On Error Resume Next
        ' Input is trimmed and upper-cased before each comparison, exactly as in the 2013 table,
        ' so case and surrounding spaces never change the code that is returned.
        If UCase(Trim(section)) = "193" Then                              '193
            getSectionCodeFY2026 = "193"
        ElseIf UCase(Trim(section)) = "194N" Then                           '94N
            getSectionCodeFY2026 = "94N"
        ElseIf UCase(Trim(section)) = "194O" Then                           '94O
            getSectionCodeFY2026 = "94O"
        ElseIf UCase(Trim(section)) = "194BA" Then                           '94BA
            getSectionCodeFY2026 = "9BA"
        ElseIf UCase(Trim(section)) = "194R" Then                           '94R
            getSectionCodeFY2026 = "94R"
        ElseIf UCase(Trim(section)) = "194S" Then                           '94S
            getSectionCodeFY2026 = "94S"
        ElseIf UCase(Trim(section)) = "194Q" Then                           '94Q
            getSectionCodeFY2026 = "94Q"
        ElseIf UCase(Trim(section)) = "194NF" Or UCase(Trim(section)) = "194N-F" Then                         '4NF
            getSectionCodeFY2026 = "4NF"
        ElseIf UCase(Trim(section)) = "194LBA(A)" Or UCase(Trim(section)) = "194LBA-A" Then                         '194LBA(A)
            getSectionCodeFY2026 = "BA1"
        ElseIf UCase(Trim(section)) = "194LBA(B)" Or UCase(Trim(section)) = "194LBA-B" Then                         '194LBA(B)
            getSectionCodeFY2026 = "BA2"
        ElseIf UCase(Trim(section)) = "194LBA(C)" Or UCase(Trim(section)) = "194LBA-C" Then                         '194LBA(C)
            getSectionCodeFY2026 = "BA3"
        ElseIf UCase(Trim(section)) = "194JA" Then                           '4JA
            getSectionCodeFY2026 = "4JA"
        ElseIf UCase(Trim(section)) = "194JB" Then                           '4JB
            getSectionCodeFY2026 = "4JB"
        ElseIf UCase(Trim(section)) = "194" Then                           '194
            getSectionCodeFY2026 = "194"
        ElseIf UCase(Trim(section)) = "195" Then                           '195    'TDS Returns for Sec 195"
            getSectionCodeFY2026 = "195"
        ElseIf UCase(Trim(section)) = "196A" Then                           '196A
            getSectionCodeFY2026 = "96A"
        ElseIf UCase(Trim(section)) = "196B" Then                           '196B
            getSectionCodeFY2026 = "96B"
        ElseIf UCase(Trim(section)) = "196C" Then                           '196C
            getSectionCodeFY2026 = "96C"
        ElseIf UCase(Trim(section)) = "196D" Then                           '196D
            getSectionCodeFY2026 = "96D"
            '26is compliance 
            '----------------------
        ElseIf UCase(Trim(section)) = "194A" Then                           '94A
            getSectionCodeFY2026 = "94A"
        ElseIf UCase(Trim(section)) = "194B" Then                           '94B
            getSectionCodeFY2026 = "94B"
        ElseIf UCase(Trim(section)) = "194BB" Then                           '94BB
            getSectionCodeFY2026 = "4BB"
        ElseIf UCase(Trim(section)) = "194C" Then                           '94C   --
            getSectionCodeFY2026 = "94C"
        ElseIf UCase(Trim(section)) = "194D" Then                           '94D
            getSectionCodeFY2026 = "94D"
        ElseIf UCase(Trim(section)) = "194T" Then                           '94T  84904
            getSectionCodeFY2026 = "94T"
        ElseIf UCase(Trim(section)) = "194E" Then                           '94E
            getSectionCodeFY2026 = "94E"
        ElseIf UCase(Trim(section)) = "194EE" Then                           '4EE
            getSectionCodeFY2026 = "4EE"
        ElseIf UCase(Trim(section)) = "194F" Then                           '94F
            getSectionCodeFY2026 = "94F"
        ElseIf UCase(Trim(section)) = "194G" Then                           '94G
            getSectionCodeFY2026 = "94G"
        ElseIf UCase(Trim(section)) = "194H" Then                           '94H
            getSectionCodeFY2026 = "94H"
        ElseIf UCase(Trim(section)) = "194-IA" Then                           '194-IA
            getSectionCodeFY2026 = "9IA"
        ElseIf UCase(Trim(section)) = "194I" Or UCase(Trim(section)) = "194IA" Or UCase(Trim(section)) = "194IB" Then
            If UCase(Trim(section)) = "194IA" Then                           '4IA
                getSectionCodeFY2026 = "4IA"
            ElseIf UCase(Trim(section)) = "194IB" Then                           '4IB
                getSectionCodeFY2026 = "4IB"
            End If
        ElseIf UCase(Trim(section)) = "194J" Then                           '94J
            getSectionCodeFY2026 = "94J"
        ElseIf UCase(Trim(section)) = "194K" Then                           '94K
            getSectionCodeFY2026 = "94K"
            '----------

        ElseIf UCase(Trim(section)) = "194LA" Or UCase(Trim(section)) = "194L" Then                           '94L
            getSectionCodeFY2026 = "94L"

        ElseIf UCase(Trim(section)) = "194LB" Then                           '4LB   ---
            getSectionCodeFY2026 = "4LB"
        ElseIf UCase(Trim(section)) = "194LC" Then                           '4LC   ---
            getSectionCodeFY2026 = "4LC"
        ElseIf UCase(Trim(section)) = "194LBA" Then                           '4BA    ---
            getSectionCodeFY2026 = "4BA"
        ElseIf UCase(Trim(section)) = "194LBC" Then                           'LBC   ---
            getSectionCodeFY2026 = "LBC"
            '--
        ElseIf UCase(Trim(section)) = "194DA" Then                           '4DA    ---
            getSectionCodeFY2026 = "4DA"
        ElseIf UCase(Trim(section)) = "192A" Then
            getSectionCodeFY2026 = "2AA"
        ElseIf UCase(Trim(section)) = "194LBB" Then                           'LBB/94LBB   ---
            getSectionCodeFY2026 = "LBB"
            '----
        ElseIf UCase(Trim(section)) = "194IC" Then                           '4IC   ---
            getSectionCodeFY2026 = "4IC"
        End If

    End Function


End Class
