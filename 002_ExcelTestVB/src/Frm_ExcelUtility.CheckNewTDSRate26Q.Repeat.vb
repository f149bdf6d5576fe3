' Checks whether a TDS rate entered for a section meets that section's minimum, using three rule
' tables, one for each period named in its region. Each function trims and upper-cases the section
' code, turns the rate text into a number with Val, and walks one ElseIf chain in which the first
' branch whose condition holds sets the result. A rate below the section's minimum gives False. A
' rate at or above it, or a section code the chain does not list, gives True. Some branches also
' read the form members FormName, Global_FYear and AccYear, so these must be set before a call.
Imports unvell.ReoGrid
Imports unvell.ReoGrid.CellTypes
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility.VB6

Imports System.Drawing.Printing 'imports the printer namespace 
Imports VB = Microsoft.VisualBasic
Imports ControllerLibrary

Imports System.Net.WebClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.IO.FileInfo
Imports System.Environment
Imports System.Data.SqlClient


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "TDS Rate Functions"


    ''' <summary>
    ''' Rule table under the 2021-2022 region, with most minimums at 7.5, 3.75, 1.5 or 0.75. The
    ''' section test and the rate test sit in one condition. So a listed section whose rate clears
    ''' its minimum does not stop the chain: it falls to the later branches and, matching none,
    ''' keeps the default True.
    ''' </summary>
    Private Function CheckNewTDSRate26Q(section As String, rate As String) As Boolean
        Dim mcheckresult As Boolean = True
        ' Trim and ToUpper let " 194a " match "194A". A Nothing section throws here, before any
        ' rule is checked.
        section = section.Trim.ToUpper()

#Region "Financial year 2021-2022 Updates"
        ' Val reads the leading number and ignores the rest, so "7.5%" gives 7.5. Empty or
        ' non-numeric text gives 0 and fails every minimum above 0. Val takes only a period as the
        ' decimal mark, so "7,5" reads as 7 and fails this branch.
        If section = "193" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194A" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194JB" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194JA" And Val(rate) < 1.5 Then
            mcheckresult = False
        ElseIf section = "194N" And Val(rate) < 1.5 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194D" And Val(rate) < 3.75 Then
            mcheckresult = False
        ElseIf section = "194M" And Val(rate) < 3.75 Then
            mcheckresult = False
        ElseIf section = "194O" And Val(rate) < 0.75 Then
            mcheckresult = False
        ElseIf section = "194DA" And Val(rate) < 3.75 Then
            mcheckresult = False
        ElseIf section = "194EE" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194F" And Val(rate) < 15 Then
            mcheckresult = False
        ElseIf section = "194G" And Val(rate) < 3.75 Then
            mcheckresult = False
        ElseIf section = "194H" And Val(rate) < 3.75 Then
            mcheckresult = False
        ElseIf section = "194IC" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194K" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194LA" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194LBA" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194LBA-A" And Val(rate) < 7.5 And FormName = "26Q" Then
            mcheckresult = False 'changed from 4.5 to 7.5
        ElseIf section = "194LBA-A" And Val(rate) < 3.75 And FormName = "27Q" Then
            mcheckresult = False 'changed from 4.5 to 3.75
        ElseIf section = "194LBA-B" And Val(rate) < 7.5 Then
            mcheckresult = False 'changed from 4.5 to 7.5
        ElseIf section = "194LBA-C" And Val(rate) < 22.5 And FormName = "27Q" Then
            mcheckresult = False 'changed from 13.5 to 22.5
        ElseIf section = "194LBB" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194LBC" Then
            If Val(rate) >= 18.75 Or Val(rate) >= 22.5 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194J" Then
            ' Passes at 1.5 or above, since any rate of at least 7.5 already meets 1.5. For
            ' example, "2" gives True and "1" gives False.
            If Val(rate) >= 1.5 Or Val(rate) >= 7.5 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194NF" Or section = "194N-F" Then

            'Update for 194NF
            If Val(rate) >= 3.75 Then
                ' 194NF and 194N-F accept two bands: 3.75 and up, or 1.5 up to and including 2.
                ' Tracing "2": it is not at least 3.75 and not above 2, but it is at least 1.5, so
                ' True. "2.5" lands in the gap between 2 and 3.75 and gives False. "1" reaches the
                ' Else and gives False.
                mcheckresult = True
            ElseIf Val(rate) < 3.75 And Val(rate) > 2 Then
                mcheckresult = False
            ElseIf Val(rate) >= 1.5 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If

        ElseIf section = "194A" And Val(rate) < 7.5 Then
            mcheckresult = False
        ElseIf section = "194IA" Then
            ' The effective minimum is 0.75, the lower of the two tests. The same Or pattern gives
            ' 3.75 for 194IB, 0.75 for 194C and 1.5 for 194I below.
            If Val(rate) >= 1.5 Or Val(rate) >= 0.75 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194IB" Then
            If Val(rate) >= 7.5 Or Val(rate) >= 3.75 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194C" Then
            If Val(rate) >= 1.5 Or Val(rate) >= 0.75 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194I" Then
            If Val(rate) >= 1.5 Or Val(rate) >= 7.5 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        End If
