Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears cell (r, c) when the row's amount is zero or negative, leaving a literal "0" or an
    ''' already blank cell unchanged. For 27EQ the amount comes from column 14 plus the offset,
    ''' otherwise from column 13 plus the offset; e.g. with offset 0 on a 26Q row, column 13 showing
    ''' 0 and cell c showing "5" makes c blank.
    ''' </summary>
    Private Sub SetZeroForNillChallan(r As Double, c As Double)
        If FormName = "27EQ" Then
            If (DBNullTodouble(sheet.Cells(r, (14 + NewSectionColno)).DisplayText) <= 0 AndAlso DBNullToStr(sheet.Cells(r, c).DisplayText) <> "0" AndAlso DBNullToStr(sheet.Cells(r, c).DisplayText) <> "") = True Then
                sheet.Cells(r, c).SetValue("")
            End If
        Else
            If (DBNullTodouble(sheet.Cells(r, (13 + NewSectionColno)).DisplayText) <= 0 AndAlso DBNullToStr(sheet.Cells(r, c).DisplayText) <> "0" AndAlso DBNullToStr(sheet.Cells(r, c).DisplayText) <> "") = True Then
                sheet.Cells(r, c).SetValue("")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the length is tested: text longer than seven characters turns the cell red, while
    ''' shorter or empty codes pass, and no entry is added to the error list.
    ''' </summary>
    Private Sub checkBankCode(r As Double, c As Double)
        CurrentVal = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText))
        If Len(CurrentVal) > 7 Then
            sheet.Cells(r, c).FillColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Colors the deposit cell red whenever its value differs from the row's reference amount in
    ''' either direction, and leaves the fill unchanged when they are equal. 24Q compares against
    ''' the fixed column 10, 27EQ against column 16 plus the offset, and other forms against column
    ''' 13 plus the offset.
    ''' </summary>
    Private Sub checkDepositAmtValidation(r As Double, c As Double)
        ' Any runtime error while reading or coloring is skipped and the next statement runs, so a
        ' failing cell ends the check quietly instead of stopping the caller.
        On Error Resume Next
        If FormName = "24Q" Then
            If (DBNullTodouble(sheet.Cells(r, c).DisplayText) > DBNullTodouble(sheet.Cells(r, 10).DisplayText)) Then
                sheet.Cells(r, c).FillColor = Color.Red
            ElseIf (DBNullTodouble(sheet.Cells(r, c).DisplayText) < DBNullTodouble(sheet.Cells(r, 10).DisplayText)) Then
                sheet.Cells(r, c).FillColor = Color.Red
            End If
        ElseIf FormName = "27EQ" Then
            If (DBNullTodouble(sheet.Cells(r, c).DisplayText) > DBNullTodouble(sheet.Cells(r, 16 + NewSectionColno).DisplayText)) Then
                sheet.Cells(r, c).FillColor = Color.Red
            ElseIf (DBNullTodouble(sheet.Cells(r, c).DisplayText) < DBNullTodouble(sheet.Cells(r, 16 + NewSectionColno).DisplayText)) Then
                sheet.Cells(r, c).FillColor = Color.Red
            End If
        Else
            If (DBNullTodouble(sheet.Cells(r, c).DisplayText) > DBNullTodouble(sheet.Cells(r, 13 + NewSectionColno).DisplayText)) Then
                sheet.Cells(r, c).FillColor = Color.Red
            ElseIf (DBNullTodouble(sheet.Cells(r, c).DisplayText) < DBNullTodouble(sheet.Cells(r, 13 + NewSectionColno).DisplayText)) Then
                sheet.Cells(r, c).FillColor = Color.Red
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cross-checks the rate (column 9 plus offset) against the tax (column 14 plus offset), both
    ''' parsed with Val, which reads only a leading number, so text such as "abc" counts as 0.
    ''' Whenever either value is zero, column 19 plus the offset is set to "0".
    ''' </summary>
    Public Sub CheckRateAmountNill(r As Double)
        Dim sTDS As Double = Val(sheet.Cells(r, 14 + NewSectionColno).DisplayText.ToString())
        Dim sRate As Double = Val(sheet.Cells(r, 9 + NewSectionColno).DisplayText.ToString())
        If (sRate = 0) Then
            ' A rate of 0 with a tax of 500, for example, marks column 11 plus offset red and
            ' lists "Invalid TDS". r + 1 is passed because DevExpress cell indexes are zero-based
            ' while the sheet shows one-based row numbers.
            If (sTDS <> 0) Then
                sheet.Cells(r, 11 + NewSectionColno).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, 11 + NewSectionColno).DisplayText.ToString(), "Invalid TDS", sheet.Cells(r, 11 + NewSectionColno).GetReferenceA1().ToString(), "0")
            End If
            sheet.Cells(r, 19 + NewSectionColno).SetValue("0")
        End If
        If (sTDS = 0) Then
            ' A tax of 0 with a nonzero rate reddens the rate cell, and the listed value and
            ' cell reference are taken from that same rate cell.
            If (sRate <> 0) Then
                sheet.Cells(r, 9 + NewSectionColno).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, 9 + NewSectionColno).DisplayText.ToString(), "Invalid RATE", sheet.Cells(r, 9 + NewSectionColno).GetReferenceA1().ToString(), "0")
            End If
            sheet.Cells(r, 19 + NewSectionColno).SetValue("0")
        End If
    End Sub

    ''' <summary>
    ''' Validates a date cell in stages: it must parse as a date and must not be later than today,
    ''' and for forms other than 24Q it must not fall before the start of the quarter named on the
    ''' deductor sheet. A failure reddens the cell and adds an error whose sheet name and message
    ''' depend on FormName and, for other forms, on whether c is 6.
    ''' </summary>
    Public Sub CheckQuarterDate(r As Double, c As Double)
        On Error Resume Next
        ' The trimmed text is kept so that the later DateDiff calls parse the same string that
        ' IsDate accepted.
        CurrentVal = UCase(Trim(sheet.Cells(r, c).DisplayText.ToString()))

        If IsDate(CurrentVal) = False Then
            sheet.Cells(r, c).FillColor = Color.Red
            If FormName = "24Q" Then
                ' For 24Q a date error also makes groupBox2 visible.
                groupBox2.Visible = True
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Payment / credit", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            ElseIf FormName = "27EQ" Then
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            Else
                sheet.Cells(r, c).FillColor = Color.Red
                If c = 6 Then
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which amount paid / credited", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                Else
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                End If
            End If
        Else
            ' DateDiff counts whole days from now to the cell's date, so a positive result means a
            ' future date; tomorrow, for example, gives 1. A future 27EQ date is listed under
            ' strSheetname.
            If DateDiff("d", System.DateTime.Now, CurrentVal) > 0 Then
                sheet.Cells(r, c).FillColor = Color.Red
                If FormName = "24Q" Then
                    groupBox2.Visible = True
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Payment / credit", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                ElseIf FormName = "27EQ" Then
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                Else
                    sheet.Cells(r, c).FillColor = Color.Red
                    If c = 6 Then
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which amount paid / credited", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                    Else
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                    End If
                End If
            Else
                Dim fdate As String
                Dim tdate As String

                ' Quarter bounds come from cell (31, 1) of the deductor sheet and are built as
                ' day/month/year text with AccYear. Q1 to Q3 use AccYear itself, and any other
                ' value, including blank, is treated as Q4 with AccYear plus one as its year.
                ' DateDiff converts these strings using the current culture, so reading them
                ' day-first depends on that culture.
                If UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString())) = "Q1" Then
                    fdate = ("01/04/" & AccYear)
                    tdate = ("30/06/" & AccYear)
                ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString())) = "Q2" Then
                    fdate = ("01/07/" & AccYear)
                    tdate = ("30/09/" & AccYear)
                ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString())) = "Q3" Then
                    fdate = ("01/10/" & AccYear)
                    tdate = ("31/12/" & AccYear)
                Else
                    fdate = ("01/01/" & Val(AccYear) + 1)
                    tdate = ("31/03/" & Val(AccYear) + 1)
                End If
                If FormName = "24Q" Then

                Else
                    ' For forms other than 24Q, a date before the quarter start (for example, one
                    ' day before fdate, which gives -1) is reddened and listed, and the check ends
                    ' there.
                    If DateDiff("d", fdate, CurrentVal) < 0 Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        If FormName = "24Q" Then
                            groupBox2.Visible = True
                            sheet.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Payment / credit", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                            Exit Sub
                        ElseIf FormName = "27EQ" Then
                            sheet.Cells(r, c).FillColor = Color.Red
                            AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                            Exit Sub
                        Else
                            sheet.Cells(r, c).FillColor = Color.Red
                            If c = 6 Then
                                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which amount paid / credited", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                                Exit Sub
                            Else
                                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' A 24Q date earlier than fdate is reddened and listed as a tax-deducted date
                ' error without leaving the method early.
                If FormName = "24Q" Then
                    If DateDiff("d", fdate, CurrentVal) < 0 Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                    End If
                Else
                    If FormName = "26Q" Or FormName = "27Q" Then
                        If DateDiff("d", fdate, CurrentVal) >= 0 And DateDiff("d", tdate, CurrentVal) <= 0 Then

                        End If
                    Else
                        If DateDiff("d", fdate, CurrentVal) >= 0 And DateDiff("d", tdate, CurrentVal) <= 0 Then

                        End If
                    End If
                End If

            End If
        End If
    End Sub
End Class
