' Validation helpers for a worksheet-driven form. A row's section code is checked against a date
' read from the same row, or against the AccYear field. A failing cell is painted red and reported
' through AddErrorInList with its sheet name, row, value, message and A1 reference. Small
' predicates test TAN, PAN, email and date text by fixed patterns. The export handler runs
' verification first and generates the file only when VerifySuccessfully comes back True, so both
' steps share the form's fields rather than passing results directly.
Imports System.Text.RegularExpressions
Imports DevExpress.Spreadsheet
Imports Win32 = Microsoft.Win32
Imports System.Data.OleDb
Imports BrasatiaPostActivity.PostActivity
Imports System.Globalization
Imports Web_e_TDSRegularExcel.Excel
Imports System.Data.SqlClient
Imports ExcelTestVB.caldate
Imports WatiN.Core
Imports WebControlCS
Imports System.Runtime.InteropServices
Imports System.Data.Common
Imports RegistrationCommn.mdlregistrationcheck

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the section code in cell (r, c). Depending on the code, the rule is a minimum date
    ''' taken from column 6 + NewSectionColno of the same row, a bound on the numeric value of
    ''' AccYear, or membership in a fixed list of accepted codes. Each failing check paints the cell
    ''' red and adds one error entry. Codes that pass leave the cell's fill untouched, except
    ''' 194JA/194JB in the Case Else branch.
    ''' </summary>
    Private Sub CheckSectionDeductee(ByVal r As Double, ByVal c As Double)

        ' The code is upper-cased and trimmed before matching, so " 194q " selects the "194Q"
        ' case.
        Select Case UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString.Trim


            Case "194NF", "194N-F"
                ' The row's date is read from column 6 + NewSectionColno of the same row.
                ' CDate parses both that text and the cutoff literal by the current culture,
                ' and text that is not a date is flagged as invalid.
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/07/2020") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    ' r + 1 is passed as the row number, so the entry carries a row one higher
                    ' than the index used with sheet.Cells.
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/07/2020 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If


            Case "194BA"
                ' Same rule as above with a later cutoff. Under a day-first culture, a row dated
                ' 31/03/2023 is before 01/04/2023 and gets flagged.
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2023") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/04/2023 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            ' Both spellings share one cutoff, so "194_A" is held to the same start date as
            ' "194JC".
            Case "194JC", "194_A"
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2026") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/04/2026 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194IC"
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2025") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/04/2025 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194T"
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2025") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/04/2025 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194Q"
                ' Example under a day-first culture: 30/06/2021 is earlier than 01/07/2021, so a
                ' 194Q row with that date is flagged, while 01/07/2021 itself passes.
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/07/2021") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/07/2021 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194O"
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/10/2020") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/10/2020 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194LBA(A)", "194LBA(B)", "194LBA-A", "194LBA-B"

                ' Val reads only the leading number of AccYear, so "2019-20" gives 2019 and is
                ' flagged. Text with no leading digits gives 0, which is below 2020 and is also
                ' flagged.
                If Val(AccYear) < 2020 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194-IA"
                If Val(AccYear) < 2013 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194I"
                ' The bound runs the other way here: 194I is accepted only while AccYear is 2013
                ' or lower, so 2014 is flagged.
                If Val(AccYear) > 2013 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            Case "194F"
                ' 194F passes for any AccYear below 2026 and is flagged from 2026 on.
                If Val(AccYear) >= 2026 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                End If

            ' Every code not matched by a Case above lands here, including empty text. The first
            ' If block applies the AccYear split for 194J/194JA/194JB. The second If chain then
            ' runs on its own, applying date cutoffs or, last of all, the list of accepted codes.
            Case Else

                If Val(AccYear) >= 2020 Then
                    ' From AccYear 2020 on, plain 194J is rejected. The final accepted-code list
                    ' includes 194J, so this is the only place it is flagged.
                    If UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194J" Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

                    ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194JA" Or UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194JB" Then
                        ' Setting white clears any red left on the cell, so 194JA/194JB end up
                        ' unmarked for AccYear 2020 onward.
                        sheet.Cells(r, c).FillColor = Color.White


                    End If


                ElseIf Val(AccYear) < 2020 Then

                    ' Before AccYear 2020, 194JA and 194JB are rejected even though the final list
                    ' would accept them.
                    If UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194JA" Or UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194JB" Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")


                    End If


                End If

                If UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194IC" Then
                    If Val(AccYear) < 2017 Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

                    End If

                ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194K" Then
                    If Val(AccYear) < 2020 Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

                    End If
                ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194LBA" Or UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194DA" Then
                    ' Each code in this chain is held to its own start date, read from the same
                    ' date column as the Case branches. A blank or non-date cell fails just like
                    ' an early date.
                    If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/10/2014") Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                    End If

                ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194LBC" Then
                    If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/06/2016") Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                    End If

                ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194N" Or UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194-N" Then
                    If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/09/2019") Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/09/2019 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                    End If

                ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "192A" Or UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString = "194LBB" Then
                    If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/06/2015") Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")
                    End If
                ElseIf UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194I" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194NF" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194JA" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194JB" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "193" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194A" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194-A" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194B" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194BB" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194C" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194D" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194EE" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194F" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194G" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194H" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194J" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194K" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194IA" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194IB" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194LA" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194N" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194O" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194M" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194R" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194S" And UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).ToString <> "194K" Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, "0")

                End If

        End Select


    End Sub


    ''' <summary>
    ''' Returns True only when the complete text matches the pattern, so "ABCD12345E" passes and
    ''' "ABCD1234E" or text with spaces fails.
    ''' </summary>
    Private Function IsValidTAN(TAN As String) As Boolean
        ' The whole text must have the shape four letters, five digits, then one letter. Letters
        ' may be upper or lower case.
        If Regex.IsMatch(TAN, "^[A-Za-z]{4}[0-9]{5}[A-Za-z]{1}$") Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsValidPAN(PAN As String) As Boolean
        ' These three literal markers are accepted as they stand. The comparison is
        ' case-sensitive, so "pannotavbl" falls through to the pattern test and fails.
        If PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID" Then
            Return True
        End If
        ' Otherwise the text must be five letters, four digits and one letter, for example
        ' "ABCDE1234F".
        If Regex.IsMatch(PAN, "^[A-Za-z]{5}[0-9]{4}[A-Za-z]{1}$") Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsValidEmail(Email As String) As Boolean
        Dim Pattern As String
        Pattern = "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\." _
                & "[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"
        If Regex.IsMatch(Email, Pattern) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsValidDate(StrDate As String) As Boolean
        Dim dt As Date
        ' The parse is exact, so "5/1/2020" fails because day and month need two digits, and
        ' "31/02/2020" fails because the day does not exist.
        If Not DateTime.TryParseExact(StrDate, "dd/MM/yyyy", New CultureInfo("en-GB"), DateTimeStyles.None, dt) Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Function IsValidStatus(Status As String) As Boolean
        ' Every value is accepted here, so a status check built on this never reports an error.
        Return True

    End Function

    Private Function IsValidState(State As String) As Boolean
        ' Every value is accepted here as well.
        Return True

    End Function

    Private Sub FillListview()

    End Sub

    ''' <summary>
    ''' Serves both the Generate Text menu item and the button, so both run the same
    ''' verify-then-generate sequence.
    ''' </summary>
    Public Sub btn_export_Click(sender As Object, e As EventArgs) Handles GenerateTextFileToolStripMenuItem.Click, btn_GenerateText.Click
        If True Then
            ' The flag is set before verification runs, so it is already True for the whole
            ' BtnVerify_Click call.
            IsClickonExportbutton = True
            BtnVerify_Click(sender, e)
            ' Generation depends on the field set by the verification call just made. If it is
            ' False, the user is told and nothing is generated.
            If VerifySuccessfully = False Then
                MsgBox("Please verify your data correctly")
                Exit Sub
            End If

            Dim Isactivate As Boolean = IsActivated
            ' Reached only after a successful verification in this same click.
            Generatefile(sender, e)
        End If
    End Sub


End Class
