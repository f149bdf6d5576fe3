' Brings one worksheet row's label cell and code cell into line with a fixed pair chosen by a
' section key, through a single private function added to the partial form class. The caller
' passes the row index and the key. The function reads the current display text of that row's
' cells on the form-level sheet field and compares it after trimming and upper-casing. It writes
' both cells only when either one differs. For one key the target pair also depends on a character
' read from another cell of the same row, and any exception ends the call with a False return
' instead of propagating.
Imports System.Net.Http
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Services
Imports ExcelTestVB.clsOverHeadAllocation
Imports Controllar.Common
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors.Repository

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the column-index-1 cell of row R hold the label and the column-index-2 cell hold the
    ''' code mapped from Section, and leaves both untouched when they already agree. R is a Double
    ''' used as a row index, so it goes through an implicit numeric conversion where the cell
    ''' indexer expects an integer. A key with no Case is not treated as an error: nothing is read
    ''' or written, and True is returned. Section is matched as passed, with no trimming, so ' 194C'
    ''' with a leading space falls through unchanged.
    ''' </summary>
    Private Function GetNewSection2025_Form26Q(ByVal R As Double, ByVal Section As String) As Boolean
        ' One Try covers every read and write. If sheet does not reference a worksheet, the first
        ' cell access throws, but only for a key that has a Case, because unmatched keys never
        ' touch the sheet.
        Try
            ' Every Case except 194C follows one pattern. If the label differs from the target
            ' label, both cells are rewritten. Otherwise the code is checked, and both cells are
            ' rewritten only if the code differs. The end state is the target label with the
            ' target code, and a row that already matches gets no write at all.
            Select Case Section
                ' Worked trace: a row showing ' 392(7) ' and '1004' passes both checks after
                ' trimming and is left as is. A row showing '392(7)' and '1005' passes the label
                ' check, fails the code check, and has both cells rewritten.
                Case "192A"
                    ' This literal has no letters, so comparing it against the upper-cased cell
                    ' text works without upper-casing the literal itself.
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "392(7)" Then
                        ' Both values are written as strings, which matches the string comparisons
                        ' that later read them back through DisplayText.
                        sheet.Cells(R, 1).SetValue("392(7)")
                        sheet.Cells(R, 2).SetValue("1004")
                    Else
                        ' Empty Then branch: label and code both already match, so no write
                        ' happens.
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1004" Then

                        Else
                            ' Reached when the label matches but the code does not. The label is
                            ' rewritten too, which also replaces any differing letter case or
                            ' surrounding spaces in it with the exact literal.
                            sheet.Cells(R, 1).SetValue("392(7)")
                            sheet.Cells(R, 2).SetValue("1004")
                        End If
                    End If
                Case "193"
                    ' The literal is upper-cased because it contains letters, so a cell typed as
                    ' 'table sl. no. 5 (i)' in lower case still counts as a match. Inner spacing
                    ' is not normalized, so 'Table Sl.No. 5 (i)' fails and is replaced.
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 5 (i)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 5 (i)]")
                        sheet.Cells(R, 2).SetValue("1019")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1019" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 5 (i)]")
                            sheet.Cells(R, 2).SetValue("1019")
                        End If
                    End If
                ' Select Case compares whole strings, so the bare key '194' never catches '194A',
                ' '194C' or any longer key. Each of those has its own Case below.
                Case "194"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 7]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 7]")
                        sheet.Cells(R, 2).SetValue("1029")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1029" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 7]")
                            sheet.Cells(R, 2).SetValue("1029")
                        End If
                    End If
                ' '194A' and '194-A' are distinct keys with different targets: this one writes the
                ' D(a) label with 1020, and the hyphenated key below writes the D(b) label with
                ' 1021.
                Case "194A"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 5 (ii).D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 5 (ii).D(a)]")
                        sheet.Cells(R, 2).SetValue("1020")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1020" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 5 (ii).D(a)]")
                            sheet.Cells(R, 2).SetValue("1020")
                        End If
                    End If
                ' A row already labelled with the D(a) text from '194A' fails this label check, so
                ' passing this key switches both cells to the D(b) label and 1021.
                Case "194-A"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 5 (ii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 5 (ii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1021")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1021" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 5 (ii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1021")
                        End If
                    End If
                ' The keys '194B', '194BA' and '194BB' use labels beginning '393(3)', each with
                ' its own code. They are checked exactly like the '393(1)' labels.
                Case "194B"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 1]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 1]")
                        sheet.Cells(R, 2).SetValue("1058")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1058" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 1]")
                            sheet.Cells(R, 2).SetValue("1058")
                        End If
                    End If
                Case "194BA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 2]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 2]")
                        sheet.Cells(R, 2).SetValue("1060")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1060" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 2]")
                            sheet.Cells(R, 2).SetValue("1060")
                        End If
                    End If
                Case "194BB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 3]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 3]")
                        sheet.Cells(R, 2).SetValue("1062")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1062" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 3]")
                            sheet.Cells(R, 2).SetValue("1062")
                        End If
                    End If
                ' The only key whose target depends on another cell. Mid takes the fourth
                ' character (1-based) of the column-index-4 display text, then trims and
                ' upper-cases it. A 'P' selects the D(a) label with 1023. Any other character
                ' selects the D(b) label with 1024, and so does text shorter than four characters,
                ' because Mid then returns an empty string.
                Case "194C"
                    ' The first branch handles a 'P' character whose label differs: both cells
                    ' become D(a)/1023. The column-index-4 text is re-read in each test below, and
                    ' since nothing here writes that cell, every read sees the same value.
                    If UCase(Trim(Mid(sheet.Cells(R, 4).DisplayText, 4, 1))) = "P" And sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (i).D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (i).D(a)]")
                        sheet.Cells(R, 2).SetValue("1023")
                    Else
                        ' Reached when the character is not 'P', or when it is 'P' and the label
                        ' already matches D(a). Worked trace: column-index-4 text 'ABCPX', label
                        ' already D(a), code '1024'. The fourth character is 'P' and the code
                        ' differs from 1023, so both cells are rewritten.
                        If UCase(Trim(Mid(sheet.Cells(R, 4).DisplayText, 4, 1))) = "P" And sheet.Cells(R, 2).DisplayText.Trim.ToUpper <> "1023" Then
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (i).D(a)]")
                            sheet.Cells(R, 2).SetValue("1023")
                        Else
                            ' This test handles a non-'P' character. A row still carrying the D(a)
                            ' label from an earlier 'P' value fails the label test and is switched
                            ' to D(b)/1024. A 'P' row whose label and code both match also arrives
                            ' here, but the <> 'P' test stops it.
                            If UCase(Trim(Mid(sheet.Cells(R, 4).DisplayText, 4, 1))) <> "P" And sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (i).D(b)]".ToUpper Then
                                sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (i).D(b)]")
                                sheet.Cells(R, 2).SetValue("1024")
                            Else
                                ' The last check for the non-'P' side: label already D(b) but code
                                ' differs. When all four tests fail, the row already holds the
                                ' target for its character, and nothing is written.
                                If UCase(Trim(Mid(sheet.Cells(R, 4).DisplayText, 4, 1))) <> "P" And sheet.Cells(R, 2).DisplayText.Trim.ToUpper <> "1024" Then
                                    sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (i).D(b)]")
                                    sheet.Cells(R, 2).SetValue("1024")
                                End If
                            End If
                        End If
                    End If
                Case "194D"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 1 (i)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 1 (i)]")
                        sheet.Cells(R, 2).SetValue("1005")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1005" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 1 (i)]")
                            sheet.Cells(R, 2).SetValue("1005")
                        End If
                    End If
                ' '194DA' is kept apart from '194D' by whole-string matching and has its own label
                ' and code.
                Case "194DA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 8 (i)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (i)]")
                        sheet.Cells(R, 2).SetValue("1030")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1030" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (i)]")
                            sheet.Cells(R, 2).SetValue("1030")
                        End If
                    End If
                Case "194EE"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 6]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 6]")
                        sheet.Cells(R, 2).SetValue("1066")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1066" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 6]")
                            sheet.Cells(R, 2).SetValue("1066")
                        End If
                    End If
                Case "194G"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 4]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 4]")
                        sheet.Cells(R, 2).SetValue("1063")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1063" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 4]")
                            sheet.Cells(R, 2).SetValue("1063")
                        End If
                    End If
                Case "194H"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 1 (ii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 1 (ii)]")
                        sheet.Cells(R, 2).SetValue("1006")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1006" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 1 (ii)]")
                            sheet.Cells(R, 2).SetValue("1006")
                        End If
                    End If
                ' '194IA' and '194-IA' write the same D(a) label with 1008, so either spelling of
                ' the key leaves the row in the same state.
                Case "194IA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 2 (ii).D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(a)]")
                        sheet.Cells(R, 2).SetValue("1008")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1008" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(a)]")
                            sheet.Cells(R, 2).SetValue("1008")
                        End If
                    End If
                Case "194-IA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 2 (ii).D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(a)]")
                        sheet.Cells(R, 2).SetValue("1008")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1008" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(a)]")
                            sheet.Cells(R, 2).SetValue("1008")
                        End If
                    End If
                ' '194IB' and '194-IB' likewise both write the D(b) label with 1009.
                Case "194IB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 2 (ii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1009")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1009" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1009")
                        End If
                    End If
                Case "194-IB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 2 (ii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1009")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1009" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 2 (ii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1009")
                        End If
                    End If
                ' This label has a colon after 'Table' and no space before '(ii)', unlike the
                ' other labels. The check ignores only case and outer spaces, so a cell holding
                ' 'Table Sl. No. 3 (ii)' fails the check and is overwritten with this exact text.
                Case "194IC"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table: Sl. No. 3(ii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table: Sl. No. 3(ii)]")
                        sheet.Cells(R, 2).SetValue("1011")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1011" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table: Sl. No. 3(ii)]")
                            sheet.Cells(R, 2).SetValue("1011")
                        End If
                    End If
                ' '194JA' and '194-JA' both write the same label with 1026.
                Case "194JA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (iii).D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(a)]")
                        sheet.Cells(R, 2).SetValue("1026")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1026" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(a)]")
                            sheet.Cells(R, 2).SetValue("1026")
                        End If
                    End If
                Case "194-JA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (iii).D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(a)]")
                        sheet.Cells(R, 2).SetValue("1026")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1026" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(a)]")
                            sheet.Cells(R, 2).SetValue("1026")
                        End If
                    End If
                ' '194JB', '194-JB', '194JC' and '194-JC' all write the same label text. Only the
                ' code separates them: 1027 for the JB keys and 1028 for the JC keys.
                Case "194JB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (iii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1027")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1027" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1027")
                        End If
                    End If
                Case "194-JB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (iii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1027")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1027" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1027")
                        End If
                    End If
                ' Worked trace: a row set earlier by '194JB' holds this label with '1027'. Passing
                ' '194JC' passes the label check, fails the code check against 1028, and rewrites
                ' both cells. The code check is what moves a row between these keys.
                Case "194JC"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (iii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1028")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1028" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1028")
                        End If
                    End If
                Case "194-JC"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 6 (iii).D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                        sheet.Cells(R, 2).SetValue("1028")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1028" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 6 (iii).D(b)]")
                            sheet.Cells(R, 2).SetValue("1028")
                        End If
                    End If
                Case "194K"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 4 (i)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (i)]")
                        sheet.Cells(R, 2).SetValue("1013")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1013" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (i)]")
                            sheet.Cells(R, 2).SetValue("1013")
                        End If
                    End If
                Case "194LA"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 3 (iii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 3 (iii)]")
                        sheet.Cells(R, 2).SetValue("1012")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1012" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 3 (iii)]")
                            sheet.Cells(R, 2).SetValue("1012")
                        End If
                    End If
                ' The parentheses are part of the key and must be present for a match. '194LBA(A)'
                ' and '194LBA(B)' share the Sl. No. 4 (ii) label and differ only in code, 1014
                ' against 1015, so as with the J keys the code check tells them apart.
                Case "194LBA(A)"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 4 (ii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (ii)]")
                        sheet.Cells(R, 2).SetValue("1014")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1014" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (ii)]")
                            sheet.Cells(R, 2).SetValue("1014")
                        End If
                    End If
                Case "194LBA(B)"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 4 (ii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (ii)]")
                        sheet.Cells(R, 2).SetValue("1015")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1015" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (ii)]")
                            sheet.Cells(R, 2).SetValue("1015")
                        End If
                    End If
                ' '194LBB' and '194LBC' continue the Sl. No. 4 labels with (iii) and (iv), using
                ' codes 1017 and 1018.
                Case "194LBB"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 4 (iii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (iii)]")
                        sheet.Cells(R, 2).SetValue("1017")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1017" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (iii)]")
                            sheet.Cells(R, 2).SetValue("1017")
                        End If
                    End If
                Case "194LBC"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 4 (iv)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (iv)]")
                        sheet.Cells(R, 2).SetValue("1018")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1018" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 4 (iv)]")
                            sheet.Cells(R, 2).SetValue("1018")
                        End If
                    End If
                ' Unlike the IA, JA, JB, JC and O pairs, '194N' and '194-N' map to different
                ' targets: D(a) with 1064 here, and D(b) with 1065 for the hyphenated key.
                Case "194N"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 5.D(a)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 5.D(a)]")
                        sheet.Cells(R, 2).SetValue("1064")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1064" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 5.D(a)]")
                            sheet.Cells(R, 2).SetValue("1064")
                        End If
                    End If
                Case "194-N"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 5.D(b)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 5.D(b)]")
                        sheet.Cells(R, 2).SetValue("1065")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1065" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 5.D(b)]")
                            sheet.Cells(R, 2).SetValue("1065")
                        End If
                    End If
                ' The key ends in the letter O. A key written with the digit zero matches no Case
                ' and leaves the row unchanged.
                Case "194O"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 8 (v)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (v)]")
                        sheet.Cells(R, 2).SetValue("1035")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1035" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (v)]")
                            sheet.Cells(R, 2).SetValue("1035")
                        End If
                    End If
                ' Same label and code as '194O', so the hyphenated spelling gives the same end
                ' state.
                Case "194-O"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 8 (v)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (v)]")
                        sheet.Cells(R, 2).SetValue("1035")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1035" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (v)]")
                            sheet.Cells(R, 2).SetValue("1035")
                        End If
                    End If
                ' '194Q', '194R' and '194S' map to Sl. No. 8 (ii), (iv) and (vi) with codes 1031,
                ' 1033 and 1037, each checked in the usual two steps.
                Case "194Q"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 8 (ii)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (ii)]")
                        sheet.Cells(R, 2).SetValue("1031")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1031" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (ii)]")
                            sheet.Cells(R, 2).SetValue("1031")
                        End If
                    End If
                Case "194R"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 8 (iv)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (iv)]")
                        sheet.Cells(R, 2).SetValue("1033")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1033" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (iv)]")
                            sheet.Cells(R, 2).SetValue("1033")
                        End If
                    End If
                Case "194S"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(1) [Table Sl. No. 8 (vi)]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (vi)]")
                        sheet.Cells(R, 2).SetValue("1037")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper = "1037" Then

                        Else
                            sheet.Cells(R, 1).SetValue("393(1) [Table Sl. No. 8 (vi)]")
                            sheet.Cells(R, 2).SetValue("1037")
                        End If
                    End If
                ' This inner test uses a single <> instead of an empty Then branch. The effect
                ' matches the other keys: both cells are rewritten when the code differs, and
                ' nothing is written when it matches.
                Case "194T"
                    If sheet.Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table Sl. No. 7]".ToUpper Then
                        sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 7]")
                        sheet.Cells(R, 2).SetValue("1067")
                    Else
                        If sheet.Cells(R, 2).DisplayText.Trim.ToUpper <> "1067" Then
                            sheet.Cells(R, 1).SetValue("393(3) [Table Sl. No. 7]")
                            sheet.Cells(R, 2).SetValue("1067")
                        End If
                    End If
            End Select
            ' Reached after any key, matched or not. True means only that no exception occurred,
            ' not that a Case applied or that anything was written.
            Return True
        Catch ex As Exception
            ' The exception is discarded without logging. Any write that finished before the
            ' failure stays in the sheet, so a False return can leave the label updated while the
            ' code is not.
            Return False
        End Try
    End Function


End Class
