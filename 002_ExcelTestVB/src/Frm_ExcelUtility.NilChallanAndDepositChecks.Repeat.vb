' Validates rows of a DevExpress worksheet holding challan and deduction data. Each routine checks
' one cell or row and then marks bad cells red, blanks values or logs errors through
' AddErrorInList. They share the form's sheet, CurrentVal, FormName, NewSectionColno and
' strSheetname. Column positions shift by NewSectionColno. FormName ("24Q", "27EQ" or any other
' value) selects which column acts as the row's reference amount.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Model.DigitalSignatures
Imports Newtonsoft.Json.Linq
Imports unvell.ReoGrid.IO.OOXML

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the rate is below the minimum set for the section code, and True
    ''' otherwise. A section letter not listed, such as "K" or "N", always passes. Val turns a
    ''' non-numeric rate into 0, so any listed section then fails. A missing FYear becomes 0 and so
    ''' falls into the "&lt; 2025" branch for section B.
    ''' </summary>
    Private Function CheckNewTDSRate27EQBefore14May20(ByVal section As String, ByVal rate As String, Optional ByVal FYear As String = "") As Boolean
        CheckNewTDSRate27EQBefore14May20 = True
        ' Normalises the code so that " b " matches "B"; the comparisons below are case-sensitive.
        section = section.Trim.ToUpper
        ' Two threshold tables are chosen by the accounting year: one for 2026 and later, and one
        ' for earlier years.
        If Val(MdlMain.AccYear) >= 2026 Then
            If section = "A" And Val(rate) < "2" Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2 And Val(FYear) >= 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2 And Val(FYear) < 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "C" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "D" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "E" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "F" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "G" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "H" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "I" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "J" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "L" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "M" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "P" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "Q" And Val(rate) < 20 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "O" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "R" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "T" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            End If
        Else
            ' Table for years before 2026, where several minimums differ. Example: section "D"
            ' with rate "2" gives Val 2 < 2.5, so the result is False; in the 2026 table the same
            ' input passes. Section "T" has no entry here and passes.
            If section = "A" And Val(rate) < "1" Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2 And Val(FYear) >= 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "B" And Val(rate) < 2.5 And Val(FYear) < 2025 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "C" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "D" And Val(rate) < 2.5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "E" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "F" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "G" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "H" And Val(rate) < 2 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "I" And Val(rate) < 5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "J" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "L" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "M" And Val(rate) < 1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "P" And Val(rate) < 0.5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "Q" And Val(rate) < 5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "O" And Val(rate) < 5 Then
                CheckNewTDSRate27EQBefore14May20 = False
            ElseIf section = "R" And Val(rate) < 0.1 Then
                CheckNewTDSRate27EQBefore14May20 = False
            End If

        End If
    End Function

    Private Sub checkForNonDeduction(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        ' Stores the upper-cased display text in the shared CurrentVal, which other checks also
        ' overwrite. On Error Resume Next lets a failed cell read fall through silently.
        CurrentVal = UCase(DBNullToStr(sheet.Cells.Item(r, c).DisplayText))
        If CurrentVal = "" Or UCase(Trim(CurrentVal)) = "A" Or UCase(Trim(CurrentVal)) = "B" Then

        End If

    End Sub

    ''' <summary>
    ''' Clears cell c when the row's amount is zero or negative. The amount column is 14+offset for
    ''' 27EQ and 13+offset otherwise. A cell that already holds "0" or is empty is left as it is.
    ''' Example: the amount shows 0 and the cell shows "150", so the cell becomes "".
    ''' </summary>
    Private Sub SetZeroForNillChallan(ByVal r As Double, ByVal c As Double)
        If FormName = "27EQ" Then
            If DBNullTodouble(sheet.Cells.Item(r, 14 + NewSectionColno).DisplayText) <= 0 Then
                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "0" AndAlso DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "" Then
                    sheet.Cells.Item(r, c).SetValue("")
                End If
            End If
        Else
            If DBNullTodouble(sheet.Cells.Item(r, 13 + NewSectionColno).DisplayText) <= 0 Then
                If DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "0" AndAlso DBNullToStr(sheet.Cells.Item(r, c).DisplayText) <> "" Then
                    sheet.Cells.Item(r, c).SetValue("")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flags a bank code longer than 7 characters by filling it red. A shorter code is not flagged,
    ''' and an existing red fill is not cleared.
    ''' </summary>
    Private Sub checkBankCode(ByVal r As Double, ByVal c As Double)
        CurrentVal = UCase(DBNullToStr(sheet.Cells.Item(r, c).DisplayText))
        If Len(CurrentVal) > 7 Then
            sheet.Cells.Item(r, c).FillColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' The deposit in cell c must equal the reference amount exactly. The reference column is 10
    ''' for 24Q, 16+offset for 27EQ and 13+offset for other forms. Any mismatch, higher or lower,
    ''' turns the cell red. Example: 1000 against 990 is flagged. An equal value leaves the fill
    ''' unchanged, and errors are skipped silently.
    ''' </summary>
    Private Sub checkDepositAmtValidation(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If FormName = "24Q" Then
            If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) > DBNullTodouble(sheet.Cells.Item(r, 10).DisplayText) Then sheet.Cells.Item(r, c).FillColor = Color.Red Else If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) < DBNullTodouble(sheet.Cells.Item(r, 10).DisplayText) Then sheet.Cells.Item(r, c).FillColor = Color.Red
        Else
            If FormName = "27EQ" Then
                If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) > DBNullTodouble(sheet.Cells.Item(r, 16 + NewSectionColno).DisplayText) Then sheet.Cells.Item(r, c).FillColor = Color.Red Else If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) < DBNullTodouble(sheet.Cells.Item(r, 16 + NewSectionColno).DisplayText) Then sheet.Cells.Item(r, c).FillColor = Color.Red
            Else
                If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) > DBNullTodouble(sheet.Cells.Item(r, 13 + NewSectionColno).DisplayText) Then sheet.Cells.Item(r, c).FillColor = Color.Red Else If DBNullTodouble(sheet.Cells.Item(r, c).DisplayText) < DBNullTodouble(sheet.Cells.Item(r, 13 + NewSectionColno).DisplayText) Then sheet.Cells.Item(r, c).FillColor = Color.Red
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rate and TDS must be both zero or both non-zero. Whenever either one is zero, column
    ''' 19+offset is forced to "0". Val reads only leading numeric text, so a blank cell counts as
    ''' 0.
    ''' </summary>
    Public Sub CheckRateAmountNill(ByVal r As Double)
        Dim tds As Double = Val(sheet.Cells(r, 14 + NewSectionColno).DisplayText.ToString)
        Dim rate As Double = Val(sheet.Cells(r, 9 + NewSectionColno).DisplayText.ToString)

        If rate = 0 Then
            If tds <> 0 Then
                sheet.Cells(r, 11 + NewSectionColno).FillColor = Color.Red
                ' DevExpress cell indexes are zero-based, so r + 1 is the row number a user sees.
                ' The A1 reference locates the flagged cell.
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, 11 + NewSectionColno).DisplayText.ToString, "Invalid TDS", sheet.Cells(r, 11 + NewSectionColno).GetReferenceA1.ToString, "0")
            End If
            ' Example: rate 0 and TDS 500 give one "Invalid TDS" error and column 19+offset set to
            ' "0".
            sheet.Cells(r, 19 + NewSectionColno).SetValue("0")
        End If

        ' When both values are zero no error is logged, but column 19+offset is still set to "0".
        If tds = 0 Then
            If rate <> 0 Then
                sheet.Cells(r, 9 + NewSectionColno).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, 9 + NewSectionColno).DisplayText.ToString, "Invalid RATE", sheet.Cells(r, 9 + NewSectionColno).GetReferenceA1.ToString, "0")
            End If
            sheet.Cells(r, 19 + NewSectionColno).SetValue("0")
        End If
    End Sub

End Class
