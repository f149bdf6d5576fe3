Imports unvell.ReoGrid
Imports unvell.ReoGrid.Utility
Imports System.Drawing.Color
Imports System.Security.Cryptography
Imports ExtExpress
Imports System.IO.Stream
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Windows.Forms.Application
Imports System.Windows.Forms
Imports System.Drawing
Imports System.DateTime
Imports DevExpress
Imports DevExpress.XtraSpreadsheet
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Model.SheetValidation
Imports System.Text.RegularExpressions.Regex
Imports ExcelTestVB.UtilityFunction
Imports BrasatiaPostActivity.PostResponse

Imports DevExpress.Spreadsheet.Model
Imports Controllar.HTTPWorkerFactory
Imports Controllar

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a two-digit status code, "Invalid", or an empty string, for the declared code in
    ''' cell (r, c) and the given PAN. Only the "Invalid" outcome colours the cell and records an
    ''' error.
    ''' </summary>
    Private Function CheckPartyStatus(r As Double, c As Double, PAN As String) As String
        Dim dblVal As Double
        ' The cell's shown text, not its raw value, is turned into a number, so a declared "5"
        ' compares equal to 5.
        dblVal = UtilityFunction.DBNullTodouble(sheet.Cells(r, c).DisplayText)
        Dim p As Boolean = False
        Dim strreturn As String = ""

        ' The three placeholder PAN strings always give "10", whatever code was declared.
        If PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID" Then
            strreturn = "10" : p = True
        ElseIf dblVal = 2 And Mid(Trim(PAN), 4, 1) = "P" Then
            strreturn = "02" : p = True

        ElseIf dblVal = 3 And Mid(Trim(PAN), 4, 1) = "H" Then
            strreturn = "03" : p = True

        ElseIf (dblVal = 10 And Mid(Trim(PAN), 4, 1) = "L") Then 'LLP Code
            strreturn = "10" : p = True

        ElseIf dblVal = 4 And (Mid(Trim(PAN), 4, 1) = "A" Or Mid(Trim(PAN), 4, 1) = "C" Or Mid(Trim(PAN), 4, 1) = "L" Or Mid(Trim(PAN), 4, 1) = "B" Or Mid(Trim(PAN), 4, 1) = "T") Then
            p = True
            strreturn = "04"

        ElseIf dblVal = 5 And Mid(Trim(PAN), 4, 1) = "A" Then
            strreturn = "05" : p = True

        ElseIf (dblVal = 6 And Mid(Trim(PAN), 4, 1) = "C") Then
            strreturn = "06" : p = True

        ElseIf (dblVal = 1 And Mid(Trim(PAN), 4, 1) = "C") Then
            strreturn = "01" : p = True

        ElseIf (dblVal = 7 And Mid(Trim(PAN), 4, 1) = "F") Then
            strreturn = "07" : p = True

        ElseIf (dblVal = 8 And (Mid(Trim(PAN), 4, 1) = "A" Or Mid(Trim(PAN), 4, 1) = "B")) Then
            strreturn = "08" : p = True

        ElseIf (dblVal = 9 And Mid(Trim(PAN), 4, 1) = "J") Then
            strreturn = "09" : p = True

        ElseIf dblVal = 10 And (Mid(Trim(PAN), 4, 1) = "G" Or Mid(Trim(PAN), 4, 1) = "T" Or Mid(Trim(PAN), 4, 1) = "L") Then 'LLP Code
            strreturn = "10" : p = True

        ElseIf dblVal = 10 And (PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID") Then
            strreturn = "10" : p = True

        End If


        ' When the declared code and the fourth character disagree, the code is taken from the PAN
        ' alone. For example, code 5 with fourth character "P" gives "02", not "05".
        If p = False Then
            If Mid(Trim(PAN), 4, 1) = "P" Then
                strreturn = "02"
            ElseIf Mid(Trim(PAN), 4, 1) = "H" Then
                strreturn = "03"
            ElseIf (Mid(Trim(PAN), 4, 1) = "L") Then
                strreturn = "10"
            ElseIf Mid(Trim(PAN), 4, 1) = "C" Then
                strreturn = "01"

            ElseIf (Mid(Trim(PAN), 4, 1) = "F") Then
                strreturn = "07"

            ElseIf (Mid(Trim(PAN), 4, 1) = "B") Then
                strreturn = "08"

            ElseIf (Mid(Trim(PAN), 4, 1) = "J") Then
                strreturn = "09"

            ElseIf Mid(Trim(PAN), 4, 1) = "G" Or Mid(Trim(PAN), 4, 1) = "T" Or Mid(Trim(PAN), 4, 1) = "L" Then
                strreturn = "10"

            ElseIf (PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID") Then
                strreturn = "10"

            ElseIf Mid(Trim(PAN), 4, 1) = "A" Or Mid(Trim(PAN), 4, 1) = "C" Or Mid(Trim(PAN), 4, 1) = "L" Or Mid(Trim(PAN), 4, 1) = "B" Then
                strreturn = "Invalid"
                ' The form name picks the error's sheet label, "Collectee Details" or "Deductee
                ' Details"; both paths also colour the cell red.
                If FormName = "27EQ" Then
                    sheet.Cells(r, c).FillColor = System.Drawing.Color.Red
                    ' r + 1 turns the zero-based row index into the row number shown to the user.
                    AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Collectee Code,Please check Collectee Code-" & Environment.NewLine & "AOP consisting of only company - 04, " & Environment.NewLine & "AOP consisting of one company - 05", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                Else
                    sheet.Cells(r, c).FillColor = System.Drawing.Color.Red
                    AddErrorInList("Deductee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Collectee Code,Please check Collectee Code-" & Environment.NewLine & "AOP consisting of only company - 04, " & Environment.NewLine & "AOP consisting of one company - 05", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                End If
            End If
        End If
        ' Callers must handle three kinds of result: a code, "Invalid", or an empty string.
        Return strreturn
    End Function

    ''' <summary>
    ''' Accepts only 1 or 2 in cell (r, c); any other value, including text that converts to another
    ''' number, is marked red.
    ''' </summary>
    Private Sub CheckDeducteeCode(ByVal r As Double, ByVal c As Double)
        Dim dblDeducteeCode As Double
        dblDeducteeCode = UtilityFunction.DBNullTodouble(sheet.Cells(r, c).DisplayText)
        ' Both forms use the same rule; they differ only in the sheet label and message recorded.
        If FormName = "27EQ" Then
            If dblDeducteeCode <> 1 AndAlso dblDeducteeCode <> 2 Then
                sheet.Cells(r, c).FillColor = System.Drawing.Color.Red
                AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Collectee Code.", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                Exit Sub
            End If
        Else
            If dblDeducteeCode <> 1 AndAlso dblDeducteeCode <> 2 Then
                sheet.Cells(r, c).FillColor = System.Drawing.Color.Red
                ' The error is recorded under the strSheetname field rather than a fixed label.
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Deductee Code.", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Validates a section code in the challan sheet, not in the deductee sheet used by the other
    ''' checks.
    ''' </summary>
    Private Sub CheckCollectionCode(ByVal r As Double, ByVal c As Double)
        ' With Resume Next, a statement that fails is skipped and execution goes on with the next
        ' one, so this method never throws.
        On Error Resume Next
        CurrentVal = UCase(UtilityFunction.DBNullToStr(sheetChallan.Cells(r, c).DisplayText))
        ' Accepts exactly the single letters A through R, after trimming and ignoring case. For
        ' example, " q " passes, while "S" or "AB" fails.
        If UCase(Trim(CurrentVal)) = "A" Or UCase(Trim(CurrentVal)) = "B" Or UCase(Trim(CurrentVal)) = "C" _
            Or UCase(Trim(CurrentVal)) = "D" Or UCase(Trim(CurrentVal)) = "E" Or UCase(Trim(CurrentVal)) = "F" _
            Or UCase(Trim(CurrentVal)) = "G" Or UCase(Trim(CurrentVal)) = "H" Or UCase(Trim(CurrentVal)) = "I" _
            Or UCase(Trim(CurrentVal)) = "J" Or UCase(Trim(CurrentVal)) = "K" Or UCase(Trim(CurrentVal)) = "N" _
            Or UCase(Trim(CurrentVal)) = "M" Or UCase(Trim(CurrentVal)) = "L" Or UCase(Trim(CurrentVal)) = "P" _
            Or UCase(Trim(CurrentVal)) = "O" Or UCase(Trim(CurrentVal)) = "Q" Or UCase(Trim(CurrentVal)) = "R" Then
            Exit Sub
        Else
            ' A failing code is coloured red and recorded under "Challan Detail", with r + 1 as
            ' the row number shown to the user.
            sheetChallan.Cells(r, c).FillColor = System.Drawing.Color.Red
            AddErrorInList("Challan Detail", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString, "Invalid Section code.", sheetChallan.Cells(r, c).GetReferenceA1().ToString(), "0")
            Exit Sub
        End If
    End Sub

End Class
