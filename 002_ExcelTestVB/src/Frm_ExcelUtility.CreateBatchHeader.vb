' Builds one delimited batch-header record from deductor sheet cells, challan and salary tables
' and shared form fields, and returns it ending in a newline. Each field is appended in position
' order and followed by AddDelimiter, so adding or removing any Append shifts every later field.
' The method bumps the shared iLineCount as the record number and sets the shared govsec and
' possibly dlTotalNoDeductee fields, so code after it sees those changes. The layout branches on
' FormName, nQuarter and AccYear: from 2026 several values come from other cells and some
' positions are left blank.
Option Explicit On

Imports System.Data.OleDb
Imports Express
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.File
Imports System.IO.Compression

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Public Function CreateBatchHeader() As String

        Dim strline As New StringBuilder
        Dim arrQuarter As String()

        ' iLineCount is shared with the other record builders, so each call takes the next
        ' sequence number; if the previous record was 1, this header becomes 2.
        iLineCount = iLineCount + 1
        strline.Append(iLineCount & AddDelimiter())

        strline.Append("BH" & AddDelimiter())

        strline.Append("1" & AddDelimiter())


        Dim dlNoChallan As Double


        dlNoChallan = dlTotalNoChallan

        ' A zero deductee total is raised to 1 when row 2 of the data sheet has text in columns 0,
        ' 4 and 2. This change persists in the shared field and affects the serial branch below.
        If dlTotalNoDeductee = 0 Then
            If Trim(sheet.Cells(2, 0).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 4).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 2).DisplayText.ToString) <> "" Then
                dlTotalNoDeductee = 1
            End If
        End If
        CreateLog("Step B", " CreateBatchHeader - A", "GetTextdata")
        ' Picks the batch serial field. It is 1 when there are neither deductees nor challans, and
        ' 1 when there are deductees but DT_ChallanDetails has no rows. Otherwise it is the
        ' highest SerialNo in the challan table; for serials 1, 2 and 5 it writes 5.
        If dlTotalNoDeductee = 0 And TotalNochallan() = 0 Then
            strline.Append("1" & AddDelimiter())
        ElseIf dlTotalNoDeductee > 0 And DT_ChallanDetails.Rows.Count = 0 Then
            strline.Append("1" & AddDelimiter())
        Else
            Dim MaxSerial As Double
            MaxSerial = Val(NullCheckString(DT_ChallanDetails.Compute("MAX(SerialNo)", "")))
            strline.Append(MaxSerial & AddDelimiter())
        End If
        CreateLog("Step B", " CreateBatchHeader - B", "GetTextdata")

        ' From AccYear 2026 a numeric code replaces the form name. Any FormName other than these
        ' four appends nothing here, not even a delimiter.
        If FormName = "24Q" Then
            If Val(AccYear) >= 2026 Then
                strline.Append("138" & AddDelimiter())
            Else
                strline.Append("24Q" & AddDelimiter())
            End If

        ElseIf FormName = "26Q" Then
            If AccYear >= 2026 Then
                strline.Append("140" & AddDelimiter())
            Else
                strline.Append("26Q" & AddDelimiter())
            End If
        ElseIf FormName = "27Q" Then
            If AccYear >= 2026 Then
                strline.Append("144" & AddDelimiter())
            Else
                strline.Append("27Q" & AddDelimiter())
            End If
        ElseIf FormName = "27EQ" Then
            If AccYear >= 2026 Then
                strline.Append("143" & AddDelimiter())
            Else
                strline.Append("27EQ" & AddDelimiter())
            End If

        End If
        ' Three empty positions are kept so that the positions after them stay aligned.
        strline.Append(AddDelimiter)
        strline.Append(AddDelimiter)
        strline.Append(AddDelimiter)


        ' The receipt value is written only when strRecYesNo trims to "YES" in any letter case. It
        ' is padded to 15 by PreAddZero.
        If UCase(Trim(strRecYesNo)) = "YES" Then
            strline.Append(ReplaceSplChr(PreAddZero(strReceiptvalue, 15)).Trim & AddDelimiter())
        Else
            strline.Append(AddDelimiter)
        End If

        strline.Append(AddDelimiter)
        strline.Append(AddDelimiter)
        strline.Append(AddDelimiter)
        ' Uses DisplayText, the cell's formatted text, rather than its raw Value.
        strline.Append(ReplaceSplChr(sheetDeductor.Cells(0, 1).DisplayText.ToString) & AddDelimiter())

        strline.Append(AddDelimiter)

        ' An empty cell is written as the literal PANNOTREQD instead of a blank.
        If (Trim(sheetDeductor.Cells(1, 1).Value.ToString) = "") Then
            strline.Append("PANNOTREQD" & AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(1, 1).Value.ToString)) & AddDelimiter())
        End If

        ' Builds a two-element year pair; AccYear "2024" gives "2024-2025", which splits into
        ' "2024" and "2025".
        arrQuarter = Split(AccYear & "-" & (Val(AccYear) + 1), "-", -1, CompareMethod.Text)

        ' For AccYear 2024 this writes 2025 followed by "26", giving "202526". The next line
        ' writes "202425".
        strline.Append((Val(arrQuarter(0)) + 1) & Strings.Right(Val(arrQuarter(1)) + 1, 2) & AddDelimiter())
        strline.Append(arrQuarter(0) & Strings.Right(arrQuarter(1), 2) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(31, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(2, 1).Value.ToString)) & AddDelimiter())


        ' From 2026 this position reads cell (11,2) instead of (3,1).
        If Val(AccYear) >= 2026 Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(11, 2).Value.ToString)) & AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(3, 1).Value.ToString)) & AddDelimiter())
        End If


        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(4, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(5, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(6, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(7, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(8, 1).Value.ToString)) & AddDelimiter())

        ' GetState converts the state text to a code, and AddZero pads it to two characters.
        strline.Append(AddZero(GetState(Trim(Trim(sheetDeductor.Cells(9, 1).Value.ToString))), 2) & AddDelimiter())

        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(10, 1).Value.ToString)) & AddDelimiter())

        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(13, 1).Value.ToString)) & AddDelimiter())
        If Val(AccYear) >= 2026 Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(20, 2).Value.ToString)) & AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(11, 1).Value.ToString)) & AddDelimiter())
        End If

        ' For 27EQ, a cell (12,1) longer than 9 characters is used as it is. Otherwise the numeric
        ' value of cell (11,1) is put in front of it; for example, "080" and "1234567" give
        ' "801234567", because Val drops the leading zero.
        Dim pincode As String = ""

        If FormName = "27EQ" Then
            If Trim(sheetDeductor.Cells(12, 1).Value.ToString).Length > 9 Then
                pincode = Trim(sheetDeductor.Cells(12, 1).Value.ToString)
            Else
                pincode = Val(Trim(sheetDeductor.Cells(11, 1).Value.ToString)) & Trim(sheetDeductor.Cells(12, 1).Value.ToString)
            End If
        Else
            pincode = Trim(sheetDeductor.Cells(12, 1).Value.ToString)
        End If


        ' The composed pincode is used only from 2026; earlier years write cell (12,1) unchanged,
        ' even for 27EQ.
        If Val(AccYear) >= 2026 Then
            strline.Append(ReplaceSplChr(pincode) & AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(12, 1).Value.ToString)) & AddDelimiter())
        End If
        If Val(AccYear) >= 2026 Then
            strline.Append(AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(14, 1).Value.ToString).Trim) & AddDelimiter())
        End If


        strline.Append(ReplaceSplChr(Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) & AddDelimiter())

        ' govsec is a shared flag that is True only for type codes A or S. It is set on every
        ' call, so a later header overwrites it.
        If (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "A" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" Then
            govsec = True
        Else
            govsec = False
        End If
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(16, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(17, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(18, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(19, 1).Value.ToString)) & AddDelimiter())


        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(20, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(21, 1).Value.ToString)) & AddDelimiter())
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(22, 1).Value.ToString)) & AddDelimiter())

        ' The second state field is coded and padded the same way as the first one.
        strline.Append(AddZero(GetState(Trim(sheetDeductor.Cells(23, 1).Value.ToString)), 2) & AddDelimiter())

        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(24, 1).Value.ToString)) & AddDelimiter())


        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(27, 1).Value.ToString)) & AddDelimiter())


        ' Three-way choice by year: cell (22,2) from 2026, cell (26,1) for 2010 to 2025, and cell
        ' (42,1) for earlier years.
        If AccYear >= 2026 Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(22, 2).Value.ToString)) & AddDelimiter())
        ElseIf AccYear > 2009 Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(26, 1).Value.ToString)) & AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(42, 1).Value.ToString)) & AddDelimiter())
        End If

        ' Before 2026, cell (25,1) is written only when cell (25,2) has text. Otherwise the
        ' position stays blank.
        If AccYear >= 2026 Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(20, 2).DisplayText.ToString)) & AddDelimiter())
        ElseIf sheetDeductor.Cells(25, 2).DisplayText <> "" Then
            If sheetDeductor.Cells(25, 1).DisplayText = "" Then
                strline.Append(AddDelimiter)
            Else
                strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(25, 1).DisplayText.ToString)) & AddDelimiter())
            End If
        Else
            strline.Append(AddDelimiter)
        End If


        ' When cell (25,2) is empty, the code falls back to cell (26,1), and that value is not
        ' passed through ReplaceSplChr.
        If (sheetDeductor.Cells(25, 2).DisplayText = "") Then
            strline.Append(Trim(sheetDeductor.Cells(26, 1).Value.ToString) & AddDelimiter())

        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(25, 2).Value.ToString)) & AddDelimiter())
        End If


        ' Before 2026, cell (14,1) is written only if cell (13,2) is exactly "Y" or "N"; any other
        ' value writes a literal "N".
        If AccYear >= 2026 Then
            strline.Append(AddDelimiter())
        ElseIf Trim(sheetDeductor.Cells(13, 2).Value.ToString) = "Y" Or Trim(sheetDeductor.Cells(13, 2).Value.ToString) = "N" Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(14, 1).Value.ToString)) & AddDelimiter())
        Else
            strline.Append("N" & AddDelimiter())
        End If


        ' The deposit total is rounded to a whole number and then shown with two decimals and no
        ' grouping. Math.Round rounds halves to even, so 12345.5 becomes "12346.00" and 12344.5
        ' becomes "12344.00".
        strline.Append(FormatNumber(Math.Round(TotalChallanDepositAmount(), 0), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
        strline.Append(AddDelimiter())
        ' Salary count and total are filled only for 24Q in Q4. Other quarters of 24Q write "0"
        ' and a blank, and other forms write two blanks, so the field count stays the same.
        If FormName = "24Q" Then
            If nQuarter = "Q4" Then
                If DT_SalaryDetails.Rows.Count = 0 Then
                    strline.Append("0" & AddDelimiter())
                Else
                    strline.Append(CountofGrossIncomeForC4() & AddDelimiter())
                End If

                strline.Append(FormatNumber(Me.getTotalSalary(), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
            Else
                strline.Append("0" & AddDelimiter())
                strline.Append(AddDelimiter)
            End If

        Else
            strline.Append(AddDelimiter)
            strline.Append(AddDelimiter)

        End If
        If AccYear >= 2026 Then
            strline.Append(AddDelimiter())
        Else
            strline.Append("N" & AddDelimiter())
        End If

        ' This flag mirrors the receipt test above: "Y" exactly when the receipt value was
        ' written.
        If UCase(Trim(strRecYesNo)) = "YES" Then
            strline.Append("Y" & AddDelimiter())
        Else
            strline.Append("N" & AddDelimiter())
        End If

        strline.Append(AddDelimiter)


        ' The state code is repeated only for type codes S, E, H or N. For 24Q it is padded to two
        ' characters; other forms get the raw GetState result.
        If Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
            If FormName = "24Q" Then
                strline.Append(AddZero(GetState(Trim(Trim(sheetDeductor.Cells(9, 1).Value.ToString))), 2) & AddDelimiter())
            Else
                strline.Append(GetState(Trim(Trim(sheetDeductor.Cells(9, 1).Value.ToString))) & AddDelimiter())
            End If
        Else
            strline.Append(AddDelimiter)
        End If

        If AccYear >= 2026 Then
            strline.Append(AddDelimiter())
            strline.Append(AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(UCase(Trim(sheetDeductor.Cells(38, 1).Value.ToString))) & AddDelimiter())
            strline.Append(ReplaceSplChr(UCase(Trim(sheetDeductor.Cells(39, 1).Value.ToString))) & AddDelimiter())
        End If


        ' The ministry name field that follows is filled only when getMinistry returns "99".
        Dim strMinistryCode As String = getMinistry(UCase(Trim(sheetDeductor.Cells(40, 1).Value.ToString)))
        strline.Append(strMinistryCode & AddDelimiter())
        If strMinistryCode = "99" Then
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(41, 1).Value.ToString)) & AddDelimiter())
        Else
            strline.Append(AddDelimiter)
        End If
        strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(16, 2).Value.ToString)) & AddDelimiter())
        If AccYear >= 2026 Then
            strline.Append(AddDelimiter())
            strline.Append(AddDelimiter())
        Else
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(42, 1).Value.ToString)) & AddDelimiter())
            strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(43, 1).Value.ToString)) & AddDelimiter())
        End If


        ' Six fixed blank positions.
        strline.Append(AddDelimiter())
        strline.Append(AddDelimiter())
        strline.Append(AddDelimiter())
        strline.Append(AddDelimiter())
        strline.Append(AddDelimiter())
        strline.Append(AddDelimiter())


        ' Exactly one position is added either way for a whole-number year. Before 2013 it is
        ' blank. After 2012 it comes from row 51 for 24Q or row 49 for other forms, and it is
        ' blank when that value is empty, "0" or has a numeric value of zero.
        If AccYear < 2013 Then
            strline.Append(AddDelimiter())
        End If
        If AccYear > 2012 Then
            If FormName = "24Q" Then
                If Trim(sheetDeductor.Cells(51, 1).DisplayText) = "" Or Trim(sheetDeductor.Cells(51, 1).DisplayText) = "0" Or Val(Trim(sheetDeductor.Cells(51, 1).DisplayText)) = 0 Then
                    strline.Append(AddDelimiter)
                Else
                    strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(51, 1).DisplayText.ToString.Trim)) & AddDelimiter())
                End If
            Else
                If Trim(sheetDeductor.Cells(49, 1).DisplayText) = "" Or Trim(sheetDeductor.Cells(49, 1).DisplayText) = "0" Or Val(Trim(sheetDeductor.Cells(49, 1).DisplayText)) = 0 Then
                    strline.Append(AddDelimiter)
                Else
                    strline.Append(ReplaceSplChr(Trim(sheetDeductor.Cells(49, 1).DisplayText.ToString.Trim)) & AddDelimiter())
                End If
            End If
        End If
        ' Cell (18,2) is written without ReplaceSplChr.
        strline.Append(Trim(sheetDeductor.Cells(18, 2).Value.ToString) & AddDelimiter())

        ' For 24Q, Q4 and AccYear 2021 or later, this writes the row count of
        ' DT_SalarySection194P, or "0" when the table is Nothing or empty. Other cases leave the
        ' position blank.
        If FormName = "24Q" Then
            If Val(AccYear) >= 2021 Then
                If nQuarter = "Q4" Then
                    If Not DT_SalarySection194P Is Nothing Then
                        If DT_SalarySection194P.Rows.Count > 0 Then
                            strline.Append(DT_SalarySection194P.Rows.Count & AddDelimiter())
                        Else
                            strline.Append("0" & AddDelimiter())
                        End If
                    Else
                        strline.Append("0" & AddDelimiter())
                    End If

                Else
                    strline.Append(AddDelimiter())
                End If
            Else
                strline.Append(AddDelimiter())
            End If
        Else
            strline.Append(AddDelimiter())
        End If

        ' This is the last field, and every branch appends the newline that ends the record. Under
        ' the same conditions as above it writes the sum of GrossTotalIncome; for example, rows of
        ' 100000 and 250000.5 give "350000.50".
        If FormName = "24Q" Then
            If nQuarter = "Q4" Then
                If Val(AccYear) >= 2021 Then
                    If Not DT_SalarySection194P Is Nothing Then
                        If DT_SalarySection194P.Rows.Count > 0 Then
                            Dim fGrossTot As Double = 0
                            For Each drItem As DataRow In DT_SalarySection194P.Rows
                                fGrossTot = fGrossTot + Val(drItem("GrossTotalIncome"))
                            Next
                            strline.Append(FormatNumber(fGrossTot, 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() & Environment.NewLine)
                        Else
                            strline.Append("0.00" & AddDelimiter() & Environment.NewLine)
                        End If
                    Else
                        strline.Append("0.00" & AddDelimiter() & Environment.NewLine)
                    End If
                Else


                    strline.Append(AddDelimiter() & Environment.NewLine)

                End If
            Else
                strline.Append(AddDelimiter() & Environment.NewLine)

            End If
        Else
            strline.Append(AddDelimiter() & Environment.NewLine)

        End If


        ' The caller receives one finished line that already ends in a newline, so it must not add
        ' another.
        Return strline.ToString


    End Function


End Class
