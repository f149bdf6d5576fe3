Imports System.Runtime.InteropServices
Imports System.Text
Imports DevExpress.XtraSpreadsheet.Commands
Imports ExcelTestVB.mdlData
Imports ExcelTestVB.UtilityFunction


' To add reference 
'Microsoft Scripting Runtime in COM tab
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one line per deduction section whose amount is above zero, each ended by a newline.
    ''' With no such section it returns an empty string and leaves salaryiLineCount equal to the
    ''' iLineno passed in. iLineno is the number of the last line already written, so the first line
    ''' here gets iLineno + 1. Inside this function the BH3 and SD4 parameters hide the fields of
    ''' the same names.
    ''' </summary>
    Private Function setDeductionDetailsNew(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal savewhere As String, Optional ByVal Currentindex As Double = 0) As String
        ' With error handling switched off, any exception here, such as Currentindex lying outside
        ' SalaryInf or a member access failing, is not caught in this function and goes straight
        ' to the caller.
        On Error GoTo 0
        Dim objFso As Scripting.FileSystemObject
        Dim objFile As Scripting.TextStream
        Dim stLine As String
        Dim stLacLine As String
        Dim jLines As Double
        Dim strMyStr As String
        Dim lpk As Double
        Dim taxtypes As String
        Dim TaxCollected As String
        Dim ds1 As String
        Dim ds2 As String
        Dim ds3 As String
        Dim ds4 As String
        Dim ds5 As String
        Dim ds6 As String
        Dim ds7 As String
        Dim ds8 As String
        Dim ds9 As String
        ' ds10 is never assigned, so it stays Nothing and adds no text when joined; each line
        ' therefore ends with the delimiter that closes ds9.
        Dim ds10 As String
        Dim ds11 As String
        Dim ds12 As String
        Dim ds13 As String
        Dim ds14 As String

        ' Every qualifying section appends one line here, and the text of this builder is the
        ' whole return value.
        Dim sbSchedule As StringBuilder = New StringBuilder()
        Dim jLinesStr As String

        objFso = New Scripting.FileSystemObject

        ' jLines restarts at 1 on each call, so the serial in the fifth field counts lines within
        ' this one record, while iLineno keeps counting across the caller's output. AccYear is not
        ' a parameter here, so the year branch follows whatever value it holds at the time of the
        ' call.
        jLines = 1
        ' From AccYear 2018 the itemised sections are written in a fixed order: OTHERS, 80C,
        ' 80CCC, 80CCD(1), 80CCD(1B), 80CCD(2), 80D, 80E, 80G, 80TTA. Earlier years write only
        ' 80CCE, 80CCF and OTHERS. The serial in jLines follows this order, so moving a block
        ' renumbers every line after it.
        If AccYear >= 2018 Then

            'Chapter VI-A
            If Val(SalaryInf(Currentindex).OtherDeduction_chapterVIA) > 0 Then
                ' Every block sets all of ds1 to ds9 before joining them. The variables are shared
                ' across blocks, so a field left unset would carry the previous section's value.
                iLineno = iLineno + 1
                ' Because iLineno is passed ByVal, this increment changes only the local copy. For
                ' example, called with iLineno 10 when OTHERS and 80D qualify, the lines get
                ' numbers 11 and 12 with serials 1 and 2, and salaryiLineCount ends at 12.
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ' SD4 is placed exactly as passed, with no delimiter added here.
                ds4 = SD4
                ' jLines is a Double, but concatenating a whole value gives plain digits such as
                ' "3", with no decimal part.
                ds5 = jLines & AddDelimiter()
                ds6 = "OTHERS" & AddDelimiter()
                ' On the new regime from 2020 the section line is still written and only its
                ' amounts change. OTHERS and 80C write 0.00, while the other sections write empty
                ' fields.
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ' All three amount fields read 0.00 here, so the positive deduction that
                    ' caused this line to be written does not itself appear in it.
                    ds7 = "0.00" & AddDelimiter()
                    ds8 = "0.00" & AddDelimiter()
                    ds9 = "0.00" & AddDelimiter()

                Else
                    ' Formats with two decimals, keeps the leading zero, uses no parentheses for
                    ' negatives and no digit grouping. For example, 150000 becomes 150000.00 and
                    ' 0.5 becomes 0.50.
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).OtherDeductible_chapterVIA), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ' The line is written only when this deduction amount is above zero; a nonzero
                    ' deductible or qualifying amount on its own does not produce it.
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).OtherDeduction_chapterVIA), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds9 = FormatNumber(Val(SalaryInf(Currentindex).OtherQual_chapterVIA), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ' ds1 to ds9 each end in a delimiter, so the joined line has nine fields and a
                ' trailing delimiter.
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                ' Environment.NewLine ends every line here, so the caller can append its next line
                ' straight after the returned text without adding a separator.
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                ' The serial advances only when a line is written, so skipped sections leave no
                ' gaps: if only 80C and 80E qualify, they get serials 1 and 2.
                jLines = jLines + 1

            End If

            ' Val reads leading numeric text and gives 0 for empty or non-numeric values, so such
            ' a value skips the section just like a zero. Currentindex is a Double used as an
            ' array index, so it is converted to an integer before SalaryInf is indexed.
            If Val(SalaryInf(Currentindex).Deduction80C) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80C" & AddDelimiter()
                ' The regime check trims and uppercases the flag, so " yes " matches while "Y" or
                ' "TRUE" does not. Years before 2020 always take the Else branch, whatever the
                ' flag says.
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = "0.00" & AddDelimiter()
                    ds8 = "0.00" & AddDelimiter()
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80C), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ' For 80C the deductible amount comes before the deduction amount. For
                    ' example, a deductible of 180000 and a deduction of 150000 give "180000.00"
                    ' and then "150000.00".
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80C), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ' 80C and the sections after it up to 80E carry no qualifying amount, so the ninth
                ' field is left empty.
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1


            End If

            If Val(SalaryInf(Currentindex).Deduction80CCC) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80CCC" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = "" & AddDelimiter()
                    ds8 = "" & AddDelimiter()
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80CCC), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80CCC), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If

            ' The flag and year test is repeated in each block that has it rather than computed
            ' once, so any change to the new-regime rule has to be made in every one of those
            ' blocks.
            If Val(SalaryInf(Currentindex).Deduction80CCD_1) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80CCD(1)" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = "" & AddDelimiter()
                    ds8 = "" & AddDelimiter()
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80CCD_1), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80CCD_1), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If

            If Val(SalaryInf(Currentindex).Deduction80CCD_IB) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80CCD(1B)" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = "" & AddDelimiter()
                    ds8 = "" & AddDelimiter()
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80CCD_IB), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80CCD_IB), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1


            End If

            If Val(SalaryInf(Currentindex).Deduction80CCD_2) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80CCD(2)" & AddDelimiter()
                ' 80CCD(2) is the only itemised section whose amounts are written for the new
                ' regime as well.
                ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80CCD_2), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80CCD_2), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If

            If Val(SalaryInf(Currentindex).Deduction80D) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80D" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = "" & AddDelimiter()
                    ds8 = "" & AddDelimiter()
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80D), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ' Fields seven and eight hold the deductible and deduction amounts in that
                    ' order, in each section from 80C through 80TTA.
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80D), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If


            If Val(SalaryInf(Currentindex).Deduction80E) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80E" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ' Here AddDelimiter() comes first and the empty string second, which gives the
                    ' same empty field as "" & AddDelimiter() in the 80CCC block.
                    ds7 = AddDelimiter() & ""
                    ds8 = AddDelimiter() & ""
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80E), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80E), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If

            ' Like OTHERS and 80TTA, 80G fills its ninth field from a qualifying amount, here
            ' Qual80G, instead of leaving it empty.
            If Val(SalaryInf(Currentindex).Deduction80G) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80G" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = AddDelimiter() & ""
                    ds8 = AddDelimiter() & ""
                    ' For the new regime all three amount fields stay empty here, unlike OTHERS,
                    ' whose qualifying field gets 0.00.
                    ds9 = AddDelimiter() & ""
                Else
                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80G), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80G), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ' For example, a Qual80G of 2500 gives "2500.00" followed by the delimiter.
                    ds9 = FormatNumber(Val(SalaryInf(Currentindex).Qual80G), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If

            ' 80TTA is the last section written for 2018 onward, so when it qualifies its line
            ' carries the highest serial of the record.
            If Val(SalaryInf(Currentindex).Deduction80TTA) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80TTA" & AddDelimiter()
                If UCase(Trim(SalaryInf(Currentindex).Whether_Opting_Taxtion)) = "YES" And AccYear >= 2020 Then
                    ds7 = AddDelimiter() & ""
                    ds8 = AddDelimiter() & ""
                    ds9 = AddDelimiter() & ""
                Else

                    ds7 = FormatNumber(Val(SalaryInf(Currentindex).Deductible80TTA), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds8 = FormatNumber(Val(SalaryInf(Currentindex).Deduction80TTA), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ds9 = FormatNumber(Val(SalaryInf(Currentindex).Qual80TTA), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1

            End If

            salaryiLineCount = iLineno

        Else

            ' Before 2018 each section writes a single amount in the seventh field, and the eighth
            ' and ninth fields are empty.
            If Val(SalaryInf(Currentindex).Ded80CCE) > 0 Then
                ' In this branch the tested amount is also the value written, so a Ded80CCE of
                ' 150000 gives a seventh field of "150000.00" followed by two empty fields.
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80CCE" & AddDelimiter()
                ds7 = FormatNumber(Val(SalaryInf(Currentindex).Ded80CCE), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ds8 = AddDelimiter() & ""
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1


            End If

            ' 80CCF follows 80CCE, so it takes serial 2 when both are present and serial 1 when it
            ' is alone.
            If Val(SalaryInf(Currentindex).Ded80CCF) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "80CCF" & AddDelimiter()
                ds7 = FormatNumber(Val(SalaryInf(Currentindex).Ded80CCF), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ds8 = AddDelimiter() & ""
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1


            End If

            ' OTHERS comes last for years before 2018 but first from 2018 on, so the same
            ' deduction gets a different serial depending on the year.
            If Val(SalaryInf(Currentindex).OtherDeduction) > 0 Then
                iLineno = iLineno + 1
                ds1 = iLineno & AddDelimiter()
                ds2 = "C6A" & AddDelimiter()
                ds3 = "1" & AddDelimiter()
                ds4 = SD4
                ds5 = jLines & AddDelimiter()
                ds6 = "OTHERS" & AddDelimiter()
                ds7 = FormatNumber(Val(SalaryInf(Currentindex).OtherDeduction), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ds8 = AddDelimiter() & ""
                ds9 = AddDelimiter() & ""
                strMyStr = ds1 & ds2 & ds3 & ds4 & ds5 & ds6 & ds7 & ds8 & ds9 & ds10
                sbSchedule.Append(strMyStr & System.Environment.NewLine)
                jLines = jLines + 1


            End If

        End If

        ' The caller reads the last line number from salaryiLineCount, since the return value
        ' carries only the text.
        salaryiLineCount = iLineno
        ' Assigning to the function name sets the return value and control then reaches End
        ' Function, so this text is the result on every path that does not throw.
        setDeductionDetailsNew = sbSchedule.ToString()

    End Function

End Class
