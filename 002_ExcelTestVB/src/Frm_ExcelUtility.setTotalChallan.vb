Imports DevExpress.Spreadsheet
Imports Excel = Microsoft.Office.Interop.Excel
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet
Imports System.Text
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraSpreadsheet.Model

Partial Public Class Frm_ExcelUtility
    Inherits Form

    ''' <summary>
    ''' Returns one CD line per challan, each followed by its nil-deductee lines, as a single
    ''' string. iLineCount and iChallanLine are passed ByVal, so the caller's counters do not
    ''' change. strSection needs at least totalChallan entries. A totalChallan of zero or less
    ''' returns an empty string.
    ''' </summary>
    Private Function setTotalChallan(ByVal totalChallan As Double, ByRef strSection() As String,
                                     Optional ByVal iLineCount As Double = 0, Optional ByVal iChallanLine As Double = 0,
                                     Optional ByVal savewhere As String = "", Optional ByVal BH As String = "") As String

        ' Any runtime error skips to the next statement, so a failed cell read or date conversion
        ' leaves the affected field or date holding its earlier value rather than stopping the
        ' file.
        On Error Resume Next
        Dim fso As New Scripting.FileSystemObject
        Dim CD1 As Object
        Dim CD2 As Object
        Dim CD3 As Object
        Dim CD4 As Object
        Dim CD5 As Object
        Dim CD6 As Object
        Dim CD7 As Object
        Dim CD8 As Object
        Dim CD9 As Object
        Dim CD10 As Object
        Dim CD11 As Object
        Dim CD12 As Object
        Dim CD13 As Object
        Dim CD14 As Object
        Dim CD15 As Object
        Dim CD16 As Object
        Dim CD17 As Object
        Dim CD18, CD19 As Object
        Dim CD20 As Object
        Dim CD21 As Object
        Dim CD22 As Object
        Dim CD23 As Object
        Dim CD24 As Object
        Dim CD25 As Object
        Dim CD26 As Object
        Dim CD27 As Object
        Dim CD28, CD29, CD30, CD31, CD32, CD33, CD34, CD35 As Object
        Dim nChallan, nNil As Double
        Dim strNilRecord As String
        Dim nDeducteeSerial As Double
        Dim strFind1, strReplace1, strFind2, strReplace2, strFind3, strReplace3, strFind4, strReplace4, strFind5, strReplace5 As String
        Dim strDate1, strDate2, strDate3, strDate4 As String
        Dim dtCellDate As Date

        Dim strNewData As New StringBuilder
        ' Picks the deductee rows whose ChallanSerialNo and TDS are both zero.
        Dim query = (From P In DT_DeducteeDetails Where P.Field(Of Decimal)("ChallanSerialNo") = 0 _
                     And P.Field(Of Decimal)("TDS") = 0
            Select P)


        ' The loop counts from 1 while strSection counts from 0, so challan n reads strSection(n -
        ' 1).
        For nChallan = 1 To totalChallan
            ' From 2026 on, the CD line has fewer populated fields, and the amount fields hold
            ' "0.00" where older years leave them empty.
            If AccYear >= 2026 Then
                ' A value followed by AddDelimiter() gives a filled field; AddDelimiter() & ""
                ' gives an empty one. Each CD variable therefore adds exactly one field, and the
                ' two forms must not be swapped.
                CD1 = iLineCount & AddDelimiter()
                CD2 = "CD" & AddDelimiter()
                CD3 = BH & AddDelimiter()
                CD4 = iChallanLine & AddDelimiter()
                ' Deductee count that getTotalDeducteeforChallan returns for this challan's
                ' section entry.
                CD5 = getTotalDeducteeforChallan(strSection(nChallan - 1)) & AddDelimiter()
                CD6 = "Y" & AddDelimiter()
                CD7 = AddDelimiter() & ""
                CD8 = "0.00" & AddDelimiter()
                CD9 = "0.00" & AddDelimiter()
                CD10 = "0.00" & AddDelimiter()
                CD11 = "0.00" & AddDelimiter()
                CD12 = "0.00" & AddDelimiter()
                CD13 = AddDelimiter() & ""
                CD14 = AddDelimiter() & ""
                CD15 = AddDelimiter() & ""
                CD16 = AddDelimiter() & ""
                CD17 = AddDelimiter() & ""
                ' In this branch both form types produce identical fields, with the date in CD19
                ' and CD18 left empty.
                CD18 = AddDelimiter() & ""
                ' Implicit conversion of the cell's shown text to a Date. Text that cannot be
                ' converted raises an error that is skipped, leaving dtCellDate unchanged.
                dtCellDate = sheetDeductor.Cells(30, 1).DisplayText
                strFind1 = "/"
                strReplace1 = ""
                ' The "ddMMyyyy" pattern yields eight digits: two for the day, two for the
                ' month and four for the year. The following replacements strip any slash,
                ' backslash or hyphen still present.
                strDate1 = xplace(dtCellDate.ToString("ddMMyyyy"), strFind1, strReplace1)
                strFind2 = "\"
                strReplace2 = ""
                strDate2 = xplace(strDate1, strFind2, strReplace2)
                strFind3 = "-"
                strReplace3 = ""
                CD19 = xplace(strDate2, strFind3, strReplace3) & AddDelimiter()
                CD20 = AddDelimiter() & ""
                CD21 = "0.00" & AddDelimiter()
                CD22 = "0.00" & AddDelimiter()
                CD23 = AddDelimiter() & ""
                CD24 = AddDelimiter() & ""
                CD25 = AddDelimiter() & ""
                CD26 = AddDelimiter() & ""
                CD27 = AddDelimiter() & ""
                CD28 = AddDelimiter() & ""
                CD29 = AddDelimiter() & ""
                ' Empty strings add no delimiter, so from 2026 on the line ends after the 29
                ' fields of CD1 to CD29.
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
                ' Before 2026, CD7 to CD17 are all empty fields, and the date and code fields
                ' below depend on the form type.
                CD1 = iLineCount & AddDelimiter()
                CD2 = "CD" & AddDelimiter()
                CD3 = BH & AddDelimiter()
                CD4 = iChallanLine & AddDelimiter()
                CD5 = getTotalDeducteeforChallan(strSection(nChallan - 1)) & AddDelimiter()
                CD6 = "Y" & AddDelimiter()
                CD7 = AddDelimiter() & ""
                CD8 = AddDelimiter() & ""
                CD9 = AddDelimiter() & ""
                CD10 = AddDelimiter() & ""
                CD11 = AddDelimiter() & ""
                CD12 = AddDelimiter() & ""
                CD13 = AddDelimiter() & ""
                CD14 = AddDelimiter() & ""
                CD15 = AddDelimiter() & ""
                CD16 = AddDelimiter() & ""
                CD17 = AddDelimiter() & ""

                ' For 24Q, the date comes from getQuarterTo for the current quarter instead of the
                ' deductor sheet, and it goes in CD18 rather than CD19.
                If FormName = "24Q" Then
                    strFind1 = "/"
                    strReplace1 = ""
                    strDate1 = xplace(Format(Trim(getQuarterTo(nQuarter)), "ddMMyyyy"), strFind1, strReplace1)
                    strFind2 = "\"
                    strReplace2 = ""
                    strDate2 = xplace(strDate1, strFind2, strReplace2)
                    strFind3 = "-"
                    strReplace3 = ""
                    strDate3 = xplace(strDate2, strFind3, strReplace3)
                    ' Tabs and carriage returns are stripped as well, so stray whitespace in the
                    ' returned text cannot break the delimited line.
                    strFind4 = vbTab
                    strReplace4 = ""
                    strDate4 = xplace(strDate3, strFind4, strReplace4)
                    strFind5 = vbCr
                    strReplace5 = ""
                    CD18 = xplace(strDate4, strFind5, strReplace5) & AddDelimiter()
                    CD19 = AddDelimiter() & ""
                    CD20 = AddDelimiter() & ""
                    ' Before 2013 the 24Q line carries "92B" when GetCompTypeCode maps the
                    ' deductor sheet's cell to K, M, P, T, J, B, Q or F, and "92A" for any other
                    ' code. From 2013 the field is empty.
                    If AccYear < 2013 Then
                        ' Or does not short-circuit, so GetCompTypeCode runs for all eight
                        ' comparisons each time.
                        CD21 = IIf(Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "K" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "M" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "P" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "T" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "J" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "B" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "Q" _
                               Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString()))) = "F", "92B", "92A") & AddDelimiter()
                    Else
                        CD21 = AddDelimiter() & ""
                    End If
                Else
                    ' Forms other than 24Q take the date from the same deductor-sheet cell as the
                    ' 2026 branch, but place it in CD18.
                    dtCellDate = sheetDeductor.Cells(30, 1).DisplayText
                    strFind1 = "/"
                    strReplace1 = ""
                    strDate1 = xplace(dtCellDate.ToString("ddMMyyyy"), strFind1, strReplace1)
                    strFind2 = "\"
                    strReplace2 = ""
                    strDate2 = xplace(strDate1, strFind2, strReplace2)
                    strFind3 = "-"
                    strReplace3 = ""
                    CD18 = xplace(strDate2, strFind3, strReplace3) & AddDelimiter()
                    CD19 = AddDelimiter() & ""
                    CD20 = AddDelimiter() & ""
                    ' Up to 2012 this field holds the code that getSectionCode gives for the
                    ' challan's section, and later it is empty.
                    If AccYear > 2012 Then
                        CD21 = AddDelimiter() & ""
                    Else
                        CD21 = Trim(getSectionCode(strSection(nChallan - 1))) & AddDelimiter()
                    End If
                End If
                ' Pre-2026 lines carry zero amounts in most of CD22 to CD35; CD28 alone is empty.
                CD22 = "0.00" & AddDelimiter()
                CD23 = "0.00" & AddDelimiter()
                CD24 = "0.00" & AddDelimiter()
                CD25 = "0.00" & AddDelimiter()
                CD26 = "0.00" & AddDelimiter()
                CD27 = "0.00" & AddDelimiter()
                CD28 = AddDelimiter() & ""
                CD29 = "0.00" & AddDelimiter()
                CD30 = "0.00" & AddDelimiter()
                CD31 = "0.00" & AddDelimiter()
                CD32 = "0.00" & AddDelimiter()
                CD33 = "0.00" & AddDelimiter()
                CD34 = "0.00" & AddDelimiter()
                CD35 = "0.00" & AddDelimiter()
                CD36 = AddDelimiter() & ""
                CD37 = AddDelimiter() & ""
                CD38 = AddDelimiter() & ""
                CD39 = ""
                ' After 2011, CD39 is a "0.00" field; for 2011 and earlier it is empty. CD40 is an
                ' empty field in both cases.
                If AccYear > 2011 Then
                    CD39 = "0.00" & AddDelimiter()
                    CD40 = AddDelimiter() & ""
                Else
                    CD39 = AddDelimiter() & ""
                    CD40 = AddDelimiter() & ""
                End If

            End If

            ' Each CD variable here adds one delimiter, so a year after 2011 gives 40 fields. 2011
            ' falls to the ElseIf and omits CD40, giving 39. For 2010 and earlier neither branch
            ' runs and no CD line is written, though the nil lines below still are.
            If AccYear > 2011 Then
                strNewData.Append(CD1 & CD2 & CD3 & CD4 & CD5 & CD6 & CD7 & CD8 & CD9 & CD10 & CD11 & CD12 & CD13 & CD14 & CD15 & CD16 & CD17 & CD18 & CD19 & CD20 & CD21 & CD22 & CD23 & CD24 & CD25 & CD26 & CD27 & CD28 & CD29 & CD30 & CD31 & CD32 & CD33 & CD34 & CD35 & CD36 & CD37 & CD38 & CD39 & CD40 & Environment.NewLine)
            ElseIf AccYear > 2010 And AccYear < 2013 Then
                strNewData.Append(CD1 & CD2 & CD3 & CD4 & CD5 & CD6 & CD7 & CD8 & CD9 & CD10 & CD11 & CD12 & CD13 & CD14 & CD15 & CD16 & CD17 & CD18 & CD19 & CD20 & CD21 & CD22 & CD23 & CD24 & CD25 & CD26 & CD27 & CD28 & CD29 & CD30 & CD31 & CD32 & CD33 & CD34 & CD35 & CD36 & CD37 & CD38 & CD39 & Environment.NewLine)
            End If

            ' Deductee serials restart at 1 under each challan.
            nDeducteeSerial = 0
            If FormName = "24Q" Then
                ' One nil line per element of aNilChallan. An array with upper bound 1 gives two
                ' lines, with deductee serials 1 and 2.
                For nNil = 0 To UBound(aNilChallan)
                    nDeducteeSerial = nDeducteeSerial + 1
                    iLineCount = iLineCount + 1
                    aaNilChallan.DD1 = iLineCount & AddDelimiter()
                    aaNilChallan.DD4 = iChallanLine & AddDelimiter()
                    aaNilChallan.DD5 = nDeducteeSerial & AddDelimiter()
                    ' DD1 to DD30 are joined in two steps; every member is expected to carry its
                    ' own delimiter, as DD1, DD4 and DD5 do.
                    strNilRecord = aaNilChallan.DD1 _
                            & aaNilChallan.DD2 _
                            & aaNilChallan.DD3 _
                            & aaNilChallan.DD4 _
                            & aaNilChallan.DD5 _
                            & aaNilChallan.DD6 _
                            & aaNilChallan.DD7 _
                            & aaNilChallan.DD8 _
                            & aaNilChallan.DD9 _
                            & aaNilChallan.DD10 _
                            & aaNilChallan.DD11 _
                            & aaNilChallan.DD12 _
                            & aaNilChallan.DD13 _
                            & aaNilChallan.DD14 _
                            & aaNilChallan.DD15
                    strNilRecord = strNilRecord _
                            & aaNilChallan.DD16 _
                            & aaNilChallan.DD17 _
                            & aaNilChallan.DD18 _
                            & aaNilChallan.DD19 _
                            & aaNilChallan.DD20 _
                            & aaNilChallan.DD21 _
                            & aaNilChallan.DD22 _
                            & aaNilChallan.DD23 _
                            & aaNilChallan.DD24 _
                            & aaNilChallan.DD25 _
                            & aaNilChallan.DD26 _
                            & aaNilChallan.DD27 _
                            & aaNilChallan.DD28 _
                            & aaNilChallan.DD29 _
                            & aaNilChallan.DD30

                    ' From 2010 the nil line runs to DD53; before that it stops at DD47.
                    If AccYear >= 2010 Then
                        strNilRecord = strNilRecord _
                            & aaNilChallan.DD31 _
                            & aaNilChallan.DD32 _
                            & aaNilChallan.DD33 _
                            & aaNilChallan.DD34 _
                            & aaNilChallan.DD35 _
                            & aaNilChallan.DD36 _
                            & aaNilChallan.DD37 _
                            & aaNilChallan.DD38 _
                            & aaNilChallan.DD39 _
                            & aaNilChallan.DD40 _
                            & aaNilChallan.DD41 _
                            & aaNilChallan.DD42 _
                            & aaNilChallan.DD43 _
                            & aaNilChallan.DD44 _
                            & aaNilChallan.DD45 _
                            & aaNilChallan.DD46 _
                            & aaNilChallan.DD47 _
                            & aaNilChallan.DD48 _
                            & aaNilChallan.DD49 _
                            & aaNilChallan.DD50 _
                            & aaNilChallan.DD51 _
                            & aaNilChallan.DD52 _
                            & aaNilChallan.DD53 _
                            & Environment.NewLine
                    Else
                        strNilRecord = strNilRecord _
                            & aaNilChallan.DD31 _
                            & aaNilChallan.DD32 _
                            & aaNilChallan.DD33 _
                            & aaNilChallan.DD34 _
                            & aaNilChallan.DD35 _
                            & aaNilChallan.DD36 _
                            & aaNilChallan.DD37 _
                            & aaNilChallan.DD38 _
                            & aaNilChallan.DD39 _
                            & aaNilChallan.DD40 _
                            & aaNilChallan.DD41 _
                            & aaNilChallan.DD42 _
                            & aaNilChallan.DD43 _
                            & aaNilChallan.DD44 _
                            & aaNilChallan.DD45 _
                            & aaNilChallan.DD46 _
                            & aaNilChallan.DD47 _
                            & Environment.NewLine
                    End If

                    strNewData.Append(strNilRecord)
                Next
            Else
                ' For other forms, the shared record gets the current line number and a deductee
                ' serial of 0, and the form-specific builder below is given the same counters.
                aaNilChallan.DD1 = iLineCount & AddDelimiter()
                aaNilChallan.DD4 = iChallanLine & AddDelimiter()
                aaNilChallan.DD5 = nDeducteeSerial & AddDelimiter()
                ' Each of 26Q, 27Q and 27EQ has its own nil-deductee builder, called with 11111
                ' and "1". Any other form name appends no nil line.
                If FormName = "26Q" Then
                    strNewData.Append(setNILDeducteeInfo_New(11111, "1", iLineCount, iChallanLine, bAbondon, isNilChallan))
                ElseIf FormName = "27Q" Then
                    strNewData.Append(setNILDeducteeInfo27Q(11111, "1", iLineCount, iChallanLine, bAbondon, isNilChallan))
                ElseIf FormName = "27EQ" Then
                    strNewData.Append(setNILDeducteeInfo27EQ(11111, "1", iLineCount, iChallanLine, bAbondon, isNilChallan))
                End If

                ' Runs once per challan, after that challan's nil line has been appended.
                FinishWaiting()

            End If

            ' Advances to the line number and challan number of the next challan. The changes stay
            ' local because both counters were passed ByVal.
            iLineCount = iLineCount + 1
            iChallanLine = iChallanLine + 1
        Next
        ' Returns every CD line and its nil lines in order, each ended by Environment.NewLine.
        Return strNewData.ToString
    End Function


End Class
