' Validates entries in the form's spreadsheet: it scans the "Challan Details" sheet for an "N"
' flag in a given column, checks a deductor GSTN against the value in the deductor sheet's first
' cell, and checks a state name against a fixed list. The deductor checks paint failing cells red,
' and only the GSTN check also logs the error through AddErrorInList. sheetChallan is assigned
' here, but sheetDeductor must already be set before either deductor check runs.
Imports DevExpress.Spreadsheet
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Public Function CheckBookEntryForAIN(c As Integer) As Boolean
        ' With On Error Resume Next, a failing line is skipped and the loop goes on, so an error
        ' never stops the scan.
        On Error Resume Next
        Dim wb As IWorkbook = SpreadsheetControl1.Document
        sheetChallan = wb.Worksheets("Challan Details")

        Dim rngTemp As Range = sheetChallan.GetDataRange()
        Dim e = rngTemp.BottomRowIndex

        ' The result stays True unless an "N" turns up before the first blank row.
        CheckBookEntryForAIN = True

        For j As Double = 4 To e

            ' A blank value in column index 1 marks the end of the entries, so the function
            ' returns with the result still True.
            If UCase(Trim(sheetChallan.Cells(j, 1).Value.ToString)) = "" Then
                Exit Function
            End If

            If UCase(Trim(sheetChallan.Cells(j, c).Value.ToString)) = "N" Then
                CheckBookEntryForAIN = False
                Exit Function
            End If
        Next

    End Function

    Private Sub Check15DigitGSTN(r As Double, c As Double)
        Try

        Dim GSTN As String
        Dim tanno, PAN As String
        tanno = Trim(sheetDeductor.Cells(1, 1).Value.ToString)
        ' The GSTN is always read from column index 2, whatever c is; c only chooses the cell to
        ' paint and report.
        GSTN = Trim(sheetDeductor.Cells(r, 2).Value.ToString)
        If Len(GSTN) = 15 Then
            ' Characters 3 to 12 hold the PAN; for example, "27ABCDE1234F1Z5" gives "ABCDE1234F",
            ' which must equal the first cell.
            PAN = Mid(GSTN, 3, 10)
            Dim TAN As String = Strings.Right(GSTN, 3)
            If PAN <> tanno Then
                sheetDeductor.Cells(r, c).FillColor = System.Drawing.Color.Red
                ' The reported row is r + 1, turning the zero-based index into the row number the
                ' user sees.
                AddErrorInList("Deductor Detail", r + 1, sheet.Cells(r, c).Value.ToString, "Invalid GSTN.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
            End If

        Else
            sheetDeductor.Cells(r, c).FillColor = System.Drawing.Color.Red
            AddErrorInList("Deductor Detail", r + 1, sheet.Cells(r, c).Value.ToString, "Invalid GSTN.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
        End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The match ignores case and surrounding spaces; any value not in the list is painted red, and
    ''' nothing is logged.
    ''' </summary>
    Private Sub CheckStateName(r As Double, c As Double)
        Dim val As String = sheetDeductor.Cells(r, c).Value.ToString.Trim.ToUpper
        If (val <> "ANDAMAN AND NICOBAR ISLANDS") AndAlso (val <> "ANDHRA PRADESH") AndAlso (val <> "ARUNACHAL PRADESH") AndAlso (val <> "ASSAM") AndAlso (val <> "BIHAR") AndAlso (val <> "CHANDIGARH") AndAlso (val <> "DADRA & NAGAR HAVELI") AndAlso (val <> "DAMAN & DIU") AndAlso (val <> "DELHI") AndAlso (val <> "GOA") AndAlso (val <> "GUJARAT") AndAlso (val <> "HARYANA") AndAlso (val <> "HIMACHAL PRADESH") AndAlso (val <> "JAMMU & KASHMIR") AndAlso (val <> "KARNATAKA") AndAlso (val <> "KERALA") AndAlso (val <> "LAKHSWADEEP") AndAlso (val <> "MADHYA PRADESH") AndAlso (val <> "MAHARASHTRA") AndAlso (val <> "MANIPUR") AndAlso (val <> "MEGHALAYA") AndAlso (val <> "MIZORAM") AndAlso (val <> "NAGALAND") AndAlso (val <> "ODISHA") AndAlso (val <> "PONDICHERRY") AndAlso (val <> "PUNJAB") AndAlso (val <> "RAJASTHAN") AndAlso (val <> "SIKKIM") AndAlso (val <> "TAMILNADU") AndAlso (val <> "TRIPURA") AndAlso (val <> "UTTAR PRADESH") AndAlso (val <> "WEST BENGAL") AndAlso (val <> "CHHATISHGARH") AndAlso (val <> "UTTARAKHAND") AndAlso (val <> "JHARKHAND") AndAlso (val <> "TELANGANA") AndAlso (val <> "ANY FOREIGN STATE") Then
            sheetDeductor.Cells(r, c).FillColor = System.Drawing.Color.Red
        End If
    End Sub

End Class
