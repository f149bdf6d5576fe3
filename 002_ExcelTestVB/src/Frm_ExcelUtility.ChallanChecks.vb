Imports Newtonsoft
Imports Newtonsoft.Json
Imports ExcelTestVB.mdlData
Imports System.Data.OleDb

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates one challan row r, and the column numbers depend on the form: for 24Q the columns
    ''' are deposit date 8, BSR code 9, book entry 11, challan number 12 and transfer voucher 13,
    ''' and every other form reads each of these one column to the right. Each failed check colours
    ''' the offending cell red, logs it and exits, so a row reports at most one error per pass and
    ''' the next problem shows only after the first is corrected.
    ''' </summary>
    Private Sub CheckBankChallan(ByVal r As Double, ByVal c As Double)
        Dim ChallanNo As String
        Dim BSRCode As String
        Dim DepositDate As String
        Dim TRNo As String
        Dim BookEntry As String
        If (FormName = "24Q") Then

            ' Every value is trimmed display text, so a cell holding only spaces counts as empty
            ' in the comparisons below.
            ChallanNo = Trim(sheetChallan.Cells(r, 12).DisplayText.ToString)
            BSRCode = Trim(sheetChallan.Cells(r, 9).DisplayText.ToString())
            DepositDate = Trim(sheetChallan.Cells(r, 8).DisplayText.ToString())
            TRNo = Trim(sheetChallan.Cells(r, 13).DisplayText.ToString())
            BookEntry = Trim(sheetChallan.Cells(r, 11).DisplayText.ToString())

            ' Deductor types K, M, P, T, J, B, Q and F must use book entry "N", so a blank or "Y"
            ' book entry is rejected before any other field is examined.
            If (DeductorType = "K" Or DeductorType = "M" Or DeductorType = "P" Or DeductorType = "T" Or DeductorType = "J" Or DeductorType = "B" Or DeductorType = "Q" Or DeductorType = "F") Then
                If (BookEntry = "" Or BookEntry = "Y") Then

                    sheetChallan.Cells(r, 11).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 11).DisplayText.ToString(), "Invalid Book entry. .", sheetChallan.Cells(r, 11).GetReferenceA1().ToString(), 0)
                    Exit Sub
                End If

                If (Len(ChallanNo) <= 0) Then
                    sheetChallan.Cells(r, 12).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1().ToString(), 0)
                    Exit Sub
                End If

                ' A non-empty challan number longer than five characters fails; for example
                ' "12345" passes and "123456" (length 6) is flagged.
                If (Len(ChallanNo) > 5) Then
                    sheetChallan.Cells(r, 12).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1().ToString(), 0)
                    Exit Sub
                End If
                If (BSRCode = "") Then
                    sheetChallan.Cells(r, 9).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 9).DisplayText.ToString(), "Invalid BSRCode .", sheetChallan.Cells(r, 9).GetReferenceA1().ToString(), 0)

                    Exit Sub
                End If
                ' For these deductor types the row is flagged on the transfer voucher cell
                ' whenever a deposit date and a transfer voucher number are both filled in.
                If (DepositDate <> "" AndAlso TRNo <> "") Then


                    sheetChallan.Cells(r, 13).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString(), "Invalid Transfer Voucher no .", sheetChallan.Cells(r, 13).GetReferenceA1().ToString(), 0)
                    Exit Sub

                End If
            ElseIf (DeductorType = "A" Or DeductorType = "S" Or DeductorType = "D" Or DeductorType = "E" Or DeductorType = "G" Or DeductorType = "H" Or DeductorType = "L" Or DeductorType = "N") Then

                ' Single quotes in the first-column value are doubled so the DataTable filter
                ' expression stays well formed; for example AB'1 becomes the filter
                ' ChallanNo='AB''1'.
                If (DT.Select("ChallanNo='" & Replace(sheetChallan.Cells(r, 0).DisplayText, "'", "''") & "'").Length > 0) Then
                    If (BookEntry = "") Then
                        sheetChallan.Cells(r, 11).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 11).DisplayText.ToString(), "Invalid Book entry. .", sheetChallan.Cells(r, 11).GetReferenceA1().ToString(), 0)
                        Exit Sub
                    ElseIf (BookEntry = "N") Then
                        If (ChallanNo = "") Then
                            sheetChallan.Cells(r, 12).FillColor = Color.Red
                            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1().ToString(), 0)
                            Exit Sub
                        End If

                        If (BSRCode = "") Then
                            sheetChallan.Cells(r, 9).FillColor = Color.Red
                            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 9).DisplayText.ToString(), "Invalid BSRCode .", sheetChallan.Cells(r, 9).GetReferenceA1().ToString(), 0)
                            Exit Sub
                        End If
                    End If
                Else
                    ' This branch covers rows whose first-column value is not in DT. When book
                    ' entry is "Y", a filled BSR code resets that cell to white, while a missing
                    ' BSR code together with a filled challan number flags the challan number.
                    If (BookEntry = "Y") Then
                        If (BSRCode <> "") Then
                            sheetChallan.Cells(r, 9).FillColor = Color.White
                        Else

                            If (ChallanNo <> "") Then
                                sheetChallan.Cells(r, 12).FillColor = Color.Red
                                AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 12).GetReferenceA1().ToString(), 0)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

        Else
            ' These are the same fields as in the 24Q branch, each read one column further right.
            ChallanNo = Trim(sheetChallan.Cells(r, 13).DisplayText.ToString)
            BSRCode = Trim(sheetChallan.Cells(r, 10).DisplayText.ToString())
            DepositDate = Trim(sheetChallan.Cells(r, 9).DisplayText.ToString())
            TRNo = Trim(sheetChallan.Cells(r, 14).DisplayText.ToString())
            BookEntry = Trim(sheetChallan.Cells(r, 12).DisplayText.ToString())
            If (DeductorType = "K" Or DeductorType = "M" Or DeductorType = "P" Or DeductorType = "T" Or DeductorType = "J" Or DeductorType = "B" Or DeductorType = "Q" Or DeductorType = "F") Then
                If (BookEntry = "" Or BookEntry = "Y") Then

                    sheetChallan.Cells(r, 12).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString(), "Invalid Book entry. .", sheetChallan.Cells(r, 12).GetReferenceA1().ToString(), 0)
                    Exit Sub
                End If

                If (Len(ChallanNo) <= 0) Then
                    sheetChallan.Cells(r, 13).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1().ToString(), 0)
                    Exit Sub
                End If

                If (Len(ChallanNo) > 5) Then
                    sheetChallan.Cells(r, 13).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1().ToString(), 0)
                    Exit Sub
                End If
                If (BSRCode = "") Then
                    sheetChallan.Cells(r, 10).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 10).DisplayText.ToString(), "Invalid BSRCode .", sheetChallan.Cells(r, 10).GetReferenceA1().ToString(), 0)

                    Exit Sub
                End If

                If (DepositDate <> "" AndAlso TRNo <> "") Then
                    sheetChallan.Cells(r, 14).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 14).DisplayText.ToString(), "Invalid Transfer Voucher no .", sheetChallan.Cells(r, 14).GetReferenceA1().ToString(), 0)
                    Exit Sub

                End If
            ElseIf (DeductorType = "A" Or DeductorType = "S" Or DeductorType = "D" Or DeductorType = "E" Or DeductorType = "G" Or DeductorType = "H" Or DeductorType = "L" Or DeductorType = "N") Then
                ' In this branch the book-entry rules apply to the A/S/D/E/G/H/L/N types with no
                ' DT lookup.
                If (BookEntry = "") Then
                    sheetChallan.Cells(r, 12).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 12).DisplayText.ToString(), "Invalid Book entry. .", sheetChallan.Cells(r, 12).GetReferenceA1().ToString(), 0)
                    Exit Sub
                ElseIf (BookEntry = "N") Then
                    If (ChallanNo = "") Then
                        sheetChallan.Cells(r, 13).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1().ToString(), 0)
                        Exit Sub
                    End If

                    If (BSRCode = "") Then
                        sheetChallan.Cells(r, 10).FillColor = Color.Red
                        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 10).DisplayText.ToString(), "Invalid BSRCode .", sheetChallan.Cells(r, 10).GetReferenceA1().ToString(), 0)
                        Exit Sub
                    End If
                ElseIf (BookEntry = "Y") Then

                    ' With book entry "Y" and no BSR code, a filled challan number is flagged.
                    ' Unlike the other branches there is no Exit Sub here, but nothing follows, so
                    ' the method ends either way.
                    If (BSRCode <> "") Then
                        sheetChallan.Cells(r, 10).FillColor = Color.White
                    Else

                        If (ChallanNo <> "") Then
                            sheetChallan.Cells(r, 13).FillColor = Color.Red
                            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, 13).DisplayText.ToString(), "Invalid Bank challan no. .", sheetChallan.Cells(r, 13).GetReferenceA1().ToString(), 0)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Accepts book entry values Y, N, C or B. A blank cell is silently given the value "N" instead
    ''' of being reported, and any other text is coloured red and logged.
    ''' </summary>
    Private Sub CheckBookEntry(ByVal r As Double, ByVal c As Double)
        ' On Error Resume Next makes a failing statement continue with the next one rather than
        ' raise an error to the caller.
        On Error Resume Next
        ' Only exact upper-case letters match, so a lower-case "y" falls through to the error
        ' branch.
        If (Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "Y" Or Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "N" Or Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "C" Or Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "B") Then
            Exit Sub
        End If

        If (Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "") Then
            ' Writing "N" back into the sheet changes the data itself, so later checks that read
            ' this cell see "N" rather than blank.
            sheetChallan.Cells(r, c).Value = "N"
            Exit Sub
        End If

        sheetChallan.Cells(r, c).FillColor = Color.Red
        AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString(), "Invalid BookEntry.", sheetChallan.Cells(r, c).GetReferenceA1().ToString(), 0)
    End Sub

    ''' <summary>
    ''' Colours the date cell red when it is blank or later than today. No error is logged here,
    ''' only the colour changes.
    ''' </summary>
    Private Sub checkChallanDate(ByVal r As Double, ByVal c As Double)
        Try

            ' OrElse leaves blank text out of CDate. Any other conversion exception goes to the
            ' empty Catch, and the cell is left unchanged.
            If (Trim(sheetChallan.Cells(r, c).DisplayText.ToString) = "" OrElse CDate(sheetChallan.Cells(r, c).DisplayText.ToString) > DateTime.Today) Then
                sheetChallan.Cells(r, c).FillColor = Color.Red
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only length is checked: trimmed text longer than seven characters, such as "12345678", is
    ''' coloured red and logged, while blank or shorter values pass untouched.
    ''' </summary>
    Private Sub checkBSRCode(ByVal r As Double, ByVal c As Double)
        If (Len(Trim(sheetChallan.Cells(r, c).DisplayText.ToString)) > 7) Then
            sheetChallan.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString(), "Invalid BSRCode", sheetChallan.Cells(r, c).GetReferenceA1().ToString(), 0)
        End If
    End Sub

    ''' <summary>
    ''' Text that IsDate rejects is coloured red. A valid date later than today, or earlier than
    ''' 31/03 of AccYear, makes the method return at once.
    ''' </summary>
    Public Sub CheckDate(ByVal r As Double, ByVal c As Double)
        Dim isLeap As Boolean = False
        CurrentVal = Trim(sheetChallan.Cells(r, c).DisplayText.ToString)

        Try

            If IsDate(CurrentVal) = False Then
                sheetChallan.Cells(r, c).FillColor = Color.Red

            Else


                ' Each DateDiff("d", a, b) gives the number of days from a to b, so a positive
                ' first term means the value lies after today. The "31/03/" & AccYear string is
                ' converted to a date under the current culture, so a day-first date format is
                ' assumed.
                If DateDiff("d", Date.Today, CurrentVal) > 0 Or DateDiff("d", "31/03/" & AccYear, CurrentVal) < 0 Then
                    Exit Sub
                End If
                If isLeap = True Then
                    If DateDiff("d", "31/03/" & AccYear + 1, CurrentVal) > 0 Or DateDiff("d", "31/03/" & AccYear, CurrentVal) < 0 Then
                        sheetChallan.Cells(r, c).FillColor = Color.White
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
