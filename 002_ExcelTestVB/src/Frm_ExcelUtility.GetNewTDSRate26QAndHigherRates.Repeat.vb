' Looks up fixed percentage rates for TDS and TCS section codes and checks an entered rate against
' a minimum for each 27EQ code, inside the Frm_ExcelUtility form. Each function trims and
' upper-cases the section code, then walks an ElseIf chain of fixed codes. When no code matches,
' each function returns 0, or True for the check. The 26Q lookups split their tables at cutoff
' dates, and the higher 26Q lookup reads the form's FormName to choose between values for some
' 194LBA sub-sections. The functions share no state besides FormName and can be called in any
' order.
Imports System.Windows.Forms.MonthCalendar
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the reduced standard 26Q rate for a few sections, split at one cutoff date. Sections
    ''' not listed return 0. Section 194D is priced in the last branch, and every other section takes
    ''' one of the two date branches, so the Rate argument does not change the result.
    ''' </summary>
    Private Function GetNewTDSRate26Q(section As String, Rate As Double, TdsDate As Date) As Double
        Dim resValue As Double = 0
        ' Trimming and upper-casing lets " 194h " match "194H"; a Nothing section throws a
        ' NullReferenceException here, before any lookup.
        section = section.Trim.ToUpper

        ' Date literals such as #10/1/2024# are always read month first, whatever the culture.
        ' The cutoffs in GetHigherTDSRate26Q are parsed by CDate with the current culture, so
        ' there the order of day and month depends on the machine's regional settings.
        If section <> "194D" And TdsDate < #10/1/2024# Then
            ' Example: 194H dated 30 September 2024 gives 5 here, while the same section on 1
            ' October 2024 falls to the next branch and gives 2.
            If section = "194DA" Or section = "194G" Or section = "194H" Or section = "194IB" Or section = "194M" Then
                resValue = 5
            ElseIf section = "194O" Then
                resValue = 1
            ElseIf section = "194F" Then
                resValue = 20
            End If
        ElseIf section <> "194D" And TdsDate >= #10/1/2024# Then
            If section = "194DA" Or section = "194G" Or section = "194H" Or section = "194IB" Or section = "194M" Then
                resValue = 2
            ElseIf section = "194O" Then
                ' 194O drops from 1 to 0.1 at the cutoff, while 194F stays at 20 on both sides.
                resValue = 0.1
            ElseIf section = "194F" Then
                resValue = 20
            End If
        Else
            ' Only 194D reaches this branch, since both earlier conditions exclude it. Its split
            ' at 1 April 2025 uses a month-first literal, so a 194D date of 31 March 2025 gives 5
            ' and 1 April 2025 gives 2.
            If section = "194D" And TdsDate < #4/1/2025# Then
                resValue = 5
            ElseIf section = "194D" And TdsDate >= #4/1/2025# Then
                resValue = 2
            Else
                resValue = Rate
            End If

        End If
        ' An unlisted section such as 194C keeps the initial 0 in either date branch.
        Return resValue
    End Function

    ''' <summary>
    ''' Returns the higher 26Q rate for a section, using one table before the cutoff and one from
    ''' it, then applies a final 194D override. Unmatched sections return 0. The Integer Rate only
    ''' matters for 194J, 194IA, 194IB, 194C and 194I, where thresholds pick between two values, and
    ''' FormName, read from the form, decides the 194LBA(A) and 194LBA(C) cases.
    ''' </summary>
    Private Function GetHigherTDSRate26Q(section As String, Rate As Integer, TdsDate As Date) As Double
        Dim resValue As Double = 0
        section = section.Trim.ToUpper
        ' On a day-first machine this cutoff is 1 October 2024, and on a month-first machine it is
        ' 10 January 2024, so the same TdsDate can land in different tables.
        If TdsDate < CDate("01/10/2024") Then
            If section = "193" Then
                resValue = 20
            ElseIf section = "192A" Then
                resValue = 10
            ElseIf section = "194B" Then
                resValue = 30
            ElseIf section = "194BB" Then
                resValue = 30
            ElseIf section = "194" Then
                resValue = 20
            ElseIf section = "194EE" Then
                resValue = 20
            ElseIf section = "194F" Then
                resValue = 40
            ElseIf section = "194G" Then
                resValue = 10
            ElseIf section = "194M" Then
                resValue = 10
            ElseIf section = "194A" Then
                resValue = 20
            ElseIf section = "194" Then
                resValue = 20
            ElseIf section = "194D" Then
                resValue = 10
            ElseIf section = "194N" Then
                resValue = 2
            ElseIf section = "194O" Then
                resValue = 5
            ElseIf section = "194Q" Then
                resValue = 0.5
            ElseIf section = "194DA" Then
                resValue = 10
            ElseIf section = "194EE" Then
                resValue = 20
            ElseIf section = "194F" Then
                resValue = 40
            ElseIf section = "194G" Then
                resValue = 10
            ElseIf section = "194H" Then
                resValue = 10
            ElseIf section = "194IC" Then
                resValue = 20
            ElseIf section = "194K" Then
                resValue = 20
            ElseIf section = "194LA" Then
                resValue = 20
            ElseIf section = "194LBA" Then
                resValue = 20
            ElseIf section = "194LBB" Then
                resValue = 20
            ElseIf section = "194LBA(A)" And FormName = "26Q" Then
                resValue = 20
            ElseIf section = "194LBA(A)" And FormName = "27Q" Then
                resValue = 10
            ElseIf section = "194LBA(B)" Then
                resValue = 20
            ElseIf section = "194LBA(C)" And FormName = "27Q" Then
                resValue = 60
            ElseIf section = "194LBC" Then
                resValue = 25
            ElseIf section = "194JA" Or section = "194-JA" Then
                resValue = 4
            ElseIf section = "194JB" Or section = "194-JB" Then
                resValue = 20
            ElseIf section = "194J" Then
                ' Rate 3 gives 4 and Rate 12 gives 20, while a Rate from 5 to 9 passes neither
                ' test and leaves 0.
                If Val(Rate) < 5 Then
                    resValue = 4
                ElseIf Val(Rate) >= 10 Then
                    resValue = 20
                End If
            ElseIf section = "194A" Then
                resValue = 20
            ElseIf section = "194IA" Or section = "194-IA" Then
                ' Because Rate is an Integer, any value not below 2 is above 1. So Rate 1 gives 2,
                ' Rate 2 or more gives 4, and no Rate leaves 0.
                If Val(Rate) < 2 Then
                    resValue = 2
                ElseIf Val(Rate) > 1 Then
                    resValue = 4
                End If
            ElseIf section = "194IB" Or section = "194-IB" Then
                ' Below 10 this table gives 10, while the later table gives 4 for the same Rate. A
                ' Rate of 10 or more gives 20 in both.
                If Val(Rate) < 10 Then
                    resValue = 10
                ElseIf Val(Rate) >= 10 Then
                    resValue = 20
                End If
            ElseIf section = "194C" Then
                ' Rate 0 or 1 gives 5, and Rate 2 or more gives 4.
                If Val(Rate) < 2 Then
                    resValue = 5
                ElseIf Val(Rate) > 1 Then
                    resValue = 4
                End If
            ElseIf section = "194I" Then
                If Val(Rate) < 10 Then
                    resValue = 4
                ElseIf Val(Rate) >= 10 Then
                    resValue = 20
                End If
            End If
            'Purana
        ElseIf TdsDate >= CDate("01/10/2024") Then
            ' This table differs from the earlier one for 194M, 194G, 194N, 194O, 194DA, 194H and
            ' the low-Rate 194IB case. For example, 194O goes from 5 to 0.5 and 194N from 2 to 4.
            If section = "193" Then
                resValue = 20
            ElseIf section = "192A" Then
                resValue = 10
            ElseIf section = "194B" Then
                resValue = 30
            ElseIf section = "194BB" Then
                resValue = 30
            ElseIf section = "194M" Then
                resValue = 4
            ElseIf section = "194" Then
                resValue = 20
            ElseIf section = "194EE" Then
                resValue = 20
            ElseIf section = "194F" Then
                resValue = 40
            ElseIf section = "194G" Then
                resValue = 4
            ElseIf section = "194A" Then
                resValue = 20
            ElseIf section = "194" Then
                resValue = 20
            ElseIf section = "194D" Then
                resValue = 10
            ElseIf section = "194N" Then
                resValue = 4
            ElseIf section = "194O" Then
                resValue = 0.5
            ElseIf section = "194Q" Then
                resValue = 0.5
            ElseIf section = "194DA" Then
                resValue = 4
            ElseIf section = "194EE" Then
                resValue = 20
            ElseIf section = "194F" Then
                resValue = 40
            ElseIf section = "194G" Then
                resValue = 4
            ElseIf section = "194H" Then
                resValue = 4
            ElseIf section = "194IC" Then
                resValue = 20
            ElseIf section = "194K" Then
                resValue = 20
            ElseIf section = "194LA" Then
                resValue = 20
            ElseIf section = "194LBA" Then
                resValue = 20
            ElseIf section = "194LBB" Then
                resValue = 20
            ElseIf section = "194LBA(A)" And FormName = "26Q" Then
                resValue = 20
            ElseIf section = "194LBA(A)" And FormName = "27Q" Then
                resValue = 10
            ElseIf section = "194LBA(B)" Then
                resValue = 20
            ElseIf section = "194LBA(C)" And FormName = "27Q" Then
                resValue = 60
            ElseIf section = "194LBC" Then
                resValue = 25
            ElseIf section = "194JA" Or section = "194-JA" Then
                resValue = 4
            ElseIf section = "194JB" Or section = "194-JB" Then
                resValue = 20
            ElseIf section = "194J" Then
                If Val(Rate) < 5 Then
                    resValue = 4
                ElseIf Val(Rate) >= 10 Then
                    resValue = 20
                End If
            ElseIf section = "194A" Then
                resValue = 20
            ElseIf section = "194IA" Or section = "194-IA" Then
                If Val(Rate) < 2 Then
                    resValue = 2
                ElseIf Val(Rate) > 1 Then
                    resValue = 4
                End If
            ElseIf section = "194IB" Or section = "194-IB" Then
                If Val(Rate) < 10 Then
                    resValue = 4
                ElseIf Val(Rate) >= 10 Then
                    resValue = 20
                End If
            ElseIf section = "194C" Then
                If Val(Rate) < 2 Then
                    resValue = 5
                ElseIf Val(Rate) > 1 Then
                    resValue = 4
                End If
            ElseIf section = "194I" Then
                If Val(Rate) < 10 Then
                    resValue = 4
                ElseIf Val(Rate) >= 10 Then
                    resValue = 20
                End If

            End If
        End If
        ' This check runs after both tables, so from the date CDate reads from "01/04/2025" a 194D
        ' section returns 4 instead of the 10 set above. That cutoff depends on culture in the
        ' same way as the first one.
        If TdsDate >= CDate("01/04/2025") Then
            If section = "194D" Then
                resValue = 4
            End If
        End If
        Return resValue
    End Function

    ''' <summary>
    ''' Returns the higher 27Q rate for six sections, with no date split. Rate does not change the
    ''' result, and any other section returns 0.
    ''' </summary>
    Private Function GetHigherTDSRate27Q(section As String, Rate As Integer) As Double
        Dim resValue As Double = 0
        section = section.Trim.ToUpper

        If section = "194E" Then
            resValue = 40
        ElseIf section = "195" Then
            resValue = 20
        ElseIf section = "196B" Then
            resValue = 20
        ElseIf section = "196C" Then
            resValue = 20
        ElseIf section = "196D" Then
            resValue = 10
        ElseIf section = "194LB" Then
            resValue = 10
        End If
        Return resValue
    End Function

    ''' <summary>
    ''' Maps a single-letter 27EQ code to its higher TCS rate. Codes outside the sixteen listed
    ''' letters, such as K or N, and multi-letter input return 0.
    ''' </summary>
    Private Function GetHigherTCSRate27EQ(section As String) As Double
        Dim resValue As Double = 0
        section = section.Trim.ToUpper
        If section = "A" Then
            resValue = 2
        ElseIf section = "B" Then
            resValue = 5
        ElseIf section = "C" Then
            resValue = 5
        ElseIf section = "D" Then
            resValue = 5
        ElseIf section = "E" Then
            resValue = 2
        ElseIf section = "F" Then
            resValue = 4
        ElseIf section = "G" Then
            resValue = 4
        ElseIf section = "H" Then
            resValue = 4
        ElseIf section = "I" Then
            resValue = 10
        ElseIf section = "J" Then
            resValue = 2
        ElseIf section = "L" Then
            resValue = 2
        ElseIf section = "M" Then
            resValue = 2
        ElseIf section = "P" Then
            resValue = 1
        ElseIf section = "Q" Then
            resValue = 10
        ElseIf section = "O" Then
            resValue = 10
        ElseIf section = "R" Then
            resValue = 0.2
        End If
        Return resValue
    End Function

    ''' <summary>
    ''' Returns False only when the section is one of the sixteen letters that GetHigherTCSRate27EQ
    ''' also lists and its parsed rate is below that letter's minimum. Each minimum is lower than
    ''' that function's higher rate for the same letter. Example: section B with rate "1.8" gives
    ''' 1.8 &lt; 1.875 and returns False, while "1.875" returns True.
    ''' </summary>
    Private Function CheckNewTDSRate27EQ(section As String, rate As String) As Boolean
        Dim resValue As Boolean = True

        section = section.Trim.ToUpper
        ' Val always reads "." as the decimal point, whatever the culture. It stops at the first
        ' character it cannot parse, so "1,5" reads as 1, and an empty string reads as 0 and fails
        ' every listed minimum. Section A needs a rate of at least 0.5.
        If section = "A" And Val(rate) < 0.5 Then
            resValue = False
        ElseIf section = "B" And Val(rate) < 1.875 Then
            resValue = False
        ElseIf section = "C" And Val(rate) < 1.875 Then
            resValue = False
        ElseIf section = "D" And Val(rate) < 1.875 Then
            resValue = False
        ElseIf section = "E" And Val(rate) < 0.75 Then
            resValue = False
        ElseIf section = "F" And Val(rate) < 1.5 Then
            resValue = False
        ElseIf section = "G" And Val(rate) < 1.5 Then
            resValue = False
        ElseIf section = "H" And Val(rate) < 1.5 Then
            resValue = False
        ElseIf section = "I" And Val(rate) < 3.75 Then
            resValue = False
        ElseIf section = "J" And Val(rate) < 0.75 Then
            resValue = False
        ElseIf section = "L" And Val(rate) < 0.75 Then
            resValue = False
        ElseIf section = "M" And Val(rate) < 0.75 Then
            resValue = False
        ElseIf section = "P" And Val(rate) < 0.5 Then
            resValue = False
        ElseIf section = "Q" And Val(rate) < 5 Then
            resValue = False
        ElseIf section = "O" And Val(rate) < 5 Then
            resValue = False
        ElseIf section = "R" And Val(rate) < 0.075 Then
            resValue = False
        End If
        ' The flag starts True, so an unmatched section, or a rate at or above its minimum,
        ' reaches this return unchanged.
        Return resValue
    End Function

End Class
