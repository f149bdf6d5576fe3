' Checks the fixed-layout collector sheet of a 27EQ workbook in one top-to-bottom pass over rows 0
' to 50 of column B, with each row holding one field and some rows also checking or filling column
' C. A failing cell is shaded red and reported through AddErrorInList with its 1-based row,
' displayed text, message and cell address. Along the way it uppercases identifiers in place,
' fills a default country code and country from account year 2026, copies the TAN and organisation
' name into shared fields, and overwrites the summary rows 32 to 36 with totals held in shared
' fields. Because rows are visited in order, later checks read values that earlier rows have
' already rewritten. The status in row 15 decides which government-office rows from 38 to 49 are
' required or must be blank.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports BrasatiaPostActivity
Imports BrasatiaDownload.Ext
Imports MySql.Data.MySqlClient
Imports unvell.ReoGrid
Imports unvell.ReoGrid.DataFormat
Imports System.Math
Imports System.Net.Mail
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports ExtExpress
Imports Express
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports BrasatiaDownload
Imports System.Runtime.InteropServices.Marshal
Imports DevExpress.XtraSpreadsheet.Model
Imports RegistrationCommn
Imports System.Data.SqlClient
Imports System.Net.Http
Imports Newtonsoft.Json
Imports DevExpress.Office.Crypto
Imports DevExpress.Spreadsheet.Functions
Imports DevExpress.XtraRichEdit.Model.History
Imports Newtonsoft.Json.Linq
Imports System.Security.Policy
Imports System.IO.Compression
Imports ExcelTestVB.Frm_ExcelUtility

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' AccYear is read with Val, which takes only its leading digits. So "2026" gives 2026, and
    ''' text with no leading number gives 0, which turns off every year-dependent check and default
    ''' below. Nothing is returned: results show only as red shading and as entries added through
    ''' AddErrorInList.
    ''' </summary>
    Private Sub verify_Deductor27EQ(ByVal AccYear As String)

        ' The worksheet is chosen by name and kept in the shared MdlMain.sheetDeductor, and every
        ' check below reads and writes the sheet through that shared field.
        MdlMain.sheetDeductor = workbook.Worksheets("Collector Details")

        Dim lastR As Integer = sheetDeductor.GetDataRange.BottomRowIndex
        Dim r As Integer = 0
        ' Column index 1 is column B, where each field's value sits. Column C (index 2) holds a
        ' second value on some rows, such as the responsible person's PAN, the GSTN, or the
        ' country code and country defaults.
        Dim c As Integer = 1


        CreateLog("verify_Deductor Checking.. start", "Excel 27EQ", "verify_Deductor")

        Try

            ' Row indexes are fixed field positions, with row 0 the TAN and row 15 the status.
            ' Rows with no Case below (8, 13, 28 to 31, 37, 44 to 46, 48 and 50) are only reset to
            ' white, although rows 13 and 48 are read from other cases.
            For r = 0 To 50
                ' Clearing the column B shade first means a cell corrected since the last run
                ' stops showing red. Only cells that fail in this pass are shaded again.
                sheetDeductor.Cells(r, c).FillColor = Color.White

                Select Case r
                    Case 0 'TAN

                        If IsValidTAN(sheetDeductor.Cells(r, c).DisplayText.ToString) = False Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid TAN.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If


                        ' The TAN is stored and written back uppercased even when it failed the
                        ' check, so Global_TAN and Global_TANNo hold the sheet's text after this
                        ' row either way.
                        Global_TAN = sheetDeductor.Cells(r, c).DisplayText.ToString.ToUpper()
                        Global_TANNo = Global_TAN
                        sheetDeductor.Cells(r, c).SetValue(Global_TAN)

                    Case 1
                        ' The collector PAN is optional: a blank cell passes, and only non-blank
                        ' text goes to IsValidPAN.
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) <> "" Then
                            If IsValidPAN(sheetDeductor.Cells(r, c).DisplayText.ToString) = False Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid PAN.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                        ' This cell is written back trimmed and uppercased whatever the result.
                        ' Row 18 later reads it and compares it with uppercase placeholder values,
                        ' which relies on this rewrite having happened earlier in the same loop.
                        sheetDeductor.Cells(r, c).SetValue(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString).ToUpper)

                    Case 2 'NAME OF COLLECTOR
                        ' Length is taken after trimming, so a name of only spaces counts as 0 and
                        ' fails. Names of 1 to 75 characters pass, and a 76-character name fails.
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) <= 0 Or Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) > 75 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Name of Deductor", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                        ' The name is kept in the shared strOrgnaisation even when it is invalid,
                        ' trimmed but not uppercased.
                        strOrgnaisation = Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)
                    Case 3
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Branch/ Division", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                    Case 4
                        ' This field is required and may be at most 25 characters after trimming.
                        ' Rows 5 to 7 below keep only the 25-character limit and may be left
                        ' blank.
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Or Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) > 25 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Flat / Door/ Block No.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                    Case 5
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) > 25 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Name of Premises / Building", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If


                    Case 6
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) > 25 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Road / Street / Lane", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If


                    Case 7
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) > 25 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Area / Locality", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                    Case 9  'STATE
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid STATE", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        Else
                            ' A non-blank state is handed to CheckStateName with its position for
                            ' any further checking. A blank state is reported here instead.
                            CheckStateName(r, c)
                        End If
                        ' From account year 2026, a blank column C on this row is given "91". For
                        ' example, "2026" and later years fill the cell, while "2025" leaves it
                        ' blank. Text already in the cell is never replaced.
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, 2).SetValue("91")
                            End If
                        End If

                    Case 10
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid PIN", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If



                    Case 11  'STD
                        ' The STD code is capped at 5 characters after trimming, and a blank code
                        ' passes here. Row 26 below flags a blank STD when the telephone in row 12
                        ' is filled.
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString).Length > 5 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Detail", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid STD", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If
                        ' From account year 2026, a blank column C here is filled with "INDIA".
                        ' Rows 20 and 22 apply the same pair of defaults to the responsible
                        ' person.
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, 2).SetValue("INDIA")
                            End If
                        End If

                    Case 12
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString).Length > 10 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Detail", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Telephone Number", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If
                    Case 14
                        ' Uppercasing before the comparison rejects "NA" in any case, such as "na"
                        ' or " Na ", as well as a blank cell.
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Or Trim(sheetDeductor.Cells(r, c).DisplayText.ToString.ToUpper) = "NA" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Change of Address of Deductor ", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                    Case 15
                        sheetDeductor.Cells(r, c).FillColor = Color.White
                        ' The status is only checked for presence here. Its meaning is used later
                        ' through GetCompTypeCode in rows 38 to 49, which read this cell again.
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) <= 0 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Status of Deductor.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If
                    Case 16
                        sheetDeductor.Cells(r, c).FillColor = Color.White
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) <= 0 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Name of the Person Responsible for Deduction.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If
                        sheetDeductor.Cells(r, 2).FillColor = Color.White


                        ' Column C holds the responsible person's PAN. Unlike row 1, there is no
                        ' blank guard here, so a blank value is still passed to IsValidPAN.
                        If IsValidPAN(sheetDeductor.Cells(r, 2).DisplayText.ToString) = False Then
                            sheetDeductor.Cells(r, 2).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, 2).DisplayText.ToString(), "Invalid PAN of Responsible Person.", sheet.Cells(r, 2).GetReferenceA1.ToString(), "0")
                        End If

                        ' This is a separate length check: text over 10 characters after trimming
                        ' adds its own entry, so one bad PAN can be listed twice.
                        If Len(Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString)) > 10 Then
                            sheetDeductor.Cells(r, 2).FillColor = Color.Red
                            AddErrorInList("Deductor Detail", r + 1, sheetDeductor.Cells(r, 2).DisplayText.ToString(), "Invalid PAN of Responsible Person.", sheet.Cells(r, 2).GetReferenceA1.ToString(), "0")
                        End If

                        ' The PAN is written back trimmed and uppercased regardless of the checks
                        ' above, the same way row 1 is.
                        sheetDeductor.Cells(r, 2).SetValue(Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString).ToUpper)
                    Case 17 'DESIG
                        ' A blank designation and an over-length one give different messages.
                        ' Designations of 1 to 20 characters pass, and a 21-character one gets the
                        ' length message.
                        If Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) <= 0 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Designation of the Person Responsible.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        ElseIf Len(Trim(sheetDeductor.Cells(r, c).DisplayText.ToString)) > 20 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Designation Length of the Person Responsible.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If


                    Case 18 'ADDRESS
                        sheetDeductor.Cells(r, c).FillColor = Color.White
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Address of Responsible Person.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If



                        ' This is read after row 1 has been rewritten in uppercase earlier in this
                        ' loop, so the placeholder comparisons below also match text that was
                        ' typed in lower case.
                        Dim pan As String = Trim(sheetDeductor.Cells(1, 1).DisplayText.ToString)
                        ' Column C of this row is checked only when it has a value. It is shaded
                        ' red and listed when the collector PAN is blank or is one of the four
                        ' placeholder values. Otherwise it goes to Check15DigitGSTN. After that it is trimmed,
                        ' uppercased and written back.
                        If Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) <> "" Then
                            If Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) <> "" And pan = "" Then
                                sheetDeductor.Cells(r, 2).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, 2).DisplayText.ToString(), "Invalid GSTN.", sheetDeductor.Cells(r, 2).GetReferenceA1.ToString(), "0")
                            ElseIf Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) <> "" And (pan = "PANNOTREQD" Or pan = "PANNOTAVBL" Or pan = "PANINVALID" Or pan = "PANAPPLIED") Then
                                sheetDeductor.Cells(r, 2).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, 2).DisplayText.ToString(), "Invalid GSTN.", sheetDeductor.Cells(r, 2).GetReferenceA1.ToString(), "0")
                            ElseIf Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) <> "" And pan <> "" Then
                                Check15DigitGSTN(r, 2)
                            End If
                        End If

                        sheetDeductor.Cells(r, 2).SetValue(Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString).ToUpper)

                    ' Rows 19 and 21 have empty cases and are not checked. In Visual Basic an
                    ' empty Case does not run into the next one, so the defaults below apply only
                    ' to rows 20 and 22.
                    Case 19
                    Case 20
                        ' This is the same year rule as row 9: column C of this row gets "91" when
                        ' blank from account year 2026, and row 22 gets "INDIA" the same way.
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, 2).SetValue("91")
                            End If
                        End If

                    Case 21
                    Case 22
                        If Val(AccYear) >= 2026 Then
                            If Trim(sheetDeductor.Cells(r, 2).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, 2).SetValue("INDIA")
                            End If
                        End If
                    Case 23  'STATE
                        ' The responsible person's state follows the same rule as the collector's
                        ' state in row 9.
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid State.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        Else
                            CheckStateName(r, c)
                        End If
                    Case 24
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid PIN.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                    Case 25  'STD
                        If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString).Length > 5 Then
                            sheetDeductor.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Collector Detail", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid STD", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                        End If

                    Case 26 'TELEPHONE NUMBER
                        ' Row 11, the collector's STD, is reset here as well. Any shade its own
                        ' length check set earlier in this pass is cleared, so only the check
                        ' below decides its colour.
                        sheetDeductor.Cells(r, c).FillColor = Color.White
                        sheetDeductor.Cells(11, c).FillColor = Color.White
                        ' These contact checks run only when Val(AccYear) is above 2009. An
                        ' account year that reads as 0 skips them.
                        If Val(AccYear) > 2009 Then
                            ' At least one telephone is needed, either in this row or the
                            ' collector telephone in row 12. This row is flagged only when both
                            ' are blank, so a blank row 26 passes when row 12 is filled.
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" And Trim(sheetDeductor.Cells(12, c).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Mobile/Telephone No.", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                            End If

                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString).Length > 10 Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Detail", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Mobile Number", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                            End If

                            ' A filled collector telephone needs its STD code. If row 12 has text
                            ' and row 11 is blank, row 11 is shaded and listed under 1-based row
                            ' 12, with this row's text as the reported value.
                            If Trim(sheetDeductor.Cells(12, c).DisplayText.ToString) <> "" Then
                                If Trim(sheetDeductor.Cells(11, c).DisplayText.ToString) = "" Then
                                    sheetDeductor.Cells(11, c).FillColor = Color.Red
                                    AddErrorInList("Collector Details", 12, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid STD No.", sheet.Cells(11, c).GetReferenceA1.ToString(), "0")
                                End If

                            End If
                        End If
                    Case 27 'EMAIL
                        sheetDeductor.Cells(r, c).FillColor = Color.White

                        If Val(AccYear) > 2009 Then
                            ' Email follows the same either-or rule as the telephone: it fails
                            ' only when both this row and the collector email in row 13 are blank.
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" And Trim(sheetDeductor.Cells(13, c).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid EMAIL", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                            End If
                            ' The collector email in row 13 is passed to IsValidEmail even when it
                            ' is blank, and any failure is reported under 1-based row 14. This
                            ' row's own text is only tested for presence.
                            If IsValidEmail(sheetDeductor.Cells(13, c).DisplayText.ToString) = False Then
                                sheetDeductor.Cells(13, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", 14, sheetDeductor.Cells(13, c).DisplayText.ToString(), "Invalid EMAIL", sheet.Cells(13, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 32
                        ' Any zero written here is replaced on the next line, so the cell always
                        ' ends up holding dlDeducteeTotal. Rows 33 to 36 work the same way with
                        ' their own totals. The cell takes whatever those shared fields hold when
                        ' this runs, so they need to be filled before this method is called.
                        If Val(sheetDeductor.Cells(r, c).DisplayText.ToString) <= 0 Then
                            sheetDeductor.Cells(r, c).Value = 0
                        End If
                        sheetDeductor.Cells(r, c).Value = dlDeducteeTotal

                    Case 33
                        If Val(sheetDeductor.Cells(r, c).DisplayText.ToString) <= 0 Then
                            sheetDeductor.Cells(r, c).Value = 0
                        End If
                        sheetDeductor.Cells(r, c).Value = dlTotalAmountofPayment

                    Case 34
                        If Val(sheetDeductor.Cells(r, c).DisplayText.ToString) <= 0 Then
                            sheetDeductor.Cells(r, c).Value = 0
                        End If
                        sheetDeductor.Cells(r, c).Value = dlChallanTotal

                    Case 35
                        If Val(sheetDeductor.Cells(r, c).DisplayText.ToString) <= 0 Then
                            sheetDeductor.Cells(r, c).Value = 0
                        End If

                        ' For form 27EQ the challan count is written as it is, and for any other
                        ' FormName one is added. For example, 3 challans give 3 here or 4
                        ' otherwise.
                        If MdlMain.FormName = "27EQ" Then
                            sheetDeductor.Cells(r, c).Value = dlTotalNoChallan
                        Else
                            sheetDeductor.Cells(r, c).Value = dlTotalNoChallan + 1
                        End If

                    Case 36
                        If Val(sheetDeductor.Cells(r, c).DisplayText.ToString) <= 0 Then
                            sheetDeductor.Cells(r, c).Value = 0
                        End If
                        sheetDeductor.Cells(r, c).Value = dlTotalNoDeductee

                    Case 38
                        ' GetCompTypeCode turns the status in row 15 into a type code, and code
                        ' "A" makes the PAO code required.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "A" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid PAO Code", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "N" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) <> "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid PAO Code", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If


                    Case 39
                        ' This row follows the same rule as the PAO code in row 38, applied to the
                        ' DDO code.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "A" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid DDO Code", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "N" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) <> "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid DDO Code", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If
                    Case 40  'MINISTRY
                        ' The ministry name is required for codes A, D and G, and must be blank
                        ' for codes outside A, S, D, E, G, H, L and N. For S, E, H, L and N it is
                        ' not checked.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "A" Or GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "D" Or GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "G" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Ministry Name", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        ElseIf GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "N" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) <> "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Ministry Name", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 41  'Other MINISTRY
                        ' The other-ministry name is required only when row 40 equals "Others"
                        ' after trimming. Any other ministry leaves this row unchecked.
                        If Trim(sheetDeductor.Cells(40, c).DisplayText.ToString) = Trim("Others") Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid Other Ministry Name", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 42  'PAO REGN NO
                        ' Rows 42 and 43 are never required. They only have to be blank when the
                        ' type code is outside A, S, D, E, G, H, L and N.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "N" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) <> "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid PAO Registration No.", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 43  'DDO REGIN NO
                        If GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "A" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "S" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "D" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "E" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "G" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "H" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "L" And GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) <> "N" Then
                            If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) <> "" Then
                                sheetDeductor.Cells(r, c).FillColor = Color.Red
                                AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid DDO Registration No.", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                            End If
                        End If

                    Case 47 'REG PREMIUM CO OP. SOCITY
                        ' This row's Yes/No value is derived from row 48 rather than typed: any
                        ' text in row 48 sets "Yes", and a blank row 48 sets "No".
                        If Trim(sheetDeductor.Cells(48, c).DisplayText.ToString) <> "" Then
                            sheetDeductor.Cells(r, c).Value = "Yes"
                        End If
                        If Trim(sheetDeductor.Cells(48, c).DisplayText.ToString) = "" Then
                            sheetDeductor.Cells(r, c).Value = "No"
                        End If

                    Case 49 'AIN NUMBER  
                        ' The AIN is required only for type codes A and S, and then only when
                        ' CheckBookEntryForAIN(13) returns True.
                        If GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "A" = True Or GetCompTypeCode(Trim(sheetDeductor.Cells(15, c).DisplayText.ToString)) = "S" = True Then
                            If CheckBookEntryForAIN(13) = True Then
                                If Trim(sheetDeductor.Cells(r, c).DisplayText.ToString) = "" Then
                                    sheetDeductor.Cells(r, c).FillColor = Color.Red
                                    AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), "Invalid AIN Number.", sheet.Cells(12, c).GetReferenceA1.ToString(), "0")
                                End If
                            End If
                        End If
                End Select

            Next

            CreateLog("verify_Deductor Checking.. End", "Excel 26Q", "verify_Deductor")

        Catch ex As Exception
            ' An exception ends the pass at the row that raised it. It is listed against that row,
            ' so the data does not pass as verified with the remaining rows unchecked.
            CreateLog(ex, Me.Name, "verify_Deductor27EQ")
            AddErrorInList("Collector Details", r + 1, sheetDeductor.Cells(r, c).DisplayText.ToString(), ex.Message, sheetDeductor.Cells(r, c).GetReferenceA1.ToString(), "0")
        End Try

    End Sub
End Class
