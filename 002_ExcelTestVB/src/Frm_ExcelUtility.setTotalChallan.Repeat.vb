' Builds the text rows for each challan of a return. Each row is a run of fields that each end
' with UtilityFunction.AddDelimiter(). For every challan it writes one "CD" row, and then nil
' deductee rows. For form 24Q those rows come from the shared aaNilChallan record. For 26Q, 27Q
' and 27EQ they come from a form-specific builder. MdlMain.AccYear picks the field layout and how
' many fields a row has. Line and challan numbers are carried in local copies of iLineCount and
' iChallanLine, which the loop advances. All rows come back as one string.
Imports System.Text
Imports System.Linq
Imports System.Windows.Forms
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Components
Imports DevExpress.Utils
Imports DevExpress.XtraSpreadsheet.ProtectionEditor
Imports DevExpress.XtraSpreadsheet.Layout
Imports DevExpress.XtraSpreadsheet.Model

Imports Scripting
Imports unvell.ReoGrid

Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.IO.OpenXML.Schema

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' strSection is read at indexes 0 to totalChallan - 1, so it needs at least totalChallan
    ''' entries. If totalChallan is 0, the loop is skipped and an empty string is returned.
    ''' iLineCount and iChallanLine are ByVal, so the numbers advanced here never reach the caller.
    ''' </summary>
    Private Function setTotalChallan(ByVal totalChallan As Double, ByRef strSection() As String, Optional ByVal iLineCount As Double = 0, Optional ByVal iChallanLine As Double = 0, Optional ByVal savewhere As String = "", Optional ByVal BH As String = "") As String
        ' When a statement fails, execution goes on with the next one. For example, a cell that
        ' CDate cannot parse leaves that CD variable with the value from the previous challan, or
        ' Nothing on the first pass.
        On Error Resume Next
        ' The CD variables are reused on every pass. Each pass writes every field before the row
        ' is appended.
        Dim CD1, CD2, CD3, CD4, CD5, CD6, CD7, CD8, CD9, CD10, CD11, CD12, CD13, CD14, CD15, CD16, CD17, CD18, CD19, CD20, CD21, CD22, CD23, CD24, CD25, CD26, CD27, CD28, CD29, CD30, CD31, CD32, CD33, CD34, CD35 As Object
        Dim intCount, j As Double
        Dim strNil As String
        Dim nilCount As Double
        Dim sb As New StringBuilder()

        ' intCount is 1-based, while strSection is 0-based. For example, totalChallan = 2 reads
        ' strSection(0) and then strSection(1).
        For intCount = 1 To totalChallan
            ' From AccYear 2026 on, fields 8–12 hold "0.00" and field 22 holds "0.00". Fields
            ' 30–40 are empty strings with no delimiter, so the row ends with the delimiter after
            ' field 29.
            If CDbl(MdlMain.AccYear) >= 2026 Then
                CD1 = iLineCount & UtilityFunction.AddDelimiter()
                CD2 = "CD" & UtilityFunction.AddDelimiter()
                CD3 = BH & UtilityFunction.AddDelimiter()
                CD4 = iChallanLine & UtilityFunction.AddDelimiter()
                ' Field 5 is the deductee count for this challan's section, as returned by
                ' getTotalDeducteeforChallan.
                CD5 = getTotalDeducteeforChallan(strSection(CInt(intCount - 1))) & UtilityFunction.AddDelimiter()
                CD6 = "Y" & UtilityFunction.AddDelimiter()
                CD7 = "" & UtilityFunction.AddDelimiter()
                CD8 = "0.00" & UtilityFunction.AddDelimiter()
                CD9 = "0.00" & UtilityFunction.AddDelimiter()
                CD10 = "0.00" & UtilityFunction.AddDelimiter()
                CD11 = "0.00" & UtilityFunction.AddDelimiter()
                CD12 = "0.00" & UtilityFunction.AddDelimiter()
                CD13 = "" & UtilityFunction.AddDelimiter()
                CD14 = "" & UtilityFunction.AddDelimiter()
                CD15 = "" & UtilityFunction.AddDelimiter()
                CD16 = "" & UtilityFunction.AddDelimiter()
                CD17 = "" & UtilityFunction.AddDelimiter()
                If MdlMain.FormName = "24Q" Then
                    CD18 = "" & UtilityFunction.AddDelimiter()
                    ' Parses the display text of deductor sheet cell (30, 1) as a date and writes
                    ' it as ddMMyyyy. It then strips "/", "\" and "-" through nested xplace calls.
                    CD19 = MdlMain.xplace(MdlMain.xplace(MdlMain.xplace(CDate(MdlMain.sheetDeductor.Cells(30, 1).DisplayText).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & UtilityFunction.AddDelimiter()
                    CD20 = "" & UtilityFunction.AddDelimiter()
                    CD21 = "0.00" & UtilityFunction.AddDelimiter()
                Else
                    CD18 = "" & UtilityFunction.AddDelimiter()
                    CD19 = MdlMain.xplace(MdlMain.xplace(MdlMain.xplace(CDate(MdlMain.sheetDeductor.Cells(30, 1).DisplayText).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & UtilityFunction.AddDelimiter()
                    CD20 = "" & UtilityFunction.AddDelimiter()
                    CD21 = "0.00" & UtilityFunction.AddDelimiter()
                End If
                CD22 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD23 = "" & UtilityFunction.AddDelimiter()
                CD24 = "" & UtilityFunction.AddDelimiter()
                CD25 = "" & UtilityFunction.AddDelimiter()
                CD26 = "" & UtilityFunction.AddDelimiter()
                CD27 = "" & UtilityFunction.AddDelimiter()
                CD28 = "" & UtilityFunction.AddDelimiter()
                CD29 = "" & UtilityFunction.AddDelimiter()
                CD30 = ""
                CD31 = ""
                CD32 = ""
                CD33 = ""
                CD34 = ""
                CD35 = ""
                CD36 = ""
                CD37 = ""
                CD38 = ""
                CD39 = ""
                CD40 = ""
            Else
                ' Before 2026, fields 7–17 are left empty, and the date fields depend on the form.
                CD1 = iLineCount & UtilityFunction.AddDelimiter()
                CD2 = "CD" & UtilityFunction.AddDelimiter()
                CD3 = BH & UtilityFunction.AddDelimiter()
                CD4 = iChallanLine & UtilityFunction.AddDelimiter()
                CD5 = getTotalDeducteeforChallan(strSection(CInt(intCount - 1))) & UtilityFunction.AddDelimiter()
                CD6 = "Y" & UtilityFunction.AddDelimiter()
                CD7 = "" & UtilityFunction.AddDelimiter()
                CD8 = "" & UtilityFunction.AddDelimiter()
                CD9 = "" & UtilityFunction.AddDelimiter()
                CD10 = "" & UtilityFunction.AddDelimiter()
                CD11 = "" & UtilityFunction.AddDelimiter()
                CD12 = "" & UtilityFunction.AddDelimiter()
                CD13 = "" & UtilityFunction.AddDelimiter()
                CD14 = "" & UtilityFunction.AddDelimiter()
                CD15 = "" & UtilityFunction.AddDelimiter()
                CD16 = "" & UtilityFunction.AddDelimiter()
                CD17 = "" & UtilityFunction.AddDelimiter()
                If MdlMain.FormName = "24Q" Then
                    ' For 24Q, field 18 is the result of getQuarterTo for the current quarter.
                    ' "/", "\", "-", tab and carriage return are stripped from it, and field 19
                    ' stays empty.
                    CD18 = MdlMain.xplace(MdlMain.xplace(MdlMain.xplace(MdlMain.xplace(MdlMain.xplace(Format(Trim(getQuarterTo(MdlMain.nQuarter)), "ddMMyyyy"), "/", ""), "\", ""), "-", ""), vbTab, ""), vbCr, "") & UtilityFunction.AddDelimiter()
                    CD19 = "" & UtilityFunction.AddDelimiter()
                    CD20 = "" & UtilityFunction.AddDelimiter()
                    ' Only before 2013 is field 21 filled for 24Q.
                    If CDbl(MdlMain.AccYear) < 2013 Then
                        ' Looks up the company-type code of the value in deductor cell (15, 1). If
                        ' the code is K, M, P, T, J, B, Q or F, field 21 is "92B". Any other code
                        ' gives "92A".
                        CD21 = IIf(Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "K" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "M" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "P" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "T" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "J" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "B" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "Q" Or Trim(MdlMain.GetCompTypeCode(Trim(MdlMain.sheetDeductor.Cells(15, 1).Value.ToString()))) = "F", "92B", "92A") & UtilityFunction.AddDelimiter()
                    Else
                        CD21 = "" & UtilityFunction.AddDelimiter()
                    End If
                Else
                    CD18 = MdlMain.xplace(MdlMain.xplace(MdlMain.xplace(CDate(MdlMain.sheetDeductor.Cells(30, 1).DisplayText).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & UtilityFunction.AddDelimiter()
                    CD19 = "" & UtilityFunction.AddDelimiter()
                    CD20 = "" & UtilityFunction.AddDelimiter()
                    ' For the other forms before 2013, field 21 holds the trimmed section code of
                    ' this challan's section, taken from getSectionCode.
                    If CDbl(MdlMain.AccYear) > 2012 Then
                        CD21 = "" & UtilityFunction.AddDelimiter()
                    Else
                        CD21 = Trim(getSectionCode(strSection(CInt(intCount - 1)))) & UtilityFunction.AddDelimiter()
                    End If
                End If
                CD22 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD23 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD24 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD25 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD26 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD27 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD28 = "" & UtilityFunction.AddDelimiter()
                CD29 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD30 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD31 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD32 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD33 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD34 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD35 = Trim("0.00") & UtilityFunction.AddDelimiter()
                CD36 = "" & UtilityFunction.AddDelimiter()
                CD37 = "" & UtilityFunction.AddDelimiter()
                CD38 = "" & UtilityFunction.AddDelimiter()
                CD39 = ""
                ' For 2012 and later, field 39 holds "0.00" with a delimiter. Otherwise it is
                ' empty.
                If CDbl(MdlMain.AccYear) > 2011 Then
                    CD39 = Trim("0.00") & UtilityFunction.AddDelimiter()
                    CD40 = "" & UtilityFunction.AddDelimiter()
                Else
                    CD39 = "" & UtilityFunction.AddDelimiter()
                    CD40 = "" & UtilityFunction.AddDelimiter()
                End If
            End If

            ' AccYear above 2011 writes all 40 fields, including the ≥2026 layout, where fields
            ' 30–40 add nothing. AccYear 2011 writes fields 1–39. For 2010 or earlier, neither
            ' branch matches and no CD row is appended.
            If CDbl(MdlMain.AccYear) > 2011 Then
                sb.Append(CD1 & CD2 & CD3 & CD4 & CD5 & CD6 & CD7 & CD8 & CD9 & CD10 & CD11 & CD12 & CD13 & CD14 & CD15 & CD16 & CD17 & CD18 & CD19 & CD20 & CD21 & CD22 & CD23 & CD24 & CD25 & CD26 & CD27 & CD28 & CD29 & CD30 & CD31 & CD32 & CD33 & CD34 & CD35 & CD36 & CD37 & CD38 & CD39 & CD40 & Environment.NewLine)
            ElseIf CDbl(MdlMain.AccYear) > 2010 And CDbl(MdlMain.AccYear) < 2013 Then
                sb.Append(CD1 & CD2 & CD3 & CD4 & CD5 & CD6 & CD7 & CD8 & CD9 & CD10 & CD11 & CD12 & CD13 & CD14 & CD15 & CD16 & CD17 & CD18 & CD19 & CD20 & CD21 & CD22 & CD23 & CD24 & CD25 & CD26 & CD27 & CD28 & CD29 & CD30 & CD31 & CD32 & CD33 & CD34 & CD35 & CD36 & CD37 & CD38 & CD39 & Environment.NewLine)
            End If

            ' nilCount numbers the nil rows under the current challan, starting from 1.
            nilCount = 0
            If MdlMain.FormName = "24Q" Then
                For j = 0 To UBound(aNilChallan, 1)
                    nilCount += 1
                    iLineCount += 1
                    aaNilChallan.DD1 = iLineCount & UtilityFunction.AddDelimiter()
                    aaNilChallan.DD4 = iChallanLine & UtilityFunction.AddDelimiter()
                    aaNilChallan.DD5 = nilCount & UtilityFunction.AddDelimiter()
                    strNil = aaNilChallan.DD1 & aaNilChallan.DD2 & aaNilChallan.DD3 & aaNilChallan.DD4 & aaNilChallan.DD5 & aaNilChallan.DD6 & aaNilChallan.DD7 & aaNilChallan.DD8 & aaNilChallan.DD9 & aaNilChallan.DD10 & aaNilChallan.DD11 & aaNilChallan.DD12 & aaNilChallan.DD13 & aaNilChallan.DD14 & aaNilChallan.DD15
                    strNil = strNil & aaNilChallan.DD16 & aaNilChallan.DD17 & aaNilChallan.DD18 & aaNilChallan.DD19 & aaNilChallan.DD20 & aaNilChallan.DD21 & aaNilChallan.DD22 & aaNilChallan.DD23 & aaNilChallan.DD24 & aaNilChallan.DD25 & aaNilChallan.DD26 & aaNilChallan.DD27 & aaNilChallan.DD28 & aaNilChallan.DD29 & aaNilChallan.DD30
                    ' From 2010 on, a nil row also carries DD48 to DD53. Earlier years stop at
                    ' DD47.
                    If CDbl(MdlMain.AccYear) >= 2010 Then
                        strNil = strNil & aaNilChallan.DD31 & aaNilChallan.DD32 & aaNilChallan.DD33 & aaNilChallan.DD34 & aaNilChallan.DD35 & aaNilChallan.DD36 & aaNilChallan.DD37 & aaNilChallan.DD38 & aaNilChallan.DD39 & aaNilChallan.DD40 & aaNilChallan.DD41 & aaNilChallan.DD42 & aaNilChallan.DD43 & aaNilChallan.DD44 & aaNilChallan.DD45 & aaNilChallan.DD46 & aaNilChallan.DD47 & aaNilChallan.DD48 & aaNilChallan.DD49 & aaNilChallan.DD50 & aaNilChallan.DD51 & aaNilChallan.DD52 & aaNilChallan.DD53 & Environment.NewLine
                    Else
                        strNil = strNil & aaNilChallan.DD31 & aaNilChallan.DD32 & aaNilChallan.DD33 & aaNilChallan.DD34 & aaNilChallan.DD35 & aaNilChallan.DD36 & aaNilChallan.DD37 & aaNilChallan.DD38 & aaNilChallan.DD39 & aaNilChallan.DD40 & aaNilChallan.DD41 & aaNilChallan.DD42 & aaNilChallan.DD43 & aaNilChallan.DD44 & aaNilChallan.DD45 & aaNilChallan.DD46 & aaNilChallan.DD47 & Environment.NewLine
                    End If
                    sb.Append(strNil)
                Next
            Else
                ' CInt(iLineCount) passes a copy, so these calls cannot advance iLineCount.
                ' The rows they append are counted afterwards and added to iLineCount.
                ' nilCount is still 0 here.
                aaNilChallan.DD1 = iLineCount & UtilityFunction.AddDelimiter()
                aaNilChallan.DD4 = iChallanLine & UtilityFunction.AddDelimiter()
                aaNilChallan.DD5 = nilCount & UtilityFunction.AddDelimiter()
                ' nilStart marks where the appended nil text begins, so that only that text is
                ' counted afterwards.
                Dim nilStart As Integer = sb.Length
                If MdlMain.FormName = "26Q" Then
                    sb.Append(setNILDeducteeInfo_New(11111, "1", CInt(iLineCount), CStr(iChallanLine), bAbondon, isNilChallan))
                ElseIf MdlMain.FormName = "27Q" Then
                    sb.Append(setNILDeducteeInfo27Q(11111, "1", CInt(iLineCount), CStr(iChallanLine), bAbondon, isNilChallan))
                ElseIf MdlMain.FormName = "27EQ" Then
                    sb.Append(setNILDeducteeInfo27EQ(11111, "1", CInt(iLineCount), CStr(iChallanLine), bAbondon, isNilChallan))
                End If
                ' Counts the line breaks in the appended text. For example, two rows that each end
                ' in a NewLine split into three pieces, which adds 2. If nothing was appended, the
                ' result is one piece and 0 is added.
                iLineCount += sb.ToString(nilStart, sb.Length - nilStart).Split(New String() {Environment.NewLine}, StringSplitOptions.None).Length - 1
                MdlMain.FinishWaiting()
            End If
            ' This moves past the current challan's last line, so the next challan's CD row gets a
            ' fresh line number. Its challan number is advanced on the next line.
            iLineCount += 1
            iChallanLine += 1
        Next
        ' Rows are returned in the order they were built: each CD row is followed by its nil rows,
        ' and every row ends in Environment.NewLine.
        Return sb.ToString()
    End Function
End Class
