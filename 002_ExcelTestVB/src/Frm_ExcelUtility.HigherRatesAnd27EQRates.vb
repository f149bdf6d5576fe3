Option Strict Off
Option Explicit On

Imports System.Net.Mail
Imports System.Web.UI
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports WatiN.Core.DialogHandlers
Imports WatiN.Core
Imports unvell.ReoGrid.Data
Imports System.Data.OleDb
Imports System.Web
Imports Microsoft.XMLDiffPatch
Imports System.Security.Permissions
Imports excel = DevExpress.Spreadsheet
Imports System.Net.WebRequestMethods

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Finds the higher deduction rate for a section by walking an If/ElseIf chain where the first
    ''' matching section wins; a section with no match returns 0. Rate matters only for 194J, 194IA,
    ''' 194IB, 194C and 194I, where it picks between two figures. FormName matters only for the
    ''' 194LBA(A) and 194LBA(C) codes. TdsDate picks one of two tables, and a final check can then
    ''' override the result for 194D.
    ''' </summary>
    Private Function GetHigherTDSRate26Q(section As String, Rate As Integer, TdsDate As Date) As Double
        Dim TDSRate As Double = 0.0
        ' Trimming and upper-casing lets " 194c " match "194C". A section of Nothing throws here,
        ' before any lookup is made.
        section = section.Trim().ToUpper()
        ' With Option Strict Off, the string literal is converted to a Date at run time using the
        ' current culture's date format. The Else branch below uses the same literal with >=, so
        ' every date falls into exactly one of the two tables.
        If TdsDate < ("01/10/2024") Then
            If section = "193" Then
                TDSRate = 20.0
            ElseIf section = "192A" Then
                TDSRate = 10.0
            ElseIf section = "194B" Then
                TDSRate = 30.0
            ElseIf section = "194BB" Then
                TDSRate = 30.0
            ElseIf section = "194" Then
                TDSRate = 20.0
            ElseIf section = "194EE" Then
                TDSRate = 20.0
            ElseIf section = "194F" Then
                TDSRate = 40.0
            ElseIf section = "194G" Then
                TDSRate = 10.0
            ElseIf section = "194M" Then
                TDSRate = 10.0
            ElseIf section = "194A" Then
                TDSRate = 20.0
            ElseIf section = "194" Then
                TDSRate = 20.0
            ElseIf section = "194D" Then
                TDSRate = 10.0
            ElseIf section = "194N" Then
                TDSRate = 2.0
            ElseIf section = "194O" Then
                TDSRate = 5.0
            ElseIf section = "194Q" Then
                TDSRate = 0.5
            ElseIf section = "194DA" Then
                TDSRate = 10.0
            ElseIf section = "194EE" Then
                TDSRate = 20.0
            ElseIf section = "194F" Then
                TDSRate = 40.0
            ElseIf section = "194G" Then
                TDSRate = 10.0
            ElseIf section = "194H" Then
                TDSRate = 10.0
            ElseIf section = "194IC" Then
                TDSRate = 20.0
            ElseIf section = "194K" Then
                TDSRate = 20.0
            ElseIf section = "194LA" Then
                TDSRate = 20.0
            ElseIf section = "194LBA" Then
                TDSRate = 20.0
            ElseIf section = "194LBB" Then
                TDSRate = 20.0
            ElseIf section = "194LBA(A)" And FormName = "26Q" Then
                TDSRate = 20.0
            ElseIf section = "194LBA(A)" And FormName = "27Q" Then
                TDSRate = 10.0
            ElseIf section = "194LBA(B)" Then
                TDSRate = 20.0
            ElseIf section = "194LBA(C)" And FormName = "27Q" Then
                TDSRate = 60.0
            ElseIf section = "194LBC" Then
                TDSRate = 25.0
            ElseIf section = "194JA" Or section = "194-JA" Then
                TDSRate = 4.0
            ElseIf section = "194JB" Or section = "194-JB" Then
                TDSRate = 20.0
            ElseIf section = "194J" Then
                ' A rate below 5 gives 4 and a rate of 10 or more gives 20; for example, Rate 7
                ' meets neither test and the result stays 0.
                If Rate < 5 Then
                    TDSRate = 4.0
                ElseIf Rate >= 10.0 Then
                    TDSRate = 20.0
                End If
            ElseIf section = "194A" Then
                TDSRate = 20.0
            ElseIf section = "194IA" Or section = "194-IA" Then
                ' A rate below 2 gives 2. The second test, greater than 1, then catches every rate
                ' of 2 or more, so Rate 3 gives 4.
                If Rate < 2 Then
                    TDSRate = 2.0
                ElseIf Rate > 1 Then
                    TDSRate = 4.0
                End If
            ElseIf section = "194IB" Or section = "194-IB" Then
                ' In this table a rate below 10 gives 10 and 10 or more gives 20. The later table
                ' gives 4 instead of 10 for the lower case.
                If Rate < 10 Then
                    TDSRate = 10.0
                ElseIf Rate >= 10.0 Then
                    TDSRate = 20.0

                End If
            ElseIf section = "194C" Then
                ' A rate below 2 gives 5 and 2 or more gives 4. So Rate 1 yields 5 and Rate 2
                ' yields 4.
                If Rate < 2 Then
                    TDSRate = 5.0
                ElseIf Rate > 1 Then
                    TDSRate = 4.0
                End If
            ElseIf section = "194I" Then
                ' Rate 9 gives 4 and Rate 10 gives 20.
                If Rate < 10 Then
                    TDSRate = 4.0
                ElseIf Rate >= 10.0 Then
                    TDSRate = 20.0
                End If
            End If
        ElseIf TdsDate >= ("01/10/2024") Then
            If section = "193" Then
                TDSRate = 20.0
            ElseIf section = "192A" Then
                TDSRate = 10.0
            ElseIf section = "194B" Then
                TDSRate = 30.0
            ElseIf section = "194BB" Then
                TDSRate = 30.0
            ElseIf section = "194M" Then
                TDSRate = 4.0
            ElseIf section = "194" Then
                TDSRate = 20.0
            ElseIf section = "194EE" Then
                TDSRate = 20.0
            ElseIf section = "194F" Then
                TDSRate = 40.0
            ElseIf section = "194G" Then
                TDSRate = 4.0
            ElseIf section = "194A" Then
                TDSRate = 20.0
            ElseIf section = "194" Then
                TDSRate = 20.0
            ElseIf section = "194D" Then
                TDSRate = 10.0
            ElseIf section = "194N" Then
                TDSRate = 4.0
            ElseIf section = "194O" Then
                TDSRate = 0.5
            ElseIf section = "194Q" Then
                TDSRate = 0.5
            ElseIf section = "194DA" Then
                TDSRate = 4.0
            ElseIf section = "194EE" Then
                TDSRate = 20.0
            ElseIf section = "194F" Then
                TDSRate = 40.0
            ElseIf section = "194G" Then
                TDSRate = 4.0
            ElseIf section = "194H" Then
                TDSRate = 4.0
            ElseIf section = "194IC" Then
                TDSRate = 20.0
            ElseIf section = "194K" Then
                TDSRate = 20.0
            ElseIf section = "194LA" Then
                TDSRate = 20.0
            ElseIf section = "194LBA" Then
                TDSRate = 20.0
            ElseIf section = "194LBB" Then
                TDSRate = 20.0
            ElseIf section = "194LBA(A)" And FormName = "26Q" Then
                TDSRate = 20.0
            ElseIf section = "194LBA(A)" And FormName = "27Q" Then
                TDSRate = 10.0
            ElseIf section = "194LBA(B)" Then
                TDSRate = 20.0
            ElseIf section = "194LBA(C)" And FormName = "27Q" Then
                TDSRate = 60.0
            ElseIf section = "194LBC" Then
                TDSRate = 25.0
            ElseIf section = "194JA" Or section = "194-JA" Then
                TDSRate = 4.0
            ElseIf section = "194JB" Or section = "194-JB" Then
                TDSRate = 20.0
            ElseIf section = "194J" Then
                If Rate < 5 Then
                    TDSRate = 4.0
                ElseIf Rate >= 10.0 Then
                    TDSRate = 20.0
                End If
            ElseIf section = "194A" Then
                TDSRate = 20.0
            ElseIf section = "194IA" Or section = "194-IA" Then
                If Rate < 2 Then
                    TDSRate = 2.0
                ElseIf Rate > 1 Then
                    TDSRate = 4.0
                End If
            ElseIf section = "194IB" Or section = "194-IB" Then
                If Rate < 10 Then
                    TDSRate = 4.0
                ElseIf Rate >= 10.0 Then
                    TDSRate = 20.0
                End If
            ElseIf section = "194C" Then
                If Rate < 2 Then
                    TDSRate = 5.0
                ElseIf Rate > 1 Then
                    TDSRate = 4.0
                End If
            ElseIf section = "194I" Then
                If Rate < 10 Then
                    TDSRate = 4.0
                ElseIf Rate >= 10.0 Then
                    TDSRate = 20.0
                End If
            End If
        End If
        ' Runs after either table. For deduction dates on or after 01/04/2025, converted the same
        ' way as above, section 194D returns 4 instead of the 10 set earlier; every other section
        ' keeps its table result.
        If TdsDate >= ("01/04/2025") Then
            If section = "194D" Then

                TDSRate = 4

            End If
        End If


        Return TDSRate
    End Function
    ''' <summary>
    ''' Gives the higher rate for sections of the 27Q return through a first-match If/ElseIf chain
    ''' with no date dependence. Any section not listed returns 0.
    ''' </summary>
    Private Function GetHigherTDSRate27Q(section As String, Rate As Integer) As Double
        Dim TDSRate As Double = 0
        section = section.Trim().ToUpper()
        If section = "194E" Then
            TDSRate = 40.0
        ElseIf section = "195" Then
            TDSRate = 20.0
        ElseIf section = "196B" Then
            TDSRate = 20.0
        ElseIf section = "196C" Then
            TDSRate = 20.0
        ElseIf section = "196D" Then
            TDSRate = 10.0
        ElseIf section = "194LB" Then
            TDSRate = 10.0

        End If


        Return TDSRate
    End Function
    ''' <summary>
    ''' Maps a single-letter collection code to its higher collection rate after trimming and
    ''' upper-casing, so " a " matches "A". Letters without a branch, such as K, N or T, return 0. R
    ''' gives the only fractional figure, 0.2.
    ''' </summary>
    Private Function GetHigherTCSRate27EQ(section As String) As Double
        Dim TCSRate As Double = 0
        section = section.Trim().ToUpper()
        If section = "A" Then
            TCSRate = 2
        ElseIf section = "B" Then
            TCSRate = 5
        ElseIf section = "C" Then
            TCSRate = 5
        ElseIf section = "D" Then
            TCSRate = 5
        ElseIf section = "E" Then
            TCSRate = 2
        ElseIf section = "F" Then
            TCSRate = 4
        ElseIf section = "G" Then
            TCSRate = 4
        ElseIf section = "H" Then
            TCSRate = 4
        ElseIf section = "I" Then
            TCSRate = 10
        ElseIf section = "J" Then
            TCSRate = 2
        ElseIf section = "L" Then
            TCSRate = 2
        ElseIf section = "M" Then
            TCSRate = 2
        ElseIf section = "P" Then
            TCSRate = 1
        ElseIf section = "Q" Then
            TCSRate = 10
        ElseIf section = "O" Then
            TCSRate = 10
        ElseIf section = "R" Then
            TCSRate = 0.2
        End If


        Return TCSRate
    End Function
    ''' <summary>
    ''' Returns True unless the entered rate falls short of the minimum for the section's letter
    ''' code; a section without a branch always passes. Val reads only the leading number and uses a
    ''' period as the decimal separator. So "1,9" reads as 1, and text such as "abc" reads as 0,
    ''' which fails any nonzero minimum.
    ''' </summary>
    Private Function CheckNewTDSRate27EQ(section As String, rate As String) As Boolean
        ' Assigning to the function name sets the return value. With True as the default, falling
        ' through every branch means the rate is accepted.
        CheckNewTDSRate27EQ = True
        section = section.Trim().ToUpper()
        ' Section A needs a rate of at least 0.5, so "0.50" and "1" both pass.
        If section = "A" And Val(rate) < 0.5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "B" And Val(rate) < 1.875 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "C" And Val(rate) < 1.875 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "D" And Val(rate) < 1.875 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "E" And Val(rate) < 0.75 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "F" And Val(rate) < 1.5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "G" And Val(rate) < 1.5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "H" And Val(rate) < 1.5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "I" And Val(rate) < 3.75 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "J" And Val(rate) < 0.75 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "L" And Val(rate) < 0.75 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "M" And Val(rate) < 0.75 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "P" And Val(rate) < 0.5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "Q" And Val(rate) < 5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "O" And Val(rate) < 5 Then

            CheckNewTDSRate27EQ = False
        ElseIf section = "R" And Val(rate) < 0.075 Then

            CheckNewTDSRate27EQ = False
        End If
    End Function
    ''' <summary>
    ''' Checks an entered collection rate against a minimum picked by the letter code. One of two
    ''' tables is chosen by AccYear, and section B in the older table also depends on FYear. The
    ''' function returns True unless a listed minimum is not met.
    ''' </summary>
    Private Function CheckNewTDSRate27EQBefore14May20(section As String, rate As String, Optional FYear As String = "") As Boolean
        CheckNewTDSRate27EQBefore14May20 = True
        section = section.Trim().ToUpper()
        ' When Val of AccYear is 2026 or more, the first table is used. A blank or non-numeric
        ' AccYear reads as 0 and selects the second.
        If Val(AccYear) >= 2026 Then

            ' The string "2" is converted to a number before comparing, so this is the same as
            ' comparing with 2.
            If section = "A" And Val(rate) < "2" Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2 And Val(FYear) >= 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2 And Val(FYear) < 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "C" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "D" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "E" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "F" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "G" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "H" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "I" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "J" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "L" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "M" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "P" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "Q" And Val(rate) < 20 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "O" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "R" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "T" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            End If
        Else
            If section = "A" And Val(rate) < "1" Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2 And Val(FYear) >= 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2.5 And Val(FYear) < 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "C" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "D" And Val(rate) < 2.5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "E" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "F" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "G" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "H" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "I" And Val(rate) < 5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "J" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "L" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "M" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "P" And Val(rate) < 0.5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "Q" And Val(rate) < 5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "O" And Val(rate) < 5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "R" And Val(rate) < 0.1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the display text of the sheet cell at row r, column c into CurrentVal, upper-cased,
    ''' then tests whether it is blank, A or B.
    ''' </summary>
    Private Sub checkForNonDeduction(ByVal r As Double, ByVal c As Double)

        ' On Error Resume Next skips any failing statement. A failed cell read therefore leaves
        ' CurrentVal with its previous value instead of raising an error.
        On Error Resume Next
        CurrentVal = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText))
        If CurrentVal = "" Or UCase(Trim(CurrentVal)) = "A" Or UCase(Trim(CurrentVal)) = "B" Then

        End If
    End Sub


End Class
