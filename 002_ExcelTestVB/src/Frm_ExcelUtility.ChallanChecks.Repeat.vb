Imports System.Web
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Charts
Imports ExcelTestVB.Frm_ExcelUtility


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

#Region "24Q AND 26Q exceL DATA ENTRY FUNCTIONS"

    ''' <summary>
    ''' Validates one challan row and stops at the first problem found, so each call adds at most
    ''' one error for the row. Column c is not used; the columns are fixed per form type.
    ''' </summary>
    Private Sub CheckBankChallan(ByVal r As Double, ByVal c As Double)
        Dim ChallanNo, BSRCode, ChallanDate, VoucherNo, ChallanBook As String
        ' 24Q sheets have every challan column one place to the left of the other forms: book
        ' entry 11 vs 12, challan no 12 vs 13, BSR 9 vs 10, date 8 vs 9, voucher 13 vs 14.
        If FormName = "24Q" Then
            ChallanNo = Trim(sheetChallan.Cells(r, 12).DisplayText.ToString)
            BSRCode = Trim(sheetChallan.Cells(r, 9).DisplayText.ToString)
            ChallanDate = Trim(sheetChallan.Cells(r, 8).DisplayText.ToString)
            VoucherNo = Trim(sheetChallan.Cells(r, 13).DisplayText.ToString)
            ChallanBook = Trim(sheetChallan.Cells(r, 11).DisplayText.ToString)
            ' For these deductor types the book entry must be a non-empty value other than "Y".
            ' Only then are the bank challan fields checked.
            If DeductorType = "K" Or DeductorType = "M" Or DeductorType = "P" Or DeductorType = "T" Or _
            DeductorType = "J" Or DeductorType = "B" Or DeductorType = "Q" Or DeductorType = "F" Then

                ' DevExpress cell indexes start at zero, so r + 1 is the row number the user sees.
                ' With r = 4 the error names row 5, and GetReferenceA1 gives "L5" for column 11.
                If ChallanBook = "" Or ChallanBook = "Y" Then
                    sheetChallan.Cells(r, 11).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 11).DisplayText.ToString, "Invalid Book entry. .", sheetChallan.Cells(r, 11).GetReferenceA1.ToString, "0")
                    Exit Sub
                Else
                    ' An empty challan number has length 0, so this test catches the blank case.
                    ' The next test rejects anything over five characters, such as "123456".
                    If Len(ChallanNo) <= 0 Then
                        sheetChallan.Cells(r, 12).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf Len(ChallanNo) > 5 Then
                        ' This uses the same cell and message as the blank case, so the log does
                        ' not tell a missing number apart from one that is too long.
                        sheetChallan.Cells(r, 12).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf BSRCode = "" Then
                        ' The BSR code only has to be present here. Its length is checked on its
                        ' own by checkBSRCode.
                        sheetChallan.Cells(r, 9).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 9).DisplayText.ToString, "Invalid BSRCode .", sheetChallan.Cells(r, 9).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf ChallanDate <> "" AndAlso VoucherNo <> "" Then
                        ' When a deposit date and a transfer voucher number are both filled, the
                        ' voucher cell is coloured and logged, not the date cell.
                        sheetChallan.Cells(r, 13).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString, "Invalid Transfer Voucher no .", sheetChallan.Cells(r, 13).GetReferenceA1.ToString, "0")
                        Exit Sub
                    End If
                End If

            ElseIf DeductorType = "A" Or DeductorType = "S" Or DeductorType = "D" Or DeductorType = "E" Or _
            DeductorType = "G" Or DeductorType = "H" Or DeductorType = "L" Or DeductorType = "N" Then

                ' Single quotes are doubled so the cell text is a valid string literal in the
                ' DataTable filter. Rows whose column 0 value has no match in DT skip straight to
                ' the "Y" check below.
                If DT.Select("ChallanNo='" & sheetChallan.Cells(r, 0).DisplayText.Replace("'", "''") & "'").Length > 0 Then
                    ' Inside a match, a blank book entry is the only value rejected at once. "N"
                    ' goes on to require a challan number and a BSR code, while "Y" or any other
                    ' text passes with no further check.
                    If ChallanBook = "" Then
                        sheetChallan.Cells(r, 11).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 11).DisplayText.ToString, "Invalid Book entry. .", sheetChallan.Cells(r, 11).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf ChallanBook = "N" Then
                        ' In this branch only the presence of the challan number is tested, not
                        ' its length.
                        If ChallanNo = "" Then
                            sheetChallan.Cells(r, 12).FillColor = Color.Red
                            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1.ToString, "0")
                            Exit Sub
                        ElseIf BSRCode = "" Then
                            sheetChallan.Cells(r, 9).FillColor = Color.Red
                            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 9).DisplayText.ToString, "Invalid BSRCode .", sheetChallan.Cells(r, 9).GetReferenceA1.ToString, "0")
                            Exit Sub
                        ElseIf ChallanDate = "" Then

                        End If
                    End If
                Else
                    ' For rows with no match in DT only "Y" is examined. "N", blank or any other
                    ' value leaves the row unchecked.
                    If ChallanBook = "Y" Then
                        ' With book entry "Y" and a BSR code present, the BSR cell's fill is reset
                        ' to white instead of flagged.
                        If BSRCode <> "" Then
                            sheetChallan.Cells(r, 9).FillColor = Color.White
                            Exit Sub
                        Else
                            ' With "Y", no BSR code and no challan number, nothing is flagged and
                            ' the method simply ends.
                            If ChallanNo <> "" Then
                                sheetChallan.Cells(r, 12).FillColor = Color.Red
                                AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1.ToString, "0")
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
        Else

            ' Any FormName other than "24Q", including a blank one, reads from these shifted
            ' columns.
            ChallanNo = Trim(sheetChallan.Cells(r, 13).DisplayText.ToString)
            BSRCode = Trim(sheetChallan.Cells(r, 10).DisplayText.ToString)
            ChallanDate = Trim(sheetChallan.Cells(r, 9).DisplayText.ToString)
            VoucherNo = Trim(sheetChallan.Cells(r, 14).DisplayText.ToString)
            ChallanBook = Trim(sheetChallan.Cells(r, 12).DisplayText.ToString)
            ' The checks and their order repeat the 24Q branch, with every column index one
            ' higher. An edit to one branch usually needs the same edit in the other.
            If DeductorType = "K" Or DeductorType = "M" Or DeductorType = "P" Or DeductorType = "T" Or _
            DeductorType = "J" Or DeductorType = "B" Or DeductorType = "Q" Or DeductorType = "F" Then

                ' With r = 4, a blank or "Y" book entry is reported at M5 rather than L5, because
                ' zero-based column 12 is M.
                If ChallanBook = "" Or ChallanBook = "Y" Then
                    sheetChallan.Cells(r, 12).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString, "Invalid Book entry. .", sheetChallan.Cells(r, 12).GetReferenceA1.ToString, "0")
                    Exit Sub
                Else
                    If Len(ChallanNo) <= 0 Then
                        sheetChallan.Cells(r, 13).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf Len(ChallanNo) > 5 Then
                        ' For example, with r = 4 a challan number of "1234567" has length 7,
                        ' fails here, and the message points at N5.
                        sheetChallan.Cells(r, 13).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf BSRCode = "" Then
                        sheetChallan.Cells(r, 10).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 10).DisplayText.ToString, "Invalid BSRCode .", sheetChallan.Cells(r, 10).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf ChallanDate <> "" AndAlso VoucherNo <> "" Then
                        sheetChallan.Cells(r, 14).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 14).DisplayText.ToString, "Invalid Transfer Voucher no .", sheetChallan.Cells(r, 14).GetReferenceA1.ToString, "0")
                        Exit Sub
                    End If
                End If

            ElseIf DeductorType = "A" Or DeductorType = "S" Or DeductorType = "D" Or DeductorType = "E" Or _
            DeductorType = "G" Or DeductorType = "H" Or DeductorType = "L" Or DeductorType = "N" Then
                ' Unlike the 24Q branch, this runs without any DT lookup.
                If ChallanBook = "" Then
                    ' No lookup gates this branch, so every row of these deductor types is checked
                    ' for a blank book entry, not only rows found in DT.
                    sheetChallan.Cells(r, 12).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString, "Invalid Book entry. .", sheetChallan.Cells(r, 12).GetReferenceA1.ToString, "0")
                    Exit Sub
                ElseIf ChallanBook = "N" Then
                    If ChallanNo = "" Then
                        sheetChallan.Cells(r, 13).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf BSRCode = "" Then
                        sheetChallan.Cells(r, 10).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 10).DisplayText.ToString, "Invalid BSRCode .", sheetChallan.Cells(r, 10).GetReferenceA1.ToString, "0")
                        Exit Sub
                    ElseIf ChallanDate = "" Then
                    End If
                ElseIf ChallanBook = "Y" Then
                    ' A "Y" entry with a BSR code present only resets the BSR cell to white. A red
                    ' fill set on that cell earlier is cleared this way.
                    If BSRCode <> "" Then
                        sheetChallan.Cells(r, 10).FillColor = Color.White
                        Exit Sub
                    Else
                        If ChallanNo <> "" Then
                            sheetChallan.Cells(r, 13).FillColor = Color.Red
                            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString, "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1.ToString, "0")
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the single cell at row r and column c, both chosen by the caller, so it works for
    ''' either column layout.
    ''' </summary>
    Private Sub CheckBookEntry(ByVal r As Double, ByVal c As Double)
        ' Any error raised here is ignored, and the next statement runs.
        On Error Resume Next
        ' The comparison is case-sensitive, so "y" or "n" is reported as invalid.
        If Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "Y" Or Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "N" Then
        Else
            ' A blank book entry is filled in as "N" rather than reported.
            If Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "" Then
                ' Writing "N" changes the workbook itself, so any later check that reads this cell
                ' sees "N" and not a blank.
                sheetChallan.Cells(r, c).Value = "N"
            Else
                ' Only non-blank values other than "Y" and "N" reach this branch, for example "X"
                ' or "y".
                sheetChallan.Cells(r, c).FillColor = Color.Red
                AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString, "Invalid BookEntry.", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the shared CurrentVal field. Only text that is not a date gets a red fill; no error is
    ''' added to the list.
    ''' </summary>
    Public Sub CheckDate(ByVal r As Double, ByVal c As Double)
        Dim DateBetween As Boolean = False
        ' CurrentVal is assigned before the Try, so it holds the trimmed text even when the value
        ' is not a date and the method leaves early.
        CurrentVal = Trim(sheetChallan.Cells(r, c).DisplayText.ToString)
        ' The empty Catch swallows conversion failures, for instance when "31/03/" & AccYear
        ' cannot be read as a date, and the cell is then left unchanged.
        Try
            ' IsDate and the later date conversions follow the current culture, so whether
            ' day-first text such as 31/03 is understood depends on the machine's regional
            ' settings.
            If Not IsDate(CurrentVal) Then
                sheetChallan.Cells(r, c).FillColor = Color.Red
                Exit Sub
            ElseIf DateDiff("d", Date.Today, CurrentVal) > 0 Or DateDiff("d", "31/03/" & AccYear, CurrentVal) < 0 Then
                ' DateDiff("d", a, b) counts the days from a to b. A positive first result means a
                ' date after today, a negative second result means a date before 31/03 of AccYear,
                ' and either case leaves the cell as it is.
                Exit Sub
            ElseIf DateBetween Then
                ' CDbl(AccYear) + 1 gives the following year, so the window runs from 31/03 of
                ' AccYear to 31/03 of the next year. A date outside that window has its fill set
                ' to white.
                If DateDiff("d", "31/03/" & (CDbl(AccYear) + 1), CurrentVal) > 0 Or DateDiff("d", "31/03/" & (AccYear), CurrentVal) < 0 Then
                    sheetChallan.Cells(r, c).FillColor = Color.White
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Marks the cell red when it is blank, cannot be parsed, or is later than today. Nothing is
    ''' added to the error list, so the colour is the only trace.
    ''' </summary>
    Private Sub checkChallanDate(ByVal r As Double, ByVal c As Double)
        Try
            ' OrElse keeps blank text away from CDate. Text that is not blank but cannot be parsed
            ' is flagged before CDate is reached.
            If Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "" OrElse Not IsDate(sheetChallan.Cells(r, c).DisplayText.ToString) OrElse CDate(sheetChallan.Cells(r, c).DisplayText.ToString) > Date.Today Then
                sheetChallan.Cells(r, c).FillColor = Color.Red
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub checkBSRCode(ByVal r As Double, ByVal c As Double)
        ' Only length is checked: more than 7 characters after trimming is flagged. An empty code
        ' passes here.
        If Len(Trim(sheetChallan.Cells(r, c).DisplayText.ToString)) > 7 Then
            ' For example, "12345678" has eight characters and is flagged, while "1234567" passes.
            ' The log entry uses r + 1 as the row number the user sees.
            sheetChallan.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString, "Invalid BSRCode", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
        End If
    End Sub

#End Region

End Class
