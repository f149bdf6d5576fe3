' Builds the challan part of a delimited text return from class state. For each challan it writes
' one challan line, then the nil-challan lines held in aNilChallan, and numbers every line as it
' goes. The challan line is made of fixed zero amounts, a date, and columns chosen by AccYear and
' FormName. getQuarterTo turns nQuarter and AccYear into the quarter's closing date used on 24Q
' lines. CountNillSection counts the distinct sections in aNilChallan. Line building rewrites the
' aNilChallan records in place, so their numbering fields keep the values from the last call.
Imports System.Windows.Forms
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid
Imports System.Security.Cryptography
Imports System.Text
Imports unvell.ReoGrid.IO.OpenOffice
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports BrasatiaPostActivity
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports BrasatiaDownload.Ext

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns one text block in which each challan is followed by its nil-challan lines.
    ''' iLineCount and iChallanLine are passed ByVal, so the running counts change only inside this
    ''' call. savewhere is not read here.
    ''' </summary>
    Private Function setTotalChallan_old(ByVal totalChallan As Double,
                                   ByRef strSection() As String,
                                   Optional ByVal iLineCount As Double = 0,
                                   Optional ByVal iChallanLine As Double = 0,
                                   Optional ByVal savewhere As String = "",
                                   Optional ByVal BH As String = "") As String
        ' Any statement that raises is skipped and execution goes on with the next one. For
        ' example, if the date cell cannot be converted, x18 stays unset and the line is still
        ' appended without that value.
        On Error Resume Next
        Dim fs As Scripting.FileSystemObject
        fs = New Scripting.FileSystemObject

        Dim strReturn As New System.Text.StringBuilder

        ' f1 runs from 1 to totalChallan and strSection is read at f1 - 1, so strSection must hold
        ' at least totalChallan entries. A totalChallan of 0 returns an empty string.
        Dim f1 As Double

        'Line Count depending on Section and challan
        For f1 = 1 To totalChallan
            Dim x1 As Object
            ' The challan line takes iLineCount as it stands before this challan's nil lines are
            ' numbered.
            x1 = iLineCount & AddDelimiter()
            Dim x2 As Object
            x2 = "CD" & AddDelimiter()
            Dim x3 As Object
            x3 = BH & AddDelimiter()
            Dim x4 As Object
            x4 = iChallanLine & AddDelimiter()
            Dim x5 As Object
            x5 = getTotalDeducteeforChallan(strSection(f1 - 1)) & AddDelimiter()
            Dim x6 As Object
            x6 = "Y" & AddDelimiter()
            Dim x7 As Object
            ' x7 to x17 put the delimiter before empty text. Joined together, each still adds one
            ' empty column, the same as value-then-delimiter.
            x7 = AddDelimiter() & ""
            Dim x8 As Object
            x8 = AddDelimiter() & ""
            Dim x9 As Object
            x9 = AddDelimiter() & ""
            Dim x10 As Object
            x10 = AddDelimiter() & ""
            Dim x11 As Object
            x11 = AddDelimiter() & ""
            Dim x12 As Object
            x12 = AddDelimiter() & ""
            Dim x13 As Object
            x13 = AddDelimiter() & ""
            Dim x14 As Object
            x14 = AddDelimiter() & ""
            Dim x15 As Object
            x15 = AddDelimiter() & ""
            Dim x16 As Object
            x16 = AddDelimiter() & ""
            Dim x17 As Object
            x17 = AddDelimiter() & ""

            Dim x18 As Object
            Dim x19 As Object
            Dim x20 As Object
            Dim x21 As Object
            If FormName = "24Q" Then
                ' For 24Q the date is the quarter end from getQuarterTo, for example "30/06/" &
                ' AccYear for Q1. It is then passed through xplace once for each of '/', '\', '-',
                ' tab and CR, with an empty replacement each time.
                Dim month1 As String = Format(Trim(getQuarterTo(nQuarter)), "ddMMyyyy")
                Dim x22S As String = xplace(month1, "/", "")
                Dim x21S As String = xplace(x22S, "\", "")
                Dim x20S As String = xplace(x21S, "-", "")
                Dim x19S As String = xplace(x20S, vbTab, "")
                x18 = xplace(x19S, vbCr, "") & AddDelimiter()
                x19 = AddDelimiter() & ""
                x20 = AddDelimiter() & ""
                If CDbl(AccYear) < 2013 Then
                    ' Before 2013, "92B" is chosen when GetCompTypeCode of deductor cell (15, 1)
                    ' gives K, M, P, T, J, B, Q or F. Any other code gives "92A".
                    x21 = IIf((Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "K" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "M" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "P" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "T" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "J" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "B" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "Q" Or (Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString)))) = "F", "92B", "92A") & AddDelimiter()
                Else
                    x21 = AddDelimiter() & ""
                End If
            Else
                ' For other forms the date comes from the displayed text of deductor cell (30, 1).
                ' It is converted with CDate, formatted as ddMMyyyy, and then has '/', '\' and '-'
                ' passed through xplace.
                Dim x22S As String = CDate(sheetDeductor.Cells(30, 1).DisplayText).ToString("ddMMyyyy")
                Dim x21S As String = xplace(x22S, "/", "")
                Dim x20S As String = xplace(x21S, "\", "")
                x18 = xplace(x20S, "-", "") & AddDelimiter()
                x19 = AddDelimiter() & ""
                x20 = AddDelimiter() & ""
                If CDbl(AccYear) > 2012 Then
                    x21 = AddDelimiter() & ""
                Else
                    ' Up to 2012 the non-24Q line carries getSectionCode for this challan's
                    ' section. From 2013 that column is left empty.
                    x21 = Trim(getSectionCode(strSection(f1 - 1))) & AddDelimiter()
                End If
            End If

            ' The amount columns are fixed at "0.00", except x28, which is an empty column.
            Dim x22 As Object = Trim("0.00") & AddDelimiter()
            Dim x23 As Object = Trim("0.00") & AddDelimiter()
            Dim x24 As Object = Trim("0.00") & AddDelimiter()
            Dim x25 As Object = Trim("0.00") & AddDelimiter()
            Dim x26 As Object = Trim("0.00") & AddDelimiter()
            Dim x27 As Object = Trim("0.00") & AddDelimiter()
            Dim x28 As Object = AddDelimiter() & ""
            Dim x29 As Object = Trim("0.00") & AddDelimiter()
            Dim x30 As Object = Trim("0.00") & AddDelimiter()
            Dim x31 As Object = Trim("0.00") & AddDelimiter()
            Dim x32 As Object = Trim("0.00") & AddDelimiter()
            Dim x33 As Object = Trim("0.00") & AddDelimiter()
            Dim x34 As Object = Trim("0.00") & AddDelimiter()
            Dim x35 As Object = Trim("0.00") & AddDelimiter()


            ' CD36 to CD40 are not declared in this method, so each challan overwrites the same
            ' shared variables.
            CD36 = AddDelimiter() & ""
            CD37 = AddDelimiter() & ""
            CD38 = AddDelimiter() & ""
            CD39 = ""
            If CDbl(AccYear) > 2011 Then
                CD39 = Trim("0.00") & AddDelimiter()
                CD40 = AddDelimiter() & ""
            Else
                CD39 = AddDelimiter() & ""
                CD40 = AddDelimiter() & ""
            End If

            ' Worked cases: AccYear 2012 takes the first branch and writes 40 columns including
            ' CD40. AccYear 2011 fails the first test and passes the second, so it writes 39
            ' columns. AccYear 2010 appends no challan line at all, but the nil lines below are
            ' still written.
            If CDbl(AccYear) > 2011 Then
                strReturn.Append(x1 & x2 & x3 & x4 & x5 & x6 & x7 & x8 & x9 & x10 & x11 _
                                    & x12 & x13 & x14 & x15 & x16 & x17 & x18 & x19 & x20 & x21 & x22 _
                                    & x23 & x24 & x25 & x26 & x27 & x28 & x29 & x30 & x31 & x32 & x33 _
                                    & x34 & x35 & CD36 & CD37 & CD38 & CD39 & CD40 & System.Environment.NewLine)
            ElseIf (CDbl(AccYear) > 2010 And CDbl(AccYear) < 2013) Then
                strReturn.Append(x1 & x2 & x3 & x4 & x5 & x6 & x7 & x8 & x9 & x10 & x11 _
                                    & x12 & x13 & x14 & x15 & x16 & x17 & x18 & x19 & x20 & x21 & x22 _
                                    & x23 & x24 & x25 & x26 & x27 & x28 & x29 & x30 & x31 & x32 & x33 _
                                    & x34 & x35 & CD36 & CD37 & CD38 & CD39 & System.Environment.NewLine)
            End If

            ' countNilSection restarts at 0 for each challan, so nil lines are numbered 1, 2, ...
            ' within their challan.
            Dim countNilSection As Double = 0
            Dim j As Double
            If FormName = "24Q" Then
                ' For 24Q every aNilChallan entry is written under every challan, with no section
                ' test.
                For j = 0 To UBound(aNilChallan)
                    countNilSection = countNilSection + 1
                    iLineCount = iLineCount + 1
                    ' Example: with iLineCount 2 on entry, the challan line gets 2 and two nil
                    ' lines get 3 and 4. Each nil line shares the challan's iChallanLine and gets
                    ' its position 1 or 2.
                    aNilChallan(j).DD1 = iLineCount & AddDelimiter()
                    aNilChallan(j).DD4 = iChallanLine & AddDelimiter()
                    aNilChallan(j).DD5 = countNilSection & AddDelimiter()

                    Dim y As String
                    y = aNilChallan(j).DD1 & aNilChallan(j).DD2 & aNilChallan(j).DD3 & aNilChallan(j).DD4 _
                        & aNilChallan(j).DD5 & aNilChallan(j).DD6 & aNilChallan(j).DD7 & aNilChallan(j).DD8 & aNilChallan(j).DD9 & aNilChallan(j).DD10 _
                        & aNilChallan(j).DD11 & aNilChallan(j).DD12 & aNilChallan(j).DD13 & aNilChallan(j).DD14 & aNilChallan(j).DD15

                    y = y & aNilChallan(j).DD16 & aNilChallan(j).DD17 _
             & aNilChallan(j).DD18 & aNilChallan(j).DD19 & aNilChallan(j).DD20 _
             & aNilChallan(j).DD21 & aNilChallan(j).DD22 & aNilChallan(j).DD23 _
             & aNilChallan(j).DD24 & aNilChallan(j).DD25 & aNilChallan(j).DD26 _
             & aNilChallan(j).DD27 & aNilChallan(j).DD28 & aNilChallan(j).DD29 _
             & aNilChallan(j).DD30

                    y = y & aNilChallan(j).DD31 & aNilChallan(j).DD32 _
                        & aNilChallan(j).DD33 & aNilChallan(j).DD34 & aNilChallan(j).DD35 _
                        & aNilChallan(j).DD36 & aNilChallan(j).DD37 & aNilChallan(j).DD38 _
                        & aNilChallan(j).DD39 & aNilChallan(j).DD40 & aNilChallan(j).DD41 _
                        & aNilChallan(j).DD42 & aNilChallan(j).DD43 & aNilChallan(j).DD44 _
                         & aNilChallan(j).DD45 & aNilChallan(j).DD46 & aNilChallan(j).DD47 _
                    & System.Environment.NewLine

                    strReturn.Append(y)
                Next
            Else
                For j = 0 To UBound(aNilChallan)
                    ' For other forms only entries whose section equals this challan's section are
                    ' written. The comparison ignores case and surrounding spaces.
                    If UCase(Trim(strSection(f1 - 1))) = UCase(Trim(aNilChallan(j).section)) Then
                        countNilSection = countNilSection + 1
                        iLineCount = iLineCount + 1
                        aNilChallan(j).DD1 = iLineCount & AddDelimiter()
                        aNilChallan(j).DD4 = iChallanLine & AddDelimiter()
                        aNilChallan(j).DD5 = countNilSection & AddDelimiter()

                        Dim y As String
                        y = aNilChallan(j).DD1 & aNilChallan(j).DD2 & aNilChallan(j).DD3 & aNilChallan(j).DD4 _
                            & aNilChallan(j).DD5 & aNilChallan(j).DD6 & aNilChallan(j).DD7 & aNilChallan(j).DD8 & aNilChallan(j).DD9 & aNilChallan(j).DD10 _
                             & aNilChallan(j).DD11 & aNilChallan(j).DD12 & aNilChallan(j).DD13 & aNilChallan(j).DD14 & aNilChallan(j).DD15

                        y = y & aNilChallan(j).DD16 & aNilChallan(j).DD17 _
                 & aNilChallan(j).DD18 & aNilChallan(j).DD19 & aNilChallan(j).DD20 _
                 & aNilChallan(j).DD21 & aNilChallan(j).DD22 & aNilChallan(j).DD23 _
                 & aNilChallan(j).DD24 & aNilChallan(j).DD25 & aNilChallan(j).DD26 _
                 & aNilChallan(j).DD27 & aNilChallan(j).DD28 & aNilChallan(j).DD29 _
                 & aNilChallan(j).DD30

                        y = y & aNilChallan(j).DD31 & aNilChallan(j).DD32 _
                            & aNilChallan(j).DD33 & aNilChallan(j).DD34 & aNilChallan(j).DD35 _
                            & aNilChallan(j).DD36 & aNilChallan(j).DD37 & aNilChallan(j).DD38 _
                            & aNilChallan(j).DD39 & aNilChallan(j).DD40 & aNilChallan(j).DD41 _
                            & aNilChallan(j).DD42 & aNilChallan(j).DD43 & aNilChallan(j).DD44 _
                            & aNilChallan(j).DD45 & aNilChallan(j).DD46 & aNilChallan(j).DD47 _
                        & System.Environment.NewLine

                        strReturn.Append(y)
                    End If
                Next
            End If

            ' This moves past the last nil line. Continuing the example, the next challan line is
            ' numbered 5 and its challan number rises by one.
            iLineCount = iLineCount + 1
            iChallanLine = iChallanLine + 1

        Next
        Return strReturn.ToString
    End Function

    ''' <summary>
    ''' Maps a quarter code, compared trimmed and case-insensitively, to its closing date in
    ''' dd/MM/yyyy form.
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
            ' Any code other than Q1 to Q3, including an empty one, is treated as the last
            ' quarter, which falls in the next year. Because + binds tighter than &, AccYear
            ' "2012" gives "31/03/2013".
            getQuarterTo = "31/03/" & Val(AccYear) + 1
        End If

    End Function

    ''' <summary>
    ''' Returns how many distinct non-empty sections aNilChallan holds, ignoring case and
    ''' surrounding spaces. Example: "194C", "194c " and "194J" give 2.
    ''' </summary>
    Private Function CountNillSection() As Double
        Dim strChallanSection() As String
        ' The array is created with one slot before filling, and ReDim Preserve then grows it to
        ' match aNilChallan.
        ReDim strChallanSection(0)
        Try
            Dim iCount As Double
            For i = 0 To UBound(aNilChallan)
                ReDim Preserve strChallanSection(i)
                strChallanSection(i) = UCase(Trim(aNilChallan(i).section))
            Next

            iCount = 0
            For i = 0 To UBound(aNilChallan)

                ' Each later copy of a section equal to entry i is blanked, so only the first
                ' occurrence of each section stays non-empty.
                For j = i + 1 To UBound(aNilChallan)
                    If strChallanSection(j) = strChallanSection(i) Then
                        If (j < UBound(aNilChallan)) Then
                            strChallanSection(j) = ""
                        Else
                            strChallanSection(j) = ""
                        End If

                    End If
                Next
            Next

            ' Blank entries are not counted, so entries whose section was empty from the start add
            ' nothing.
            For i = 0 To UBound(aNilChallan)
                If Len(strChallanSection(i)) > 0 Then
                    iCount = iCount + 1
                End If
            Next

            CountNillSection = iCount
        Catch exp As Exception
            ' On an exception the message is shown and the function returns 0, since no result was
            ' assigned.
            MsgBox(exp.Message.ToString)
        End Try
    End Function


End Class
