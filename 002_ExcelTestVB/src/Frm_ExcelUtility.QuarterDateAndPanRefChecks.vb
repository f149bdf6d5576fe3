Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports DevExpress.Spreadsheet
Imports DevExpress.SpreadSheet.Functions
Imports unvell.ReoGrid
Imports BrasatiaDownload.Ext.HandleBrowserDownload
Imports ExcelTestVB.HttpPut
Imports CrossBase.Framework
Imports BrasatiaSaas.Model
Imports BrasatiaSaas.Utility
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The cell is reset to white first, so a cell flagged on an earlier pass clears once it
    ''' passes.
    ''' </summary>
    Sub CheckQTRDateDeductee(ByVal r As Double, ByVal c As Double)
        ' A failing statement does not end the routine, because execution moves on to the next
        ' line.
        On Error Resume Next
        sheet.Cells(r, c).FillColor = Color.White
        ' The text is trimmed and uppercased before the IsDate test. Text that is not a date is
        ' flagged and nothing more is checked.
        CurrentVal = UCase(Trim(sheet.Cells(r, c).DisplayText.ToString()))
        If Not IsDate(CurrentVal) Then
            sheet.Cells(r, c).FillColor = Color.Red
            If FormName = "24Q" Then
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Deduction", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
            Else
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
            End If
            Exit Sub
        End If
        Dim DateFrom As Date
        Dim DateTo As Date
        ' The quarter code comes from sheetDeductor cell (31, 1). Q1 to Q3 cover April–June,
        ' July–September and October–December of AccYear. Any other text, blank included, is taken
        ' as January–March of AccYear + 1. For example, AccYear "2023" with "Q4" gives 01/01/2024
        ' to 31/03/2024.
        If UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString())) = "Q1" Then
            DateFrom = DateSerial(CInt(Val(AccYear)), 4, 1)
            DateTo = DateSerial(CInt(Val(AccYear)), 6, 30)
        ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString())) = "Q2" Then
            DateFrom = DateSerial(CInt(Val(AccYear)), 7, 1)
            DateTo = DateSerial(CInt(Val(AccYear)), 9, 30)
        ElseIf UCase(Trim(sheetDeductor.Cells(31, 1).DisplayText.ToString())) = "Q3" Then
            DateFrom = DateSerial(CInt(Val(AccYear)), 10, 1)
            DateTo = DateSerial(CInt(Val(AccYear)), 12, 31)
        Else
            DateFrom = DateSerial(CInt(Val(AccYear) + 1), 1, 1)
            DateTo = DateSerial(CInt(Val(AccYear) + 1), 3, 31)
        End If
        ' DateDiff compares the quarter dates built above with the cell date. A negative day count means
        ' the deduction falls before the quarter starts, and this is rejected for every form name.
        If DateDiff("d", DateFrom, CurrentVal) < 0 Then
            sheet.Cells(r, c).FillColor = Color.Red
            If FormName = "24Q" Then
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Deduction", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
            Else
                AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
            End If
            Exit Sub
        End If

        ' The end of the quarter is checked only when FormName is 24Q or 26Q. For example, with Q2
        ' a date of 15/10/AccYear is 15 days past 30/09 and is flagged.
        If (FormName = "24Q") Then
            If DateDiff("d", DateFrom, CurrentVal) >= 0 And DateDiff("d", DateTo, CurrentVal) <= 0 Then
            Else
                sheet.Cells(r, c).FillColor = Color.Red
                ' Inside the 24Q branch this test always picks the "Date Of Deduction" message.
                If FormName = "24Q" Then
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Deduction", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                Else
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                End If
            End If
            Exit Sub
        End If
        If (FormName = "26Q") Then
            If DateDiff("d", DateFrom, CurrentVal) >= 0 And DateDiff("d", DateTo, CurrentVal) <= 0 Then
            Else
                sheet.Cells(r, c).FillColor = Color.Red
                ' Inside the 26Q branch this test always picks the "Date On which tax deducted"
                ' message.
                If FormName = "24Q" Then
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date Of Deduction", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                Else
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).DisplayText.ToString(), "Invalid Date On which tax deducted", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' The payee status is read from column index 2. For the three no-valid-ID statuses, the
    ''' reference must be non-blank and at most 10 characters after trimming. For any other status,
    ''' a reference already in the cell is erased. Exceptions are caught and ignored.
    ''' </summary>
    Sub CheckPanRef(ByVal r As Double, ByVal c As Double)
        Dim CurrentVal = UCase(sheet.Cells(r, c).DisplayText)
        Dim CurrentState = UCase(sheet.Cells(r, 2).DisplayText)

        Try
            If CurrentState = "PANNOTAVBL" Or CurrentState = "PANINVALID" Or CurrentState = "PANAPPLIED" Then
                If Trim(CurrentVal) = "" Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    ' The error entry uses the cell's Value here, not the DisplayText that was
                    ' tested.
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString(), "Invalid PAN Ref", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                ElseIf Len(UCase(Trim(CurrentVal))) > 10 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString(), "Invalid PAN Ref", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                End If
            Else
                If CurrentVal <> "" Then
                    sheet.Cells(r, c).Value = ""
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This follows the rule of CheckPanRef, but the status comes from column index 3 and both
    ''' texts go through DBNullToStr. The length is tested without trimming, so surrounding spaces
    ''' count toward the limit of 10.
    ''' </summary>
    Sub CheckPanRefSalary(ByVal r As Double, ByVal c As Double)
        Dim CurrentVal = UCase(UtilityFunction.DBNullToStr(sheet.Cells(r, c).DisplayText))
        Dim CurrentState = UCase(UtilityFunction.DBNullToStr(sheet.Cells(r, 3).DisplayText))

        Try
            If (CurrentState = "PANNOTAVBL" Or CurrentState = "PANINVALID" Or CurrentState = "PANAPPLIED") Then
                If Trim(CurrentVal) = "" Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString(), "Invalid PAN Ref", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                End If
                If Len(CurrentVal) > 10 Then
                    sheet.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Deductee Detail", r + 1, sheet.Cells(r, c).Value.ToString(), "Invalid PAN Ref", sheet.Cells(r, c).GetReferenceA1.ToString(), "0")
                End If
            Else
                If CurrentVal <> "" Then
                    sheet.Cells(r, c).Value = ""
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This works on SheetSalary. The ID text is passed through MdlMain.xplace for spaces and for
    ''' hyphens and is then uppercased. The flag goes to column 62 when AccYear &gt;= 2018 and to
    ''' column 29 otherwise.
    ''' </summary>
    Sub CheckHigherRatePan(ByVal r As Double, ByVal c As Double)
        CurrentVal = UtilityFunction.DBNullToStr(SheetSalary.Cells(r, c).DisplayText)
        CurrentVal = MdlMain.xplace(CurrentVal, " ", "")
        CurrentVal = MdlMain.xplace(Trim(CurrentVal), "-", "")
        CurrentVal = UCase(CurrentVal)
        ' A blank ID is replaced with PANNOTAVBL and flagged "Y" without any error entry.
        If Len(CurrentVal) = 0 Then
            SheetSalary.Cells(r, c).SetValue("PANNOTAVBL")
            If AccYear >= 2018 Then
                SheetSalary.Cells(r, 62).SetValue("Y")
            Else
                SheetSalary.Cells(r, 29).SetValue("Y")
            End If
            Exit Sub
        End If
        ' Any length other than 10 adds an error and sets "Y", but the cell is not coloured. For
        ' example, the 9-character "ABCDE1234" lands here.
        If Len(CurrentVal) <> 10 Then
            AddErrorInList("SalaryDetailsNew", r + 1, SheetSalary.Cells(r, c).DisplayText.ToString(), "Invalid PAN", SheetSalary.Cells(r, c).GetReferenceA1.ToString(), "0")
            If AccYear >= 2018 Then
                SheetSalary.Cells(r, 62).SetValue("Y")
            Else
                SheetSalary.Cells(r, 29).SetValue("Y")
            End If
            Exit Sub
        Else
            ' The three status codes are exactly 10 characters long, so they pass the length test
            ' and are flagged "Y". Every other 10-character value is flagged "N", and its
            ' character pattern is not checked.
            If CurrentVal = "PANNOTAVBL" Or CurrentVal = "PANINVALID" Or CurrentVal = "PANAPPLIED" Then
                If AccYear >= 2018 Then
                    SheetSalary.Cells(r, 62).SetValue("Y")
                Else
                    SheetSalary.Cells(r, 29).SetValue("Y")
                End If
            Else
                If AccYear >= 2018 Then
                    SheetSalary.Cells(r, 62).SetValue("N")
                Else
                    SheetSalary.Cells(r, 29).SetValue("N")
                End If
            End If
        End If
    End Sub
End Class
