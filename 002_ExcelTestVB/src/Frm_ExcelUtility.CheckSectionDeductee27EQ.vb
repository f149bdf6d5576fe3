' Checks the section code in one worksheet cell against the date in the same row and against
' AccYear. A failing cell is filled red and recorded through AddErrorInList, with the error's
' sheet label, the 1-based row, the cell text, a message and the A1 reference. The codes are
' matched in an If/ElseIf chain tested from top to bottom, so a code caught by an earlier branch
' never reaches a later one. The method relies on state shared across the partial class: sheet,
' NewSectionColno, AccYear and CurrentVal.
Imports System.Drawing.Color
Imports System.Math
Imports System.Web
Imports ExcelTestVB.IFW_TDS_Track
Imports System.Threading.Thread
Imports System.Web.Services
Imports DevExpress
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSpreadsheet
Imports WatiN.Core

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "validate 27EQ"
    ''' <summary>
    ''' r and c are zero-based row and column indices into sheet. The date checked is read from
    ''' column 7 + NewSectionColno of row r. Errors report r + 1 so the row matches the
    ''' spreadsheet's own numbering.
    ''' </summary>
    Private Sub CheckSectionDeductee27EQ(ByVal r As Double, ByVal c As Double)
        ' A runtime error, such as CDate failing on a cell that is not a date, does not stop the
        ' run; execution continues at the next statement.
        On Error Resume Next
        ' The text is trimmed and upper-cased so " ma" and "MA" fall into the same branch.
        Dim Section27EQ As String = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).Trim
        ' MA through MJ are accepted only on or after 22/04/2025; for example, "MB" on a row dated
        ' 21/04/2025 is flagged.
        If Section27EQ = "MA" Or Section27EQ = "MB" Or Section27EQ = "MC" Or Section27EQ = "MD" Or Section27EQ = "ME" Or Section27EQ = "MF" Or Section27EQ = "MG" Or Section27EQ = "MH" Or Section27EQ = "MI" Or Section27EQ = "MJ" Then
            If CDate(Trim(sheet.Cells(r, 7 + NewSectionColno).DisplayText.ToString)) < CDate("22/04/2025") Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section, Applicable w.e.f - 22/04/2025 Onward", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf Section27EQ = "M" Or Section27EQ = "K" Then
            ' M and K are rejected from 01/04/2026 onward, so a row dated 31/03/2026 passes and
            ' one dated 01/04/2026 fails.
            If CDate(Trim(sheet.Cells(r, 7 + NewSectionColno).DisplayText.ToString)) >= CDate("01/04/2026") Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section,Not applicable w.e.f - 01/04/2026 Onward", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf Section27EQ = "D" Or Section27EQ = "R" Then
            ' D and R are rejected from 01/04/2025 onward, inclusive.
            If CDate(Trim(sheet.Cells(r, 7 + NewSectionColno).DisplayText.ToString)) >= CDate("01/04/2025") Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section,Not applicable w.e.f - 01/04/2025 Onward", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            ElseIf Section27EQ = "R" And CDate(Trim(sheet.Cells(r, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/10/2020") Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section, Applicable w.e.f - 01/10/2020 Onward", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf Section27EQ = "P" Or Section27EQ = "Q" Or Section27EQ = "O" Or Section27EQ = "R" Then
            If CDate(Trim(sheet.Cells(r, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/10/2020") Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section, Applicable w.e.f - 01/10/2020 Onward", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf Section27EQ = "T" Then
            ' T becomes valid on 01/07/2023; a row dated 30/06/2023 is flagged.
            If CDate(Trim(sheet.Cells(r, 7 + NewSectionColno).DisplayText.ToString)) < CDate("01/07/2023") Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section, Applicable w.e.f - 01/07/2023 Onward", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)) = "206C" Then
            ' The literal 206C is rejected for accounting years after 2012; up to 2012 it passes
            ' and the cell is left unchanged.
            If AccYear > 2012 Then
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section.", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf Len(Trim(DBNullToStr(sheet.Cells(r, c).DisplayText))) = 1 Then
            ' Single-character codes not matched above land here. For years after 2012, A through
            ' R pass untouched and any other character is flagged; for 2012 and earlier, every
            ' single character is flagged.
            If AccYear > 2012 Then
                ' CurrentVal is a class-level field, so the code stays visible to other members
                ' after this call.
                CurrentVal = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText))
                If UCase(Trim(CurrentVal)) = "A" Or UCase(Trim(CurrentVal)) = "B" Or _
                   UCase(Trim(CurrentVal)) = "C" Or UCase(Trim(CurrentVal)) = "D" Or _
                   UCase(Trim(CurrentVal)) = "E" Or UCase(Trim(CurrentVal)) = "F" Or _
                   UCase(Trim(CurrentVal)) = "G" Or UCase(Trim(CurrentVal)) = "H" Or _
                   UCase(Trim(CurrentVal)) = "I" Or UCase(Trim(CurrentVal)) = "J" Or _
                   UCase(Trim(CurrentVal)) = "K" Or UCase(Trim(CurrentVal)) = "N" Or _
                   UCase(Trim(CurrentVal)) = "M" Or UCase(Trim(CurrentVal)) = "L" Or _
                   UCase(Trim(CurrentVal)) = "P" Or UCase(Trim(CurrentVal)) = "O" Or _
                   UCase(Trim(CurrentVal)) = "Q" Or UCase(Trim(CurrentVal)) = "R" Then
                    Exit Sub
                Else
                    sheet.Cells(r, c).FillColor = Red
                    AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section.", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                End If
            Else
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section.", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)) = "" Then
            ' For 2012 and earlier, an empty cell is filled with the default 206C instead of being
            ' flagged.
            If AccYear < 2013 Then
                sheet.Cells(r, c).SetValue("206C")
            Else
                sheet.Cells(r, c).FillColor = Red
                AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Section.", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        Else
            ' Any other text, such as a multi-character code not listed, is treated as valid, and
            ' its fill is set to white, replacing any earlier fill.
            sheet.Cells(r, c).FillColor = White
        End If
    End Sub
#End Region

End Class
