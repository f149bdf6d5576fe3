' Builds the deduction lines and the nil-challan block of a delimited text return, and counts or
' sums the deduction amounts that other parts of the form need. Deduction lines come either from a
' DataRow or from the SalaryInf array. Each builder numbers its lines from the caller's iLineno
' and stores the last number used in salaryiLineCount, so the next builder must read that field to
' keep the numbering going. The counting and summing helpers read the same kind of columns and
' treat a blank, null or non-positive value as absent. The nil-challan builders pick the section
' list from MdlMain.FormName and pass it to setTotalChallan.
Imports System.Text
Imports System.Data.OleDb
Imports BrasatiaCompliance.BrasatiaCompliance
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft
Imports Newtonsoft.Json

Imports unvell.ReoGrid
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.CellTypes
Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports BrasatiaDownload.Ext.DevExpress.XtraExport.Helpers
Imports BrasatiaDownload.Ext.DevExpress.XtraExport.Helpers.Excel
Imports MySql.Data.MySqlClient


Partial Public Class Frm_ExcelUtility
    Inherits Form

    ''' <summary>
    ''' Builds one delimited line for each of three deductions (80CCE, 80CCF, OTHERS) in DR that has
    ''' a positive amount, in that fixed order, and joins them into one string. BH3 and SD4 are
    ''' added as they are, with no delimiter after them, so they must already end with their own
    ''' delimiter. iLineno is passed by value, so the caller gets the new last line number only
    ''' through salaryiLineCount.
    ''' </summary>
    Private Function setDeductionDetails_DT(iLineno As Double, BH3 As String, SD4 As String, savewhere As String, ByRef DR As DataRow) As String
        Dim i As Double
        Dim sa As New StringBuilder
        Dim sw_txt As Scripting.FileSystemObject
        Dim line As String

        sw_txt = New Scripting.FileSystemObject

        ' The serial within this block starts at 1 and goes up only when a line is written, so the
        ' serials stay contiguous. Example: with 80CCE = 0, 80CCF = 500 and OTHERS = 1200, and
        ' iLineno = 10, the lines are numbered 11 and 12 with serials 1 and 2, and
        ' salaryiLineCount becomes 12.
        i = 1

        Try
            ' Joining "" to the cell turns a DBNull into an empty string, and Val reads that as 0,
            ' so a null amount is skipped rather than raising an error.
            If Val("" & DR("Ded80CCE")) > 0 Then
                iLineno = iLineno + 1
                line = iLineno & AddDelimiter()
                line = line + "C6A" & AddDelimiter()
                line = line + BH3
                line = line + SD4
                line = line & i & AddDelimiter()
                line = line + "80CCE" & AddDelimiter()
                ' FormatNumber gives two decimals, a leading zero, no parentheses for negatives
                ' and no digit grouping, so 1234.5 is written as 1234.50.
                line = line + FormatNumber(Val("" & DR("Ded80CCE")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ' This builder ends each line right after the amount's delimiter.
                ' setDeductionDetails adds one more empty field and delimiter.
                line = line + ""
                sa.Append(line)
                i = i + 1
            End If
            If Val("" & DR("Ded80CCF")) > 0 Then
                iLineno = iLineno + 1
                line = iLineno & AddDelimiter()
                line = line + "C6A" & AddDelimiter()
                line = line + BH3
                line = line + SD4
                line = line & i & AddDelimiter()
                line = line + "80CCF" & AddDelimiter()
                line = line + FormatNumber(Val("" & DR("Ded80CCF")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                line = line + ""
                sa.Append(line)
                i = i + 1
            End If

            If Val("" & DR("OtherDeduction")) > 0 Then
                iLineno = iLineno + 1
                line = iLineno & AddDelimiter()
                line = line + "C6A" & AddDelimiter()
                line = line + BH3
                line = line + SD4
                line = line & i & AddDelimiter()
                line = line + "OTHERS" & AddDelimiter()
                line = line + FormatNumber(Val("" & DR("OtherDeduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                line = line + ""
                sa.Append(line)
                i = i + 1
            End If
            ' This runs only when all three checks succeed. If a column lookup throws, the Catch
            ' leaves salaryiLineCount unchanged and the function returns Nothing.
            salaryiLineCount = iLineno
            setDeductionDetails_DT = sa.ToString
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Does the same work as setDeductionDetails_DT, but reads SalaryInf(Currentindex) and not a
    ''' DataRow, and ends each line with an extra empty field. On Error Resume Next makes a failing
    ''' statement get skipped, so a bad index or value gives missing lines instead of an exception.
    ''' </summary>
    Private Function setDeductionDetails(iLineno As Double, BH3 As String, SD4 As String, savewhere As String, Optional Currentindex As Double = 0) As String
        On Error Resume Next

        Dim sa As New StringBuilder
        Dim i As Double
        Dim strline As String
        Dim sw_txt As Scripting.FileSystemObject


        sw_txt = CreateObject("Scripting.FileSystemObject")

        i = 1

        ' Currentindex is a Double, and it is converted to an array index here. When it is left
        ' out it defaults to the first record.
        With Me.SalaryInf(Currentindex)
            If Val(SalaryInf(Currentindex).Ded80CCE) > 0 Then
                iLineno = iLineno + 1
                strline = "" & iLineno & AddDelimiter()
                strline = strline & "C6A" & AddDelimiter()
                strline = strline & BH3
                strline = strline & SD4
                strline = strline & i & AddDelimiter()
                strline = strline & "80CCE" & AddDelimiter()
                strline = strline & FormatNumber(Val((SalaryInf(Currentindex).Ded80CCE)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                strline = strline & "" & AddDelimiter()
                sa.Append(strline)
                i = i + 1
            End If
            If Val(SalaryInf(Currentindex).Ded80CCF) > 0 Then
                iLineno = iLineno + 1
                strline = "" & iLineno & AddDelimiter()
                strline = strline & "C6A" & AddDelimiter()
                strline = strline & BH3
                strline = strline & SD4
                strline = strline & i & AddDelimiter()
                strline = strline & "80CCF" & AddDelimiter()
                strline = strline & FormatNumber((Val(SalaryInf(Currentindex).Ded80CCF)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                strline = strline & "" & AddDelimiter()
                sa.Append(strline)
                i = i + 1
            End If

            If Val(SalaryInf(Currentindex).OtherDeduction) > 0 Then
                iLineno = iLineno + 1
                strline = "" & iLineno & AddDelimiter()
                strline = strline & "C6A" & AddDelimiter()
                strline = strline & BH3
                strline = strline & SD4
                strline = strline & i & AddDelimiter()
                strline = strline & "OTHERS" & AddDelimiter()
                strline = strline & FormatNumber((Val(SalaryInf(Currentindex).OtherDeduction)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                strline = strline & "" & AddDelimiter()
                sa.Append(strline)
                i = i + 1
            End If

            ' Stores the last line number used so that the next section builder can go on from it.
            salaryiLineCount = iLineno
            setDeductionDetails = sa.ToString
        End With

    End Function

    ''' <summary>
    ''' Gives 0 to 3: the number of the three section 16 deductions (16ii, 16iii and the 16ia
    ''' standard deduction) on the current SalaryInf record that have a positive value.
    ''' </summary>
    Private Function getNoDeduction16(Currentindex As Double) As Double

        Dim iCount As Double

        If Val(SalaryInf(Currentindex).Deduction16ii) > 0 Then
            iCount = iCount + 1
        End If
        If Val(SalaryInf(Currentindex).Deduction16iii) > 0 Then
            iCount = iCount + 1
        End If
        If Val(SalaryInf(Currentindex).Deduction16ia_stddeduction) > 0 Then
            iCount = iCount + 1
        End If
        getNoDeduction16 = iCount
    End Function

    ''' <summary>
    ''' Counts the Chapter VI-A deduction columns in DR that have a positive value. The columns
    ''' checked depend on AccYear.
    ''' </summary>
    Private Function getNoChapterVIA(ByRef DR As DataRow) As Double
        Dim iCount As Double
        With DR
            ' From 2018 on, ten section columns are counted. Before that, only the three columns
            ' that setDeductionDetails_DT writes are counted, so in that case the count equals the
            ' number of lines it produces.
            If AccYear >= 2018 Then
                If Val("" & DR("Deduction80C")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80CCC")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80CCD_1")) > 0 Then
                    iCount = iCount + 1
                End If


                If Val("" & DR("Deduction80CCD_2")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80CCD_IB")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80D")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80E")) > 0 Then
                    iCount = iCount + 1
                End If


                If Val("" & DR("Deduction80G")) > 0 Then
                    iCount = iCount + 1
                End If


                If Val("" & DR("Deduction80TTA")) > 0 Then
                    iCount = iCount + 1
                End If


                If Val("" & DR("OtherDeduction_chapterVIA")) > 0 Then
                    iCount = iCount + 1
                End If

            Else
                ' Uses the same three columns and the same positive test as
                ' setDeductionDetails_DT.
                If Val("" & DR("Ded80CCE")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Ded80CCF")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("OtherDeduction")) > 0 Then
                    iCount = iCount + 1
                End If
            End If
        End With
        getNoChapterVIA = iCount
    End Function
    ''' <summary>
    ''' Adds up the fifteen Deductible columns in DR, using only the ones that are positive. Zero,
    ''' negative and null values add nothing. Example: 80C = 150000, 80D = 25000 and 80CCD_1 = -100
    ''' give 175000. If any column is missing from the row, the exception is caught before the
    ''' result is assigned, so the function returns 0.
    ''' </summary>
    Private Function GetAggr_TotalDeductibleAmount_194P(ByRef DR As DataRow) As Double
        Dim amt As Double
        amt = 0
        Try
            With DR
                If Val("" & DR("Deductible80C")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80C"))
                End If
                If Val("" & DR("Deductible80CCC")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80CCC"))
                End If
                If Val("" & DR("Deductible80CCD_1")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80CCD_1"))
                End If
                If Val("" & DR("Deductible80CCD_2")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80CCD_2"))
                End If
                If Val("" & DR("Deductible80D")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80D"))
                End If
                If Val("" & DR("Deductible80E")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80E"))
                End If
                If Val("" & DR("Deductible80G")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80G"))
                End If

                If Val("" & DR("Deductible80TTB")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80TTB"))
                End If
                If Val("" & DR("Deductible80DD")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80DD"))
                End If
                If Val("" & DR("Deductible80EE")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80EE"))
                End If
                If Val("" & DR("Deductible80EEA")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80EEA"))
                End If
                If Val("" & DR("Deductible80GG")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80GG"))
                End If
                If Val("" & DR("Deductible80GGC")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80GGC"))
                End If
                If Val("" & DR("Deductible80U")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80U"))
                End If

                If Val("" & DR("OtherDeductible_chapterVIA")) > 0 Then
                    amt = amt + Val("" & DR("OtherDeductible_chapterVIA"))
                End If

                GetAggr_TotalDeductibleAmount_194P = amt
            End With
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Adds the positive values of the Deductible80C, 80CCC and 80CCD_1 columns. Example: 120000, 0
    ''' and 50000 give 170000. A missing column makes the function return 0.
    ''' </summary>
    Private Function getTotal80C(ByRef DR As DataRow) As Double

        Dim amt As Double
        amt = 0
        Try
            With DR
                If Val("" & DR("Deductible80C")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80C"))
                End If
                If Val("" & DR("Deductible80CCC")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80CCC"))
                End If
                If Val("" & DR("Deductible80CCD_1")) > 0 Then
                    amt = amt + Val("" & DR("Deductible80CCD_1"))
                End If

                getTotal80C = amt
            End With
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Counts how many of the fifteen Deduction columns are positive. These cover the same sections
    ''' that GetAggr_TotalDeductibleAmount_194P sums from the Deductible columns. The count uses a
    ''' different column set from the post-2018 branch of getNoChapterVIA, since this one includes
    ''' 80TTB, 80DD, 80EE, 80EEA, 80GG, 80GGC and 80U but not 80TTA or 80CCD_IB.
    ''' </summary>
    Private Function getNoChapter6_194P(ByRef DR As DataRow) As Double

        Dim iCount As Double
        iCount = 0
        Try
            With DR
                If Val("" & DR("Deduction80C")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80CCC")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80CCD_1")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80CCD_2")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80D")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80E")) > 0 Then
                    iCount = iCount + 1
                End If


                If Val("" & DR("Deduction80G")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80TTB")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80DD")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80EE")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80EEA")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80GG")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("Deduction80GGC")) > 0 Then
                    iCount = iCount + 1
                End If
                If Val("" & DR("Deduction80U")) > 0 Then
                    iCount = iCount + 1
                End If

                If Val("" & DR("OtherDeduction_chapterVIA")) > 0 Then
                    iCount = iCount + 1
                End If


            End With
            getNoChapter6_194P = iCount
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds the challan block for a return with no tax deposited. It passes one section to
    ''' setTotalChallan with a count of 1, writes the result to MdlMain.sw_txt, and also returns it.
    ''' </summary>
    Private Function setNilChallanEntry(iLineno As Double, iChallanSerialNo As Double, BH As String, savewhere As String) As String
        On Error Resume Next
        Dim strline As String
        Dim SectionUsed() As String
        ' ReDim gives indexes 0 to 20. Only the first slot is filled here.
        ReDim SectionUsed(20)
        Dim i As Double
        Dim iCount As Integer = 0
        Dim section As String
        Dim sa As New StringBuilder
        Dim sw_txt As Scripting.FileSystemObject
        i = 0
        iCount = 0

        i = 0

        Dim temp As String = ""

        ' Goes through the deductee rows with challan serial 0 and TDS 0, and keeps the first
        ' non-blank section it finds. The Field(Of Decimal) reads need both columns to hold
        ' Decimal values. If no row has a section, temp stays empty.
        For Each item In From P1 In MdlMain.DT_DeducteeDetails Where P1.Field(Of Decimal)("ChallanSerialNo") = 0 And P1.Field(Of Decimal)("TDS") = 0 Select P1

            If (Trim(item("section"))) <> "" Then
                temp = (Trim(item("section")))
                Exit For
            End If


        Next

        ' For form 24Q the section is always 192B, whatever the deductee rows hold.
        If MdlMain.FormName = "24Q" Then
            SectionUsed(i) = "192B"
            i = i + 1

            sa.Append(setTotalChallan(i, SectionUsed, iLineno, iChallanSerialNo, savewhere, BH))

        Else
            ' For any other form, the section comes from the first matching deductee row found
            ' above.
            SectionUsed(i) = temp
            i = i + 1
            i = 1
            iCount = 1
            sa.Append(setTotalChallan(iCount, SectionUsed, iLineno, iChallanSerialNo, savewhere, BH))
        End If
        ' The same text is written to the shared output writer and also returned, so a caller that
        ' writes the return value too would output it twice.
        MdlMain.sw_txt.Write(sa)
        Return sa.ToString

    End Function

    ''' <summary>
    ''' Builds the nil-challan block from the aNilChallan array instead of the deductee table. It
    ''' returns the text without writing it to MdlMain.sw_txt.
    ''' </summary>
    Private Function setNilChallanEntry_old(iLineno As Double, iChallanSerialNo As Double, BH As String, savewhere As String) As String
        On Error Resume Next
        Dim strline As String
        Dim SectionUsed() As String
        ReDim SectionUsed(20)
        Dim i, j As Double
        Dim iCount As Integer = 0
        Dim section As String
        Dim sa As New StringBuilder
        Dim sw_txt As Scripting.FileSystemObject
        i = 0
        iCount = 0

        i = 0

        If MdlMain.FormName = "24Q" Then
            section = aNilChallan(0).DD34
            SectionUsed(i) = "192B"
            i = i + 1

            sa.Append(setTotalChallan(i, SectionUsed, iLineno, iChallanSerialNo, savewhere, BH))

        Else
            section = aNilChallan(0).section
            SectionUsed(i) = section
            i = i + 1
            ' Adds a new section to SectionUsed each time an entry's DD44 differs from the section
            ' currently held. The grouping therefore depends on the entries being ordered by
            ' section.
            For j = 0 To UBound(aNilChallan)
                If UCase(Trim(aNilChallan(j).DD44)) = UCase(Trim(section)) Then
                Else
                    section = aNilChallan(j).section
                    SectionUsed(i) = section
                    i = i + 1
                End If
            Next

            ' The count passed on comes from CountNillSection, not from the number of slots filled
            ' in the loop.
            iCount = CountNillSection()
            sa.Append(setTotalChallan(iCount, SectionUsed, iLineno, iChallanSerialNo, savewhere, BH))
        End If

        setNilChallanEntry_old = sa.ToString

    End Function


    ''' <summary>
    ''' Returns the number of deductee rows with challan serial 0 and TDS 0, across all sections.
    ''' </summary>
    Private Function getTotalDeducteeforChallan(section As String) As Double

        On Error Resume Next
        Dim bFound As Integer

        Dim q = From P1 In MdlMain.DT_DeducteeDetails Where P1.Field(Of Decimal)("ChallanSerialNo") = 0 And P1.Field(Of Decimal)("TDS") = 0 Select P1

        If MdlMain.FormName = "24Q" Then
            getTotalDeducteeforChallan = iNilChallan

        End If

        ' This assignment runs for every form type, so its value is the one returned.
        getTotalDeducteeforChallan = q.Count

    End Function


    ''' <summary>
    ''' For form 24Q it returns iNilChallan. For other forms it counts the aNilChallan entries whose
    ''' section matches the argument, ignoring case and surrounding spaces, so " 194c" matches
    ''' "194C". It returns 0 when nothing matches.
    ''' </summary>
    Private Function getTotalDeducteeforChallan_Old(section As String) As Double

        On Error Resume Next
        Dim i, j, bFound As Double

        If MdlMain.FormName = "24Q" Then
            j = iNilChallan

        Else
            For i = 0 To UBound(aNilChallan)
                If UCase(Trim(section)) = UCase(Trim(aNilChallan(i).section)) Then
                    j = j + 1

                End If

            Next

        End If


        Return j
    End Function
End Class
