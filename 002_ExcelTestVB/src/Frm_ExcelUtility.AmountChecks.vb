Imports System.Data.OleDb
Imports DevExpress.Spreadsheet
Imports System.Collections.Generic
Imports System.Drawing

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks one amount cell on the deductee sheet and marks it red for a comma, a formula, a
    ''' non-numeric value, a negative value or an empty cell. Comma, formula and non-numeric cases
    ''' also add a row to the error list, while negative and empty cells are only coloured. Example:
    ''' "abc" is coloured, listed as "Invalid Amount" and the method exits; "-50" passes IsNumeric,
    ''' Val gives -50, so it is only coloured.
    ''' </summary>
    Public Sub CheckAmount(r As Double, c As Double)
        ifValueIsZero(r, c)

        ' CurrentVal is a form-level field that the other check methods also overwrite, so it
        ' holds only the value of the most recent cell checked.
        CurrentVal = sheet.Cells.Item(r, c).DisplayText
        Dim str As String = sheet.Cells.Item(r, c).Formula.ToString
        If InStr(CurrentVal, ",") > 0 Then
            sheet.Cells.Item(r, c).FillColor = Color.Red
            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Amount , Comma is not allowed", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
        End If
        If Not str = "" Then
            If Microsoft.VisualBasic.Left(str, 1) = "=" And Not DeducteeFormula Then 'for 26Q done Twice that's why I call Global variable to stop showing message box 
                Dim dl As DialogResult
                ' For 24Q, the employee name and PAN in the message come from columns 3 and 1 of
                ' SheetSalary; for other forms they come from the same columns of sheet.
                If FormName = "24Q" Then
                    dl = MessageBox.Show("Formula is not allowed in Salary Details - Row No:" & r + 1 & ",Column no : " & c + 1 & ", Employee name: " & Trim(SheetSalary.Cells(r, 3).DisplayText) & " , PAN No : " & Trim(SheetSalary.Cells(r, 1).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    dl = MessageBox.Show("Formula is not allowed in Salary Details - Row No:" & r + 1 & ",Column no : " & c + 1 & ", Employee name: " & Trim(sheet.Cells(r, 3).DisplayText) & " , PAN No : " & Trim(sheet.Cells(r, 1).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If

                DeducteeFormula = True
                sheet.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Amount , Formula is not allowed", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

            ElseIf Microsoft.VisualBasic.Left(str, 1) = "=" Then
                ' This runs for every later formula cell, after the message box was shown once.
                sheet.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Amount , Formula is not allowed", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
            End If
        End If


        ' An empty display text is coloured red in the Else branch but gets no error-list entry.
        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then
                sheet.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Amount ", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                Exit Sub
            End If

            If Val(CurrentVal) < 0 Then
                sheet.Cells.Item(r, c).FillColor = Color.Red


            End If

        Else
            sheet.Cells.Item(r, c).FillColor = Color.Red

        End If
    End Sub
    ''' <summary>
    ''' Does the same checks as CheckAmount on SheetSalary, and records them under
    ''' "SalaryDetailsNew". Unlike CheckAmount, a negative value is also added to the error list.
    ''' Example: "-10" is numeric, Val gives -10, so the cell is coloured and listed as "Invalid
    ''' Salary Amount".
    ''' </summary>
    Public Sub CheckAmountSalary(r As Double, c As Double)
        ifValueIsZeroSalary(r, c)
        CurrentVal = DBNullToStr(SheetSalary.Cells.Item(r, c).DisplayText)
        Dim str As String = SheetSalary.Cells.Item(r, c).Formula.ToString
        If InStr(CurrentVal, ",") > 0 Then
            SheetSalary.Cells.Item(r, c).FillColor = Color.Red
            AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells.Item(r, c).DisplayText.ToString, "Invalid Salary Amount , Comma is not allowed", SheetSalary.Cells.Item(r, c).GetReferenceA1.ToString, "0")
        End If
        If Not str = "" Then
            ' SalaryFormula works like DeducteeFormula: after the first message box it stays True,
            ' so later salary formula cells are only coloured and listed.
            If Microsoft.VisualBasic.Left(str, 1) = "=" And Not SalaryFormula Then 'for 26Q done Twice that's why I call Global variable to stop showing message box 
                If MessageBox.Show("Formula is not allowed in Salary Details - Row No:" & r + 1 & ",Column no : " & c + 1 & ", Employee name: " & Trim(SheetSalary.Cells(r, 3).DisplayText) & " , PAN No : " & Trim(SheetSalary.Cells(r, 1).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                    SalaryFormula = False
                End If
                SalaryFormula = True
                SheetSalary.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells.Item(r, c).DisplayText.ToString, "Invalid Salary Amount , Formula is not allowed", SheetSalary.Cells.Item(r, c).GetReferenceA1.ToString, "0")

            ElseIf Microsoft.VisualBasic.Left(str, 1) = "=" Then
                SheetSalary.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells.Item(r, c).DisplayText.ToString, "Invalid Salary Amount , Formula is not allowed", SheetSalary.Cells.Item(r, c).GetReferenceA1.ToString, "0")
            End If
        End If


        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then
                SheetSalary.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells.Item(r, c).DisplayText.ToString, "Invalid Salary Amount", SheetSalary.Cells.Item(r, c).GetReferenceA1.ToString, "0")
                Exit Sub
            End If

            If Val(CurrentVal) < 0 Then
                SheetSalary.Cells.Item(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells.Item(r, c).DisplayText.ToString, "Invalid Salary Amount", SheetSalary.Cells.Item(r, c).GetReferenceA1.ToString, "0")

            End If
        Else
            SheetSalary.Cells.Item(r, c).FillColor = Color.Red

        End If
    End Sub
    ''' <summary>
    ''' Checks a 194P salary amount cell and only colours it; it adds nothing to the error list.
    ''' Empty cells are coloured red.
    ''' </summary>
    Public Sub CheckAmountSalary_194P(r As Double, c As Double)
        CurrentVal = DBNullToStr(SheetSalary194P.Cells.Item(r, c).DisplayText)

        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then
                SheetSalary194P.Cells.Item(r, c).FillColor = Color.Red
                Exit Sub
            End If
            ' Val keeps only the numeric value of the text before the negative check runs.
            CurrentVal = Val(CurrentVal)

            If Val(CurrentVal) < 0 Then
                SheetSalary194P.Cells.Item(r, c).FillColor = Color.Red
            End If
        Else
            SheetSalary194P.Cells.Item(r, c).FillColor = Color.Red

        End If
    End Sub

    ''' <summary>
    ''' Reads the row from the CellValue array instead of the sheet. Index 0 holds the section, and
    ''' the rate sits at 8 + NewSectionColno. Colouring still goes to sheet at (r, c), so the caller
    ''' must pass the cell that matches the array entry.
    ''' </summary>
    Public Sub CheckRateAmount26Q(r As Double, c As Double, CellValue() As String)
        CurrentVal = CellValue(8 + NewSectionColno)
        ' For 194-IA, when Val(AccYear) is 2013 or more, a rate above 1 is coloured. Example: a
        ' rate of 2 is red; a rate of 1 is not.
        If UCase(CellValue(0)) = "194-IA" Then
            If Val(AccYear) >= 2013 Then
                If Val(CurrentVal) > 1 Then
                    sheet.Cells.Item(r, c).FillColor = Color.Red
                    Exit Sub
                End If
            End If
        ElseIf UCase(CellValue(0)) = "194N" Then
            ' Section 194N leaves the method here, so no rate check runs for it.
            Return

        Else

            ' Unlike the amount checks, an empty rate is not coloured here.
            If Len(CurrentVal) > 0 Then
                If Not IsNumeric(CurrentVal) Then
                    sheet.Cells.Item(r, c).FillColor = Color.Red
                    Exit Sub
                End If
                CurrentVal = Val(CurrentVal)

                If Val(CurrentVal) < 0 Then
                    sheet.Cells.Item(r, c).FillColor = Color.Red
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same rate checks as CheckRateAmount26Q, but reads directly from sheet. The section
    ''' comes from column 0, and the rate comes from the cell's Value rather than its display text.
    ''' </summary>
    Public Sub CheckRateAmount(r As Double, c As Double)
        CurrentVal = DBNullToStr(sheet.Cells.Item(r, c).Value)
        If UCase(sheet.Cells.Item(r, 0).DisplayText) = "194-IA" Then
            If Not Val(AccYear) < 2013 Then
                If Val(CurrentVal) > 1 Then
                    sheet.Cells.Item(r, c).FillColor = Color.Red
                    Exit Sub
                End If
            End If

        ElseIf UCase(sheet.Cells.Item(r, 0).DisplayText) = "194N" Then
            Return
        Else

            If Len(CurrentVal) > 0 Then
                If Not IsNumeric(CurrentVal) Then
                    sheet.Cells.Item(r, c).FillColor = Color.Red
                    Exit Sub
                End If
                CurrentVal = Val(CurrentVal)

                If Val(CurrentVal) < 0 Then
                    sheet.Cells.Item(r, c).FillColor = Color.Red
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Colours the cell red when its numeric value is greater than the value in column 5 of the
    ''' same row. On Error Resume Next makes any conversion or access error skip the check without a
    ''' message.
    ''' </summary>
    Private Sub checkDedAmtValidation(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If DBNullTodouble(sheet.Cells.Item(r, c).Value) > DBNullTodouble(sheet.Cells.Item(r, 5).Value) Then
            sheet.Cells.Item(r, c).FillColor = Color.Red

        End If
    End Sub

    ''' <summary>
    ''' Colours and lists the cell when column 12 of the row holds a positive value but this cell is
    ''' zero or empty. Example: column 12 = 500 and this cell blank gives the error "Invalid Gross
    ''' Amount on which tax deducted".
    ''' </summary>
    Private Sub checkDedAmtPaymentValidation(ByVal r As Double, ByVal c As Double)
        On Error Resume Next
        If DBNullTodouble(sheet.Cells.Item(r, 12).Value) > 0 And DBNullTodouble(sheet.Cells.Item(r, c).Value) = 0 Then
            sheet.Cells.Item(r, c).FillColor = Color.Red
            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Gross Amount on which tax deducted", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

        End If
    End Sub
    ''' <summary>
    ''' Returns True when the row needs no challan match, or when the number in the cell is one of
    ''' the values in ChallanNoList. Only the values are searched, not the keys. Which column
    ''' decides "no match needed" depends on FormName: column 10 for 24Q, 16 + NewSectionColno for
    ''' 27EQ, and 13 + NewSectionColno for any other form. Example: if that column is 0 the result
    ''' is True even when the challan number is absent.
    ''' </summary>
    Private Function IsChallanNoAvailable(r As Double, c As Double) As Boolean
        Dim Isavail As Boolean = False
        If ChallanNoList.ContainsValue(Val(sheet.Cells.Item(r, c).DisplayText)) = True Then
            Isavail = True

        End If
        If FormName = "24Q" Then
            If Val(sheet.Cells.Item(r, 10).Value.ToString) = 0 Then
                Return True
            Else
                Return Isavail
            End If
        ElseIf FormName = "27EQ" Then
            If Val(sheet.Cells.Item(r, 16 + NewSectionColno).Value.ToString) = 0 Then
                Return True
            Else
                Return Isavail
            End If

        Else
            If Val(sheet.Cells.Item(r, 13 + NewSectionColno).Value.ToString) = 0 Then
                Return True
            Else
                Return Isavail
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends one row to LVErrorList. Its serial number is the current item count plus one, so
    ''' numbers keep rising until the list is cleared. Subitems are added in a fixed order: sheet,
    ''' row, cell text, error, cell address and the last flag, which every caller here passes as
    ''' "0".
    ''' </summary>
    Private Sub AddErrorInList(ByVal Sheetname As String, ByVal RowNo As Integer, ByVal SerialSection As String, ByVal Errorname As String, ByVal CellRange As String, ByVal SubItemIndexOrControl As String)
        Dim SNO As Integer
        SNO = LVErrorList.Items.Count + 1
        With LVErrorList
            Dim lst As ListViewItem
            lst = .Items.Add(SNO.ToString)
            lst.SubItems.Add(Sheetname)
            lst.SubItems.Add(RowNo.ToString)
            lst.SubItems.Add(SerialSection)
            lst.SubItems.Add(Errorname)
            lst.SubItems.Add(CellRange)
            lst.SubItems.Add(SubItemIndexOrControl)

        End With
    End Sub
End Class
