Imports System.Windows.Forms
Imports DevExpress.XtraSpreadsheet
Imports Microsoft.Win32
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits Form

    ''' <summary>
    ''' Returns False when the rate for a listed section is below that section's minimum under the
    ''' older table. It returns True otherwise, including for any section that no branch names. The
    ''' branches form one ElseIf chain, so only the first branch whose whole condition holds is
    ''' applied. A branch whose section matches but whose rate is high enough is passed over, and
    ''' later branches are still tried. FormName is read only for the 194LBA variants.
    ''' </summary>
    Private Function CheckNewTDSRate26Q(ByVal section As String, rate As String) As Boolean
        Dim resultRate As Boolean = True

        ' Only the section is normalized, so " 194a " matches "194A". The rate stays as text and
        ' is read through Val at each test.
        section = section.Trim().ToUpper()

        ' Val reads leading digits and one period whatever the culture, and stops at the first
        ' other character. So "7.5%" gives 7.5, "7,5" gives 7, and a blank or non-numeric rate
        ' gives 0, which fails every section that has a positive minimum.
        If section = "193" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194" And Val(rate) < 7.5 Then
            resultRate = False

        ElseIf section = "194A" And Val(rate) < 7.5 Then
            resultRate = False

        ElseIf section = "194JB" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194JA" And Val(rate) < 1.5 Then
            resultRate = False

        ElseIf section = "194N" And Val(rate) < 1.5 Then
            resultRate = False
        ElseIf section = "194" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194D" And Val(rate) < 3.75 Then
            resultRate = False
        ElseIf section = "194M" And Val(rate) < 3.75 Then
            resultRate = False
        ElseIf section = "194O" And Val(rate) < 0.75 Then
            resultRate = False
        ElseIf section = "194DA" And Val(rate) < 3.75 Then
            resultRate = False

        ElseIf section = "194EE" And Val(rate) < 7.5 Then
            resultRate = False

        ElseIf section = "194F" And Val(rate) < 15 Then
            resultRate = False

        ElseIf section = "194G" And Val(rate) < 3.75 Then
            resultRate = False

        ElseIf section = "194H" And Val(rate) < 3.75 Then
            resultRate = False

        ElseIf section = "194IC" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194K" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194LA" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194LBA" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194LBA-A" And Val(rate) < 7.5 And FormName = "26Q" Then
            resultRate = False
        ElseIf section = "194LBA-A" And Val(rate) < 3.75 And FormName = "27Q" Then
            resultRate = False
        ElseIf section = "194LBA-B" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194LBA-C" And Val(rate) < 22.5 And FormName = "27Q" Then
            resultRate = False
        ElseIf section = "194LBB" And Val(rate) < 7.5 Then
            resultRate = False
        ElseIf section = "194LBC" Then
            ' The two tests are joined by Or, so the lower bound decides: 20 passes and 18 fails.
            If Val(rate) >= 18.75 Or Val(rate) >= 22.5 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194J" Then
            ' The same Or pattern makes 1.5 the effective floor, so 2 passes and 1 fails.
            If Val(rate) >= 1.5 Or Val(rate) >= 7.5 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194NF" Or section = "194N-F" Then
            If Val(rate) >= 3.75 Then
                resultRate = True
            ElseIf (Val(rate) < 3.75 And Val(rate) > 2) Then
                resultRate = False
            ElseIf (Val(rate) >= 1.5) Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194A" And Val(rate) < 7.5 Then
            resultRate = False

        ElseIf section = "194IA" Then
            ' The effective floor is 0.75, so 1 passes and 0.5 fails.
            If Val(rate) >= 1.5 Or Val(rate) >= 0.75 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194IB" Then
            ' The effective floor is 3.75, so 5 passes.
            If Val(rate) >= 7.5 Or Val(rate) >= 3.75 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194C" Then
            ' The effective floor is 0.75.
            If Val(rate) >= 1.5 Or Val(rate) >= 0.75 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194I" Then
            ' The effective floor is 1.5, so 2 passes.
            If Val(rate) >= 1.5 Or Val(rate) >= 7.5 Then
                resultRate = True
            Else
                resultRate = False
            End If
        End If

        Return resultRate
    End Function

    ''' <summary>
    ''' This has the same contract as CheckNewTDSRate26Q but uses the newer minimums and adds 196D,
    ''' 196D(1A) and 194Q. It uses Global_FYear to choose the minimums for 194D and 194LBC. The
    ''' 194LBA variants here are spelled with parentheses, such as "194LBA(A)", so the hyphenated
    ''' spellings accepted by the older table match no branch here and pass.
    ''' </summary>
    Private Function CheckNewTDSRate26QAfter01October24(ByVal section As String, rate As String) As Boolean
        Dim resultRate As Boolean = True

        section = section.Trim().ToUpper()

        ' 194O, like 194Q below, accepts anything from 0.1 up, so 0.05 fails.
        If section = "194O" And Val(rate) < 0.1 Then
            resultRate = False

        ElseIf section = "193" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "196D" And Val(rate) < 20 Then
            resultRate = False
        ElseIf section = "196D(1A)" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194A" And Val(rate) < 10 Then
            resultRate = False

        ElseIf section = "194" And Val(rate) < 10 Then
            resultRate = False

        ElseIf section = "194D" And Val(rate) < 2 And Global_FYear >= 2025 Then
            resultRate = False

        ElseIf section = "194D" And Val(rate) < 5 And Global_FYear <= 2024 Then
            resultRate = False

        ElseIf section = "194M" And Val(rate) < 5 Then
            resultRate = False
        ElseIf section = "194Q" And Val(rate) < 0.1 Then
            resultRate = False
        ElseIf section = "194DA" And Val(rate) < 2 Then
            resultRate = False

        ElseIf section = "194EE" And Val(rate) < 10 Then
            resultRate = False

        ElseIf section = "194F" And Val(rate) < 20 Then
            resultRate = False

        ElseIf section = "194G" And Val(rate) < 2 Then
            resultRate = False

        ElseIf section = "194H" And Val(rate) < 2 Then
            resultRate = False

        ElseIf section = "194IC" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194K" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194LA" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194LBA" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194LBB" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194LBA(A)" And Val(rate) < 10 And FormName = "26Q" Then
            resultRate = False
        ElseIf section = "194LBA(A)" And Val(rate) < 5 And FormName = "27Q" Then
            resultRate = False
        ElseIf section = "194LBA(B)" And Val(rate) < 10 Then
            resultRate = False
        ElseIf section = "194LBA(C)" And Val(rate) < 30 And FormName = "27Q" Then
            resultRate = False
        ElseIf section = "194LBC" Then
            ' From Global_FYear 2026 the 194LBC floor is 10. Before that, the Or makes 25 the
            ' floor, so a rate of 12 passes in 2026 but fails in 2025.
            If Global_FYear >= 2026 Then
                If Val(rate) >= 10 Then
                    resultRate = True
                Else
                    resultRate = False
                End If
            Else
                If Val(rate) >= 25 Or Val(rate) >= 30 Then
                    resultRate = True
                Else
                    resultRate = False
                End If
            End If

        ElseIf section = "194J" Then
            ' The effective floor is 2.
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194A" And Val(rate) < 10 Then
            resultRate = False

        ElseIf section = "194IA" Then
            ' The effective floor is 1.
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194IB" Then
            ' The effective floor is 5.
            If Val(rate) >= 10 Or Val(rate) >= 5 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194C" Then
            ' The effective floor is 1.
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                resultRate = True
            Else
                resultRate = False
            End If
        ElseIf section = "194I" Then
            ' The effective floor is 2, so 3 passes.
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                resultRate = True
            Else
                resultRate = False
            End If
        End If

        ' This is still True unless a matching branch set it to False.
        Return resultRate
    End Function

End Class
