Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.Spreadsheet
Imports DevExpress.Office.History
Imports Microsoft.Office.Interop
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraRichEdit.Import.Html
Imports System.Data.SqlClient
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Web
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid.DataFormat
Imports DevExpress.XtraSpreadsheet.Utils
Imports Newtonsoft.Json

Imports System.ServiceModel
Imports System.Web.Services
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web.Script.Serialization

Imports DevExpress.XtraRichEdit
Imports System.Text


Imports WatiN.Core
Imports System.Linq
Imports System.Threading.Thread
Imports System.Net.Security

Imports ExtExpress

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web

Imports DevExpress
Imports DevExpress.XtraEditors.ButtonsPanelControl
Imports System.Drawing

Imports System.Data
Imports System.Globalization.NumberStyles
Imports System.Globalization.CultureInfo
Imports DevExpress.XtraPrinting.Native.ExportOptionsPropertiesNames
Imports ExcelTestVB.mdlMain
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "24Q"


    Private Function setDeductionDetails_DT(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal savewhere As String, ByRef DR As DataRow) As String

        Dim smpar_txt As String
        Dim i As Double
        Dim strText As New StringBuilder

        Dim fs, f, f1, ts


        Dim empname As String
        Dim section As String

        Dim EmpDeductionIncometax As Double
        Dim EmpMiscDeduction As Double
        Dim MODE_R As String
        Dim arno As String
        Dim CRP212_H As String
        Dim DV24Q As String


        fs = New Scripting.FileSystemObject

        ' Serial of the deduction within this record; it advances only when a line is written, so
        ' skipped sections leave no gaps in the serials.
        i = 1


        Dim strD1, strD20, strD3, strD31, strD4, strD5, strD6, strD7, strD8, strD9 As String

        Try
            ' Val reads the leading number of the cell's text, so a blank or non-numeric value
            ' counts as 0 and writes no line.
            If Val("" & DR("Ded80CCE")) > 0 Then
                iLineno = iLineno + 1
                strD1 = iLineno & AddDelimiter()
                strD20 = "C6A" & AddDelimiter()
                ' BH3 and SD4 get no delimiter added here, so any separators they need must
                ' already be in the strings passed in.
                strD3 = BH3
                strD31 = SD4
                strD4 = i & AddDelimiter()
                strD5 = "80CCE" & AddDelimiter()
                ' Two decimals with a leading zero, no parentheses for negatives and no digit
                ' grouping: 150000 becomes 150000.00 and 0.5 becomes 0.50.
                strD6 = FormatNumber(Val("" & DR("Ded80CCE")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                strD7 = ""

                strText.Append(strD1 & strD20 & strD3 & strD31 & strD4 & strD5 & strD6 & strD7 & strD8 & strD9)
                i = i + 1
            End If
            If Val("" & DR("Ded80CCF")) > 0 Then
                iLineno = iLineno + 1
                strD1 = iLineno & AddDelimiter()
                strD20 = "C6A" & AddDelimiter()
                strD3 = BH3
                strD31 = SD4
                strD4 = i & AddDelimiter()
                strD5 = "80CCF" & AddDelimiter()
                strD6 = FormatNumber(Val("" & DR("Ded80CCF")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                strD7 = ""

                strText.Append(strD1 & strD20 & strD3 & strD31 & strD4 & strD5 & strD6 & strD7 & strD8 & strD9)
                i = i + 1
            End If
            If Val("" & DR("OtherDeduction")) > 0 Then
                iLineno = iLineno + 1
                strD1 = iLineno & AddDelimiter()
                strD20 = "C6A" & AddDelimiter()
                strD3 = BH3
                strD31 = SD4
                strD4 = i & AddDelimiter()
                strD5 = "OTHERS" & AddDelimiter()
                strD6 = FormatNumber(Val("" & DR("OtherDeduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                strD7 = ""

                strText.Append(strD1 & strD20 & strD3 & strD31 & strD4 & strD5 & strD6 & strD7 & strD8 & strD9)
                i = i + 1
            End If

            ' Because iLineno is passed by value, this field is how the caller learns the last
            ' line number used; with no positive deduction it stays equal to the number passed in
            ' and the result is empty.
            salaryiLineCount = iLineno
            setDeductionDetails_DT = strText.ToString
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds the same three C6A lines as setDeductionDetails_DT, but reads them from SalaryInf at
    ''' Currentindex, which defaults to the first record. On Error Resume Next makes a failing
    ''' statement skip to the next one instead of ending the method.
    ''' </summary>
    Private Function setDeductionDetails(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal savewhere As String, Optional ByVal Currentindex As Double = 0) As String

        Dim smpar_txt As String
        Dim i As Double
        Dim strText As New StringBuilder
        Dim emp_code As String
        On Error Resume Next

        Dim fs, f, f1, ts


        Dim empname As String
        Dim section As String

        Dim EmpDeductionIncometax As Double
        Dim EmpMiscDeduction As Double
        Dim MODE_R As String
        Dim arno As String
        Dim CRP212_H As String
        Dim DV24Q As String


        fs = CreateObject("Scripting.FileSystemObject")

        ' The serial restarts at 1 for every record.
        i = 1


        Dim strD1, strD20, strD3, strD31, strD4, strD5, strD6, strD7, strD8, strD9, strd10

        If Val(SalaryInf(Currentindex).Ded80CCE) > 0 Then
            iLineno = iLineno + 1
            strD1 = iLineno & AddDelimiter()
            strD20 = "C6A" & AddDelimiter()
            strD3 = BH3
            strD31 = SD4
            strD4 = i & AddDelimiter()
            strD5 = "80CCE" & AddDelimiter()
            strD6 = FormatNumber(Val(SalaryInf(Currentindex).Ded80CCE), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
            strD7 = ""
            strD8 = ""
            strD9 = ""
            strd10 = ""

            ' strD7 to strd10 are blank, so each line ends right after the amount's delimiter.
            strText.Append(strD1 & strD20 & strD3 & strD31 & strD4 & strD5 & strD6 & strD7 & strD8 & strD9 & strd10)
            i = i + 1
        End If
        If Val(SalaryInf(Currentindex).Ded80CCF) > 0 Then
            iLineno = iLineno + 1
            strD1 = iLineno & AddDelimiter()
            strD20 = "C6A" & AddDelimiter()
            strD3 = BH3
            strD31 = SD4
            strD4 = i & AddDelimiter()
            strD5 = "80CCF" & AddDelimiter()
            strD6 = FormatNumber(Val(SalaryInf(Currentindex).Ded80CCF), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
            strD7 = ""
            strD8 = ""
            strD9 = ""
            strd10 = ""

            strText.Append(strD1 & strD20 & strD3 & strD31 & strD4 & strD5 & strD6 & strD7 & strD8 & strD9 & strd10)
            i = i + 1
        End If
        If Val(SalaryInf(Currentindex).OtherDeduction) > 0 Then
            iLineno = iLineno + 1
            strD1 = iLineno & AddDelimiter()
            strD20 = "C6A" & AddDelimiter()
            strD3 = BH3
            strD31 = SD4
            strD4 = i & AddDelimiter()
            strD5 = "OTHERS" & AddDelimiter()
            strD6 = FormatNumber(Val(SalaryInf(Currentindex).OtherDeduction), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
            strD7 = ""
            strD8 = ""
            strD9 = ""
            strd10 = ""

            strText.Append(strD1 & strD20 & strD3 & strD31 & strD4 & strD5 & strD6 & strD7 & strD8 & strD9 & strd10)
            i = i + 1
        End If

        ' As in the DataRow version, the caller picks up its next line number from here.
        salaryiLineCount = iLineno
        setDeductionDetails = strText.ToString

    End Function

    ''' <summary>
    ''' Counts how many of the three Section 16 values of the record at Currentindex are positive,
    ''' giving 0 to 3. There is no error handler, so an index outside SalaryInf raises an error to
    ''' the caller.
    ''' </summary>
    Private Function getNoDeduction16(ByVal Currentindex As Double) As Double

        Dim i As Double
        If Val(SalaryInf(Currentindex).Deduction16ii) > 0 Then i = i + 1
        If Val(SalaryInf(Currentindex).Deduction16iii) > 0 Then i = i + 1
        If Val(SalaryInf(Currentindex).Deduction16ia_stddeduction) > 0 Then i = i + 1
        getNoDeduction16 = i
    End Function
    ''' <summary>
    ''' Counts the positive Chapter VI-A sections in a row and chooses the columns by AccYear: from
    ''' 2018 on, ten per-section Deduction columns; before that, the three combined columns that the
    ''' writers emit. Example: AccYear 2019 with Deduction80C 150000 and Deduction80D 25000 gives 2.
    ''' </summary>
    Private Function getNoChapterVIA(ByRef DR As DataRow) As Double
        Dim i As Double

        If AccYear >= 2018 Then

            ' Concatenating with a string first lets a DBNull cell reach Val as text, where it
            ' reads as 0.
            If Val("" & DR("Deduction80C")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80CCC")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80CCD_1")) > 0 Then i = i + 1

            If Val("" & DR("Deduction80CCD_2")) > 0 Then i = i + 1

            If Val("" & DR("Deduction80CCD_IB")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80D")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80E")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80G")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80TTA")) > 0 Then i = i + 1
            If Val("" & DR("OtherDeduction_chapterVIA")) > 0 Then i = i + 1
        Else
            If Val("" & DR("Ded80CCE")) > 0 Then i = i + 1
            If Val("" & DR("Ded80CCF")) > 0 Then i = i + 1
            If Val("" & DR("OtherDeduction")) > 0 Then i = i + 1
        End If

        getNoChapterVIA = i
    End Function
    ''' <summary>
    ''' Adds up the fifteen Deductible columns that are positive; negative, blank and non-numeric
    ''' cells add nothing. Example: Deductible80C 150000, Deductible80D 25000 and Deductible80G -500
    ''' give 175000.
    ''' </summary>
    Private Function GetAggr_TotalDeductibleAmount_194P(ByRef DR As DataRow) As Double
        Dim total As Double
        Dim i As Double = 0
        Try
            If Val("" & DR("Deductible80C")) > 0 Then i = i + Val("" & DR("Deductible80C"))
            If Val("" & DR("Deductible80CCC")) > 0 Then i = i + Val("" & DR("Deductible80CCC"))
            If Val("" & DR("Deductible80CCD_1")) > 0 Then i = i + Val("" & DR("Deductible80CCD_1"))
            If Val("" & DR("Deductible80CCD_2")) > 0 Then i = i + Val("" & DR("Deductible80CCD_2"))

            If Val("" & DR("Deductible80D")) > 0 Then i = i + Val("" & DR("Deductible80D"))
            If Val("" & DR("Deductible80E")) > 0 Then i = i + Val("" & DR("Deductible80E"))
            If Val("" & DR("Deductible80G")) > 0 Then i = i + Val("" & DR("Deductible80G"))
            If Val("" & DR("Deductible80TTB")) > 0 Then i = i + Val("" & DR("Deductible80TTB"))
            If Val("" & DR("Deductible80DD")) > 0 Then i = i + Val("" & DR("Deductible80DD"))
            If Val("" & DR("Deductible80EE")) > 0 Then i = i + Val("" & DR("Deductible80EE"))
            If Val("" & DR("Deductible80EEA")) > 0 Then i = i + Val("" & DR("Deductible80EEA"))
            If Val("" & DR("Deductible80GG")) > 0 Then i = i + Val("" & DR("Deductible80GG"))
            If Val("" & DR("Deductible80GGC")) > 0 Then i = i + Val("" & DR("Deductible80GGC"))
            If Val("" & DR("Deductible80U")) > 0 Then i = i + Val("" & DR("Deductible80U"))
            If Val("" & DR("OtherDeductible_chapterVIA")) > 0 Then i = i + Val("" & DR("OtherDeductible_chapterVIA"))


            GetAggr_TotalDeductibleAmount_194P = i
            Exit Function
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Sums only the positive Deductible80C, Deductible80CCC and Deductible80CCD_1 values; for
    ''' example 100000, 20000 and 50000 give 170000.
    ''' </summary>
    Private Function getTotal80C(ByRef DR As DataRow) As Double
        Dim total As Double
        Dim i As Double = 0
        Try
            If Val("" & DR("Deductible80C")) > 0 Then i = i + Val("" & DR("Deductible80C"))
            If Val("" & DR("Deductible80CCC")) > 0 Then i = i + Val("" & DR("Deductible80CCC"))
            If Val("" & DR("Deductible80CCD_1")) > 0 Then i = i + Val("" & DR("Deductible80CCD_1"))

            getTotal80C = i
            Exit Function
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Counts the positive columns over the same fifteen sections that
    ''' GetAggr_TotalDeductibleAmount_194P sums. It reads the Deduction columns rather than the
    ''' Deductible ones, so a claimed section counts even when its deductible amount is zero.
    ''' </summary>
    Private Function getNoChapter6_194P(ByRef DR As DataRow) As Double
        Dim i As Double = 0
        Try
            If Val("" & DR("Deduction80C")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80CCC")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80CCD_1")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80CCD_2")) > 0 Then i = i + 1

            If Val("" & DR("Deduction80D")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80E")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80G")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80TTB")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80DD")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80EE")) > 0 Then i = i + 1

            If Val("" & DR("Deduction80EEA")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80GG")) > 0 Then i = i + 1
            If Val("" & DR("Deduction80GGC")) > 0 Then i = i + 1

            If Val("" & DR("Deduction80U")) > 0 Then i = i + 1
            If Val("" & DR("OtherDeduction_chapterVIA")) > 0 Then i = i + 1

            getNoChapter6_194P = i
            Exit Function
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds the nil-challan entry by finding the section of deductees with zero challan serial
    ''' and zero TDS, putting one section into arySection and passing a count of 1 with it to
    ''' setTotalChallan. The text is written to sw_txt here and also returned, and FinishWaiting is
    ''' called before the method leaves.
    ''' </summary>
    Private Function setNilChallanEntry(ByVal iLineno As Double, ByVal iChallanSerialNo As Double, ByVal BH As String, ByVal savewhere As String) As String

        Dim strText, strD1, strD2, strD3, strD4, strD5, strD6, strD7, strD8, strD9, strd10, strD11, strD12, strD13 As String
        Dim iCountNilChallan, i, j As Integer
        Dim arySection(20) As String

        Dim section As String
        Dim IncVia As Integer
        Dim TotalInc As Double
        Dim StdDeduction As Double
        Dim scheduleII As Double
        Dim strText_sb As New StringBuilder

        On Error Resume Next
        i = 0
        j = 0
        Dim k As Double
        k = 0
        Dim DR As DataRow
        Dim dtNilChallan, di As DataTable

        i = 0
        j = 0
        k = 0


        ' Equals on the boxed cell matches only when the column holds a Decimal zero; an Integer
        ' or Double zero is not equal to Decimal.Zero.
        Dim Deducteedata = From P In MdlMain.DT_DeducteeDetails Where (P("ChallanSerialNo")).Equals(Decimal.Zero) And (P("TDS")).Equals(Decimal.Zero)
        Dim digitCount = From P In Deducteedata Select P
        section = ""

        ' Only the first deductee with a non-blank section is used. Outside 24Q, if none has one,
        ' section stays empty and that is what goes to setTotalChallan.
        For Each itemRow As DataRow In digitCount
            If Trim(itemRow("section")) <> "" Then
                section = Trim(itemRow("section"))
                Exit For

            End If
        Next
        ' A 24Q nil challan is always reported under 192B, whatever sections the deductee rows
        ' hold.
        If FormName = "24Q" Then
            arySection(k) = "192B"
            k = k + 1
            strText_sb.Append(setTotalChallan((k), arySection, iLineno, iChallanSerialNo, savewhere, BH))
        Else
            arySection(k) = section
            k = k + 1

            ' k and j are set to 1 whatever came before, so only arySection(0) is passed on.
            k = 1
            j = 1
            strText_sb.Append(setTotalChallan(j, arySection, iLineno, iChallanSerialNo, savewhere, BH))
        End If
        sw_txt.Write(strText_sb)
        setNilChallanEntry = strText_sb.ToString
        FinishWaiting()

    End Function

    ''' <summary>
    ''' Earlier nil-challan builder that reads aNilChallan instead of the deductee table; it returns
    ''' the text without writing it to sw_txt.
    ''' </summary>
    Private Function setNilChallanEntry_old(ByVal iLineno As Double, ByVal iChallanSerialNo As Double, ByVal BH As String, ByVal savewhere As String) As String

        Dim strText, strD1, strD2, strD3, strD4, strD5, strD6, strD7, strD8, strD9, strd10, strD11, strD12, strD13, section As String
        Dim iCountNilChallan, i, j As Integer
        Dim arySection(20) As String
        Dim count As Double
        Dim k As Double

        Dim IncVia As Integer
        Dim TotalInc As Double
        Dim StdDeduction As Double
        Dim scheduleII As Double
        Dim strText_sb As New StringBuilder

        On Error Resume Next
        i = 0
        j = 0
        k = 0


        If FormName = "24Q" Then
            section = aNilChallan(0).DD34
            arySection(k) = "192B"
            k = k + 1
            strText_sb.Append(setTotalChallan((k), arySection, iLineno, iChallanSerialNo, savewhere, BH))
        Else
            section = aNilChallan(0).section
            arySection(k) = section
            k = k + 1
            ' Walks aNilChallan in order and compares each entry's DD44, trimmed and
            ' case-insensitive, with the section last recorded; when they differ, it appends that
            ' entry's section. arySection has 21 slots, indexes 0 to 20.
            For count = 0 To UBound(aNilChallan)

                If UCase(Trim(aNilChallan(count).DD44)) <> UCase(Trim(section)) Then
                    section = aNilChallan(count).section
                    arySection(k) = section
                    k = k + 1
                End If


            Next

            ' The count passed to setTotalChallan comes from CountNillSection, not from k.
            j = CountNillSection()

            strText_sb.Append(setTotalChallan(j, arySection, iLineno, iChallanSerialNo, savewhere, BH))
        End If
        setNilChallanEntry_old = strText_sb.ToString

    End Function

    ''' <summary>
    ''' Returns the deductee count for a nil challan: iNilChallan for 24Q, otherwise the number of
    ''' deductee rows with zero challan serial and zero TDS across all sections.
    ''' </summary>
    Private Function getTotalDeducteeforChallan(ByVal section As String) As Double
        On Error Resume Next

        Dim iDeductee

        ' The = comparison here is numeric, so any numeric zero matches, unlike the Equals test in
        ' setNilChallanEntry. The count is taken even when the 24Q branch does not use it.
        Dim iNilDeducteeCount As Integer = (From P In MdlMain.DT_DeducteeDetails Where P("ChallanSerialNo") = 0 And P("TDS") = 0 Select P).Count()

        If FormName = "24Q" Then
            iDeductee = iNilChallan
        Else
            iDeductee = iNilDeducteeCount
        End If
        getTotalDeducteeforChallan = iDeductee

    End Function

    ''' <summary>
    ''' Counts the aNilChallan entries whose section equals the given one, ignoring case and
    ''' surrounding spaces; 24Q again returns iNilChallan. Example: sections 194C, 194c and 194J
    ''' counted against 194C give 2.
    ''' </summary>
    Private Function getTotalDeducteeforChallan_Old(ByVal section As String) As Double
        On Error Resume Next
        Dim count As Double, iDeductee
        If FormName = "24Q" Then
            iDeductee = iNilChallan

        Else

            For count = 0 To UBound(aNilChallan)
                If UCase(Trim(section)) = UCase(Trim(aNilChallan(count).section)) Then
                    iDeductee = iDeductee + 1

                End If
            Next
        End If
        getTotalDeducteeforChallan_Old = iDeductee

    End Function
#End Region

End Class
