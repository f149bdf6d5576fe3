' Validates single spreadsheet cells for a quarterly return. Two routines check a date cell: it
' must parse as a date, and it is tested against today and against the quarter named on the
' deductor sheet. A third routine checks a PAN reference cell against the code in column index 2
' of the same row. Each failure turns the cell red and records it through AddErrorInList with a
' sheet label, the one-based row, the cell text, a message and the A1 address. The routines share
' form state such as sheet, FormName, AccYear and CurrentVal, so that state must be set before any
' call.
Option Strict Off
Imports ExcelTestVB.MdlMain

Imports DevExpress
Imports DevExpress.Spreadsheet
Imports System.Security.Principal
Imports System.Security.Cryptography
Imports DevExpress.Spreadsheet.Functions
Imports System.Web.Services.Protocols

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "Check QTR Date"

    ''' <summary>
    ''' Applies three tests in order and stops at the first one that fails: the text must parse as a
    ''' date, must not be later than today, and must not come before the quarter start. The fill is
    ''' never reset here, so a cell that passes keeps whatever colour it had.
    ''' </summary>
    Public Sub CheckQuarterDate(r As Double, c As Double)
        ' Any runtime error is skipped and the next statement runs, so problems are not passed on
        ' to the caller.
        On Error Resume Next
        ' CurrentVal is shared state and is overwritten on every call; IsDate and DateDiff see
        ' this uppercased, trimmed display text.
        CurrentVal = UCase(Trim(sheet.Cells(r, c).DisplayText.ToString))
        If Not IsDate(CurrentVal) Then
            sheet.Cells(r, c).FillColor = Color.Red
            ' FormName picks the label and message. 24Q also shows groupBox2, 27EQ files the error
            ' under strSheetname, and other forms word the message by column: index 6 is the
            ' paid/credited date and any other column is the deduction date.
            If FormName = "24Q" Then
                groupBox2.Visible = True
                sheet.Cells(r, c).FillColor = Color.Red
                ' r + 1 turns the zero-based DevExpress row index into the row number the user
                ' sees.
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Payment / credit", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
            ElseIf FormName = "27EQ" Then
                sheet.Cells(r, c).FillColor = Color.Red
                AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Payment / credit", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
            Else
                sheet.Cells(r, c).FillColor = Color.Red
                If c = 6 Then
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which amount paid / credited", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                Else
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                End If
            End If
        Else 'if current date is greater than today date after current date 
            Dim dateVal1 As Long
            ' Counts days from now to the cell date, so a positive result means a later date.
            ' Tomorrow gives 1 and is flagged; today gives 0 and passes.
            dateVal1 = DateDiff("d", Date.Now, CurrentVal)
            If dateVal1 > 0 Then
                sheet.Cells(r, c).FillColor = Color.Red
                If FormName = "24Q" Then
                    groupBox2.Visible = True
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Payment / credit", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                Else
                    If FormName = "27EQ" Then
                        ' For 27EQ a future date is listed under strSheetname.
                        AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Payment / credit", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                    Else
                        sheet.Cells(r, c).FillColor = Color.Red
                        If c = 6 Then
                            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which amount paid / credited", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                        Else
                            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                        End If
                    End If
                End If
            Else
                Dim fDate As String
                Dim lDate As String
                ' Reads the quarter code from the deductor sheet at row index 31, column index 1.
                ' Q1 to Q3 give day-first bounds within AccYear. Any other value, including Q4 or
                ' a blank, gives January to March of the following year.
                If UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString)) = "Q1" Then
                    fDate = "01/04/" & AccYear
                    lDate = "30/06/" & AccYear
                ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString)) = "Q2" Then
                    fDate = "01/07/" & AccYear
                    lDate = "30/09/" & AccYear
                ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString)) = "Q3" Then
                    fDate = "01/10/" & AccYear
                    lDate = "31/12/" & AccYear
                Else
                    ' Addition binds tighter than &, so Val(AccYear) + 1 is computed first:
                    ' AccYear "2023" gives "01/01/2024" and "31/03/2024".
                    fDate = "01/01/" & Val(AccYear) + 1
                    lDate = "31/03/" & Val(AccYear) + 1
                End If
                ' For every form except 24Q, a date before the quarter start is flagged. 27EQ
                ' files it under strSheetname with the deduction-date message, and other forms
                ' word it by column.
                If FormName <> "24Q" Then
                    Dim firstDate As Long
                    ' The boundary strings are converted to dates for DateDiff, which Option
                    ' Strict Off allows. A negative count means the cell date is earlier than
                    ' fDate.
                    firstDate = DateDiff("d", fDate, CurrentVal)
                    If firstDate < 0 Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        If FormName = "24Q" Then
                            groupBox2.Visible = True
                            sheet.Cells(r, c).FillColor = Color.Red
                            AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Payment / credit", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                        ElseIf FormName = "27EQ" Then
                            sheet.Cells(r, c).FillColor = Color.Red
                            AddErrorInList(strSheetname, r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                        Else
                            sheet.Cells(r, c).FillColor = Color.Red
                            If c = 6 Then
                                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which amount paid / credited", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                            Else
                                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                            End If
                        End If
                    End If
                End If
                ' 24Q gets the same quarter-start test with the deduction-date message. After the
                ' future-date test, only the quarter start raises a flag in this method, so a date
                ' between the quarter end and today passes.
                If FormName = "24Q" Then
                    Dim fdate1 As Long
                    fdate1 = DateDiff("d", fDate, CurrentVal)

                    If fdate1 < 0 Then
                        sheet.Cells(r, c).FillColor = Color.Red
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                    End If

                ElseIf FormName = "26Q" Or FormName = "27Q" Then
                    Dim fdate2 As Long
                    fdate2 = DateDiff("d", fDate, CurrentVal)
                    Dim ldate2 As Long
                    ldate2 = DateDiff("d", lDate, CurrentVal)
                    If fdate2 >= 0 And ldate2 <= 0 Then
                    Else
                    End If
                Else
                    Dim fdate3 As Long
                    fdate3 = DateDiff("d", fDate, CurrentVal)
                    Dim ldate3 As Long
                    ldate3 = DateDiff("d", lDate, CurrentVal)
                    'check >= after fdate >=0
                    If fdate3 >= 0 And ldate3 <= 0 Then
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Checks a deduction date against the whole quarter window but not against today. The text
    ''' must parse as a date, must not precede the quarter start and must not follow the quarter
    ''' end. 24Q uses the "Date Of Deduction" message and all other forms use the "tax deducted"
    ''' one.
    ''' </summary>
    Public Sub CheckQTRDateDeductee(r As Double, c As Double)
        On Error Resume Next
        ' Resets the fill first, so a cell corrected since an earlier run loses its red; every
        ' failing path below colours it again.
        sheet.Cells(r, c).FillColor = Color.White
        CurrentVal = UCase(Trim(sheet.Cells(r, c).DisplayText.ToString))

        If Not IsDate(CurrentVal) Then
            sheet.Cells(r, c).FillColor = Color.Red
            If FormName = "24Q" Then
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Deduction", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
            Else
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
            End If
        Else
            Dim fDate As String
            Dim lDate As String
            ' Uses the same quarter mapping as CheckQuarterDate: Q1 to Q3 fall within AccYear, and
            ' anything else maps to January to March of AccYear + 1.
            If UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString)) = "Q1" Then
                fDate = "01/04/" & AccYear
                lDate = "30/06/" & AccYear
            ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString)) = "Q2" Then
                fDate = "01/07/" & AccYear
                lDate = "30/09/" & AccYear
            ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString)) = "Q3" Then
                fDate = "01/10/" & AccYear
                lDate = "31/12/" & AccYear
            Else
                fDate = "01/01/" & Val(AccYear) + 1
                lDate = "31/03/" & Val(AccYear) + 1
            End If
            Dim firstDate As Long
            firstDate = DateDiff("d", fDate, CurrentVal)
            ' A date before the quarter start fails for every form. The ElseIf branches below run
            ' only when firstDate is zero or more, so they only need to catch dates after lDate.
            If firstDate < 0 Then
                sheet.Cells(r, c).FillColor = Color.Red
                If FormName = "24Q" Then
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Deduction", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                Else
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                End If
            ElseIf FormName = "24Q" Then
                Dim fdate1 As Long
                ' A positive count from lDate means the date falls after the quarter end. For Q1
                ' with AccYear 2023, 01/07/2023 gives 1 and is flagged, while 30/06/2023 gives 0
                ' and passes.
                fdate1 = DateDiff("d", lDate, CurrentVal)
                If fdate1 > 0 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Deduction", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                End If
            ElseIf FormName = "26Q" Or FormName = "27Q" Then
                Dim fdate1 As Long
                fdate1 = DateDiff("d", fDate, CurrentVal)
                Dim ldate1 As Long
                ldate1 = DateDiff("d", lDate, CurrentVal)
                ' The lower half of this test always holds here, so in effect only a date past
                ' lDate (ldate1 > 0) reaches the error branch.
                If fdate1 >= 0 And ldate1 <= 0 Then
                Else
                    sheet.Cells(r, c).FillColor = Color.Red
                    If FormName = "24Q" Then
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Deduction", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                    Else
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                    End If
                End If
            Else
                ' Forms other than 24Q, 26Q and 27Q get the same quarter-window test.
                Dim fdate2 As Long
                fdate2 = DateDiff("d", fDate, CurrentVal)
                Dim ldate2 As Long
                ldate2 = DateDiff("d", lDate, CurrentVal)
                If fdate2 >= 0 And ldate2 <= 0 Then
                Else
                    sheet.Cells(r, c).FillColor = Color.Red
                    If FormName = "24Q" Then
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date Of Deduction", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                    Else
                        AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString, "Invalid Date On which tax deducted", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                    End If
                End If
            End If
        End If
    End Sub


#End Region
#Region "Check PanRef"
    ''' <summary>
    ''' A PAN reference is required only when the row's code is PANNOTAVBL, PANINVALID or
    ''' PANAPPLIED. It must then be non-blank and at most 10 characters after trimming. For any
    ''' other code, a non-empty reference is cleared instead of reported.
    ''' </summary>
    Public Sub CheckPanRef(r as Double , c As Double)
        ' Both cells are read before Try, so a failure while reading them reaches the caller; only
        ' errors inside the block are swallowed.
        Dim val1 As String = UCase(sheet.Cells(r, c).DisplayText)
        ' The code is uppercased but not trimmed before the exact comparison. A value with
        ' surrounding spaces therefore counts as no code, and that row's reference is cleared.
        Dim val2 As String = UCase(sheet.Cells(r, 2).DisplayText)
        Try
            If val2 = "PANNOTAVBL" Or val2 = "PANINVALID" Or val2 = "PANAPPLIED" Then
                If Trim(val1) = "" Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString, "Invalid PAN Ref", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                ElseIf Len(UCase(Trim(val1))) > 10 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString, "Invalid PAN Ref", CStr(sheet.Cells(r, c).GetReferenceA1).ToString, "0")
                End If
            ElseIf val1 <> "" Then
                sheet.Cells(r, c).Value = ""
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
