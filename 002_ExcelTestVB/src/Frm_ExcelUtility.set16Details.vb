' Builds the section 16 deduction rows (16(ii), 16(iii) and 16(ia)) of one employee's delimited
' salary-detail text and returns them as a string. Each variant writes a row only for an amount
' greater than zero, and continues the caller's running line number by incrementing it once per
' row. The final line number goes into the shared salaryiLineCount field, so the caller must read
' that field after each call to keep numbering continuous. The tax-regime flag and AccYear decide
' whether a row's amount is printed or left as an empty field.
Imports System
Imports System.Data
Imports System.Data.OleDb

Imports System.Text
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Utility

Imports Excel = Microsoft.Office.Interop.Excel
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils

Imports DevExpress.XtraSpreadsheet.Commands
Imports DocumentFormat.OpenXml.Office2010.Word
Imports WatiN.Core
Imports Word = Microsoft.Office.Interop.Word
Imports DevExpress.Export.Xl
Imports System.Web.UI.WebControls
Imports Net
Imports DevExpress.Office.History
Imports System.Math
Imports System.Net.Mail
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Globalization.CultureInfo
Imports ExtExpress.Common
Imports DevExpress.XtraSpreadsheet.Forms.Design
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the employee from the SalaryInf array at Currentindex instead of a DataRow, and writes
    ''' S16 rows in the order 16(ii), 16(iii), 16(ia). Currentindex defaults to 0, so omitting it
    ''' always reads the first entry.
    ''' </summary>
    Private Function set16Details_old(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal savewhere As String, Optional ByVal Currentindex As Double = 0) As String
        ' With On Error Resume Next a failing statement is skipped and execution continues, so the
        ' function still returns whatever text had been built, and it still sets salaryiLineCount.
        On Error Resume Next

        Dim FSO As Scripting.FileSystemObject
        FSO = New Scripting.FileSystemObject
        Dim strtext As New System.Text.StringBuilder
        Dim iSlNo As Double
        iSlNo = 1

        Dim Line_No As Object
        Dim Record_Type As Object
        Dim Deducting_Employee_ID As Object
        Dim Unit As Object
        Dim slno As Object
        Dim Particulars As Object
        Dim Amount As Object
        Dim Book_Adjustment As Object


        ' Val returns 0 for an empty or non-numeric string, so a blank deduction writes no row and
        ' does not advance the line number.
        If Val(SalaryInf(Currentindex).Deduction16ii) > 0 Then

            iLineno = iLineno + 1
            ' iLineno is passed ByVal, so this increment stays local; the caller only sees the new
            ' count through salaryiLineCount.
            Line_No = iLineno & UtilityFunction.AddDelimiter()
            Record_Type = "S16" & UtilityFunction.AddDelimiter()
            ' The employee ID field is the fixed text "1" here, whereas the DataRow variants use
            ' BH3.
            Deducting_Employee_ID = "1" & UtilityFunction.AddDelimiter()
            ' SD4 is appended as given, with no delimiter added, so any separator after it has to
            ' come with the value.
            Unit = SD4
            slno = iSlNo & UtilityFunction.AddDelimiter()
            Particulars = "16(ii)" & UtilityFunction.AddDelimiter()
            ' For an employee whose flag is "YES" (after trimming and upper-casing) and AccYear
            ' 2020 or later, the amount field is written empty but the row is still emitted.
            If (SalaryInf(Currentindex).Whether_Opting_Taxtion.Trim().ToUpper() = "YES") And (AccYear >= 2020) Then
                Amount = UtilityFunction.AddDelimiter()
            Else
                ' Formats to two decimals, with a leading zero, no parentheses for negatives and
                ' no digit grouping; for example 1234.5 becomes "1234.50" and 0.5 becomes "0.50".
                Amount = FormatNumber(Val(SalaryInf(Currentindex).Deduction16ii), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
            End If
            Book_Adjustment = ""


            ' Field order is line number, record type, employee ID, unit, serial, particulars,
            ' amount, book adjustment; book adjustment is empty, so the row ends straight after
            ' the amount's delimiter.
            strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & vbCrLf)
            ' The serial restarts at 1 on every call and counts only rows actually written, so a
            ' skipped 16(ii) makes 16(iii) serial 1.
            iSlNo = iSlNo + 1
        End If
        If Val(SalaryInf(Currentindex).Deduction16iii) > 0 Then

            iLineno = iLineno + 1
            Line_No = iLineno & UtilityFunction.AddDelimiter()
            Record_Type = "S16" & UtilityFunction.AddDelimiter()
            Deducting_Employee_ID = "1" & UtilityFunction.AddDelimiter()
            Unit = SD4
            slno = iSlNo & UtilityFunction.AddDelimiter()
            Particulars = "16(iii)" & UtilityFunction.AddDelimiter()
            If (SalaryInf(Currentindex).Whether_Opting_Taxtion.Trim().ToUpper() = "YES") And (AccYear >= 2020) Then
                Amount = UtilityFunction.AddDelimiter()
            Else
                Amount = FormatNumber(Val(SalaryInf(Currentindex).Deduction16iii), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
            End If
            Book_Adjustment = ""
            Val(SalaryInf(Currentindex).Deduction16ii)

            strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & vbCrLf)
            iSlNo = iSlNo + 1
        End If

        If Val(SalaryInf(Currentindex).Deduction16ia_stddeduction) > 0 Then
            iLineno = iLineno + 1
            Line_No = iLineno & UtilityFunction.AddDelimiter()
            Record_Type = "S16" & UtilityFunction.AddDelimiter()
            Deducting_Employee_ID = "1" & UtilityFunction.AddDelimiter()
            Unit = SD4
            slno = iSlNo & UtilityFunction.AddDelimiter()
            Particulars = "16(ia)" & UtilityFunction.AddDelimiter()
            If (SalaryInf(Currentindex).Whether_Opting_Taxtion.Trim().ToUpper() = "YES") And (AccYear >= 2020) Then
                Amount = UtilityFunction.AddDelimiter()
            Else
                Amount = FormatNumber(Val(SalaryInf(Currentindex).Deduction16ia_stddeduction), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
            End If
            Book_Adjustment = ""
            Val(SalaryInf(Currentindex).Deduction16ia_stddeduction)

            strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & vbCrLf)
        End If

        ' Publishes the last line number used; if no row was written it equals the incoming
        ' iLineno.
        salaryiLineCount = iLineno
        set16Details_old = strtext.ToString

    End Function
    ''' <summary>
    ''' Writes P16 rows for the DataRow DR1, covering only 16(iii) and then 16(ia); there is no
    ''' 16(ii) row in this variant.
    ''' </summary>
    Private Function set16Details194P_DT(ByVal iLineno As Double, ByVal BH3 As String,
                                      ByVal SD4 As String, ByVal savewhere As String, ByRef DR1 As DataRow) As String
        Dim FSO As Scripting.FileSystemObject
        FSO = New Scripting.FileSystemObject
        Dim strtext As New System.Text.StringBuilder
        Dim iSlNo As Double
        iSlNo = 1

        Dim Line_No As Object
        Dim Record_Type As Object
        Dim Deducting_Employee_ID As Object
        Dim Unit As Object
        Dim slno As Object
        Dim Particulars As Object
        Dim Amount As Object
        Dim Book_Adjustment As Object
        Try

            ' Concatenating with "" turns a DBNull column value into an empty string before Val,
            ' which then yields 0 and skips the row.
            If Val("" & DR1("Deduction16iii")) > 0 Then

                iLineno = iLineno + 1
                Line_No = iLineno & UtilityFunction.AddDelimiter()
                ' Unlike the other variants, the record type is P16 and the employee ID field
                ' comes from BH3.
                Record_Type = "P16" & UtilityFunction.AddDelimiter()
                Deducting_Employee_ID = BH3 & UtilityFunction.AddDelimiter()
                Unit = SD4
                slno = iSlNo & UtilityFunction.AddDelimiter()
                Particulars = "16(iii)" & UtilityFunction.AddDelimiter()
                ' This variant accepts either "YES" or "Y" as the flag, and it limits the year
                ' test to 2020 through 2023.
                If (("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "YES" Or ("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "Y") And AccYear >= 2020 And AccYear <= 2023 Then
                    Amount = FormatNumber(Val("" & DR1("Deduction16iii")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                Else
                    Amount = FormatNumber(Val("" & DR1("Deduction16iii")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                End If
                Book_Adjustment = ""
                Val("" & DR1("Deduction16iii"))

                strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & Environment.NewLine)
                iSlNo = iSlNo + 1
            End If
            If Val("" & DR1("Deduction16ia_stddeduction")) > 0 Then

                iLineno = iLineno + 1
                Line_No = iLineno & UtilityFunction.AddDelimiter()
                Record_Type = "P16" & UtilityFunction.AddDelimiter()
                Deducting_Employee_ID = BH3 & UtilityFunction.AddDelimiter()
                Unit = SD4
                slno = iSlNo & UtilityFunction.AddDelimiter()
                Particulars = "16(ia)" & UtilityFunction.AddDelimiter()
                ' The year range for the 16(ia) row ends at 2022, one year earlier than the
                ' 16(iii) check above.
                If (("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "YES" Or ("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "Y") And AccYear >= 2020 And AccYear <= 2022 Then
                    Amount = FormatNumber(Val("" & DR1("Deduction16ia_stddeduction")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                Else
                    Amount = FormatNumber(Val("" & DR1("Deduction16ia_stddeduction")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                End If
                Book_Adjustment = ""
                Val("" & DR1("Deduction16ia_stddeduction"))

                strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & Environment.NewLine)
            End If

            ' Set only on success; if any step throws, the rethrow below leaves salaryiLineCount
            ' holding its previous value.
            salaryiLineCount = iLineno
            set16Details194P_DT = strtext.ToString
        Catch ex As Exception
            ' Rethrows with the original stack trace so the caller handles the failure; no partial
            ' text is returned.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Writes S16 rows for the DataRow DR1 in the order 16(ii), 16(iii), 16(ia), with BH3 as the
    ''' employee ID. A column missing from DR1 throws, and the exception propagates.
    ''' </summary>
    Private Function set16Details_DT(ByVal iLineno As Double, ByVal BH3 As String,
                                         ByVal SD4 As String, ByVal savewhere As String, ByRef DR1 As DataRow) As String
        Dim FSO As Scripting.FileSystemObject
        FSO = New Scripting.FileSystemObject
        Dim strtext As New System.Text.StringBuilder
        Dim iSlNo As Double
        iSlNo = 1

        Dim Line_No As Object
        Dim Record_Type As Object
        Dim Deducting_Employee_ID As Object
        Dim Unit As Object
        Dim slno As Object
        Dim Particulars As Object
        Dim Amount As Object
        Dim Book_Adjustment As Object
        Try

            ' A missing or non-numeric Deduction16ii yields 0 from Val, so the row and its line
            ' number are skipped.
            If Val("" & DR1("Deduction16ii")) > 0 Then

                iLineno = iLineno + 1
                Line_No = iLineno & UtilityFunction.AddDelimiter()
                Record_Type = "S16" & UtilityFunction.AddDelimiter()
                Deducting_Employee_ID = BH3 & UtilityFunction.AddDelimiter()
                Unit = SD4
                slno = iSlNo & UtilityFunction.AddDelimiter()
                Particulars = "16(ii)" & UtilityFunction.AddDelimiter()
                ' Amount rule for 16(ii) and 16(iii): before 2020 the amount is always printed;
                ' for 2020–2022 a "YES" flag blanks it; from 2023 a "NO" flag blanks it. Only the
                ' exact words "YES" and "NO" count here, so "Y" or "N" always prints the amount.
                If AccYear >= 2020 Then

                    ' For example, AccYear 2023 with flag "no " trims and upper-cases to "NO",
                    ' giving an empty amount field.
                    If (("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "NO") And (AccYear >= 2023) Then
                        Amount = UtilityFunction.AddDelimiter()
                    Else
                        ' Reached when the flag is not "NO" or the year is before 2023; for 2023
                        ' onward a "YES" flag fails this year range and falls through to print the
                        ' amount.
                        If (("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "YES") And (AccYear >= 2020 And AccYear <= 2022) Then
                            Amount = UtilityFunction.AddDelimiter()
                        Else
                            ' The value goes through Val and CStr before FormatNumber, so text
                            ' such as "1500abc" is read as 1500 and printed as "1500.00".
                            Amount = FormatNumber(CStr(Val("" & DR1("Deduction16ii"))), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                        End If
                    End If
                Else
                    Amount = FormatNumber(CStr(Val("" & DR1("Deduction16ii"))), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                End If
                Book_Adjustment = ""
                strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & Environment.NewLine)
                iSlNo = iSlNo + 1
            End If
            If Val("" & DR1("Deduction16iii")) > 0 Then

                iLineno = iLineno + 1
                Line_No = iLineno & UtilityFunction.AddDelimiter()
                Record_Type = "S16" & UtilityFunction.AddDelimiter()
                Deducting_Employee_ID = BH3 & UtilityFunction.AddDelimiter()
                Unit = SD4
                slno = iSlNo & UtilityFunction.AddDelimiter()
                Particulars = "16(iii)" & UtilityFunction.AddDelimiter()
                If AccYear >= 2020 Then

                    If (("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "NO") And (AccYear >= 2023) Then
                        Amount = UtilityFunction.AddDelimiter()
                    Else
                        If (("" & DR1("Whether_Opting_Taxtion")).Trim().ToUpper() = "YES" And (AccYear >= 2020) And (AccYear <= 2022)) Then
                            Amount = UtilityFunction.AddDelimiter()
                        Else
                            Amount = FormatNumber(Val("" & DR1("Deduction16iii")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                        End If
                    End If
                Else
                    Amount = FormatNumber(Val("" & DR1("Deduction16iii")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                End If
                Book_Adjustment = ""
                Val("" & DR1("Deduction16ii"))

                strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & Environment.NewLine)
                iSlNo = iSlNo + 1
            End If

            If Val("" & DR1("Deduction16ia_stddeduction")) > 0 Then
                iLineno = iLineno + 1
                Line_No = iLineno & UtilityFunction.AddDelimiter()
                Record_Type = "S16" & UtilityFunction.AddDelimiter()
                Deducting_Employee_ID = BH3 & UtilityFunction.AddDelimiter()
                Unit = SD4
                slno = iSlNo & UtilityFunction.AddDelimiter()
                Particulars = "16(ia)" & UtilityFunction.AddDelimiter()
                ' The 16(ia) amount does not depend on the flag; for every year it is printed to
                ' two decimals.
                If AccYear >= 2020 Then
                    Amount = FormatNumber(Val("" & DR1("Deduction16ia_stddeduction")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()

                Else
                    Amount = FormatNumber(Val("" & DR1("Deduction16ia_stddeduction")), 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False) & UtilityFunction.AddDelimiter()
                End If

                Book_Adjustment = ""
                Val("" & DR1("Deduction16ia_stddeduction"))

                strtext.Append(Line_No & Record_Type & Deducting_Employee_ID & Unit & slno & Particulars & Amount & Book_Adjustment & Environment.NewLine)
            End If

            ' Publishes the last line number used (12 in the example above) so the next section's
            ' writer can continue from it.
            salaryiLineCount = iLineno
            set16Details_DT = strtext.ToString
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
