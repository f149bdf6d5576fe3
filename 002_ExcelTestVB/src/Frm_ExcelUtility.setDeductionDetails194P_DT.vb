' Builds the Chapter VI-A deduction rows of a delimited return file from one employee's DataRow,
' one row per deduction head whose amount is above zero. The single function chooses a row layout
' by the form-level AccYear: from 2018 on it writes "P6A" rows for thirteen named heads plus an
' OTHERS head, and before that it writes "C6A" rows for 80CCE, 80CCF and OTHERS. Every row carries
' a running serial number that continues from the caller's iLineno and a per-section index that
' restarts at 1. When it is done, the last serial used is left in the form-level salaryiLineCount,
' and the rows are returned as one string.
Imports Scripting
Imports Microsoft.Office.Interop.Excel
Imports DevExpress.Spreadsheet
Imports System.Math
Imports TaxPro
Imports System.Data
Imports System.Data.OleDb


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the rows as one string with a newline after each row, or an empty string when no
    ''' head has an amount above zero. BH3 and SD4 are copied unchanged into every row. iLineno is
    ''' the serial of the row written just before this section. Because it is passed ByVal, the
    ''' increments below never reach the caller's variable, so salaryiLineCount is the only way the
    ''' new last serial leaves this function. savewhere is not read in the code shown.
    ''' </summary>
    Private Function setDeductionDetails194P_DT(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal savewhere As String, ByRef DR As DataRow) As String
        Dim objTextStream As TextStream
        Dim objFSO As New Scripting.FileSystemObject
        Dim sReturn As String
        Dim sLine, sconcat As String
        Dim iLineCount As Double
        Dim lineSrNo, l1, l2, l3, l4, l5, l6, l7, l8 As String
        Dim field4, field5, field6, field7 As String
        ' Collects every row in the order the head blocks run, so the returned text follows the
        ' fixed head order below and not the order of the DataRow's columns.
        Dim sb As New System.Text.StringBuilder
        ' The per-section index starts at 1 on every call and moves only when a row is written. On
        ' entry with iLineno = 10, if only 80C and 80D have amounts, the two rows get serials 11
        ' and 12 and indexes 1 and 2.
        iLineCount = 1
        Try
            ' Selects the layout. AccYear 2018 or later uses the P6A branch with per-head amount
            ' columns. An earlier year uses the three-head C6A branch, where each row has a single
            ' amount.
            If AccYear >= 2018 Then
                ' Each head is written only when its Deduction column parses above zero.
                ' Concatenating with "" turns a DBNull into an empty string, and Val of that is 0,
                ' so a missing value skips the head. Val reads only the leading number, so a value
                ' stored as "1,500" counts as 1. Negative amounts are skipped.
                If Val("" & DR("Deduction80C")) > 0 Then
                    iLineno = iLineno + 1
                    ' The serial is incremented before use, so the first row of this section is
                    ' one past the number the caller passed in.
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    ' SD4 is appended without AddDelimiter, so any separator between it and the
                    ' index field has to be part of SD4 itself.
                    l3 = SD4
                    ' The index is the position within this section only. It differs from
                    ' lineSrNo, which counts across the whole file.
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80C" & AddDelimiter()
                    ' When the employee opts YES, matched after trimming and upper-casing so that
                    ' " yes " also counts, and AccYear is 2020 or later, the row is still written
                    ' because the outer test passed. Its three amounts are forced to 0.00. For
                    ' example, Deduction80C = 150000 with YES in AccYear 2021 gives a 80C row with
                    ' 0.00, 0.00, 0.00.
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        ' For 80C the first amount comes from Deduction80C, the second from
                        ' Qual80C and the third from Deductible80C. FormatNumber with two
                        ' decimals, a leading zero and no grouping turns 150000 into 150000.00 and
                        ' 0.5 into 0.50.
                        l6 = FormatNumber(Val("" & DR("Deduction80C")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80C")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deductible80C")), 2, True, False, False) & AddDelimiter()
                    End If
                    ' The fields are joined in a fixed order: serial, record type, BH3, SD4,
                    ' index, head code and the three amounts. Each row ends with
                    ' Environment.NewLine, so the caller receives complete lines.
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    ' The index is advanced only after a row is appended, so skipped heads leave
                    ' no gaps in the numbering.
                    iLineCount = iLineCount + 1
                End If
                ' 80CCC rows are tested on Deduction80CCC, but below the first amount comes from
                ' Deductible80CCC and the third from Deduction80CCC, the reverse of the 80C block.
                If Val("" & DR("Deduction80CCC")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80CCC" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80CCC")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80CCC")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80CCC")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' The head code written is "80CCD(1)", while the columns read use the suffix _1.
                If Val("" & DR("Deduction80CCD_1")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80CCD(1)" & AddDelimiter()

                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80CCD_1")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80CCD_1")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80CCD_1")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' The head code written is "80CCD(1B)", while its columns use the suffix _IB. Its
                ' amount order matches 80C: Deduction first, Qual second, Deductible third.
                If Val("" & DR("Deduction80CCD_IB")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80CCD(1B)" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deduction80CCD_IB")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80CCD_IB")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deductible80CCD_IB")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' From 80D onward, each head block reads Deductible, Qual and Deduction in that
                ' order for the three amounts. The next four blocks follow the same pattern.
                If Val("" & DR("Deduction80D")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80D" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80D")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80D")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80D")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                If Val("" & DR("Deduction80E")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80E" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80E")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80E")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80E")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' Its serial depends on how many earlier heads had amounts. With iLineno = 10 and
                ' only 80C and 80G above zero, 80G becomes serial 12 with index 2.
                If Val("" & DR("Deduction80G")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80G" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80G")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80G")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80G")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' The outer test and the third amount both read Deduction80TTB. A row can
                ' therefore show a non-zero Deduction even when Deductible80TTB is empty, which
                ' formats as 0.00.
                If Val("" & DR("Deduction80TTB")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80TTB" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80TTB")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80TTB")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80TTB")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                If Val("" & DR("Deduction80DD")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80DD" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        ' This block reads Deductible80DD for the first amount and Deduction80DD for the third.
                        l6 = FormatNumber(Val("" & DR("Deductible80DD")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80DD")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80DD")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' The 80EE, 80EEA, 80GG, 80GGC and 80U blocks keep the same shape: test on
                ' Deduction, then write Deductible, Qual and Deduction.
                If Val("" & DR("Deduction80EE")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80EE" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80EE")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80EE")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80EE")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' 80EEA is written after 80EE, so if both are present their indexes are
                ' consecutive.
                If Val("" & DR("Deduction80EEA")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80EEA" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80EEA")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80EEA")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80EEA")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                If Val("" & DR("Deduction80GG")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80GG" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80GG")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80GG")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80GG")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' The YES check is evaluated again for each head. Every P6A row of one employee
                ' therefore gets the same treatment, because the DataRow does not change inside
                ' this call.
                If Val("" & DR("Deduction80GGC")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80GGC" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80GGC")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80GGC")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80GGC")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' 80U is the last named head before the OTHERS catch-all.
                If Val("" & DR("Deduction80U")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80U" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        l6 = FormatNumber(Val("" & DR("Deductible80U")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("Qual80U")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("Deduction80U")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' The OTHERS head is tested on OtherDeduction_chapterVIA, not on a column named
                ' after a section.
                If Val("" & DR("OtherDeduction_chapterVIA")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "P6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "OTHERS" & AddDelimiter()
                    If ("" & DR("Whether_Opting_Taxtion")).Trim.ToUpper = "YES" And AccYear >= 2020 Then
                        l6 = "0.00" & AddDelimiter()
                        l7 = "0.00" & AddDelimiter()
                        l8 = "0.00" & AddDelimiter()
                    Else
                        ' Here the order is Deductible, then Deduction, then Qual.
                        ' OtherDeduction_chapterVIA, which decided whether the row is written,
                        ' lands in the second amount.
                        l6 = FormatNumber(Val("" & DR("OtherDeductible_chapterVIA")), 2, True, False, False) & AddDelimiter()
                        l7 = FormatNumber(Val("" & DR("OtherDeduction_chapterVIA")), 2, True, False, False) & AddDelimiter()
                        l8 = FormatNumber(Val("" & DR("OtherQual_chapterVIA")), 2, True, False, False) & AddDelimiter()
                    End If
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' Records the last serial at the end of the P6A branch. The assignment after the
                ' If repeats it, so the value is the same either way.
                salaryiLineCount = iLineno
            Else
                ' Before 2018 only three heads are checked. There is no opting test in this
                ' branch, so amounts are always written as read.
                If Val("" & DR("Ded80CCE")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    ' C6A is the record type for this earlier layout, in place of P6A.
                    l1 = "C6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80CCE" & AddDelimiter()
                    ' The amount that passed the outer test is the only figure written, formatted
                    ' to two decimals.
                    l6 = FormatNumber(Val("" & DR("Ded80CCE")), 2, True, False, False) & AddDelimiter()
                    ' AddDelimiter followed by "" yields just the separator. The second and third
                    ' amount columns are therefore present but empty, which keeps the same field
                    ' count as a P6A row.
                    l7 = AddDelimiter() & ""
                    l8 = AddDelimiter() & ""
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                If Val("" & DR("Ded80CCF")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "C6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "80CCF" & AddDelimiter()
                    l6 = FormatNumber(Val("" & DR("Ded80CCF")), 2, True, False, False) & AddDelimiter()
                    l7 = AddDelimiter() & ""
                    l8 = AddDelimiter() & ""
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
                ' In this branch OTHERS reads the plain OtherDeduction column, not the chapterVIA
                ' columns used from 2018 on.
                If Val("" & DR("OtherDeduction")) > 0 Then
                    iLineno = iLineno + 1
                    lineSrNo = iLineno & AddDelimiter()
                    l1 = "C6A" & AddDelimiter()
                    l2 = BH3 & AddDelimiter()
                    l3 = SD4
                    l4 = iLineCount & AddDelimiter()
                    l5 = "OTHERS" & AddDelimiter()
                    ' As with 80CCE and 80CCF, the single amount is taken from the same column
                    ' that was tested.
                    l6 = FormatNumber(Val("" & DR("OtherDeduction")), 2, True, False, False) & AddDelimiter()
                    l7 = AddDelimiter() & ""
                    l8 = AddDelimiter() & ""
                    sb.Append(lineSrNo & l1 & l2 & l3 & l4 & l5 & l6 & l7 & l8 & field4 & System.Environment.NewLine)
                    iLineCount = iLineCount + 1
                End If
            End If

            ' Runs for both layouts. When no head qualifies, iLineno is unchanged, so
            ' salaryiLineCount equals the value passed in. With 10 passed in and no deductions, it
            ' stays 10.
            salaryiLineCount = iLineno
            ' StringBuilder.ToString on an empty builder gives an empty string, not Nothing, so a
            ' section with no rows returns "".
            sReturn = sb.ToString()
        Catch ex As Exception
            ' Any exception goes to the caller, which reports it and writes none of the section.
            Throw
        End Try
        ' Reached only when no exception was thrown, so sReturn always holds the built text here.
        Return sReturn
    End Function


End Class
