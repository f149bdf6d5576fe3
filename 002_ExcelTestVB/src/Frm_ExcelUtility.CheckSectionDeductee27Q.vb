' Checks and remaps tax section codes held in cells of a DevExpress spreadsheet.
' CheckSectionDeductee27Q reads the section text in one cell and tests it against a rule chosen by
' AccYear. For some sections the rule also needs a payment date from the same row. A failing cell
' is filled red and reported through AddErrorInList. NewSectionDeductee2025 writes a replacement
' section label and numeric code into columns 1 and 2 of a row. Both methods read the form's
' fields sheet, strSheetname, AccYear and NewSectionColno, so these must be set before either
' method is called.
Imports DevExpress.Spreadsheet
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Imports System
Imports DevExpress.Spreadsheet.Functions
Imports Newtonsoft.Json
Imports System.Net.Http
Imports DevExpress.Office.Utils


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the section in cell (r, c) and returns nothing. Its only effects are the red fill and
    ''' the error entry. Every failing path exits at once, so one call adds at most one error.
    ''' </summary>
    Private Sub CheckSectionDeductee27Q(r As Double, c As Double)

        ' Used only when AccYear is 2026 or later. Contains compares exact strings and is
        ' case-sensitive, so entries must be upper case with no spaces. For example, "194lbb "
        ' normalises to "194LBB" and passes, while "194NF" is not in the list and is flagged.
        Dim AcceptableSections = {"192A", "194E",
"194LB",
"194LBA(A)",
"194LBA(B)",
"194LBA(C)",
"194LBB",
"194LBC",
"194LC1",
"194LC2",
"194LC3",
"LC1",
"LC2",
"LC3", "194N",
 "194-N",
 "194T", "195", "196B", "196C", "196D", "196D(1A)"}


        Dim StrSection As String
        ' UCase and Trim are applied so that lower-case or padded entries match the upper-case
        ' names used below.
        StrSection = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).Trim

        ' Val reads the leading number of AccYear, so "2026" gives 2026. Text that does not start
        ' with digits gives 0 and falls into the older-year rules.
        If Val(AccYear) >= 2026 Then
            If AcceptableSections.Contains(StrSection) = False Then
                sheet.Cells(r, c).FillColor = Color.Red
                ' DevExpress cell indexes are zero-based, so r + 1 is the row number a user sees.
                ' For r = 4 and c = 2, this reports row 5 and GetReferenceA1 gives "C5".
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                Exit Sub
            End If
        Else
            StrSection = UCase(DBNullToStr(sheet.Cells(r, c).DisplayText)).Trim
            ' For years before 2026, the branches are tested from top to bottom and the first
            ' match wins. Each recognised section gets either a date check on column 6 +
            ' NewSectionColno or an AccYear check.
            If StrSection = "194NF" Or StrSection = "194N-F" Then
                ' The payment date is read from column 6 + NewSectionColno of the same row. CDate
                ' parses both it and the cutoff text with the current culture, and an empty or
                ' non-date cell is flagged as invalid.
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/07/2020") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/07/2019 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194LBA" Then
                ' In this branch the row fails when the date is missing or later than the cutoff,
                ' so only dates on or before it pass.
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) > CDate("01/04/2020") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/04/2020 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194LBA(A)" Or StrSection = "194LBA(B)" Or StrSection = "194LBA(C)" Or StrSection = "194LBA-A" Or StrSection = "194LBA-B" Or StrSection = "194LBA-C" Then
                ' This check is by year only, and it covers the A/B/C suffixes in both bracket and
                ' hyphen forms. An AccYear below 2020 fails.
                If Val(AccYear) < 2020 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194T" Then
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/04/2025") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/04/2025 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194LC" Then
                ' 194LC is accepted only while AccYear is 2022 or less. For example, AccYear 2023
                ' is flagged with the "see other code" message.
                If Val(AccYear) > 2022 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. This Section is Applicable till FY.2022-23, Please see other code   ", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If

            ElseIf StrSection = "194LC1" Or StrSection = "194LC2" Or StrSection = "194LC3" Then
                ' The numbered 194LC variants follow the same 2022 limit as plain 194LC.
                If Val(AccYear) > 2022 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. This Section is Applicable till FY.2022-23, Please see other code   ", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If

            ElseIf StrSection = "LC1" Or StrSection = "LC2" Then
                ' This is the reverse limit: LC1 and LC2 are accepted only from AccYear 2023. LC3
                ' is judged by payment date in the next branch instead.
                If Val(AccYear) < 2023 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. This Section is Applicable from FY.2023-24 onward ", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If

            ElseIf StrSection = "LC3" Then
                ' A date of 30/06/2023 is flagged and 01/07/2023 passes, because the test is
                ' strictly "earlier than" the cutoff.
                If Not IsDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) OrElse CDate(Trim(sheet.Cells(r, 6 + NewSectionColno).DisplayText.ToString)) < CDate("01/07/2023") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section. Applicable w.e.f - 01/07/2023 Onward", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If

            ElseIf StrSection = "196D(1A)" Then
                ' From here on, the date text is taken through UCase(DBNullToStr(...)) instead of
                ' Trim(...ToString). The comparison is the same: a missing date or one before the
                ' cutoff fails.
                If Not IsDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) OrElse CDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) < CDate("01/11/2020") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194N" Or StrSection = "194-N" Then
                If Not IsDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) OrElse CDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) < CDate("01/09/2019") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If

            ElseIf StrSection = "194LBB" Then
                If Not IsDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) OrElse CDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) < CDate("01/06/2015") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194LBC" Then
                If Not IsDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) OrElse CDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) < CDate("01/06/2016") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "192A" Then
                If Not IsDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) OrElse CDate(UCase(DBNullToStr(sheet.Cells(r, 6 + NewSectionColno).DisplayText))) < CDate("01/06/2015") Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                    Exit Sub
                End If
            ElseIf StrSection = "194NF" Or StrSection = "194LC" Or StrSection = "194LD" Or StrSection = "194N" Or StrSection = "194-N" Or StrSection = "194LB" Or StrSection = "194E" Or StrSection = "195" Or StrSection = "196A" Or StrSection = "196B" Or StrSection = "196C" Or StrSection = "196D" Then

            Else
                ' Any text matching no branch, for example an unknown code or a form not spelled
                ' out above, is flagged with the same message as the 2026 list check.
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Section.", sheet.Cells(r, c).GetReferenceA1.ToString, 0)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps an older section number to a new section label in column 1 and a numeric code in column
    ''' 2 of row r. Sections not listed leave the row untouched. Section.ToUpper is called first, so
    ''' Section must not be Nothing.
    ''' </summary>
    Public Sub NewSectionDeductee2025(Section As String, r As Double, c As Double)
        Select Case Section.ToUpper
            Case "192A"
                sheet.Cells(r, 1).SetValue("392(7)")
                sheet.Cells(r, 2).SetValue("1004")
            Case "193"
                sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 5 (i)]")
                sheet.Cells(r, 2).SetValue("1019")
            Case "194"
                sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 7]")
                sheet.Cells(r, 2).SetValue("1029")
            Case "194A"
                sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 5 (ii).D(a)]")
                sheet.Cells(r, 2).SetValue("1020")
            Case "194B"
                sheet.Cells(r, 1).SetValue("393(3) [Table Sl. No. 1]")
                sheet.Cells(r, 2).SetValue("1058")
            Case "194BA"
                sheet.Cells(r, 1).SetValue("393(3) [Table Sl. No. 2]")
                sheet.Cells(r, 2).SetValue("1060")
            Case "194BB"
                sheet.Cells(r, 1).SetValue("393(3) [Table Sl. No. 3]")
                sheet.Cells(r, 2).SetValue("1062")
            Case "194C"
                ' Mid is one-based, so this tests the fourth character of the column 4 text. For
                ' example, "XYZPQ" has "P" there and gets D(a) with code 1023. Any other character
                ' gives D(b) with code 1024, and so does text shorter than four characters, for
                ' which Mid returns an empty string.
                If UCase(Trim(Mid(sheet.Cells(r, 4).DisplayText.ToString, 4, 1))) = "P" Then
                    sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 6 (i).D(a)]")
                    sheet.Cells(r, 2).SetValue("1023")
                Else
                    sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 6 (i).D(b)]")
                    sheet.Cells(r, 2).SetValue("1024")
                End If
            Case "194D"
                sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 1 (i)]")
                sheet.Cells(r, 2).SetValue("1005")
            Case "194DA"
                sheet.Cells(r, 1).SetValue("393(1) [Table Sl. No. 8 (i)]")
                sheet.Cells(r, 2).SetValue("1030")

        End Select

    End Sub

End Class
