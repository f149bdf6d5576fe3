' Rewrites a worksheet row so that its first two cells hold a fixed label and code chosen by a
' section key, and leaves the row alone when both already match. The function reads the form's
' shared sheet field and compares the current display text of column indices 1 and 2 with the
' expected pair. It writes both cells together whenever either one differs. Several section keys
' share one label and differ only by code, so the code cell is what tells those rows apart. The
' Boolean result only reports whether an exception was caught, not whether anything was written.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports DevExpress.Data.Utils
Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Export
Imports DevExpress.Utils
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.Views
Imports unvell.ReoGrid.DataFormat
Imports DevExpress.CodeParser
Imports DevExpress.XtraRichEdit.Layout
Imports UserTypeCls
Imports Newtonsoft.Json
Imports unvell.ReoGrid.CellTypes

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' R goes unchanged to sheet.Cells as the row index, so it must address a row the sheet
    ''' accepts, and Section selects the expected label and code. True means the call finished, even
    ''' when nothing was written or the key matched no case. False means an exception was caught
    ''' along the way.
    ''' </summary>
    Private Function GetNewSection2025_Form27EQ(ByVal R As Double, ByVal Section As String) As Boolean
        ' A failure anywhere below lands in the Catch. Cells already written before the throw keep
        ' their new values. For example, if the label write succeeds and the code write throws,
        ' the row is left with the new label beside the old code.
        Try
            ' Each key is matched as written by Select Case. Keys with no branch here, such as
            ' "K", "N" or "P", skip every case, so the function returns True with the row
            ' unchanged.
            Select Case Section
                ' Every case follows the same pattern: compare the label first, then the code, and
                ' write both cells together if either one mismatches. A call that completes
                ' therefore never leaves only one of the two cells updated.
                Case "A"
                    ' The label test trims and upper-cases the cell text and upper-cases the
                    ' constant. A cell reading " 394(1) [table: sl. no. 1] " therefore counts as a
                    ' match, and if the code also matches, it keeps its existing spelling.
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 1]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 1]")
                        sheet.Cells(R, 2).SetValue("1068")
                    Else

                        ' The empty Then branch is the already-correct path, where nothing is
                        ' written. ToUpper has no effect on digits, so this is an exact trimmed
                        ' match. " 1068 " passes, while an empty cell or "1068.0" sends control to
                        ' the rewrite.
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1068" Then
                        Else

                            ' This is reached when the label matches but the code does not. The
                            ' label is rewritten with the exact constant too, so a case- or
                            ' space-variant label that passed the test above is normalised here.
                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 1]")
                            sheet.Cells(R, 2).SetValue("1068")
                        End If
                    End If
                ' B, C and D all expect the label "394(1) [Table: Sl. No. 3]". Only the codes
                ' 1070, 1071 and 1072 separate them, so for these keys the code check decides
                ' whether a row is rewritten.
                Case "B"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 3]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 3]")
                        sheet.Cells(R, 2).SetValue("1070")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1070" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 3]")
                            sheet.Cells(R, 2).SetValue("1070")
                        End If
                    End If
                ' Worked example: the row holds "394(1) [Table: Sl. No. 3]" and "1070" from an
                ' earlier B pass. Calling with "C" finds the label equal, then finds "1070"
                ' differs from "1071". It rewrites both cells, leaving the same label with "1071".
                Case "C"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 3]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 3]")
                        sheet.Cells(R, 2).SetValue("1071")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1071" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 3]")
                            sheet.Cells(R, 2).SetValue("1071")
                        End If
                    End If
                ' D shares B's and C's label, so a row switching between these three keys always
                ' reaches the inner code test rather than the outer label test.
                Case "D"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 3]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 3]")
                        sheet.Cells(R, 2).SetValue("1072")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1072" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 3]")
                            sheet.Cells(R, 2).SetValue("1072")
                        End If
                    End If
                ' E expects "394(1) [Table: Sl. No. 4]" with 1073. No other case uses this label,
                ' so a row previously set by another key fails the outer test and is rewritten at
                ' once.
                Case "E"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 4]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 4]")
                        sheet.Cells(R, 2).SetValue("1073")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1073" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 4]")
                            sheet.Cells(R, 2).SetValue("1073")
                        End If
                    End If
                ' F, G and H share "394(1) [Table: Sl. No. 9]" with codes 1090, 1091 and 1092. As
                ' with B to D, only the code cell distinguishes rows written for these three keys.
                Case "F"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 9]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 9]")
                        sheet.Cells(R, 2).SetValue("1090")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1090" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 9]")
                            sheet.Cells(R, 2).SetValue("1090")
                        End If
                    End If
                ' G differs from F only in its code, 1091. A row left by F passes the label test
                ' and is rewritten through the inner Else.
                Case "G"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 9]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 9]")
                        sheet.Cells(R, 2).SetValue("1091")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1091" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 9]")
                            sheet.Cells(R, 2).SetValue("1091")
                        End If
                    End If
                ' H completes the Sl. No. 9 group with 1092. The same two-step test and paired
                ' write apply.
                Case "H"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 9]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 9]")
                        sheet.Cells(R, 2).SetValue("1092")
                    Else

                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1092" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 9]")
                            sheet.Cells(R, 2).SetValue("1092")
                        End If
                    End If
                Case "I"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 2]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 2]")
                        sheet.Cells(R, 2).SetValue("1069")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1069" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 2]")
                            sheet.Cells(R, 2).SetValue("1069")
                        End If
                    End If
                ' J expects "394(1) [Table: Sl. No. 5]" with 1074, a label used by no other key.
                Case "J"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 5]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 5]")
                        sheet.Cells(R, 2).SetValue("1074")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1074" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 5]")
                            sheet.Cells(R, 2).SetValue("1074")
                        End If
                    End If
                ' L, O, Q and T each use a distinct suffixed label: 6.D(a), 8.D(a), 7.D(b) and
                ' 7.D(a). A row coming from any other key fails the label test, but the code is
                ' still checked on its own when the label already matches.
                Case "L"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(a)]")
                        sheet.Cells(R, 2).SetValue("1075")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1075" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(a)]")
                            sheet.Cells(R, 2).SetValue("1075")
                        End If
                    End If
                ' O pairs the 8.D(a) label with 1088. The comparison treats "8.d(a)" in the cell
                ' the same as the constant, because both sides are upper-cased.
                Case "O"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 8.D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 8.D(a)]")
                        sheet.Cells(R, 2).SetValue("1088")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1088" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 8.D(a)]")
                            sheet.Cells(R, 2).SetValue("1088")
                        End If
                    End If
                ' Q pairs 7.D(b) with 1087, and T below pairs 7.D(a) with 1086. The two labels
                ' differ only in the letter inside the parentheses, which the upper-cased
                ' comparison still tells apart.
                Case "Q"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 7.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 7.D(b)]")
                        sheet.Cells(R, 2).SetValue("1087")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1087" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 7.D(b)]")
                            sheet.Cells(R, 2).SetValue("1087")
                        End If
                    End If
                Case "T"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 7.D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 7.D(a)]")
                        sheet.Cells(R, 2).SetValue("1086")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1086" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 7.D(a)]")
                            sheet.Cells(R, 2).SetValue("1086")
                        End If
                    End If
                ' MA through MJ are ten keys that all share "394(1) [Table: Sl. No. 6.D(b)]", with
                ' codes 1076 to 1085. A row moving between any two of them keeps its label and
                ' fails only the code test.
                Case "MA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1076")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1076" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1076")
                        End If
                    End If
                ' MB expects 1077 under the shared 6.D(b) label. A row holding MA's 1076 has its
                ' code replaced and its label rewritten identically.
                Case "MB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1077")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1077" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1077")
                        End If
                    End If
                Case "MC"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1078")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1078" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1078")
                        End If
                    End If
                ' MD expects 1079. Like its neighbours, it depends entirely on the code cell to be
                ' told apart from the other 6.D(b) keys.
                Case "MD"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1079")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1079" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1079")
                        End If
                    End If
                Case "ME"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1080")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1080" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1080")
                        End If
                    End If
                Case "MF"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1081")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1081" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1081")
                        End If
                    End If
                ' MG expects 1082. The next code in sequence, 1083, belongs to MH, which is listed
                ' last.
                Case "MG"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1082")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1082" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1082")
                        End If
                    End If
                ' MI expects 1084 and appears before MH even though MH's code is lower. Since keys
                ' are distinct, this ordering does not change which branch runs.
                Case "MI"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1084")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1084" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1084")
                        End If
                    End If
                ' MJ expects 1085, the highest code in the shared 6.D(b) group.
                Case "MJ"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1085")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1085" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1085")
                        End If
                    End If
                ' MH expects 1083, filling the gap between MG's 1082 and MI's 1084 in the 6.D(b)
                ' sequence.
                Case "MH"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "394(1) [Table: Sl. No. 6.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                        sheet.Cells(R, 2).SetValue("1083")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1083" Then
                        Else

                            sheet.Cells(R, 1).SetValue("394(1) [Table: Sl. No. 6.D(b)]")
                            sheet.Cells(R, 2).SetValue("1083")
                        End If
                    End If

            End Select
            ' This is reached after any branch, or after no branch for an unlisted key. True
            ' therefore says nothing about whether either cell changed.
            Return True
        Catch ex As Exception
            ' The exception is discarded, with no logging and no rethrow. The caller sees only
            ' False, and any cell set before the failure keeps its new value.
            Return False
        End Try
    End Function
End Class
