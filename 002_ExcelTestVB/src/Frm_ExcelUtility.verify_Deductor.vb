' Checks the "Deductor Details" worksheet of a DevExpress workbook cell by cell, turning each
' failing cell red and adding an entry to the error list, while also cleaning some values and
' writing computed totals back into the sheet. verify_Deductor visits the zero-based rows 0 to 50
' and picks a rule for each row index in a Select Case. Column 1 holds the main value and column 2
' a second value on some rows. It reads form-level state it does not set (workbook, FormName and
' the dl* totals), so those totals must be computed before it runs for rows 32 to 36 to be right.
' It writes sheetDeductor, Global_TAN, Global_TANNo and strOrgnaisation for code that runs later.
' Several rules read cells of other rows (11, 12, 13, 15, 48, 50), so they depend on the sheet's
' fixed layout as well as on which rows earlier cases in the same pass have already rewritten.
Imports DevExpress.Spreadsheet
Imports System.Net.Http

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' AccYear is read only through Val, which takes the leading digits and stops at the first
    ''' other character. So "2026" gives 2026, "2025-26" gives 2025, and an empty or non-numeric
    ''' year gives 0, which turns off both the 2026 defaults and the post-2009 contact checks. Cell
    ''' indexes are zero-based, so row index r is sheet row r + 1, and that 1-based number is what
    ''' each error entry reports.
    ''' </summary>
    Private Sub verify_Deductor(AccYear As String)

        ' Lookup, row count and the start log all run before the Try, so a failure here reaches
        ' the caller instead of being added to the error list.
        sheetDeductor = workbook.Worksheets.Item("Deductor Details")
        Dim DeductorRowCount As Integer = sheetDeductor.GetDataRange.BottomRowIndex
        ' Declared outside the loop so the Catch can still read the row that was being processed
        ' when an exception occurred.
        Dim rowCount As Integer = 0
        ' Column index 1 is sheet column B and holds the value checked on each row. Cases that
        ' need a second value hard-code column 2 (C).
        Dim columnCount As Integer = 1



        ' The matching end entry is written only when the loop finishes without an exception.
        CreateLog("verify_Deductor Checking.. start", "Excel 26Q", "verify_Deductor")

        Try

            ' Always 51 rows, whatever the sheet's data range is. Rows with no Case here (8, 13,
            ' 28 to 31, 37, 44 to 46, 48, 50) and the empty cases 19 and 21 only get their fill
            ' reset.
            For rowCount = 0 To 50


                ' Clears column 1's colour before each rule runs, so red left from an earlier pass
                ' disappears unless this pass marks the cell again. Column 2 cells are not reset
                ' here.
                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White

                Select Case rowCount
                    Case 0 'TAN
                        ' The TAN is checked as displayed, without trimming, so whether
                        ' surrounding spaces fail depends on IsValidTAN.
                        If IsValidTAN(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = False Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            ' Every error entry passes the sheet label, the 1-based row, the
                            ' cell's displayed text, a message, an A1 cell reference and "0", in
                            ' that order.
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid TAN.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If
                        ' The TAN is upper-cased and written back even when it failed the
                        ' check. It is not trimmed. Global_TAN keeps it for use outside this
                        ' method, and Global_TANNo too (generation's receipt and challan checks
                        ' read that one).
                        Global_TAN = sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString().ToUpper
                        Global_TANNo = Global_TAN
                        sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(Global_TAN)

                    Case 1 'PAN 
                        ' The deductor PAN is optional. An empty or blank cell skips IsValidPAN
                        ' and adds no error.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> "" Then

                            If IsValidPAN(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = False Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid PAN.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If
                        ' Written back trimmed and upper-cased whether or not it passed. The GSTN
                        ' rule in row 18 later reads this same cell after this rewrite.
                        sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()).ToUpper())

                    Case 2 'Name of Deductor 
                        ' The name must have 1 to 75 characters after trimming. For example, a
                        ' 76-character name or one made only of spaces is flagged.
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) <= 0 Or Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) > 75 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Name of Deductor", sheetDeductor.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")

                        End If
                        ' Stored trimmed even when it failed the length check, so later readers of
                        ' strOrgnaisation may get an empty or over-long name.
                        strOrgnaisation = Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())

                    Case 3 'Branch / Division

                        ' Branch / Division is checked for presence only. Its length is not
                        ' limited here.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Branch/ Division", sheetDeductor.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 4 'Flat / Door/ Block No.
                        ' Required, with at most 25 characters after trimming. Empty and 26
                        ' characters are both flagged.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Or Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) > 25 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Flat / Door/ Block No.", sheetDeductor.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 5 'Name of Premises / Building
                        ' Rows 5 to 7 are optional. They are flagged only when longer than 25
                        ' trimmed characters.
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) > 25 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Name of Premises / Building", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 6 'Road / Street / Lane
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) > 25 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Road / Street / Lane", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If
                    Case 7 'Area / Locality
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) > 25 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Area / Locality", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 9 'STATE
                        ' An empty state is flagged here. Any other value goes to CheckStateName
                        ' with the same row and column for its own checks.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid STATE", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        Else
                            CheckStateName(rowCount, columnCount)
                        End If

                        ' From a year of 2026 on, an empty column 2 beside the state gets the
                        ' fixed text "91". For example, AccYear "2026-27" gives Val 2026 and
                        ' writes it, while "2025-26" gives 2025 and leaves the cell alone. The
                        ' value written is not validated.
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, 2).SetValue(("91"))
                            End If
                        End If

                    Case 10 'PIN
                        ' PIN is checked only for presence. Digits and length are not checked
                        ' here.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid PIN", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 11 'STD
                        ' An STD code longer than 5 characters is flagged, but an empty one passes
                        ' here. Row 26 later requires it when a telephone number is present.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()).Length > 5 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid STD", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                        ' From 2026 on, an empty column 2 beside the STD row gets "INDIA", by the
                        ' same year rule as row 9.
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, 2).SetValue(("INDIA"))
                            End If
                        End If

                    Case 12 'TELEPHONE NUMBER
                        ' Over 10 trimmed characters is flagged. Empty is allowed here, and row 26
                        ' later requires row 26 or this row to be filled.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()).Length > 10 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Telephone Number", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If
                    Case 14 'CHANGE OF THE ADDRESS OF THE DEDUCTOR SINCE LAST RETURN

                        ' Comparison is made after upper-casing and trimming, so "", "na", " NA "
                        ' and "Na" all fail.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Or Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString().ToUpper) = "NA" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Change of Address of Deductor ", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If
                    Case 15
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' Status only has to be non-empty here. Rows 38 to 43 and 49 convert this
                        ' row's text with GetCompTypeCode.
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Status of Deductor.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 16 'Name of the Person Responsible for Deduction
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If
                        ' Column 2 is not covered by the reset at the top of the loop, so a red
                        ' fill on the responsible person's PAN from an earlier pass is cleared
                        ' here before it is checked again.
                        If sheetDeductor.Cells.Item(rowCount, 2).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, 2).FillColor = Color.White
                        End If
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Name of the Person Responsible for Deduction.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                        ' Both this length check and IsValidPAN below can fire on the same cell,
                        ' so a PAN that is too long can add two entries with the same message.
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString())) > 10 Then
                            sheetDeductor.Cells.Item(rowCount, 2).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString(), "Invalid PAN of Responsible Person.", sheet.Cells.Item(rowCount, 2).GetReferenceA1.ToString(), "0")
                        End If

                        ' Unlike the deductor PAN in row 1, this PAN is checked even when empty,
                        ' so whether a blank passes depends on IsValidPAN.
                        If IsValidPAN(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) = False Then
                            sheetDeductor.Cells.Item(rowCount, 2).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString(), "Invalid PAN of Responsible Person.", sheet.Cells.Item(rowCount, 2).GetReferenceA1.ToString(), "0")
                        End If
                        ' Written back trimmed and upper-cased whatever the checks decided.
                        sheetDeductor.Cells.Item(rowCount, 2).SetValue(Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()).ToUpper())

                    Case 17 'Designation of the Person Responsible
                        ' The two checks are ElseIf branches, so a cell gets at most one entry.
                        ' Empty gets the first message, and a 21-character designation gets the
                        ' length message.
                        If Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Designation of the Person Responsible.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        ElseIf Len(Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString())) > 20 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Designation Length of the Person Responsible.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 18 'Address of Responsible Person

                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' Presence only. The address has no length limit here.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Address of Responsible Person.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                        'GSTN validation
                        Dim TdsDedType As String = Trim(sheetDeductor.Cells.Item(1, 1).DisplayText.ToString())

                        ' The GSTN in column 2 is checked only when present. The type it depends
                        ' on comes from row 1 column 1, the cell Case 1 rewrote upper-cased
                        ' earlier in this pass, so lower-case input still matches the codes below.
                        ' An empty type or one of the four PAN codes flags the GSTN. For example,
                        ' "pannotavbl" in that cell becomes "PANNOTAVBL" and flags any GSTN. Any
                        ' other non-empty type sends the GSTN to Check15DigitGSTN.
                        If Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) <> "" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) <> "" And TdsDedType = "" Then
                                ' TDS Deduction Type is empty - mark as error
                                sheetDeductor.Cells.Item(rowCount, 2).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString(), "Invalid GSTN.", sheetDeductor.Cells.Item(rowCount, 2).GetReferenceA1.ToString(), "0")
                            ElseIf Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) <> "" And (TdsDedType = "PANNOTREQD" Or TdsDedType = "PANNOTAVBL" Or TdsDedType = "PANINVALID" Or TdsDedType = "PANAPPLIED") Then
                                ' TDS Deduction Type is one of the PAN-related options - mark as error
                                sheetDeductor.Cells.Item(rowCount, 2).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString(), "Invalid GSTN.", sheetDeductor.Cells.Item(rowCount, 2).GetReferenceA1.ToString(), "0")
                            ElseIf Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) <> "" And TdsDedType <> "" Then
                                ' TDS Deduction Type is selected and GSTN/PAN is entered - validate as GSTN
                                Check15DigitGSTN(rowCount, 2)
                            End If
                        End If

                        ' Column 2 is written back trimmed and upper-cased even when it is empty
                        ' or was flagged.
                        sheetDeductor.Cells.Item(rowCount, 2).SetValue(Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()).ToUpper())
                    ' No rule for this row. The e-mail checked in row 27 is read from row 13.
                    Case 19 'Email

                    Case 20 'Telephone Number.
                        ' Same year rule as row 9: from 2026 on, an empty column 2 gets "91".
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, 2).SetValue(("91"))
                            End If
                        End If

                    ' No rule for this row.
                    Case 21 'Extention Number.

                    Case 22 'Pincode.
                        ' Same year rule as row 11: from 2026 on, an empty column 2 gets "INDIA".
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, 2).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, 2).SetValue(("INDIA"))
                            End If
                        End If

                    Case 23 'State 
                        ' Same presence check and CheckStateName handoff as row 9, for the
                        ' responsible person's state.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid State.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        Else
                            CheckStateName(rowCount, columnCount)
                        End If

                    Case 24 'Pin Code.
                        ' Presence only, as in row 10.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid PIN.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If

                    Case 25 'Std Code.
                        ' Same 5-character limit as row 11. An empty value passes.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()).Length > 5 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid STD", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If
                    Case 26 'Tel/Fax No.
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' Clearing row 11's red also removes any mark Case 11 set earlier in this
                        ' pass, though its error entry stays listed. Only the STD check below can
                        ' mark row 11 red again.
                        If sheetDeductor.Cells.Item(11, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(11, columnCount).FillColor = Color.White
                        End If
                        ' Over 10 trimmed characters is flagged with the mobile message, whatever
                        ' AccYear is.
                        If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()).Length > 10 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Mobile Number", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                        End If
                        If Val(AccYear) > 2009 Then
                            ' With a year after 2009, at least one of this row and row 12 must be
                            ' filled. For example, both blank with AccYear "2015" is flagged,
                            ' while AccYear "" gives Val 0 and skips this and the STD check.
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" And Trim(sheetDeductor.Cells.Item(12, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Telephone No.", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                            End If


                            ' A telephone number in row 12 needs an STD code in row 11. The entry
                            ' is listed as row 12, the 1-based number of index 11, not against the
                            ' current row.
                            If Trim(sheetDeductor.Cells.Item(12, columnCount).DisplayText.ToString()) <> "" Then
                                If Trim(sheetDeductor.Cells.Item(11, columnCount).DisplayText.ToString()) = "" Then
                                    sheetDeductor.Cells.Item(11, columnCount).FillColor = Color.Red
                                    AddErrorInList("Deductor Detail", 12, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid STD No.", sheet.Cells.Item(11, columnCount).GetReferenceA1.ToString(), "0")
                                End If

                            End If
                        End If
                    Case 27 'Tel/Fax No.
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If
                        If Val(AccYear) > 2009 Then
                            ' With a year after 2009, at least one of this row and row 13 must be
                            ' filled.
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" And Trim(sheetDeductor.Cells.Item(13, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid EMAIL", sheet.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                            ' The row 13 e-mail goes to IsValidEmail even when empty, so a blank
                            ' e-mail is flagged if IsValidEmail rejects empty text.
                            If IsValidEmail(sheetDeductor.Cells.Item(13, columnCount).DisplayText.ToString()) = False Then
                                sheetDeductor.Cells.Item(13, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", 14, sheetDeductor.Cells.Item(13, columnCount).DisplayText.ToString(), "Invalid EMAIL", sheet.Cells.Item(13, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If
                    Case 32 'TOTAL NUMBER OF DEDUCTEE / CONTRATOR / VENDOR
                        ' Rows 32 to 36 end up holding totals kept in the form's fields, not what
                        ' was typed. A non-positive or non-numeric entry is first set to 0 before
                        ' being replaced.
                        If Val(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).Value = 0
                        End If
                        ' Whatever the sheet held, this cell now holds dlDeducteeTotal, so that
                        ' field must be filled before this method runs.
                        sheetDeductor.Cells.Item(rowCount, columnCount).Value = dlDeducteeTotal

                    Case 33 'TOTAL AMOUNT OF PAYMENT
                        If Val(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).Value = 0
                        End If
                        ' Replaced with dlTotalAmountofPayment in every case.
                        sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(dlTotalAmountofPayment)

                    Case 34 'TOTAL AMOUNT OF CHALLAN AS ENTERED BY DEDUCTOR
                        If Val(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).Value = 0
                        End If
                        ' Replaced with dlChallanTotal in every case.
                        sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(dlChallanTotal)

                    Case 35 'TOTAL NUMBER OF CHALLAN
                        If Val(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).Value = 0
                        End If

                        ' Only 26Q and 27Q overwrite this row with dlTotalNoChallan. Other forms
                        ' keep the typed count, or 0 if it was not positive.
                        If FormName = "26Q" Or FormName = "27Q" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(dlTotalNoChallan)
                        End If
                    Case 36
                        If Val(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <= 0 Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).Value = 0
                        End If

                        ' With n = dlTotalNoDeductee, 27Q writes n, which then equals the value
                        ' read back, so nothing else changes. Other forms write n + 1, which
                        ' differs from n, so the check below writes n + 1 again. For example, n =
                        ' 5 gives 5 for 27Q and 6 for every other form.
                        If FormName = "27Q" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(dlTotalNoDeductee)
                        Else
                            sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(dlTotalNoDeductee + 1)
                        End If

                        If Val(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> dlTotalNoDeductee Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).SetValue(dlTotalNoDeductee + 1)
                        End If

                    Case 38 'PAN OF MINISTRY / PERSONNEL AND PUBLIC GRIEVANCES WITH LTU
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' GetCompTypeCode turns the row 15 status text into a code. Code "A"
                        ' requires this field. A code outside A, S, D, E, G, H, L and N requires
                        ' it to be empty. Codes S, D, E, G, H, L and N get no check.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "A" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red

                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid PAO Code", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "N" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid PAO Code", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 39 'PAN OF DRAWING AND DISBURSING OFFICER (DDO)

                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' Same three-way rule as row 38, for the DDO field: required for "A",
                        ' forbidden for codes outside the listed set, unchecked otherwise.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "A" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid DDO Code", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "N" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid DDO Code", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If
                    Case 40 'Ministry Name
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If
                        ' Codes "A", "D" and "G" require a ministry name. The ElseIf forbids one
                        ' for any code outside A, S, E, H, L and N. D and G never reach it because
                        ' the first branch takes them. S, E, H, L and N get no check.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "A" Or GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "D" Or GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "G" Then

                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Ministry Name", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "N" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Ministry Name", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 41 'Other Ministry Name
                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' The value compared with "Others" is this row's own cell, the same one
                        ' tested for emptiness inside.
                        If Trim(sheetDeductor.Cells.Item(41, columnCount).DisplayText.ToString()) = Trim("Others") Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid Other Ministry Name", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 42 'PAO REGISTRATION NUMBER

                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' There is no required case here. The field must be empty when the status
                        ' code is outside A, S, D, E, G, H, L and N, and is otherwise unchecked.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "N" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid PAO Registration No.", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If
                    Case 43 'DDO Registration number

                        If sheetDeductor.Cells.Item(rowCount, columnCount).FillColor.ToKnownColor.ToString().ToUpper = "RED" Then
                            sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.White
                        End If

                        ' Same rule as row 42, for the DDO registration number.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) <> "N" Then
                            If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid DDO Registration No.", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 47 'Whether this statement is being furnished for Last Deductor from whom TDS/TCS has been deducted / DI / Post dated Statement u/s 200(3)
                        ' For forms other than 24Q, this row is derived from row 48: "Yes" when
                        ' row 48 has text, "No" otherwise. Whatever was typed is overwritten, and
                        ' the two ifs are exclusive, so exactly one runs. For 24Q this row is left
                        ' as it is.
                        If FormName <> "24Q" Then
                            If Trim(sheetDeductor.Cells.Item(48, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).Value = ("Yes")
                            End If
                            If Trim(sheetDeductor.Cells.Item(48, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).Value = ("No")
                            End If
                        End If
                    Case 49 'Whether this statement is being furnished for Last Deductor from whom TDS/TCS has been deducted / DI / Post dated Statement u/s 200(3)
                        ' For 24Q, this row becomes "Yes" or "No" from row 50 in the same way. For
                        ' other forms with status code "A" or "S", it is required only when
                        ' CheckBookEntryForAIN(13) returns True.
                        If FormName = "24Q" Then
                            If Trim(sheetDeductor.Cells.Item(50, columnCount).DisplayText.ToString()) <> "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).Value = ("Yes")
                            End If
                            If Trim(sheetDeductor.Cells.Item(50, columnCount).DisplayText.ToString()) = "" Then
                                sheetDeductor.Cells.Item(rowCount, columnCount).Value = ("No")
                            End If

                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "A" Or GetCompTypeCode(Trim(sheetDeductor.Cells.Item(15, columnCount).DisplayText.ToString())) = "S" Then
                            If CheckBookEntryForAIN(13) = True Then
                                If Trim(sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString()) = "" Then
                                    sheetDeductor.Cells.Item(rowCount, columnCount).FillColor = Color.Red
                                    AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), "Invalid AIN Number.", sheet.Cells.Item(12, columnCount).GetReferenceA1.ToString(), "0")
                                End If

                            End If

                        End If


                End Select
            Next
            ' Reached only when all 51 rows were processed. An exception ends the pass at the
            ' row that raised it, and the Catch below lists it against that row, so the data does
            ' not pass as verified with the remaining rows unchecked.
            CreateLog("verify_Deductor Checking.. End", "Excel 26Q", "verify_Deductor")

        Catch ex As Exception
            ' Exceptions are logged with the form's Name as the source, unlike the start and end
            ' entries, which use "Excel 26Q".
            CreateLog(ex, Me.Name, "verify_Deductor")
            ' The error entry carries the exception's message instead of a field-specific one and
            ' points at the cell of the row where the pass stopped.
            AddErrorInList("Deductor Detail", rowCount + 1, sheetDeductor.Cells.Item(rowCount, columnCount).DisplayText.ToString(), ex.Message, sheetDeductor.Cells.Item(rowCount, columnCount).GetReferenceA1.ToString(), "0")
        End Try
    End Sub


End Class
