Imports System.Text
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits Form

    Private Function setTotalChallan_old(ByVal totalChallan As Double, ByRef strSection() As String, Optional ByVal iLineCount As Double = 0, Optional ByVal iChallanLine As Double = 0, Optional ByVal savewhere As String = "", Optional ByVal BH As String = "") As String
        ' Any failing statement is skipped and execution carries on, so one bad cell or conversion
        ' does not end the loop.
        On Error Resume Next
        Dim sStorer As Object
        sStorer = New Scripting.FileSystemObject
        Dim DD1 As Object, DD2 As Object, DD3 As Object, DD4 As Object, DD5 As Object, DD6 As Object, DD7 As Object, DD8 As Object, DD9 As Object, DD10 As Object, DD11 As Object, DD12 As Object, DD13 As Object, DD14 As Object, DD15 As Object, DD16 As Object, DD17 As Object, DD18 As Object, DD19 As Object, DD20 As Object, DD21 As Object, DD22 As Object, DD23 As Object, DD24 As Object, DD25 As Object, DD26 As Object, DD27 As Object, DD28 As Object, DD29 As Object, DD30 As Object, DD31 As Object, DD32 As Object, DD33 As Object, DD34 As Object, DD35 As Object
        Dim i As Double, j As Double
        Dim lineText As String
        Dim TotalChallan1 As Double
        Dim s As New StringBuilder   'StringBuilder to Store Content of Challan Data...
        For j = 1 To totalChallan
            DD1 = iLineCount & AddDelimiter()   'Sequence No Of Dedu No. Where Challan is Extracted... 
            DD2 = "CD" & AddDelimiter() ' REC TYPE... 
            DD3 = BH & AddDelimiter()
            DD4 = iChallanLine & AddDelimiter()  
            ' Deductee count for this challan's section, taken from getTotalDeducteeforChallan.
            DD5 = getTotalDeducteeforChallan(strSection(j - 1)) & AddDelimiter() 
            DD6 = "Y" & AddDelimiter()  'Challan Transferred....

            'If Failed reason else Blank...
            DD7 = AddDelimiter()
            DD8 = AddDelimiter()
            DD9 = AddDelimiter()
            DD10 = AddDelimiter()
            DD11 = AddDelimiter()
            DD12 = AddDelimiter()
            DD13 = AddDelimiter()
            DD14 = AddDelimiter()
            DD15 = AddDelimiter()
            DD16 = AddDelimiter()
            DD17 = AddDelimiter()

            '----Challan Updation Starts
            If MdlMain.FormName = "24Q" Then
                ' For 24Q the date is the quarter end from getQuarterTo. Slash, backslash, hyphen,
                ' tab and carriage return are then stripped, so for example 30/06/2012 becomes
                ' 30062012.
                DD18 = xplace(xplace(xplace(xplace(xplace(Format(Trim(getQuarterTo(MdlMain.nQuarter)), "ddMMyyyy"), "/", ""), "\", ""), "-", ""), vbTab, ""), vbCr, "") & AddDelimiter()
                DD19 = AddDelimiter()
                DD20 = AddDelimiter()
                ' Before 2013 the minor head depends on the company type code read from deductor
                ' cell (15, 1). Codes K, M, P, T, J, B, Q and F give 92B, and any other code gives
                ' 92A.
                If CDbl(AccYear) < 2013 Then
                    DD21 = IIf(Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "K" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "M" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "P" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "T" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "J" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "B" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "Q" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "F", "92B", "92A") & AddDelimiter()
                Else
                    DD21 = AddDelimiter()   'Minor_Head Code.............
                End If
            Else
                ' For other forms the date comes from the display text of deductor cell (30, 1).
                ' It is parsed with CDate and written as ddMMyyyy with separators removed.
                DD18 = xplace(xplace(xplace(CDate(sheetDeductor.Cells(30, 1).DisplayText).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter()
                DD19 = AddDelimiter()
                DD20 = AddDelimiter()
                ' From 2013 the minor head is blank. Before that it is the code getSectionCode
                ' returns for the section.
                If CDbl(AccYear) > 2012 Then
                    DD21 = AddDelimiter()   'Minor_Head Code
                Else
                    DD21 = Trim(getSectionCode(strSection(j - 1))) & AddDelimiter()   'Minor_head is same as Section for Other than Salary.
                End If
            End If

            ' Every amount field is written as 0.00, except DD28, which is left empty.
            DD22 = "0.00" & AddDelimiter()
            DD23 = "0.00" & AddDelimiter()
            DD24 = "0.00" & AddDelimiter()
            DD25 = "0.00" & AddDelimiter()
            DD26 = "0.00" & AddDelimiter()
            DD27 = "0.00" & AddDelimiter()
            DD28 = AddDelimiter()
            DD29 = "0.00" & AddDelimiter()
            DD30 = "0.00" & AddDelimiter()
            DD31 = "0.00" & AddDelimiter()
            DD32 = "0.00" & AddDelimiter()
            DD33 = "0.00" & AddDelimiter()
            DD34 = "0.00" & AddDelimiter()
            DD35 = "0.00" & AddDelimiter()

            CD36 = AddDelimiter()
            CD37 = AddDelimiter()
            CD38 = AddDelimiter()
            CD39 = ""
            ' CD39 is 0.00 only when AccYear is above 2011, and empty otherwise.
            If CDbl(AccYear) > 2011 Then
                CD39 = "0.00" & AddDelimiter()
                CD40 = AddDelimiter() 'Total Deducted Through Book Entry.........
            Else
                CD39 = AddDelimiter()
                CD40 = AddDelimiter() 'Total Deducted Through Book Entry.........
            End If
            '----Challan Updation Ends

            'From 2012-13 .....
            If CDbl(AccYear) > 2011 Then
                s.Append(DD1 & DD2 & DD3 & DD4 & DD5 & DD6 & DD7 & DD8 & DD9 & DD10 & DD11 & DD12 & DD13 & DD14 & DD15 & DD16 & DD17 _
                         & DD18 & DD19 & DD20 & DD21 & DD22 & DD23 & DD24 & DD25 & DD26 & DD27 & DD28 & DD29 & DD30 & DD31 & DD32 & DD33 & DD34 & DD35 & CD36 & _
                            CD37 & CD38 & CD39 & CD40 & Environment.NewLine)
            ElseIf CDbl(AccYear) > 2010 And CDbl(AccYear) < 2013 Then
                s.Append(DD1 & DD2 & DD3 & DD4 & DD5 & DD6 & DD7 & DD8 & DD9 & DD10 & DD11 & DD12 & DD13 & DD14 & DD15 & DD16 & DD17 _
                         & DD18 & DD19 & DD20 & DD21 & DD22 & DD23 & DD24 & DD25 & DD26 & DD27 & DD28 & DD29 & DD30 & DD31 & DD32 & DD33 & DD34 & DD35 & CD36 & _
                            CD37 & CD38 & CD39 & Environment.NewLine)
            End If
            ' TotalChallan1 restarts for every challan, so the nil lines under each challan are
            ' numbered 1, 2, 3 in DD5.
            TotalChallan1 = 0
            ' For 24Q every nil entry is repeated under every challan, whatever its section. Other
            ' forms take only entries whose section matches this challan's section after trimming,
            ' ignoring case.
            If MdlMain.FormName = "24Q" Then
                For i = 0 To UBound(aNilChallan)
                    TotalChallan1 = TotalChallan1 + 1
                    iLineCount = iLineCount + 1
                    aNilChallan(i).DD1 = iLineCount & AddDelimiter()
                    aNilChallan(i).DD4 = iChallanLine & AddDelimiter()
                    aNilChallan(i).DD5 = TotalChallan1 & AddDelimiter()
                    lineText = aNilChallan(i).DD1 & aNilChallan(i).DD2 & aNilChallan(i).DD3 & _
                        aNilChallan(i).DD4 & aNilChallan(i).DD5 & aNilChallan(i).DD6 & aNilChallan(i).DD7 & aNilChallan(i).DD8 & aNilChallan(i).DD9 & aNilChallan(i).DD10 & aNilChallan(i).DD11 & aNilChallan(i).DD12 & aNilChallan(i).DD13 & aNilChallan(i).DD14 & aNilChallan(i).DD15
                    lineText = lineText & aNilChallan(i).DD16 & aNilChallan(i).DD17 & aNilChallan(i).DD18 & aNilChallan(i).DD19 & aNilChallan(i).DD20 & aNilChallan(i).DD21 & aNilChallan(i).DD22 & aNilChallan(i).DD23 & aNilChallan(i).DD24 & aNilChallan(i).DD25 & aNilChallan(i).DD26 & aNilChallan(i).DD27 & aNilChallan(i).DD28 & aNilChallan(i).DD29 & aNilChallan(i).DD30
                    lineText = lineText & aNilChallan(i).DD31 & aNilChallan(i).DD32 & aNilChallan(i).DD33 & aNilChallan(i).DD34 & aNilChallan(i).DD35 & aNilChallan(i).DD36 & aNilChallan(i).DD37 & aNilChallan(i).DD38 & aNilChallan(i).DD39 & aNilChallan(i).DD40 & aNilChallan(i).DD41 & aNilChallan(i).DD42 & aNilChallan(i).DD43 & aNilChallan(i).DD44 & aNilChallan(i).DD45 & aNilChallan(i).DD46 & aNilChallan(i).DD47 & Environment.NewLine
                    s.Append(lineText)
                Next
            Else
                For i = 0 To UBound(aNilChallan)
                    'Compare the Section and Add
                    If UCase(Trim(strSection(j - 1))) = UCase(Trim(aNilChallan(i).section)) Then
                        TotalChallan1 = TotalChallan1 + 1
                        iLineCount = iLineCount + 1
                        aNilChallan(i).DD1 = iLineCount & AddDelimiter()
                        aNilChallan(i).DD4 = iChallanLine & AddDelimiter()
                        aNilChallan(i).DD5 = TotalChallan1 & AddDelimiter()
                        lineText = aNilChallan(i).DD1 & aNilChallan(i).DD2 & aNilChallan(i).DD3 & _
                        aNilChallan(i).DD4 & aNilChallan(i).DD5 & aNilChallan(i).DD6 & aNilChallan(i).DD7 & aNilChallan(i).DD8 & aNilChallan(i).DD9 & aNilChallan(i).DD10 & aNilChallan(i).DD11 & aNilChallan(i).DD12 & aNilChallan(i).DD13 & aNilChallan(i).DD14 & aNilChallan(i).DD15
                        lineText = lineText & aNilChallan(i).DD16 & aNilChallan(i).DD17 & aNilChallan(i).DD18 & aNilChallan(i).DD19 & aNilChallan(i).DD20 & aNilChallan(i).DD21 & aNilChallan(i).DD22 & aNilChallan(i).DD23 & aNilChallan(i).DD24 & aNilChallan(i).DD25 & aNilChallan(i).DD26 & aNilChallan(i).DD27 & aNilChallan(i).DD28 & aNilChallan(i).DD29 & aNilChallan(i).DD30
                        lineText = lineText & aNilChallan(i).DD31 & aNilChallan(i).DD32 & aNilChallan(i).DD33 & aNilChallan(i).DD34 & aNilChallan(i).DD35 & aNilChallan(i).DD36 & aNilChallan(i).DD37 & aNilChallan(i).DD38 & aNilChallan(i).DD39 & aNilChallan(i).DD40 & aNilChallan(i).DD41 & aNilChallan(i).DD42 & aNilChallan(i).DD43 & aNilChallan(i).DD44 & aNilChallan(i).DD45 & aNilChallan(i).DD46 & aNilChallan(i).DD47 & Environment.NewLine
                        s.Append(lineText)
                    End If
                Next
            End If
            ' Moves past the challan line and its nil lines to the next free line number, and
            ' moves to the next challan number.
            iLineCount += 1
            iChallanLine += 1
        Next
        Return s.ToString
    End Function

    ''' <summary>
    ''' Returns the quarter-end date as dd/MM/yyyy text. The quarter is compared after trimming,
    ''' ignoring case. Q1 to Q3 fall in AccYear, and any other value, including blank, gives 31
    ''' March of the next year, e.g. AccYear 2012 gives 31/03/2013.
    ''' </summary>
    Private Function getQuarterTo(ByVal strvalue As String) As String
        On Error Resume Next
        If UCase(Trim(strvalue)) = "Q1" Then
            getQuarterTo = "30/06/" & AccYear
        ElseIf UCase(Trim(strvalue)) = "Q2" Then
            getQuarterTo = "30/09/" & AccYear
        ElseIf UCase(Trim(strvalue)) = "Q3" Then
            getQuarterTo = "31/12/" & AccYear
        Else
            getQuarterTo = "31/03/" & (Val(AccYear) + 1)
        End If
    End Function

    ''' <summary>
    ''' Counts the distinct nil-challan sections, ignoring case and surrounding spaces. The sections
    ''' are copied into sectionValue, every later duplicate of a value is blanked, and the non-empty
    ''' entries are counted. Example: 194C, "194c " and 194J become 194C, blank and 194J, giving 2.
    ''' Blank sections are never counted. The inner loop uses the class field j. On an exception the
    ''' message is shown and the function returns 0.
    ''' </summary>
    Private Function CountNillSection() As Double
        Dim sectionValue() As String
        Dim SectionCount As Double
        ReDim sectionValue(0)
        Try
            For i = 0 To UBound(aNilChallan)
                ' Grows the copy one slot at a time so it ends up the same length as aNilChallan.
                ReDim Preserve sectionValue(i)
                sectionValue(i) = UCase(Trim(aNilChallan(i).section))
            Next i
            SectionCount = 0
            For i = 0 To UBound(aNilChallan)
                For j = i + 1 To UBound(aNilChallan)
                    If sectionValue(j) = sectionValue(i) Then
                        sectionValue(j) = ""
                    End If
                Next j
            Next i
            ' Only entries that were never blanked as duplicates, and were not empty to begin
            ' with, add to the count.
            For i = 0 To UBound(aNilChallan)
                If Len(sectionValue(i)) > 0 Then
                    SectionCount = SectionCount + 1
                End If
            Next i
            Return SectionCount
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Function

End Class