#End Region

        ' True unless a branch above set False.
        Return mcheckresult
    End Function

    ''' <summary>
    ''' Rule table under the 2024-2025 region. The 194LBA sub-sections here use the bracket spelling
    ''' "194LBA(A)", "194LBA(B)" and "194LBA(C)". The dash spellings are not listed, so they pass
    ''' with any rate. 196D (20) and 196D(1A) (10) are checked here but not in the 2021-2022 table.
    ''' </summary>
    Private Function CheckNewTDSRate26QAfter01October24(section As String, rate As String) As Boolean
        Dim mcheckresult As Boolean = True
        section = section.Trim.ToUpper()
#Region "Financial year 2024-2025 Updates"
        ' 194O and 194Q share the lowest minimum, 0.1. For example, "0.05" fails and "0.1" passes.
        If section = "194O" And Val(rate) < 0.1 Then
            mcheckresult = False
        ElseIf section = "193" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "196D" And Val(rate) < 20 Then
            mcheckresult = False
        ElseIf section = "196D(1A)" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194A" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194D" And Val(rate) < 2 And Global_FYear >= 2025 Then
            mcheckresult = False
        ElseIf section = "194D" And Val(rate) < 5 And Global_FYear <= 2024 Then
            mcheckresult = False
        ElseIf section = "194M" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194Q" And Val(rate) < 0.1 Then
            mcheckresult = False
        ElseIf section = "194DA" And Val(rate) < 2 Then
            mcheckresult = False
        ElseIf section = "194EE" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194F" And Val(rate) < 20 Then
            mcheckresult = False
        ElseIf section = "194G" And Val(rate) < 2 Then
            mcheckresult = False
        ElseIf section = "194H" And Val(rate) < 2 Then
            mcheckresult = False
        ElseIf section = "194IC" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194K" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LA" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBB" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA(A)" And Val(rate) < 10 And FormName = "26Q" Then
            mcheckresult = False
        ElseIf section = "194LBA(A)" And Val(rate) < 5 And FormName = "27Q" Then
            mcheckresult = False
        ElseIf section = "194LBA(B)" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA(C)" And Val(rate) < 30 And FormName = "27Q" Then
            mcheckresult = False
        ElseIf section = "194LBC" Then
            ' 194LBC follows Global_FYear. From 2026 the minimum is 10; before that it is 25, the
            ' lower of the two Or tests. For example, rate "12" passes for 2026 and fails for
            ' 2025.
            If Global_FYear >= 2026 Then
                If Val(rate) >= 10 Then
                    mcheckresult = True
                Else
                    mcheckresult = False
                End If
            Else
                If Val(rate) >= 25 Or Val(rate) >= 30 Then
                    mcheckresult = True
                Else
                    mcheckresult = False
                End If
            End If
        ElseIf section = "194J" Then
            ' Each nested branch here takes the lower of its two tests as the minimum: 2 for 194J,
            ' 1 for 194IA, 5 for 194IB, 1 for 194C and 2 for 194I.
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194A" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194IA" Then
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194IB" Then
            If Val(rate) >= 10 Or Val(rate) >= 5 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194C" Then
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194I" Then
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        End If
#End Region

        ' The default True stands for any section not listed above, and for a listed one whose
        ' rate clears its minimum.
        Return mcheckresult
    End Function

    ''' <summary>
    ''' Rule table under the 2020-2021 region. It has the widest list of sections, with minimums
    ''' mostly of 10, 5, 20 or 1. It lists both the dash and the bracket spellings of the 194LBA
    ''' sub-sections, so either form of the code gets checked.
    ''' </summary>
    Private Function CheckNewTDSRate26QBefore14May20(section As String, rate As String) As Boolean
        Dim mcheckresult As Boolean = True
        section = section.Trim.ToUpper()

