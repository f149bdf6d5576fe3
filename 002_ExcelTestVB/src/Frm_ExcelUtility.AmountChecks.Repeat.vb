' Checks amount and rate cells in the form's spreadsheet grids: the deductee sheet, the salary
' sheet and the 194P salary sheet. Failing cells are painted red, and some checks also add a row
' to the LVErrorList list view through AddErrorInList. Each check first copies the cell's text
' into the shared CurrentVal field, so every call overwrites what the previous call left there.
' The formula prompts use the DeducteeFormula and SalaryFormula flags. Once a flag is True, later
' formula cells on that sheet still go red and are logged, but no message box appears again.
Imports unvell.ReoGrid.IO
Imports System.Security.Cryptography
Imports unvell.ReoGrid
Imports unvell.ReoGrid.IO.OpenXML.Schema
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Globalization.CultureInfo
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Services
Imports DevExpress.XtraSpreadsheet.Utils.OfficeImageReaders.OfficeArt
Imports BrasatiaDownload
Imports unvell.ReoGrid.Graphics
Imports System.Xml.Serialization
Imports ExtExpress
Imports System.Drawing
Imports System.Web.Services
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Partial Public Class Frm_ExcelUtility
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs up to three checks on one deductee cell, in this order: a comma test, a formula test
    ''' and a numeric test. The comma and formula tests log an error and then carry on, so a single
    ''' cell can add more than one row to the error list. ifValueIsZero is called before CurrentVal
    ''' is read, so the rest of the method sees the cell as that call leaves it.
    ''' </summary>
    Public Sub CheckAmount(r As Double, c As Double)
        ifValueIsZero(r, c)
        CurrentVal = sheet.Cells(r, c).DisplayText
        Dim Currentformula = sheet.Cells(r, c).Formula.ToString()
        ' InStr returns a 1-based position, or 0 when there is no match, so any comma (as in
        ' "1,000") triggers this entry.
        If InStr(CurrentVal, ",") > 0 Then
            sheet.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(),
                                 "Invalid Amount , Comma is not allowed", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
        End If
        If Currentformula <> "" Then
            If Strings.Left(Currentformula, 1) = "=" And Not DeducteeFormula Then
                If MessageBox.Show("Formula is not allowed in Salary Details - Row No:" & r + 1 & ",Column no : " & c + 1 & ", Employee name: " & Trim(SheetSalary.Cells(r, 3).DisplayText) & " , PAN No : " & Trim(SheetSalary.Cells(r, 1).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = 7 Then
                    DeducteeFormula = False
                End If
                DeducteeFormula = True
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(),
                               "Invalid Amount , Formula is not allowed", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            Else
                ' This runs for every other non-empty formula, when the prompt above was not shown.
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(),
                               "Invalid Amount , Formula is not allowed", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        End If
        ' Empty text is painted red but not logged. Non-numeric text is logged and ends the
        ' method. A negative value such as "-5", which Val turns into -5, is only painted red and
        ' is not logged.
        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(),
                               "Invalid Amount ", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
                Exit Sub
            End If
            If Val(CurrentVal) < 0 Then sheet.Cells(r, c).FillColor = Color.Red
        Else
            sheet.Cells(r, c).FillColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Follows the same order of checks as CheckAmount, but on SheetSalary, with entries logged
    ''' under "SalaryDetailsNew". The display text goes through DBNullToStr before the checks.
    ''' Unlike CheckAmount, negative values are also added to the error list.
    ''' </summary>
    Public Sub CheckAmountSalary(r As Double, c As Double)
        ifValueIsZeroSalary(r, c)
        CurrentVal = DBNullToStr(SheetSalary.Cells(r, c).DisplayText)
        Dim Currentformula = SheetSalary.Cells(r, c).Formula.ToString()
        If InStr(CurrentVal, ",") > 0 Then
            SheetSalary.Cells(r, c).FillColor = Color.Red
            AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString(),
                                 "Invalid Salary Amount , Comma is not allowed", SheetSalary.Cells(r, c).GetReferenceA1().ToString(), "0")
        End If
        If Currentformula <> "" Then
            ' SalaryFormula limits this prompt to the first "=" formula in the same way that
            ' DeducteeFormula does for the deductee sheet.
            If Strings.Left(Currentformula, 1) = "=" And Not SalaryFormula Then
                If MessageBox.Show("Formula is not allowed in Salary Details - Row No:" & r + 1 & ",Column no : " & c + 1 & ", Employee name: " & Trim(SheetSalary.Cells(r, 3).DisplayText) & " , PAN No : " & Trim(SheetSalary.Cells(r, 1).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = 7 Then
                    SalaryFormula = False
                End If
                SalaryFormula = True
                SheetSalary.Cells(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString(),
                               "Invalid Salary Amount , Formula is not allowed", SheetSalary.Cells(r, c).GetReferenceA1().ToString(), "0")
            Else
                SheetSalary.Cells(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString(),
                               "Invalid Salary Amount , Formula is not allowed", SheetSalary.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        End If
        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then
                SheetSalary.Cells(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString(),
                               "Invalid Salary Amount", SheetSalary.Cells(r, c).GetReferenceA1().ToString(), "0")
                Exit Sub
            End If
            ' A value such as "-250" is logged here, while CheckAmount only paints it red.
            If Val(CurrentVal) < 0 Then
                SheetSalary.Cells(r, c).FillColor = Color.Red
                AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString(),
                               "Invalid Salary Amount", SheetSalary.Cells(r, c).GetReferenceA1().ToString(), "0")
            End If
        Else
            SheetSalary.Cells(r, c).FillColor = Color.Red
        End If
    End Sub


    ''' <summary>
    ''' A lighter check for the 194P salary sheet. It has no comma or formula test and adds nothing
    ''' to the error list: empty, non-numeric and negative values are only painted red.
    ''' </summary>
    Public Sub CheckAmountSalary_194P(r As Double, c As Double)
        CurrentVal = DBNullToStr(SheetSalary194P.Cells(r, c).DisplayText)

        If Len(CurrentVal) > 0 Then
            If Not IsNumeric(CurrentVal) Then
                SheetSalary194P.Cells(r, c).FillColor = Color.Red
                Exit Sub
            End If
            ' Only numeric text reaches here, and Val turns it into the number for the negative
            ' check below.
            CurrentVal = Val(CurrentVal)
            If Val(CurrentVal) < 0 Then SheetSalary194P.Cells(r, c).FillColor = Color.Red
        Else
            SheetSalary194P.Cells(r, c).FillColor = Color.Red
        End If
    End Sub


    ''' <summary>
    ''' Reads the value from the CellValue array passed in rather than from the grid, so the grid
    ''' itself only receives the red fill. Column indexes are shifted by NewSectionColno; for
    ''' example, with NewSectionColno = 2 the value comes from CellValue(10) and the date from
    ''' CellValue(8).
    ''' </summary>
    Public Sub CheckRateAmount26Q(r As Double, c As Double, CellValue As String())
        CurrentVal = CellValue(8 + NewSectionColno)
        ' The section code is compared after UCase, so "194-ia" is treated the same as "194-IA".
        If UCase(CellValue(0)) = "194-IA" Then
            If Val(AccYear) >= 2013 Then
                ' Val returns 0 for non-numeric text, so in this branch only numbers above 1 are
                ' flagged. For example, "2" goes red while "0.75" and "abc" pass.
                If Val(CurrentVal) > 1 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    Exit Sub
                End If
            End If
        ElseIf UCase(CellValue(0)) = "194N" Then
            If IsDate(Trim(CellValue(6 + NewSectionColno))) AndAlso CDate(Trim(CellValue(6 + NewSectionColno))) >= CDate("01/09/2019") Then
            End If
        Else
            ' For any other section, a blank value passes. Non-numeric text is painted red and the
            ' method exits, and a negative number is painted red.
            If Len(CurrentVal) > 0 Then
                If Not IsNumeric(CurrentVal) Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    Exit Sub
                End If
                CurrentVal = Val(CurrentVal)
                If Val(CurrentVal) < 0 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Applies the same section rules as CheckRateAmount26Q, but takes the section code from grid
    ''' column 0 and the value from the cell's Value (not its display text), run through
    ''' DBNullToStr.
    ''' </summary>
    Public Sub CheckRateAmount(r As Double, c As Double)
        CurrentVal = DBNullToStr(sheet.Cells(r, c).Value)
        If UCase(sheet.Cells(r, 0).DisplayText) = "194-IA" Then
            If Val(AccYear) >= 2013 Then
                If Val(CurrentVal) > 1 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    Exit Sub
                End If
            End If
        ElseIf UCase(sheet.Cells(r, 0).DisplayText) = "194N" Then
            ' Returns early for a 194N row whose column 6+NewSectionColno holds a date on or after
            ' the one that CDate parses from "01/09/2019".
            If IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText)) AndAlso CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString())) >= CDate("01/09/2019") Then
                Exit Sub
            End If
        Else
            If Len(CurrentVal) > 0 Then
                If Not IsNumeric(CurrentVal) Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    Exit Sub
                End If
                CurrentVal = Val(CurrentVal)
                If Val(CurrentVal) < 0 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paints the cell red when its value is greater than the value in column 5 of the same row. On
    ''' Error Resume Next stops any error raised while reading the cells from leaving this method.
    ''' </summary>
    Private Sub checkDedAmtValidation(r As Double, c As Double)
        On Error Resume Next
        If DBNullTodouble(sheet.Cells(r, c).Value) > DBNullTodouble(sheet.Cells(r, 5).Value) Then
            sheet.Cells(r, c).FillColor = Color.Red
        End If
    End Sub
    Private Sub checkDedAmtPaymentValidation(r As Double, c As Double)
        On Error Resume Next
        ' Both comparisons are always evaluated, because VB's And does not short-circuit. For
        ' example, if column 12 holds 500 and this cell holds 0, the cell goes red and is logged.
        If DBNullTodouble(sheet.Cells(r, 12).Value) > 0 And DBNullTodouble(sheet.Cells(r, c).Value) = 0 Then
            sheet.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(),
                               "Invalid Gross Amount on which tax deducted", sheet.Cells(r, c).GetReferenceA1().ToString(), "0")
        End If
    End Sub
    ''' <summary>
    ''' Status is True when the numeric value of the cell's text appears among ChallanNoList's
    ''' values. A row whose amount column evaluates to 0 always counts as available. The amount is
    ''' read from column 10 for 24Q, column 16+NewSectionColno for 27EQ and column
    ''' 13+NewSectionColno for any other form. For example, a 26Q row with 0 in column 13 returns
    ''' True even when its challan number is not in the list.
    ''' </summary>
    Private Function IsChallanNoAvailable(r As Double, c As Double) As Boolean
        Dim Status As Boolean = False
        If ChallanNoList.ContainsValue(Val(sheet.Cells(r, c).DisplayText)) Then Status = True    'Match found

        If FormName = "24Q" Then
            If Val(sheet.Cells(r, 10).Value.ToString()) = 0 Then
                IsChallanNoAvailable = True
            Else
                IsChallanNoAvailable = Status
            End If
        ElseIf FormName = "27EQ" Then
            If Val(sheet.Cells(r, 16 + NewSectionColno).Value.ToString()) = 0 Then
                IsChallanNoAvailable = True
            Else
                IsChallanNoAvailable = Status
            End If
        Else
            If Val(sheet.Cells(r, 13 + NewSectionColno).Value.ToString()) = 0 Then
                IsChallanNoAvailable = True
            Else
                IsChallanNoAvailable = Status
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds one row to LVErrorList. Its serial number is the current item count plus one, so
    ''' numbering goes 1, 2, 3 and so on as long as no items are removed. The sub-items follow this
    ''' order: sheet name, row, cell text, message, A1 reference, and the last argument. Callers in
    ''' this class pass r + 1 as the row, so the list shows 1-based row numbers.
    ''' </summary>
    Private Sub AddErrorInList(Sheetname As String, RowNo As Integer, SerialSection As String,
                               Errorname As String, CellRange As String, SubItemIndexOrControl As String)
        Dim Itm As ListViewItem
        Dim ItmNo As Integer = LVErrorList.Items.Count + 1

        Itm = LVErrorList.Items.Add(ItmNo.ToString())
        Itm.SubItems.Add(Sheetname)
        Itm.SubItems.Add(RowNo.ToString())
        Itm.SubItems.Add(SerialSection)
        Itm.SubItems.Add(Errorname)
        Itm.SubItems.Add(CellRange)
        Itm.SubItems.Add(SubItemIndexOrControl)
    End Sub

End Class
