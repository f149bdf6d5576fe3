' Builds the header record of a delimited export file and supplies two checks on the form's data
' tables. CreateFileheader resets the shared iLineCount to 1 and sets isTanApplied when the
' deductor sheet's identifier cell is blank. TotalNochallan derives a challan count from the
' challan and deductee tables, and getNillInfo scans deductee rows for a zero rate paired with a
' filled section.
Imports System
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.Office.Utils
Imports DevExpress.Utils
Imports System.Text
Imports System.Linq
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Function getNillInfo() As Boolean
        'Check for rows with RATE=0 whose section is not blank
        Try
            Dim k As Integer = sheet.GetDataRange().BottomRowIndex - 1

            For Each deducteeRow As DataRow In DT_DeducteeDetails.Rows
                ' Val turns a blank or non-numeric rate into 0, so a row with a missing rate
                ' and a filled section also counts; a null section counts as blank.
                If (Val("" & deducteeRow("RateAtWhichTaxDeducted")) = 0) And (("" & deducteeRow("section")).Trim <> "") Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ' Any failure while reading the sheet or rows is reported as no matching row.
            Return False
        End Try
    End Function

    Public Function CreateFileheader() As String

        Dim sb As New StringBuilder
        ' Resets the shared line counter, so the header is always record 1.
        iLineCount = 1

        sb.Append(iLineCount & AddDelimiter())
        sb.Append("FH" & AddDelimiter())

        ' Any form name other than 24Q or 27EQ, including an empty one, gets NS1.
        If (FormName = "24Q") Then
            sb.Append("SL1" & AddDelimiter())
        ElseIf (FormName = "27EQ") Then
            sb.Append("TC1" & AddDelimiter())
        Else
            sb.Append("NS1" & AddDelimiter())
        End If

        'Add schema version
        sb.Append("R" & AddDelimiter())

        'Add file creation date
        sb.Append(xplace(xplace(Date.Now.ToString("ddMMyyyy"), "/", ""), "-", "") & AddDelimiter())

        'Add file number
        sb.Append("1" & AddDelimiter())

        sb.Append("D" & AddDelimiter())
        ' Only sets the flag when the cell at row 0, column 1 is blank; this method never clears
        ' it back to False.
        If (UCase(Trim(sheetDeductor.Cells(0, 1).DisplayText.ToString)) = "") Then
            isTanApplied = True
        End If

        sb.Append(sheetDeductor.Cells(0, 1).DisplayText.ToString & AddDelimiter())

        sb.Append("1" & AddDelimiter())

        ' The eight delimiters after the literal leave eight empty trailing fields before the
        ' newline ends the record.
        sb.Append("Web-E-TDS" & AddDelimiter() & AddDelimiter() & AddDelimiter() & AddDelimiter() & _
                  AddDelimiter() & AddDelimiter() & AddDelimiter() & AddDelimiter() & Environment.NewLine)

        Return sb.ToString()

    End Function

    Public Function TotalNochallan() As String
        Dim challanCnt As Integer = 0
        ' With no challan rows but, say, 5 deductee rows, the count is 1; with both tables empty
        ' it is "0".
        If DT_ChallanDetails.Rows.Count > 0 Then
            challanCnt = DT_ChallanDetails.Rows.Count
        ElseIf DT_DeducteeDetails.Rows.Count > 0 Then
            challanCnt = 1
        End If
        Return challanCnt.ToString

    End Function

End Class