#Region "Financial year 2020-2021 Updates"
        If section = "193" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "196D" And Val(rate) < 20 Then
            mcheckresult = False
        ElseIf section = "196B" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "196C" And Val(rate) < 11 Then
            ' 196C has the only minimum of 11 in any table, so "10.5" fails here even though 10 is
            ' enough for most sections.
            mcheckresult = False
        ElseIf section = "19T" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "196D(1A)" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194A" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194D" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194M" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194O" And Val(rate) < 1 Then
            mcheckresult = False
        ElseIf section = "194Q" And Val(rate) < 0.1 Then
            mcheckresult = False
        ElseIf section = "194DA" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194EE" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194F" And Val(rate) < 20 Then
            mcheckresult = False
        ElseIf section = "194G" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194LC1" Or section = "LC1" Then
            If Val(rate) < 4 Then
                mcheckresult = False
            End If
        ElseIf section = "194LC2" Or section = "LC2" Then
            If Val(rate) < 9 Then
                mcheckresult = False
            End If
        ElseIf section = "194LC3" Or section = "LC3" Then
            If Val(rate) < 5 Then
                mcheckresult = False
            End If
        ElseIf section = "194H" Then
            ' The minimum for 194H depends on AccYear rather than Global_FYear: 2 from 2024 onward
            ' and 5 below 2024. A 194H row never reaches the later 194H branch, because this branch
            ' always claims that section.
            If Val(AccYear) >= 2024 And Val(rate) < 2 Then
                mcheckresult = False
            ElseIf Val(AccYear) < 2024 And Val(rate) < 5 Then
                mcheckresult = False
            End If
        ElseIf section = "194IC" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194E" And Val(rate) < 20 Then
            mcheckresult = False
        ElseIf section = "194K" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LA" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBB" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA-A" And Val(rate) < 10 And FormName = "26Q" Then
            mcheckresult = False
        ElseIf section = "194LBA-A" And Val(rate) < 5 And FormName = "27Q" Then
            mcheckresult = False
        ElseIf section = "194LBA-B" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA-C" And Val(rate) < 30 And FormName = "27Q" Then
            mcheckresult = False
        ElseIf section = "194LBC" Then
            If Val(rate) >= 25 Or Val(rate) >= 30 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "196D(1A)" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194A" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194D" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194M" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194O" And Val(rate) < 1 Then
            mcheckresult = False
        ElseIf section = "194Q" And Val(rate) < 0.1 Then
            mcheckresult = False
        ElseIf section = "194DA" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194EE" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194F" And Val(rate) < 20 Then
            mcheckresult = False
        ElseIf section = "194G" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194H" And Val(rate) < 5 Then
            mcheckresult = False
        ElseIf section = "194IC" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194K" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LA" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBB" And Val(rate) < 10 Then
            mcheckresult = False

        ElseIf section = "194LBA(A)" And Val(rate) < 10 And FormName = "26Q" Then
            mcheckresult = False
        ElseIf section = "194LBA(A)" And Val(rate) < 5 And FormName = "27Q" Then
            mcheckresult = False
        ElseIf section = "194LBA(B)" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194LBA(C)" And Val(rate) < 30 And FormName = "27Q" Then
            mcheckresult = False
        ElseIf section = "194LBC" Then
            If Val(rate) >= 25 Or Val(rate) >= 30 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194J" Then
            ' 194J, 194IA, 194IB, 194C and 194I below use the same effective minimums as the
            ' 2024-2025 table: 2, 1, 5, 1 and 2.
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194A" And Val(rate) < 10 Then
            mcheckresult = False
        ElseIf section = "194IA" Then
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194IB" Then
            If Val(rate) >= 10 Or Val(rate) >= 5 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194C" Then
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        ElseIf section = "194I" Then
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                mcheckresult = True
            Else
                mcheckresult = False
            End If
        End If
#End Region

        ' The result is False only when some branch found the rate below its section's minimum.
        Return mcheckresult
    End Function

#End Region
    
End Class
