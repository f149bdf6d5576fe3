' Validates PAN-related and code cells on the deductee, salary and challan worksheets, painting
' bad cells red and recording each problem through AddErrorInList with the one-based row number (r
' + 1) and the cell's A1 reference. The methods read the shared sheet objects sheet, SheetSalary
' and sheetChallan and the form-level settings FormName, AccYear and strSheetname.
' CheckHigherRatePan and CheckCollectionCode leave their normalized cell text in the shared
' CurrentVal. CheckPartyStatus returns a two-digit party code worked out from a PAN and the
' declared code, so callers can compare or store it.
Imports System.Drawing
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils.Commands
Imports DevExpress.XtraSpreadsheet.Commands

Partial Public Class Frm_ExcelUtility
    Inherits Form

    ''' <summary>
    ''' Column 3 of the same row holds the party code, which decides whether the PAN reference in
    ''' column c is needed. The error text passed to AddErrorInList uses the cell's raw Value, while
    ''' the checks use its upper-cased DisplayText.
    ''' </summary>
    Sub CheckPanRefSalary(r As Double, c As Double)
        Dim PAN As String
        Dim PartyCode As String

        PAN = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText))
        PartyCode = UCase(DBNullToStr(sheet.Cells(r, 3).DisplayText))


        Try
            ' With a placeholder party code, a PAN reference is required and may be at most 10
            ' characters. An empty value and an 11-character value such as "ABCDE12345X" are both
            ' flagged.
            If PartyCode = "PANNOTAVBL" Or PartyCode = "PANINVALID" Or PartyCode = "PANAPPLIED" Then
                If PAN = "" Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString, "Invalid PAN Ref", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If
                If Microsoft.VisualBasic.Len(PAN) > 10 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString, "Invalid PAN Ref", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If
            Else
                ' For any other party code a PAN reference is not expected, so whatever is in the
                ' cell is cleared.
                If PAN <> "" Then
                    sheet.Cells(r, c).Value = ""

                End If
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The flag is written to column 62 when AccYear is 2018 or later, and to column 29 otherwise.
    ''' The cell text goes through xplace for " " and for "-" and is then upper-cased before it is
    ''' tested.
    ''' </summary>
    Sub CheckHigherRatePan(r As Double, c As Double)
        CurrentVal = xplace(DBNullToStr(SheetSalary.Cells(r, c).DisplayText), " ", Trim(""))
        CurrentVal = xplace(Trim(CurrentVal), "-", Trim(""))

        CurrentVal = UCase(CurrentVal)
        ' A blank PAN is replaced with "PANNOTAVBL" and flagged "Y", and no error is raised.
        If Microsoft.VisualBasic.Len(CurrentVal) = 0 Then

            SheetSalary.Cells(r, c).SetValue("PANNOTAVBL")
            If AccYear >= 2018 Then
                SheetSalary.Cells(r, 62).SetValue("Y")
            Else
                SheetSalary.Cells(r, 29).SetValue("Y")
            End If

        ElseIf Microsoft.VisualBasic.Len(CurrentVal) <> 10 Then
            AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString, "Invalid PAN", SheetSalary.Cells(r, c).GetReferenceA1.ToString, "0")
            If AccYear >= 2018 Then
                SheetSalary.Cells(r, 62).SetValue("Y")
            Else
                SheetSalary.Cells(r, 29).SetValue("Y")
            End If
        ElseIf CurrentVal = "PANNOTAVBL" Or CurrentVal = "PANINVALID" Or CurrentVal = "PANAPPLIED" Then
            If AccYear >= 2018 Then
                SheetSalary.Cells(r, 62).SetValue("Y")
            Else
                SheetSalary.Cells(r, 29).SetValue("Y")
            End If
        Else
            ' Only a 10-character value that is not a placeholder gets "N".
            If AccYear >= 2018 Then
                SheetSalary.Cells(r, 62).SetValue("N")
            Else
                SheetSalary.Cells(r, 29).SetValue("N")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the declared code in cell (r, c) against the 4th character of the trimmed PAN. If the
    ''' first chain matches, lastDigit becomes True and that code is returned. If nothing matches,
    ''' the fallback chain derives the code from the 4th character alone. For example, declared 4
    ''' with 4th character "P" fails the first chain, and the fallback returns "02". An empty string
    ''' is returned when no branch matches at all, for example when the 4th character is "X".
    ''' </summary>
    Private Function CheckPartyStatus(r As Double, c As Double, PAN As String) As String

        Dim PartyCode As Double
        Dim lastDigit As Boolean = False
        Dim RetPartyCode As String = ""

        PartyCode = DBNullTodouble(sheet.Cells(r, c).DisplayText)
        ' A placeholder PAN has no meaningful 4th character, so it maps straight to "10" whatever
        ' the declared code is.
        If PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID" Then
            RetPartyCode = "10"
            lastDigit = True


        Else
            If PartyCode = 2 And (Mid(Trim(PAN), 4, 1) = "P") Then
                RetPartyCode = "02"
                lastDigit = True
            ElseIf PartyCode = 3 And (Mid(Trim(PAN), 4, 1) = "H") Then
                RetPartyCode = "03"
                lastDigit = True
            ElseIf PartyCode = 10 And (Mid(Trim(PAN), 4, 1) = "L") Then
                RetPartyCode = "10"
                lastDigit = True
            ElseIf PartyCode = 4 And (((Mid(Trim(PAN), 4, 1) = "A") Or (Mid(Trim(PAN), 4, 1) = "C") Or (Mid(Trim(PAN), 4, 1) = "L") Or (Mid(Trim(PAN), 4, 1) = "B")) Or (Mid(Trim(PAN), 4, 1) = "T")) Then
                lastDigit = True
                RetPartyCode = "04"
            ElseIf PartyCode = 5 And (Mid(Trim(PAN), 4, 1) = "A") Then
                RetPartyCode = "05"
                lastDigit = True
            ElseIf PartyCode = 6 And (Mid(Trim(PAN), 4, 1) = "C") Then
                RetPartyCode = "06"
                lastDigit = True
            ElseIf PartyCode = 1 And (Mid(Trim(PAN), 4, 1) = "C") Then
                RetPartyCode = "01"
                lastDigit = True
            ElseIf PartyCode = 7 And (Mid(Trim(PAN), 4, 1) = "F") Then
                RetPartyCode = "07"
                lastDigit = True
            ElseIf PartyCode = 8 And ((Mid(Trim(PAN), 4, 1) = "A") Or (Mid(Trim(PAN), 4, 1) = "B")) Then
                RetPartyCode = "08"
                lastDigit = True
            ElseIf PartyCode = 9 And (Mid(Trim(PAN), 4, 1) = "J") Then
                RetPartyCode = "09"
                lastDigit = True
            ElseIf PartyCode = 10 And ((Mid(Trim(PAN), 4, 1) = "G") Or (Mid(Trim(PAN), 4, 1) = "T") Or (Mid(Trim(PAN), 4, 1) = "L")) Then
                RetPartyCode = "10"
                lastDigit = True
            ElseIf (PartyCode = 10) And ((PAN = "PANNOTAVBL") Or (PAN = "PANAPPLIED") Or (PAN = "PANINVALID")) Then
                RetPartyCode = "10"
                lastDigit = True

            End If

            ' The fallback ignores the declared code. "C" maps to "01" even when the declared code
            ' was 6.
            If lastDigit = False Then
                If Mid(Trim(PAN), 4, 1) = "P" Then
                    RetPartyCode = "02"
                ElseIf Mid(Trim(PAN), 4, 1) = "H" Then
                    RetPartyCode = "03"
                ElseIf Mid(Trim(PAN), 4, 1) = "L" Then
                    RetPartyCode = "10"
                ElseIf Mid(Trim(PAN), 4, 1) = "C" Then
                    RetPartyCode = "01"
                ElseIf Mid(Trim(PAN), 4, 1) = "F" Then
                    RetPartyCode = "07"
                ElseIf Mid(Trim(PAN), 4, 1) = "B" Then
                    RetPartyCode = "08"
                ElseIf Mid(Trim(PAN), 4, 1) = "J" Then
                    RetPartyCode = "09"
                ElseIf ((Mid(Trim(PAN), 4, 1) = "G") Or (Mid(Trim(PAN), 4, 1) = "T") Or (Mid(Trim(PAN), 4, 1) = "L")) Then
                    RetPartyCode = "10"
                ElseIf (PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID") Then
                    RetPartyCode = "10"
                ElseIf ((Mid(Trim(PAN), 4, 1) = "A") Or (Mid(Trim(PAN), 4, 1) = "C") Or (Mid(Trim(PAN), 4, 1) = "L") Or (Mid(Trim(PAN), 4, 1) = "B")) Then
                    RetPartyCode = "Invalid"

                    ' Form 27EQ reports under "Collectee Details" and all other forms report under
                    ' "Deductee Details". The message text is the same for both.
                    If FormName = "27EQ" Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Collectee Code,Please check Collectee Code-" & Environment.NewLine & "AOP consisting of only company - 04, " & Environment.NewLine & "AOP consisting of one company - 05", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                    Else
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList("Deductee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Collectee Code,Please check Collectee Code-" & Environment.NewLine & "AOP consisting of only company - 04, " & Environment.NewLine & "AOP consisting of one company - 05", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                    End If

                End If
            End If

        End If

        Return RetPartyCode
    End Function
    ''' <summary>
    ''' Only the values 1 and 2 are accepted. Form 27EQ reports under "Collectee Details" and other
    ''' forms report under the current strSheetname.
    ''' </summary>
    Private Sub CheckDeducteeCode(r As Double, c As Double)

        Dim PartyCode As Double
        PartyCode = DBNullTodouble(sheet.Cells(r, c).DisplayText)

        If FormName = "27EQ" Then
            If PartyCode <> 1 AndAlso PartyCode <> 2 Then
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList("Collectee Details", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Collectee Code.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
            End If
        Else
            If PartyCode <> 1 AndAlso PartyCode <> 2 Then
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Deductee Code.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
            End If

        End If

    End Sub
    ''' <summary>
    ''' On Error Resume Next makes any runtime error continue with the next statement instead of
    ''' stopping the check.
    ''' </summary>
    Private Sub CheckCollectionCode(r As Double, c As Double)

        On Error Resume Next

        CurrentVal = UCase(DBNullToStr(sheetChallan.Cells(r, c).DisplayText))
        ' A value is accepted only when, after trimming and upper-casing, it is a single letter
        ' from A to R. So " b " passes, while "S" or "AB" is painted red and reported.
        If UCase(Trim(CurrentVal)) = "A" Or UCase(Trim(CurrentVal)) = "B" Or UCase(Trim(CurrentVal)) = "C" Or UCase(Trim(CurrentVal)) = "D" Or UCase(Trim(CurrentVal)) = "E" Or UCase(Trim(CurrentVal)) = "F" Or UCase(Trim(CurrentVal)) = "G" Or UCase(Trim(CurrentVal)) = "H" Or UCase(Trim(CurrentVal)) = "I" Or UCase(Trim(CurrentVal)) = "J" Or UCase(Trim(CurrentVal)) = "K" Or UCase(Trim(CurrentVal)) = "N" Or UCase(Trim(CurrentVal)) = "M" Or UCase(Trim(CurrentVal)) = "L" Or UCase(Trim(CurrentVal)) = "P" Or UCase(Trim(CurrentVal)) = "O" Or UCase(Trim(CurrentVal)) = "Q" Or UCase(Trim(CurrentVal)) = "R" Then

        Else
            sheetChallan.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Challan Detail", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString, "Invalid Section code.", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
        End If
        Exit Sub
    End Sub


End Class
