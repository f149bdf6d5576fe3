' Validates and normalises each data row of the "Section 194P Details" worksheet in place. It
' recolours cells, fills blanks with 0.00, and overwrites several columns with counts or with the
' results of the CalculateTotal194P and CalculateSubstract_194P helpers. Rows are read from index
' 2 down to the first row whose columns 0 and 2 are both blank. Within a row, columns 0 to 70 are
' visited in ascending order, so derived columns see values already normalised earlier in the same
' pass. Each rejected cell is painted red and reported through AddErrorInList with the sheet name,
' one-based row, cell text, message and A1 reference. AccYear, dlTotalNoSalary and iDeducteeInfo
' are form-level state set by this routine.
Imports DevExpress.Spreadsheet
Imports DevExpress.RichEdit
Imports DevExpress.Office
Imports unvell.Common
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid.Selection
Imports unvell.ReoGrid
Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.Actions


Partial Public Class Frm_ExcelUtility
    Inherits Form

    Public Sub verifySection194P_Details()
        Dim lval As Integer
        ' c is the zero-based row index and d the zero-based column index; both are Doubles, but
        ' the loops step by 1 from whole numbers, so they always hold whole values when passed to
        ' Cells.
        Dim c, d As Double
        Dim dTDSAmountSalary16V, dTDSAmountSalary16VI As Double
        dTDSAmountSalary16V = 0
        dTDSAmountSalary16VI = 0
        ' iDeducteeInfo is zeroed here and raised once per processed row, so after a clean run it
        ' equals the number of rows checked in this call.
        iDeducteeInfo = 0
        Try
            SalaryRows = 0

            ' A workbook with fewer than 10 sheets returns at once: nothing is validated,
            ' recoloured or logged, and no error is reported.
            If workbook.Sheets.Count < 10 Then
                Exit Sub
            End If
            ' AccYear takes the first four characters of the text in row 30, column 1 of the
            ' deductor sheet, and is later compared numerically with 2020 and 2022. Text shorter
            ' than four characters makes Substring throw, which lands in the Catch block before
            ' any row is touched.
            AccYear = sheetDeductor.Cells(30, 1).DisplayText.ToString.Substring(0, 4)
            ' The sheet is looked up by exact name; if no sheet has that name, the exception is
            ' caught below and no row is processed.
            SheetSalary194P = workbook.Worksheets("Section 194P Details")
            ' BottomRowIndex is zero-based and only caps the scan; the blank-row test below
            ' usually ends it earlier.
            lval = SheetSalary194P.GetDataRange().BottomRowIndex
            dlTotalNoSalary = 0
            ' is115BAC_194P holds the upper-cased, trimmed text of column 4 of the current row, so
            ' "yes" and " Yes " both match "YES" in the checks below.
            Dim is115BAC_194P As String = ""
            ' Scanning starts at index 2, so the first two rows of the sheet are never validated
            ' or changed.
            For c = 2 To lval
                ' A row counts as the end of the data only when columns 0 and 2 are both blank. A
                ' row with just a PAN in column 1 still ends the scan, and rows after such a gap
                ' are never examined.
                If Trim(SheetSalary194P.Cells(c, 0).DisplayText.ToString) = "" And Trim(SheetSalary194P.Cells(c, 2).DisplayText.ToString) = "" Then
                    Exit For
                End If
                ' dlTotalNoSalary receives the zero-based index of the last row reached, not a
                ' count. For data rows 2 to 6 it ends at 6, while iDeducteeInfo ends at 5.
                dlTotalNoSalary = c
                ' 71 columns are visited per row; columns 68 to 70 match no case, so they only get
                ' the white reset below.
                For d = 0 To 70
                    is115BAC_194P = SheetSalary194P.Cells(c, 4).DisplayText.Trim.ToUpper
                    ' Every visited cell is first reset to white, which clears red marks left by
                    ' an earlier run. A cell ends red only if a case below paints it again in this
                    ' pass.
                    SheetSalary194P.Cells(c, d).FillColor = Color.White

                    Select Case d
                        Case 0
                            SheetSalary194P.Cells(c, d).FillColor = Color.White
                            If DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText) = "" Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                ' c + 1 converts the zero-based row index into the one-based row
                                ' number shown to the user.
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Serial No .", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            ElseIf Not (IsNumeric(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText))) Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Serial No .", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            End If

                        Case 1
                            ' The PAN is trimmed and upper-cased in the sheet before IsValidPAN
                            ' runs. The cell keeps the normalised text even when it fails the
                            ' check.
                            SheetSalary194P.Cells(c, d).SetValue(Trim(SheetSalary194P.Cells(c, d).DisplayText.ToString).ToUpper)
                            If Not IsValidPAN(UCase(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText))) Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid PAN", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            End If
                        Case 2
                            ' Column 2 is replaced by whatever xplaceName returns for its current
                            ' text, with no validation of its own.
                            SheetSalary194P.Cells(c, d).SetValue(xplaceName(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)))
                        Case 3
                            ' Columns 3 and 4 are only checked for being non-blank; their content
                            ' is not compared with any list here.
                            If DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText) = "" Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Employee Category", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            End If
                        Case 4
                            If DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText) = "" Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Please Select for taxation u/s 115BAC", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            End If
                        Case 5
                            ' Val returns 0 for blank text or text that does not start with a
                            ' number, so "" and "abc" are both reported as an invalid gross
                            ' pension.
                            If Val(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)) = 0 Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Gross Pension", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            ElseIf Val(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)) > 0 Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.White

                            End If

                        Case 6
                            Dim iVSDcount As Integer = 0
                            ' This check reads the count as entered, before the count is rewritten
                            ' below. A blank column 6 is therefore reported red even though it is
                            ' then filled with the computed count.
                            If Val(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)) = 0 Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Count of Section 16 Detail Records ", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                            ElseIf Val(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)) > 0 Then
                                SheetSalary194P.Cells(c, d).FillColor = Color.White
                            End If

                            ' The count is the number of columns 7 and 8 holding a positive
                            ' amount. For example, 50000 and 0 give 1, and 40000 and 2500 give 2.
                            If Val(SheetSalary194P.Cells(c, 7).DisplayText) > 0 Then
                                iVSDcount = iVSDcount + 1
                            End If
                            If Val(SheetSalary194P.Cells(c, 8).DisplayText) > 0 Then
                                iVSDcount = iVSDcount + 1
                            End If

                            SheetSalary194P.Cells(c, d).SetValue(iVSDcount)
                        Case 7
                            ' The same condition recurs in many cases below: AccYear between 2020
                            ' and 2022 inclusive and column 4 equal to "YES". For AccYear 2021
                            ' with "YES", a standard deduction of 60000 exceeds the 50000 limit
                            ' and is flagged. For AccYear 2023, the 75000 limit in the Else branch
                            ' applies and 60000 passes.
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 50000 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Standard deduction", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If Val(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)) > 75000 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Standard deduction", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            End If
                        Case 8
                            ' Under that condition, any positive amount in this column is
                            ' rejected. Otherwise a blank cell becomes 0.00 so the total in column
                            ' 9 reads a number.
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 9
                            ' Columns are walked left to right, so columns 7 and 8 named in the
                            ' list were already normalised earlier in this same pass. Column 9
                            ' then feeds column 10 just after it.
                            SheetSalary194P.Cells(c, d).SetValue(CalculateTotal194P(c, d, "7,8"))
                        Case 10
                            ' Column 10 comes from CalculateSubstract_194P over column 5 and the
                            ' column 9 value written one step earlier.
                            SheetSalary194P.Cells(c, d).SetValue(CalculateSubstract_194P(c, d, "5,9"))
                        Case 11
                            If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                SheetSalary194P.Cells(c, d).SetValue("0.00")
                            End If

                        Case 12
                            ' Column 12 is built from column 10, computed just above, and column
                            ' 11, whose blank was turned into 0.00 one step earlier.
                            SheetSalary194P.Cells(c, d).SetValue(CalculateTotal194P(c, d, "10,11"))
                        Case 13
                            ' The count is the number of groups with at least one positive amount.
                            ' Column 14 forms a group by itself, and the triples from 17–19
                            ' through 56–58 form 14 more, so the result ranges from 0 to 15.
                            ' Columns 15 and 16 are not counted.
                            Dim iCntSection10 As Integer = 0
                            If Val(SheetSalary194P.Cells(c, 14).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            ' For example, 2400 in column 14, 500 in column 18 and 1000 in column
                            ' 30 give a count of 3. Two positive cells inside the same triple
                            ' still add only 1.
                            If Val(SheetSalary194P.Cells(c, 17).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 18).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 19).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 20).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 21).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 22).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 23).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 24).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 25).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 26).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 27).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 28).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 29).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 30).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 31).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 32).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 33).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 34).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 35).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 36).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 37).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 38).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 39).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 40).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 41).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 42).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 43).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 44).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 45).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 46).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 47).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 48).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 49).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 50).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 51).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 52).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 53).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 54).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 55).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            If Val(SheetSalary194P.Cells(c, 56).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 57).DisplayText) > 0 Or Val(SheetSalary194P.Cells(c, 58).DisplayText) > 0 Then
                                iCntSection10 = iCntSection10 + 1
                            End If

                            ' This count is written before columns 14 to 58 are visited in this
                            ' pass. Their later blank-to-0.00 fills cannot change it, because zero
                            ' is never counted as positive.
                            SheetSalary194P.Cells(c, d).SetValue(iCntSection10)
                        Case 14
                            ' Columns 14, 15, 17, 19 and 20 follow the same rule as column 8:
                            ' reject any positive amount under the 2020–2022 "YES" condition,
                            ' otherwise fill a blank with 0.00.
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 15
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 16
                            ' Under the 2020–2022 "YES" condition, any positive value in column 16
                            ' is flagged. Otherwise the separate 150000 cap below applies.
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                ' Outside that condition the cap is inclusive: 150000 passes and
                                ' 150001 is flagged.
                                If Val(DBNullToStr(SheetSalary194P.Cells(c, d).DisplayText)) > 150000 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Deduction in 80C", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 17
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 18
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                ' Columns 18, 21 and 22 also go through CheckAmountSalary_194P,
                                ' which is called before the blank fill and so sees the cell as
                                ' entered.
                                CheckAmountSalary_194P(c, d)
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 19
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 20
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 21
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                CheckAmountSalary_194P(c, d)
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        Case 22
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            Else
                                CheckAmountSalary_194P(c, d)
                                If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                    SheetSalary194P.Cells(c, d).SetValue("0.00")
                                End If
                            End If
                        ' Columns 23 to 25 get no regime check; blanks are only replaced by 0.00.
                        Case 23, 24, 25
                            If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                SheetSalary194P.Cells(c, d).SetValue("0.00")
                            End If

                        ' Columns 26 to 58 are only checked under the 2020–2022 "YES" condition.
                        ' They get no blank fill, so empty cells stay empty.
                        Case 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47, 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58
                            If AccYear >= 2020 And AccYear <= 2022 And is115BAC_194P = "YES" Then
                                If Val(SheetSalary194P.Cells(c, d).DisplayText) > 0 Then
                                    SheetSalary194P.Cells(c, d).FillColor = Color.Red
                                    AddErrorInList("Section 194P Details", c + 1, SheetSalary194P.Cells(c, d).DisplayText.ToString, "Invalid Amount due to opting taxtion", SheetSalary194P.Cells(c, d).GetReferenceA1().ToString, "0")
                                End If
                            End If

                        Case 59
                            ' Column 59 is filled before column 60 is computed from it in the next
                            ' iteration.
                            If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                SheetSalary194P.Cells(c, d).SetValue("0.00")
                            End If
                        Case 60
                            ' Column 60 comes from CalculateSubstract_194P over column 12, written
                            ' earlier in this row, and column 59, normalised just before.
                            SheetSalary194P.Cells(c, d).SetValue(CalculateSubstract_194P(c, d, "12,59"))
                        Case 61, 62, 63, 64

                            ' Columns 61 to 64 get 0.00 when blank, so the two helper calls in
                            ' column 65 read numbers.
                            If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                SheetSalary194P.Cells(c, d).SetValue("0.00")
                            End If
                        Case 65
                            ' Both working totals are cleared first so no amount from the previous
                            ' row or column carries into this row's column 65.
                            dTDSAmountSalary16V = 0
                            dTDSAmountSalary16VI = 0
                            ' Column 65 is the sum of two helper results: CalculateTotal194P over
                            ' columns 61 and 63, and CalculateSubstract_194P over columns 64 and
                            ' 62, in that order.
                            dTDSAmountSalary16V = CalculateTotal194P(c, d, "61,63")
                            dTDSAmountSalary16VI = CalculateSubstract_194P(c, d, "64,62")
                            ' The sum of the two Doubles is passed through Val before being
                            ' written to the cell.
                            SheetSalary194P.Cells(c, d).SetValue(Val(dTDSAmountSalary16V + dTDSAmountSalary16VI))

                        Case 66
                            ' Column 66 is filled when blank so the helper call in column 67 reads
                            ' a number.
                            If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                SheetSalary194P.Cells(c, d).SetValue("0.00")
                            End If
                        Case 67
                            ' A blank column 67 becomes 0.00 and is not recomputed. Only a
                            ' non-blank cell is replaced by CalculateSubstract_194P over columns
                            ' 65 and 66.
                            dTDSAmountSalary16VI = 0
                            If SheetSalary194P.Cells(c, d).DisplayText.Trim = "" Then
                                SheetSalary194P.Cells(c, d).SetValue("0.00")
                            Else
                                dTDSAmountSalary16VI = CalculateSubstract_194P(c, d, "65,66")
                                SheetSalary194P.Cells(c, d).SetValue(dTDSAmountSalary16VI)
                            End If
                    End Select
                Next
                ' Raised once per row that passed the blank-row test and had all 71 columns
                ' visited.
                iDeducteeInfo = iDeducteeInfo + 1

            Next
            ' Written only when the loop finishes without an exception; the Catch path logs the
            ' exception instead.
            CreateLog("verifySection194P_Details Checking.. End", "Excel 24Q", "verifySection194P_Details")
        Catch ex As Exception
            ' An exception stops processing at the current cell. Rows and cells already changed
            ' keep their values and colours, and the exception is not rethrown, so the caller sees
            ' only the log entry.
            FinishWaiting()
            CreateLog(ex, Me.Name, "verifySection194P_Details")
        End Try
    End Sub

End Class
