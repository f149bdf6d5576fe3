' Copies each employee row of the "Section 194P Details" worksheet in the form's spreadsheet
' control into a new row of DT_SalarySection194P, mapping each worksheet column to a named
' DataTable column. The method first sets MdlMain.AccYear from the deductor sheet. It then walks
' the 194P sheet from its third row until it meets a row whose serial and category cells are both
' blank, turning amount cells into numbers with Val. The number of rows copied is kept in
' iDeducteeInfo, and the table's changes are accepted only when at least one row was added. Any
' exception is logged and shown in a message box instead of being passed to the caller.
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports System
Imports System.Text
Imports DevExpress.Office.Utils
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet

Imports DevExpress.Export
Imports DevExpress.Printing
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraSpreadsheet.Commands

Imports System.Text.RegularExpressions.Regex



Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils

Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.Office
Imports DevExpress.Data
Imports System.Data.SqlClient
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraSpreadsheet.Utils.Svg
Imports DevExpress.Pdf.Native
Imports System.Windows
Imports Ionic.Zip
Imports Word = Microsoft.Office.Interop.Word
Imports DevExpress.API.Native.Implementation
Imports System.Web.UI.WebControls
Imports DevExpress.DashboardWin.Native
Imports ClosedXML
Imports System.Web.UI
Imports DevExpress.XtraPivotGrid.Data
Imports System.Linq

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works from a fixed column layout: column 0 is the serial, columns 1 to 4 are text fields,
    ''' and columns 5 to 67 are amounts, so inserting or moving a worksheet column shifts every
    ''' mapping below.
    ''' </summary>
    Private Sub FillSalarySection194P_DT()
        ' Runs before any row is built, so every column name assigned below must exist in the
        ' table it sets up; indexing a DataRow by a missing column name throws, and the outer
        ' Catch would report it.
        CreateSalaryDetails194P_table()
        Dim empSb As New StringBuilder

        ' Reset so that after the call this counter holds only the rows read in this run; it also
        ' gates AcceptChanges further down.
        iDeducteeInfo = 0
        Try
            SalaryRows = 0

            ' With fewer than 10 sheets the method returns without a message or log entry, leaving
            ' iDeducteeInfo at 0 and adding no rows.
            If MdlMain.workbook.Sheets.Count < 10 Then
                Exit Sub
            End If

            ' Keeps the first four characters of the displayed text in row 30, column 1 of the
            ' deductor sheet. If that text is shorter than four characters, Substring throws and
            ' the outer Catch handles it.
            MdlMain.AccYear = MdlMain.sheetDeductor.Cells(30, 1).DisplayText.ToString.Substring(0, 4)

            workbook = Me.SpreadsheetControl1.Document
            SheetSalary194P = workbook.Worksheets("Section 194P Details")

            ' BottomRowIndex is the zero-based index of the last row in the used range, and the
            ' For loop below includes that row.
            Dim llastrow_194P As Integer = SheetSalary194P.GetDataRange.BottomRowIndex

            ' Suspends spreadsheet updates while cells are read; the inner Try/Finally makes sure
            ' EndUpdate runs even when a row fails.
            workbook.BeginUpdate()
            Try
            ' Indexes are zero-based, so starting at 2 skips the first two sheet rows. The counter
            ' is a Double but only ever takes whole values.
            For iSal As Double = 2 To llastrow_194P


                ' Reading stops at the first row where both the serial and the category are blank,
                ' so any rows below a gap are ignored. A row with only one of the two filled is
                ' still read.
                If Trim(SheetSalary194P.Cells(iSal, 0).DisplayText.ToString) = "" And Trim(SheetSalary194P.Cells(iSal, 3).DisplayText.ToString) = "" Then
                    Exit For
                End If


                Dim NewRowSal As DataRow = DT_SalarySection194P.NewRow

                ' Val parses only the leading numeric characters: a blank cell gives 0, and "12A"
                ' gives 12. Because DisplayText is the formatted text, a shown value such as
                ' "1,500" yields 1.
                NewRowSal("EmpSerial") = Val(SheetSalary194P.Cells(iSal, 0).DisplayText)


                NewRowSal("EmpPAN") = SheetSalary194P.Cells(iSal, 1).DisplayText.ToString
                NewRowSal("EmpName") = SheetSalary194P.Cells(iSal, 2).DisplayText.ToString


                NewRowSal("EmpCategory") = SheetSalary194P.Cells(iSal, 3).DisplayText.ToString
                NewRowSal("Whether_Opting_Taxtion") = SheetSalary194P.Cells(iSal, 4).DisplayText.ToString


                NewRowSal("GrossPension") = Val(SheetSalary194P.Cells(iSal, 5).DisplayText.ToString)

                NewRowSal("Countofsection16") = Val(SheetSalary194P.Cells(iSal, 6).DisplayText.ToString)

                NewRowSal("Deduction16ia_stddeduction") = Val(SheetSalary194P.Cells(iSal, 7).DisplayText.ToString)
                NewRowSal("Deduction16iii") = Val(SheetSalary194P.Cells(iSal, 8).DisplayText.ToString)
                ' The total is computed here rather than read from the sheet. For example, 50000
                ' in column 7 and 2500 in column 8 store 52500. Column 9 is not read.
                NewRowSal("Total16Deduction") = Val(SheetSalary194P.Cells(iSal, 7).DisplayText.ToString) + Val(SheetSalary194P.Cells(iSal, 8).DisplayText.ToString)

                ' Columns 10 to 12 are copied as shown on the sheet; no total is recalculated from
                ' its parts.
                NewRowSal("TotalIncomeSalary") = Val(SheetSalary194P.Cells(iSal, 10).DisplayText.ToString)

                NewRowSal("Income_from_othersources") = Val(SheetSalary194P.Cells(iSal, 11).DisplayText.ToString)
                NewRowSal("GrossTotalIncome") = Val(SheetSalary194P.Cells(iSal, 12).DisplayText.ToString)

                ' Each deduction from here to column 58 is taken as a run of three columns: the
                ' claimed amount, the qualifying amount and the deductible amount.
                NewRowSal("CountofDeduction80") = Val(SheetSalary194P.Cells(iSal, 13).DisplayText.ToString)

                NewRowSal("Deduction80C") = Val(SheetSalary194P.Cells(iSal, 14).DisplayText.ToString)
                NewRowSal("Qual80C") = Val(SheetSalary194P.Cells(iSal, 15).DisplayText.ToString)
                NewRowSal("Deductible80C") = Val(SheetSalary194P.Cells(iSal, 16).DisplayText.ToString)

                NewRowSal("Deduction80CCC") = Val(SheetSalary194P.Cells(iSal, 17).DisplayText.ToString)
                NewRowSal("Qual80CCC") = Val(SheetSalary194P.Cells(iSal, 18).DisplayText.ToString)
                NewRowSal("Deductible80CCC") = Val(SheetSalary194P.Cells(iSal, 19).DisplayText.ToString)

                NewRowSal("Deduction80CCD_1") = Val(SheetSalary194P.Cells(iSal, 20).DisplayText.ToString)
                NewRowSal("Qual80CCD_1") = Val(SheetSalary194P.Cells(iSal, 21).DisplayText.ToString)
                NewRowSal("Deductible80CCD_1") = Val(SheetSalary194P.Cells(iSal, 22).DisplayText.ToString)

                NewRowSal("Deduction80CCD_IB") = Val(SheetSalary194P.Cells(iSal, 23).DisplayText.ToString)
                NewRowSal("Qual80CCD_IB") = Val(SheetSalary194P.Cells(iSal, 24).DisplayText.ToString)
                NewRowSal("Deductible80CCD_IB") = Val(SheetSalary194P.Cells(iSal, 25).DisplayText.ToString)

                NewRowSal("Deduction80CCD_2") = Val(SheetSalary194P.Cells(iSal, 23).DisplayText.ToString)
                NewRowSal("Qual80CCD_2") = Val(SheetSalary194P.Cells(iSal, 24).DisplayText.ToString)
                NewRowSal("Deductible80CCD_2") = Val(SheetSalary194P.Cells(iSal, 25).DisplayText.ToString)

                NewRowSal("Deduction80D") = Val(SheetSalary194P.Cells(iSal, 26).DisplayText.ToString)
                NewRowSal("Qual80D") = Val(SheetSalary194P.Cells(iSal, 27).DisplayText.ToString)
                NewRowSal("Deductible80D") = Val(SheetSalary194P.Cells(iSal, 28).DisplayText.ToString)

                NewRowSal("Deduction80E") = Val(SheetSalary194P.Cells(iSal, 29).DisplayText.ToString)
                NewRowSal("Qual80E") = Val(SheetSalary194P.Cells(iSal, 30).DisplayText.ToString)
                NewRowSal("Deductible80E") = Val(SheetSalary194P.Cells(iSal, 31).DisplayText.ToString)

                NewRowSal("Deduction80G") = Val(SheetSalary194P.Cells(iSal, 32).DisplayText.ToString)
                NewRowSal("Qual80G") = Val(SheetSalary194P.Cells(iSal, 33).DisplayText.ToString)
                NewRowSal("Deductible80G") = Val(SheetSalary194P.Cells(iSal, 34).DisplayText.ToString)

                NewRowSal("Deduction80TTB") = Val(SheetSalary194P.Cells(iSal, 35).DisplayText.ToString)
                NewRowSal("Qual80TTB") = Val(SheetSalary194P.Cells(iSal, 36).DisplayText.ToString)

                NewRowSal("Deductible80TTB") = Val(SheetSalary194P.Cells(iSal, 37).DisplayText.ToString)

                NewRowSal("Deduction80DD") = Val(SheetSalary194P.Cells(iSal, 38).DisplayText.ToString)
                NewRowSal("Qual80DD") = Val(SheetSalary194P.Cells(iSal, 39).DisplayText.ToString)
                NewRowSal("Deductible80DD") = Val(SheetSalary194P.Cells(iSal, 40).DisplayText.ToString)

                NewRowSal("Deduction80EE") = Val(SheetSalary194P.Cells(iSal, 41).DisplayText.ToString)
                NewRowSal("Qual80EE") = Val(SheetSalary194P.Cells(iSal, 42).DisplayText.ToString)

                NewRowSal("Deductible80EE") = Val(SheetSalary194P.Cells(iSal, 43).DisplayText.ToString)

                NewRowSal("Deduction80EEA") = Val(SheetSalary194P.Cells(iSal, 44).DisplayText.ToString)
                NewRowSal("Qual80EEA") = Val(SheetSalary194P.Cells(iSal, 45).DisplayText.ToString)
                NewRowSal("Deductible80EEA") = Val(SheetSalary194P.Cells(iSal, 46).DisplayText.ToString)

                NewRowSal("Deduction80GG") = Val(SheetSalary194P.Cells(iSal, 47).DisplayText.ToString)
                NewRowSal("Qual80GG") = Val(SheetSalary194P.Cells(iSal, 48).DisplayText.ToString)
                NewRowSal("Deductible80GG") = Val(SheetSalary194P.Cells(iSal, 49).DisplayText.ToString)

                NewRowSal("Deduction80GGC") = Val(SheetSalary194P.Cells(iSal, 50).DisplayText.ToString)
                NewRowSal("Qual80GGC") = Val(SheetSalary194P.Cells(iSal, 51).DisplayText.ToString)
                NewRowSal("Deductible80GGC") = Val(SheetSalary194P.Cells(iSal, 52).DisplayText.ToString)

                NewRowSal("Deduction80U") = Val(SheetSalary194P.Cells(iSal, 53).DisplayText.ToString)
                NewRowSal("Qual80U") = Val(SheetSalary194P.Cells(iSal, 54).DisplayText.ToString)
                NewRowSal("Deductible80U") = Val(SheetSalary194P.Cells(iSal, 55).DisplayText.ToString)

                NewRowSal("OtherDeduction_chapterVIA") = Val(SheetSalary194P.Cells(iSal, 56).DisplayText.ToString)
                NewRowSal("OtherQual_chapterVIA") = Val(SheetSalary194P.Cells(iSal, 57).DisplayText.ToString)
                NewRowSal("OtherDeductible_chapterVIA") = Val(SheetSalary194P.Cells(iSal, 58).DisplayText.ToString)

                ' The aggregate and all tax figures that follow are taken from the sheet as
                ' displayed, not derived from the deductions above.
                NewRowSal("Aggregate_deductible_chapterVIA") = Val(SheetSalary194P.Cells(iSal, 59).DisplayText.ToString)
                NewRowSal("TotalTaxableIncome") = Val(SheetSalary194P.Cells(iSal, 60).DisplayText.ToString)

                NewRowSal("IncomeTax") = Val(SheetSalary194P.Cells(iSal, 61).DisplayText.ToString)
                NewRowSal("Rebateus87A") = Val(SheetSalary194P.Cells(iSal, 62).DisplayText.ToString)
                NewRowSal("Surcharge") = Val(SheetSalary194P.Cells(iSal, 63).DisplayText.ToString)

                NewRowSal("Cess") = Val(SheetSalary194P.Cells(iSal, 64).DisplayText.ToString)
                NewRowSal("TaxPayable") = Val(SheetSalary194P.Cells(iSal, 65).DisplayText.ToString)

                NewRowSal("Reliefus89") = Val(SheetSalary194P.Cells(iSal, 66).DisplayText.ToString)
                NewRowSal("NetIncomeTax") = Val(SheetSalary194P.Cells(iSal, 67).DisplayText.ToString)

                ' The row joins the table with Added state, and iDeducteeInfo counts it only after
                ' Rows.Add succeeds.
                DT_SalarySection194P.Rows.Add(NewRowSal)
                iDeducteeInfo = iDeducteeInfo + 1


            Next
            Finally
                ' Runs before the outer Catch, so the spreadsheet leaves update mode even when a
                ' row throws.
                workbook.EndUpdate()
            End Try

            If iDeducteeInfo > 0 Then
                ' Marks every added row as Unchanged. When no rows were read the call is skipped,
                ' so row states already in the table stay as they were.
                DT_SalarySection194P.AcceptChanges()
            End If

            MdlMain.CreateLog("Filling Salary .. End", "Excel 24Q", "FillSalarySection194P_DT")


        Catch ex As Exception
            ' On failure, rows added before the error stay in the table without AcceptChanges, and
            ' iDeducteeInfo counts them. The error is logged under the form's name and its message
            ' is shown to the user.
            MdlMain.FinishWaiting()
            MdlMain.CreateLog(ex, Me.Name, "FillSalarySection194P_DT")
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

End Class
