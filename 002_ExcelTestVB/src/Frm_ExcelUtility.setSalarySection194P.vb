Imports System.Data
Imports System.Data.OleDb
Imports System.Text
Imports System.Net.Mail
Imports System.Security
Imports System.Security.Principal
Imports unvell.ReoGrid
Imports System.Runtime.InteropServices

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one summary line per row of DT_SalarySection194P, followed by that row's detail
    ''' lines, and writes everything to sw_txt in a single call. The result is an empty string after
    ''' a successful write, because the builder is cleared first. When the table is Nothing, or an
    ''' exception is caught, no Return runs, so the result is Nothing. The parameter BH3 hides the
    ''' field of the same name.
    ''' </summary>
    Private Function setSalarySection194P(iLineCount As Double, BH3 As String, savewhere As String, AccYear As Double) As String
        Dim objFileSystemObj As New Scripting.FileSystemObject
        Dim StrVal As New StringBuilder

        Try
            If DT_SalarySection194P Is Nothing = False Then
                ' One-based record serial: it becomes field SD4 and is also passed to both detail
                ' writers.
                Dim cnt1 As Double = 0
                For Each RW As DataRow In DT_SalarySection194P.Rows
                    cnt1 = cnt1 + 1

                    Call MdlMain.StartWaiting("Salary Section194P Record No :" & cnt1)
                    ' The line number comes first, then the fixed record tag, the constant 1 and
                    ' the serial.
                    SD1 = iLineCount & AddDelimiter()
                    SD2 = "94P" & AddDelimiter()
                    SD3 = "1" & AddDelimiter()
                    SD4 = CStr(cnt1) & AddDelimiter()

                    SD5 = "A" & AddDelimiter()

                    ' A blank or all-space PAN is written as the placeholder PANNOTAVBL rather
                    ' than as an empty field.
                    If UCase(Trim(RW("EmpPAN"))) = "" Then
                        SD6 = "PANNOTAVBL" & AddDelimiter()

                    Else
                        SD6 = ReplaceSplChr(RW("EmpPAN").ToUpper) & AddDelimiter()
                    End If
                    Dim EmpPAN As String = RW("EmpPAN")
                    SD7 = ReplaceSplChr(RW("EmpName")) & AddDelimiter()
                    SD8 = RW("EmpCategory") & AddDelimiter()

                    ' The opt-in flag is filled only when AccYear is 2020 or later: "yes " with
                    ' AccYear 2021 gives "Y", while any value with AccYear 2019 gives an empty
                    ' field. An unrecognised answer also gives an empty field.
                    If ((RW("Whether_Opting_Taxtion").Trim.ToUpper = "YES" Or RW("Whether_Opting_Taxtion").Trim.ToUpper = "Y") And AccYear >= 2020) Then
                        SD9 = "Y" & AddDelimiter()
                    ElseIf ((RW("Whether_Opting_Taxtion").Trim.ToUpper = "NO" Or RW("Whether_Opting_Taxtion").Trim.ToUpper = "N") And AccYear >= 2020) Then
                        SD9 = "N" & AddDelimiter()
                    Else
                        SD9 = AddDelimiter() & ""
                    End If

                    ' Two decimals, leading zero, minus sign for negatives and no digit grouping,
                    ' so 150000 becomes "150000.00".
                    SD10 = FormatNumber(Val("" & RW("GrossPension")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                    'TOTAL DEDUCTIONS
                    Dim intDeduction As Integer = 0

                    ' Counts how many of the two deduction columns are positive, for example both
                    ' set gives 2. It does not sum the amounts.
                    If Val("" & RW("Deduction16iii")) > 0 Then intDeduction = intDeduction + 1
                    If Val("" & RW("Deduction16ia_stddeduction")) > 0 Then intDeduction = intDeduction + 1
                    SD11 = intDeduction & AddDelimiter()
                    SD12 = FormatNumber(Val(RW("Total16Deduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                    'GROSS TOTAL INCOME
                    SD13 = FormatNumber(Val(RW("TotalIncomeSalary")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                    'BEGIN: INCOME FROM OTHER SOURCE
                    SD14 = FormatNumber(Val(RW("Income_from_othersources")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    'END: INCOME FROM OTHER SOURCE


                    'BEGIN: GROSSTOTALINCOME
                    'GROSS TOTAL INCOME
                    SD15 = FormatNumber(Val(RW("GrossTotalIncome")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    'End: GROSSTOTALINCOME

                    'BEGIN: DEDUCTIONS ALLOWABLE
                    SD16 = AddDelimiter() & ""

                    'BEGIN: 80C DEDUCTION

                    SD17 = FormatNumber(Val(getTotal80C(RW)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                    'END: 80C DEDUCTION

                    'BEGIN: DEDUCTION ALLOWABLE OTHER SECTION

                    SD18 = getNoChapter6_194P(RW) & AddDelimiter()
                    ' SD18 holds the count of other deduction sections and SD19 holds their
                    ' aggregate amount, both taken from the row.
                    SD19 = FormatNumber(Val(GetAggr_TotalDeductibleAmount_194P(RW)) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                    SD20 = FormatNumber(Val(RW("TotalTaxableIncome")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD21 = FormatNumber(Val(RW("IncomeTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD22 = FormatNumber(Val(RW("Rebateus87A")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD23 = FormatNumber(Val(RW("Surcharge")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD24 = FormatNumber(Val(RW("Cess")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD25 = FormatNumber(Val(RW("TaxPayable")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD26 = FormatNumber(Val(RW("Reliefus89")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD27 = FormatNumber(Val(RW("NetIncomeTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ' Tabs and carriage returns are stripped from the joined fields with xplace
                    ' before the newline is added, so a stray one inside a name cannot split the
                    ' record.
                    StrVal.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27, vbTab, ""), vbCr, "") & Environment.NewLine)
                    ' Detail lines go directly under their parent line and carry its serial, which
                    ' includes its trailing delimiter.
                    StrVal.Append(set16Details194P_DT(iLineCount, BH3, SD4, savewhere, RW))
                    ' The counter is re-read after each writer, so the deduction writer starts
                    ' where the income detail writer left off. The increment below then reserves
                    ' the next number for the following employee's summary line.
                    iLineCount = salaryiLineCount
                    StrVal.Append(setDeductionDetails194P_DT(iLineCount, BH3, SD4, savewhere, RW))
                    iLineCount = salaryiLineCount
                    iLineCount = iLineCount + 1
                Next
                ' Output is written only after every row is built, so an exception partway through
                ' leaves nothing from this section in the file.
                sw_txt.Write(StrVal)
                StrVal.Clear()
                Return StrVal.ToString
            End If
        Catch ex As Exception
            ' Clears the waiting indicator started in the loop before logging under the name
            ' setSalaryDetailNew.
            FinishWaiting()
            MsgBox("Error in Section 194P Details - Error Type : " & ex.Message)
            CreateLog(ex, Me.Name, "setSalaryDetailNew")
        End Try
    End Function
End Class
