' Rewrites the first two cells of row R on the form's shared sheet so that they hold a text label
' and a four-digit code chosen by the Section string. Most sections map to one fixed label and
' code pair. Sections 195, 196B and 196C instead pick between two pairs by comparing the number in
' column 8 + NewSectionColno against a threshold, and 195 also checks the fourth character of
' column 4. The method depends on the form's sheet, NewSectionColno and DBNullTodouble. It reports
' success or failure through its Boolean result rather than by throwing.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports DevExpress.XtraSpreadsheet.Layout
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Services
Imports System.Data.Common
Imports MySql.Data
Imports System.Data.Odbc
Imports DevExpress.Office.History
Imports RegistrationCommn
Imports BrasatiaDownload.Ext

Partial Public Class Frm_ExcelUtility
    ''' <summary>
    ''' R is passed straight to sheet.Cells as the row index, and column 1 takes the label while
    ''' column 2 takes the code. Callers can rely on the result: True means the Select finished
    ''' without an exception, and False means something threw partway through.
    ''' </summary>
    Private Function GetNewSection2025_Form27Q(R As Double, Section As String) As Boolean
        Try
            ' A Section with no matching Case falls through the Select without touching the row,
            ' and the method still returns True. The caller therefore cannot tell an unknown
            ' section from one that was handled.
            Select Case Section
                Case "192A"
                    ' Both sides are trimmed and upper-cased before comparing, so a label that
                    ' differs only in letter case or surrounding spaces counts as already correct.
                    ' The nested check then rewrites both cells unless the label and the code both
                    ' match. The net effect is that the row always ends up with this label and
                    ' code pair, and a row that already matches keeps its existing text unchanged.
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "392(7)".ToUpper Then
                        ' An empty Then branch means both cells already match, so nothing is
                        ' written. Only the Else branch overwrites the pair.
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1004" Then
                        Else
                            sheet.Cells(R, 1).SetValue("392(7)")
                            sheet.Cells(R, 2).SetValue("1004")
                        End If
                    Else
                        ' When the label in column 1 does not match, both cells are overwritten
                        ' whatever column 2 holds. A stray correct code therefore never survives
                        ' beside a wrong label.
                        sheet.Cells(R, 1).SetValue("392(7)")
                        sheet.Cells(R, 2).SetValue("1004")
                    End If
                ' The remaining fixed cases repeat the same compare-then-overwrite pattern. Only
                ' the label text and the code change, so adding a section means copying one block
                ' and editing both strings consistently in all four places.
                Case "194E"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.1]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1039" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.1]")
                            sheet.Cells(R, 2).SetValue("1039")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.1]")
                        sheet.Cells(R, 2).SetValue("1039")
                    End If
                Case "194LB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.5]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1044" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.5]")
                            sheet.Cells(R, 2).SetValue("1044")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.5]")
                        sheet.Cells(R, 2).SetValue("1044")
                    End If
                Case "194LBA(A)"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.6.E(a)]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1045" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(a)]")
                            sheet.Cells(R, 2).SetValue("1045")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(a)]")
                        sheet.Cells(R, 2).SetValue("1045")
                    End If
                Case "194LBA(B)"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.6.E(b)]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1046" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(b)]")
                            sheet.Cells(R, 2).SetValue("1046")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(b)]")
                        sheet.Cells(R, 2).SetValue("1046")
                    End If
                Case "194LBA(C)"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.7]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1047" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.7]")
                            sheet.Cells(R, 2).SetValue("1047")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.7]")
                        sheet.Cells(R, 2).SetValue("1047")
                    End If
                Case "194LBB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.8]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1048" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.8]")
                            sheet.Cells(R, 2).SetValue("1048")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.8]")
                        sheet.Cells(R, 2).SetValue("1048")
                    End If
                Case "194LBC"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.9]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1049" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.9]")
                            sheet.Cells(R, 2).SetValue("1049")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.9]")
                        sheet.Cells(R, 2).SetValue("1049")
                    End If
                ' The 194LC cases map to codes 1040, 1041 and 1043. These codes are not in the
                ' same order as the other cases, so the code for any section must be read from its
                ' own block.
                Case "194LC1"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.2]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1040" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.2]")
                            sheet.Cells(R, 2).SetValue("1040")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.2]")
                        sheet.Cells(R, 2).SetValue("1040")
                    End If
                Case "194LC2"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.3]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1041" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.3]")
                            sheet.Cells(R, 2).SetValue("1041")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.3]")
                        sheet.Cells(R, 2).SetValue("1041")
                    End If
                Case "194LC3"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.4.E(b)]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1043" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.4.E(b)]")
                            sheet.Cells(R, 2).SetValue("1043")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.4.E(b)]")
                        sheet.Cells(R, 2).SetValue("1043")
                    End If
                Case "194N"
                    ' This label string has a space after "No." that most other labels lack. Since
                    ' the comparison only trims the ends of the text, a cell reading "Sl.
                    ' No.5.D(b)" would not match and would be rewritten.
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(3) [Table: Sl. No. 5.D(b)]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1064" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                            sheet.Cells(R, 2).SetValue("1064")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                        sheet.Cells(R, 2).SetValue("1064")
                    End If
                ' "194-N" uses exactly the same label as "194N" but a different code. Column 2
                ' alone separates the two. For example, a row holding this label with code 1064,
                ' processed as "194-N", fails the inner check and gets 1065 written. Processed as
                ' "194N", the same row is left alone.
                Case "194-N"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(3) [Table: Sl. No. 5.D(b)]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1065" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                            sheet.Cells(R, 2).SetValue("1065")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                        sheet.Cells(R, 2).SetValue("1065")
                    End If
                Case "194T"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(3) [Table: Sl. No.7]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1067" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table: Sl. No.7]")
                            sheet.Cells(R, 2).SetValue("1067")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(3) [Table: Sl. No.7]")
                        sheet.Cells(R, 2).SetValue("1067")
                    End If
                Case "195"
                    ' VB applies Not to the comparison only, so the condition reads (fourth
                    ' character is not "C") And (value <= 20). And does not short-circuit, so
                    ' DBNullTodouble always runs. Mid returns an empty string when the text has
                    ' fewer than four characters, which counts as not "C". For example, a fourth
                    ' character of "P" with a value of 15 gives 1050. The same row with a value of
                    ' 25, or any row whose fourth character is "C", gives 1057.
                    If Not UCase(Trim(Mid(sheet.Cells(R, 4).DisplayText, 4, 1))) = "C" And DBNullTodouble(sheet.Cells(R, 8 + NewSectionColno).DisplayText) <= 20 Then
                        ' This branch and the other threshold cases write without checking the
                        ' current cell contents first. Their labels are written with the spacing
                        ' exactly as given here, including the double space before the number.
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.  10]")
                        sheet.Cells(R, 2).SetValue("1050")
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.17]")
                        sheet.Cells(R, 2).SetValue("1057")
                    End If
                Case "196B"
                    ' The threshold is inclusive. A value of 10 gives code 1051, and a value of
                    ' 10.5 gives 1052.
                    If DBNullTodouble(sheet.Cells(R, 8 + NewSectionColno).DisplayText) <= 10 Then
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.  11]")
                        sheet.Cells(R, 2).SetValue("1051")
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.12]")
                        sheet.Cells(R, 2).SetValue("1052")
                    End If
                Case "196C"
                    ' This case uses the same inclusive threshold of 10 as 196B, but maps to codes
                    ' 1053 and 1054 instead.
                    If DBNullTodouble(sheet.Cells(R, 8 + NewSectionColno).DisplayText) <= 10 Then
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.  13]")
                        sheet.Cells(R, 2).SetValue("1053")
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.  14]")
                        sheet.Cells(R, 2).SetValue("1054")
                    End If
                Case "196D"
                    ' The 196D cases go back to the fixed-pair pattern with no dependence on the
                    ' numeric column.
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.15]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1055" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.15]")
                            sheet.Cells(R, 2).SetValue("1055")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.15]")
                        sheet.Cells(R, 2).SetValue("1055")
                    End If
                Case "196D(1A)"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper = "393(2) [Table: Sl. No.16]".ToUpper Then
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1056" Then
                        Else
                            sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.16]")
                            sheet.Cells(R, 2).SetValue("1056")
                        End If
                    Else
                        sheet.Cells(R, 1).SetValue("393(2) [Table: Sl. No.16]")
                        sheet.Cells(R, 2).SetValue("1056")
                    End If
            End Select

            ' This is reached after any matched case and also when no case matched.
            Return True
        Catch ex As Exception
            ' Any exception is swallowed and turned into False. In the fixed cases, a failure on
            ' the second SetValue leaves column 1 already rewritten while column 2 keeps its old
            ' code. In the threshold cases, the condition is evaluated before any write, so a
            ' failure there leaves the row unchanged.
            Return False
        End Try
    End Function

End Class
