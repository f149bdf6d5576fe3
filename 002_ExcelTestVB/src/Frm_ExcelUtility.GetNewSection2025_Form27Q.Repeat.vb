Imports System.Data.OleDb
Imports Newtonsoft.Json.Linq

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "All new Concept for Form 27Q code"

    ''' <summary>
    ''' Section is compared as given, with no trimming, so a code with surrounding spaces matches no
    ''' case. An unmatched code changes nothing and still returns True. R is passed straight to
    ''' Cells as the row index.
    ''' </summary>
    Private Function GetNewSection2025_Form27Q(R As Double, Section As String) As Boolean
        Try
            Select Case Section
                Case "192A"
                    ' Cells in the DevExpress worksheet take zero-based row and column indexes, so
                    ' column 1 is the sheet's second column and column 2 its third.
                    With sheet
                        ' Both sides are trimmed and upper-cased, so a reference that differs only
                        ' in case or padding counts as already correct. If the reference differs,
                        ' both cells are overwritten whatever column 2 holds.
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "392(7)".ToUpper Then
                            .Cells(R, 1).SetValue("392(7)")
                            .Cells(R, 2).SetValue("1004")

                        Else
                            ' Exit Select leaves the row untouched only when the reference and the
                            ' code both match already. A correct reference with a wrong code falls
                            ' through and both cells are rewritten, so either branch ends with
                            ' 392(7) and 1004. Example: "392(7)" with "1003" becomes "392(7)" with
                            ' "1004".
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1004" Then Exit Select
                            .Cells(R, 1).SetValue("392(7)")
                            .Cells(R, 2).SetValue("1004")
                        End If
                    End With
                ' Each case from here through 194T repeats the 192A pattern with its own reference
                ' text and code.
                Case "194E" 'SR NO 1
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.1]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.1]")
                            .Cells(R, 2).SetValue("1039")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1039" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.1]")
                            .Cells(R, 2).SetValue("1039")
                        End If
                    End With
                Case "194LB"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.5]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.5]")
                            .Cells(R, 2).SetValue("1044")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1044" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.5]")
                            .Cells(R, 2).SetValue("1044")
                        End If
                    End With
                ' The suffixes (A), (B) and (C) on 194LBA lead to separate entries 6.E(a), 6.E(b)
                ' and 7, with codes 1045, 1046 and 1047.
                Case "194LBA(A)"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.6.E(a)]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(a)]")
                            .Cells(R, 2).SetValue("1045")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1045" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(a)]")
                            .Cells(R, 2).SetValue("1045")
                        End If
                    End With
                Case "194LBA(B)"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.6.E(b)]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(b)]")
                            .Cells(R, 2).SetValue("1046")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1046" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.6.E(b)]")
                            .Cells(R, 2).SetValue("1046")
                        End If
                    End With
                Case "194LBA(C)"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.7]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.7]")
                            .Cells(R, 2).SetValue("1047")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1047" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.7]")
                            .Cells(R, 2).SetValue("1047")
                        End If
                    End With
                Case "194LBB"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.8]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.8]")
                            .Cells(R, 2).SetValue("1048")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1048" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.8]")
                            .Cells(R, 2).SetValue("1048")
                        End If
                    End With
                Case "194LBC"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.9]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.9]")
                            .Cells(R, 2).SetValue("1049")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1049" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.9]")
                            .Cells(R, 2).SetValue("1049")
                        End If
                    End With
                ' The three 194LC variants map to Sl. No.2, Sl. No.3 and Sl. No.4.E(b), with codes
                ' 1040, 1041 and 1043.
                Case "194LC1"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.2]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.2]")
                            .Cells(R, 2).SetValue("1040")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1040" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.2]")
                            .Cells(R, 2).SetValue("1040")
                        End If
                    End With
                Case "194LC2"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.3]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.3]")
                            .Cells(R, 2).SetValue("1041")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1041" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.3]")
                            .Cells(R, 2).SetValue("1041")
                        End If
                    End With

                Case "194LC3"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.4.E(b)]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.4.E(b)]")
                            .Cells(R, 2).SetValue("1043")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1043" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.4.E(b)]")
                            .Cells(R, 2).SetValue("1043")
                        End If
                    End With
                ' 194N and 194-N write the same reference text but different codes, 1064 and 1065,
                ' so only the hyphen in the incoming code decides which code results. A row that
                ' already holds this reference with the other code passes the first test, and then
                ' only its code is effectively replaced.
                Case "194N"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table: Sl. No. 5.D(b)]".ToUpper Then
                            .Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                            .Cells(R, 2).SetValue("1064")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1064" Then Exit Select
                            .Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                            .Cells(R, 2).SetValue("1064")
                        End If
                    End With
                Case "194-N"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table: Sl. No. 5.D(b)]".ToUpper Then
                            .Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                            .Cells(R, 2).SetValue("1065")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1065" Then Exit Select
                            .Cells(R, 1).SetValue("393(3) [Table: Sl. No. 5.D(b)]")
                            .Cells(R, 2).SetValue("1065")
                        End If
                    End With
                Case "194T"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(3) [Table: Sl. No.7]".ToUpper Then
                            .Cells(R, 1).SetValue("393(3) [Table: Sl. No.7]")
                            .Cells(R, 2).SetValue("1067")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1067" Then Exit Select
                            .Cells(R, 1).SetValue("393(3) [Table: Sl. No.7]")
                            .Cells(R, 2).SetValue("1067")
                        End If
                    End With
                ' 195 writes both cells with no comparison, so every such row is rewritten even
                ' when it already holds Sl. No.17 and 1057.
                Case "195"
                    With sheet
                        .Cells(R, 1).SetValue("393(2) [Table: Sl. No.17]")
                        .Cells(R, 2).SetValue("1057")
                    End With
                ' 196B chooses between two entries by rate instead of checking the current cells,
                ' so both cells are always written.
                Case "196B"
                    With sheet
                        ' UtilityFunction.DBNullTodouble converts the rate text to a Double. A
                        ' rate of 10 or less selects Sl. No. 11 with 1051, and anything above
                        ' selects Sl. No.12 with 1052. Example: a rate of 10 gives 1051 and a rate
                        ' of 10.5 gives 1052. DisplayText is the cell's formatted text, so a rate
                        ' shown rounded is compared in that rounded form.
                        If UtilityFunction.DBNullTodouble(.Cells(R, 8 + NewSectionColno).DisplayText) <= 10 Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.  11]")
                            .Cells(R, 2).SetValue("1051")

                        Else
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.12]")
                            .Cells(R, 2).SetValue("1052")
                        End If
                    End With
                ' 196C reads the same rate cell and uses the same threshold of 10. Up to 10 gives
                ' Sl. No. 13 with 1053, and above 10 gives Sl. No. 14 with 1054.
                Case "196C"
                    With sheet
                        If UtilityFunction.DBNullTodouble(.Cells(R, 8 + NewSectionColno).DisplayText) <= 10 Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.  13]")
                            .Cells(R, 2).SetValue("1053")

                        Else
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.  14]")
                            .Cells(R, 2).SetValue("1054")
                        End If
                    End With
                Case "196D"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.15]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.15]")
                            .Cells(R, 2).SetValue("1055")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper = "1055" Then Exit Select
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.15]")
                            .Cells(R, 2).SetValue("1055")
                        End If
                    End With
                Case "196D(1A)"
                    With sheet
                        If .Cells(R, 1).DisplayText.Trim.ToUpper <> "393(2) [Table: Sl. No.16]".ToUpper Then
                            .Cells(R, 1).SetValue("393(2) [Table: Sl. No.16]")
                            .Cells(R, 2).SetValue("1056")

                        Else
                            If .Cells(R, 2).DisplayText.Trim.ToUpper <> "1056" Then
                                .Cells(R, 1).SetValue("393(2) [Table: Sl. No.16]")
                                .Cells(R, 2).SetValue("1056")

                            End If
                        End If
                    End With

            End Select
            ' Reached for every section, including codes that match no case. True therefore means
            ' only that no exception was raised, not that the row changed.
            Return True
        Catch ex As Exception
            ' Any exception while reading or writing cells ends the method with False. A cell
            ' written before the failure keeps its new value, because nothing is rolled back.
            Return False
        End Try

    End Function
#End Region

End Class
