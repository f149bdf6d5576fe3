' Turns each row of DT_SalarySection194P into a delimited salary-detail record with 27 fields and
' follows it with the sub-records built by set16Details194P_DT and setDeductionDetails194P_DT.
' Every line is numbered from iLineCount. The two helpers advance the shared salaryiLineCount, so
' the counter is re-read after each call to keep the numbering consecutive. All output is gathered
' in a StringBuilder and written to sw_txt once, after the last row.
Imports System.Text

Partial Public Class Frm_ExcelUtility
    Inherits Form

    Private Function setSalarySection194P(ByVal iLineCount As Double, ByVal BH3 As String, ByVal savewhere As String, ByVal AccYear As Double) As String
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        Dim cnt As Double = 0
        Dim sb_swbs As New StringBuilder
        Dim objFileSystem As New Scripting.FileSystemObject


        Try
            ' With no table loaded, nothing is written and the function ends without a return
            ' value.
            If DT_SalarySection194P Is Nothing Then
                Exit Function
            End If
            For Each row As DataRow In DT_SalarySection194P.Rows
                cnt = cnt + 1
                StartWaiting("Salary Section194P Record No :" & cnt)

                ' The first five fields hold the line number, the record type "94P", the constant
                ' "1", the 1-based row serial cnt and "A"; SD4 is also passed to the helpers.
                SD1 = iLineCount & AddDelimiter()
                SD2 = "94P" & AddDelimiter()
                SD3 = "1" & AddDelimiter()
                SD4 = cnt & AddDelimiter()
                SD5 = "A" & AddDelimiter()

                ' A blank PAN becomes PANNOTAVBL; any other PAN is upper-cased and passed through
                ' ReplaceSplChr.
                If UCase(Trim(row("EmpPAN"))) = "" Then
                    SD6 = ("PANNOTAVBL") & AddDelimiter()
                Else
                    SD6 = ReplaceSplChr(row("EmpPAN").ToUpper()) & AddDelimiter()

                End If
                Dim astr As String = row("EmpPAN")

                SD7 = ReplaceSplChr(row("EmpName")) & AddDelimiter()
                SD8 = row("EmpCategory") & AddDelimiter()

                ' The opting flag is only filled when AccYear is 2020 or later; for example, " yes
                ' " with 2021 gives "Y", while any other text or an earlier year leaves the field
                ' empty.
                If (row("Whether_Opting_Taxtion").Trim().ToUpper() = "YES" Or row("Whether_Opting_Taxtion").Trim().ToUpper() = "Y") And AccYear >= 2020 Then
                    SD9 = "Y" & AddDelimiter()
                ElseIf (row("Whether_Opting_Taxtion").Trim().ToUpper() = "NO" Or row("Whether_Opting_Taxtion").Trim().ToUpper() = "N") And AccYear >= 2020 Then
                    SD9 = "N" & AddDelimiter()
                Else
                    SD9 = AddDelimiter() & ""
                End If

                ' Val("" & ...) turns a null or non-numeric cell into 0; amounts get two decimals,
                ' a leading zero and no digit grouping, so 1234.5 becomes "1234.50".
                SD10 = FormatNumber(Val("" & row("GrossPension")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                ' Counts how many of the two section 16 deduction columns are positive; for
                ' example, 0 and 50000 give 1.
                Dim iCount As Integer = 0
                If Val("" & row("Deduction16iii")) > 0 Then
                    iCount += 1
                End If

                If Val("" & row("Deduction16ia_stddeduction")) > 0 Then
                    iCount += 1
                End If
                SD11 = iCount & AddDelimiter()

                SD12 = FormatNumber(Val(row("Total16Deduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD13 = FormatNumber(Val(row("TotalIncomeSalary")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                SD14 = FormatNumber("" & Val(row("Income_from_othersources")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD15 = FormatNumber("" & Val(row("GrossTotalIncome")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD16 = AddDelimiter() & ""
                SD17 = FormatNumber(Val(getTotal80C(row)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD18 = getNoChapter6_194P(row) & AddDelimiter()
                SD19 = FormatNumber("" & Val(GetAggr_TotalDeductibleAmount_194P(row)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD20 = FormatNumber("" & Val(row("TotalTaxableIncome")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD21 = FormatNumber("" & Val(row("IncomeTax")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD22 = FormatNumber("" & Val(row("Rebateus87A")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD23 = FormatNumber("" & Val(row("Surcharge")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD24 = FormatNumber("" & Val(row("Cess")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD25 = FormatNumber("" & Val(row("TaxPayable")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD26 = FormatNumber("" & Val(row("Reliefus89")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD27 = FormatNumber("" & Val(row("NetIncomeTax")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                ' Tabs and carriage returns are removed so the joined record stays on a single
                ' line.
                sb_swbs.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 _
                    & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27, vbTab, ""), vbCr, "") & Environment.NewLine)

                ' Each helper appends its lines and moves salaryiLineCount on; iLineCount copies
                ' it after every call and then adds one for the next row's record.
                sb_swbs.Append(set16Details194P_DT(iLineCount, BH3, SD4, savewhere, row))
                iLineCount = salaryiLineCount
                sb_swbs.Append(setDeductionDetails194P_DT(iLineCount, BH3, SD4, savewhere, row))
                iLineCount = salaryiLineCount

                iLineCount = iLineCount + 1
            Next
            ' The buffer is written before Clear, so the returned string is empty and the output
            ' goes only through sw_txt.
            sw_txt.Write(sb_swbs)
            sb_swbs.Clear()
            Return sb_swbs.ToString
        Catch ex As Exception
            FinishWaiting()
            MsgBox("Error in Section 194P Details - Error Type : " & ex.Message)
            CreateLog(ex, Me.Name, "setSalaryDetailNew")
        End Try

    End Function

End Class
