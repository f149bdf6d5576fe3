Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports System.Text
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one challan-detail line per challan row and writes it straight to sw_txt, then hands
    ''' the same challan to the form-specific deductee writer so that the challan's deductee lines
    ''' follow it in the stream. 24Q uses its own field rules; 26Q, 27Q and 27EQ share a second set.
    ''' Either loop stops early with a message when iDupChln comes back True. An error is logged and
    ''' shown, and the function then returns Nothing; an early exit also returns Nothing. Lines
    ''' written before the stop stay in sw_txt.
    ''' </summary>
    Public Function CreateChallanDetails() As String

        Dim tLine As String
        Dim i As Integer
        Dim remainingTCS As Double = 0
        Dim sblineTxt As New StringBuilder
        Dim SerialNo As Integer = 0
        Dim K As Integer
        Dim iBegin As Integer
        Dim sTempStr As String = ""
        Dim sTempDate As String
        Dim j As Integer
        ' Declared Boolean but given 0, so it starts False. Each deductee writer receives it, and
        ' the loop checks it after every challan.
        Dim iDupChln As Boolean = 0
        Dim TotalDeducteeCalculate As Double = 0
        Dim dTotalCDAmt As Double = 0
        Dim dNumber As Double = 0
        Dim iTotalNoChallan As Integer
        ' Local latch that drives govsec. It becomes 1 at the first challan that is not a book
        ' entry and stays 1 for the rest of this call, so later book-entry challans get govsec
        ' False.
        Dim iFlagChallansrno As Integer = 0
        ' The challan sheet row of the 24Q challan being written: 2 before the first, whose row is 3.
        Dim ActRowNO As Double = 0
        Dim dChallanCounter As Integer = 0
        Try
            ' Reset before any challan is processed, so each run starts its challan total from
            ' zero.
            dlTotalNoChallan = 0
            ActRowNO = 2
            Call FinishWaiting()
            Dim blChlnSrno As Boolean = False
            Dim iChlnSrno As Integer = 0
            ' The challan worksheet is looked up by its tab name and kept in a shared field; an
            ' absent tab name raises an error that lands in the Catch block.
            sheetChallan = Me.SpreadsheetControl1.Document.Worksheets("Challan Details")
            sheetChallan.GetDataRange()
            Dim dtvDed, dtvCh As DataView
            ' Both views sort ascending so challans come out in SerialNo order and the deductee
            ' challan numbers can be reduced to an ordered distinct list.
            dtvDed = New DataView(DT_DeducteeDetails)
            dtvCh = New DataView(DT_ChallanDetails)
            dtvDed.Sort = "ChallanSerialNo Asc"
            dtvCh.Sort = "SerialNo Asc"

            Dim dtDeducteeSrno As DataTable
            ' Distinct ChallanSerialNo values in ascending order; the last row therefore holds the
            ' highest challan number that has any deductee. For example, deductees on challans 1,
            ' 1 and 3 give rows 1 and 3, and the last row is 3.
            dtDeducteeSrno = dtvDed.ToTable(True, "ChallanSerialNo")

            ' Raised once here only; each CD line takes whatever iLineCount holds when its row is
            ' reached, and the same value is passed to the deductee writer as its starting line
            ' number.
            iLineCount = iLineCount + 1

            If FormName = "24Q" Then
                ' 24Q takes the challan number from each row's own SerialNo value, not from a
                ' running count. Distinct rows only, so a fully duplicated challan row is written
                ' once.
                For Each rowCh As DataRow In dtvCh.ToTable(True).Rows
                    ActRowNO = ActRowNO + 1

                    ' Val turns a blank or non-numeric serial into 0.
                    iChlnSrno = Val(rowCh("SerialNo"))
                    sblineTxt.Append(iLineCount & AddDelimiter)
                    sblineTxt.Append("CD" & AddDelimiter)
                    sblineTxt.Append(1 & AddDelimiter)
                    ' CD4 is a shared field holding the current challan number with its delimiter,
                    ' kept for use outside this method.
                    CD4 = CStr(iChlnSrno) & AddDelimiter
                    sblineTxt.Append(iChlnSrno & AddDelimiter)

                    ' Deductee-count field. When there are no deductee rows at all, the count is
                    ' 0. From AccYear 2013, the challan carrying the highest deductee challan
                    ' number gets the count that includes nil records; every other challan gets
                    ' the plain count. With deductee challans {1, 3} and challans 1 to 4, only
                    ' challan 3 takes the nil-record count.
                    If dtDeducteeSrno.Rows.Count > 0 Then
                        If AccYear > 2012 And iChlnSrno = Val(dtDeducteeSrno.Rows(dtDeducteeSrno.Rows.Count - 1).Item("ChallanSerialNo")) Then
                            TotalDeducteeCalculate = GetTotalDeducteeWithNilRecord(iChlnSrno)
                            sblineTxt.Append(CStr(TotalDeducteeCalculate) & AddDelimiter)

                        Else
                            sblineTxt.Append(CStr(getNumberOfDeductee(iChlnSrno)) & AddDelimiter)
                        End If
                    Else
                        sblineTxt.Append("0" & AddDelimiter)
                    End If

                    sblineTxt.Append("N" & AddDelimiter)

                    ' From AccYear 2026 the line uses a shorter layout: amounts are combined and
                    ' the separate surcharge, cess and "as per deductee" breakdowns are dropped.
                    If AccYear >= 2026 Then
                        sblineTxt.Append("" & AddDelimiter)

                        ' Tax, surcharge and cess are summed into one amount. For example, 1000 +
                        ' 0 + 40 gives 1040, written as "1040.00" because FormatNumber keeps two
                        ' decimals, a leading zero, no parentheses and no digit grouping. Blank
                        ' columns count as 0 through Val.
                        dNumber = Val(rowCh("TDSInChallan")) + Val(rowCh("Surcharge")) + Val(rowCh("EducationCess"))
                        sblineTxt.Append(FormatNumber(IIf(Val(dNumber) = 0, "0", Val(dNumber)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        ' The flag is uppercased before comparing, so a lowercase "y" is written as "B".
                        If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                            sblineTxt.Append("B" & AddDelimiter)
                        Else
                            sblineTxt.Append("C" & AddDelimiter)
                        End If

                        sblineTxt.Append("" & AddDelimiter)
                        ' In this layout the BSR code is written for book-entry and cash challans
                        ' alike, with no year check.
                        sblineTxt.Append(AddZero(rowCh("BSRCode").ToString.Trim, 7) & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        ' The bank challan number takes priority. The transfer voucher number is
                        ' used only when the bank challan number is blank, and the field is empty
                        ' when both are blank.
                        If Len(Trim(rowCh("BankChallanNo"))) > 0 Then
                            sblineTxt.Append(AddZero(Trim(rowCh("BankChallanNo")), 5) & AddDelimiter)
                        Else
                            sblineTxt.Append("" & "" & IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 0, AddZero(Trim(rowCh("TransferVoucherNo")), 5), "") & AddDelimiter)
                        End If

                        sblineTxt.Append("" & AddDelimiter)
                        ' The deposit date must already be a Date value. A blank or text cell
                        ' fails this conversion and falls into the Catch block, which ends the
                        ' whole run.
                        Dim dtTempDate As Date = rowCh("DAteOnWhichTAxDeposited")
                        ' The ddMMyyyy format gives eight digits with no separators, so the
                        ' stripping below leaves the text unchanged. sTempDate also carries this
                        ' date to the 24Q deductee writer.
                        sTempDate = dtTempDate.ToString("ddMMyyyy")
                        sblineTxt.Append(xplace(xplace(xplace(sTempDate, "/", ""), "\", ""), "-", "") & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        ' The same TotalTaxDeductedasPerDeductee value fills two consecutive
                        ' fields.
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(rowCh("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter) 'Total TDS as Per DEducteecs 
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(rowCh("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        ' Here the flag is uppercased before comparing, so "y" also leaves the
                        ' minor head blank.
                        If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                            sblineTxt.Append("" & AddDelimiter)
                        Else
                            sblineTxt.Append(rowCh("Minorhead") & AddDelimiter)
                        End If

                        ' A zero interest or other amount is written as "0.00". The "0" string and
                        ' the numeric 0 in these IIf calls format the same way.
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("InterestAmount")) = 0, "0", Val(rowCh("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("OtherAmount")) = 0, 0, Val(rowCh("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        ' Four trailing blank fields close the 2026 line; the newline rides on the
                        ' last delimiter.
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                    Else
                        ' Before AccYear 2026: one blank field and four more blank fields precede
                        ' the bank challan number.
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)  'Blank VV
                        sblineTxt.Append("" & AddDelimiter) 'Blank VV
                        sblineTxt.Append("" & AddDelimiter) 'Blank VV
                        sblineTxt.Append("" & AddDelimiter) 'Blank VV
                        If Len(Trim(rowCh("BankChallanNo"))) > 0 Then
                            sblineTxt.Append(AddZero(Trim(rowCh("BankChallanNo")), 5) & AddDelimiter)
                        Else
                            sblineTxt.Append("" & AddDelimiter)
                        End If
                        sblineTxt.Append("" & AddDelimiter)

                        ' Unlike the 2026 layout, the transfer voucher number always has its own
                        ' field here, whether or not a bank challan number was given.
                        sblineTxt.Append("" & "" & IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 0, AddZero(Trim(rowCh("TransferVoucherNo")), 5), "") & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter) 'Boolean Value for Remark2 Blank
                        ' BSR field rules: it is blank when no code is given. A book-entry challan
                        ' gets the code only after AccYear 2009. Any other challan gets the code
                        ' whenever one is present.
                        If Len(rowCh("BSRCode").ToString.Trim) > 0 Then
                            If rowCh("WhetherTdsDepositedbyBookEntry").Trim = "Y" Then
                                If AccYear > 2009 Then
                                    sblineTxt.Append(AddZero(rowCh("BSRCode").ToString.Trim, 7) & AddDelimiter)
                                Else
                                    sblineTxt.Append("" & AddDelimiter)
                                End If
                            Else
                                sblineTxt.Append(AddZero(rowCh("BSRCode").ToString.Trim, 7) & AddDelimiter)
                            End If
                        Else
                            sblineTxt.Append("" & AddDelimiter)
                        End If
                        ' govsec is True only for a book-entry challan seen before any
                        ' non-book-entry challan in this run. Flags Y, Y, N, Y give True, True,
                        ' False, False. govsec is not touched in the 2026 layout, so there it
                        ' keeps its earlier value.
                        If rowCh("WhetherTdsDepositedbyBookEntry").Trim = "Y" Then
                            If iFlagChallansrno = 1 Then
                                govsec = False
                            Else
                                govsec = True
                            End If
                        Else
                            iFlagChallansrno = 1
                            govsec = False
                        End If
                        sblineTxt.Append("" & AddDelimiter) 'Date of Deposite
                        Dim dtTempDate As Date = rowCh("DAteOnWhichTAxDeposited")
                        sTempDate = dtTempDate.ToString("ddMMyyyy")
                        sblineTxt.Append(xplace(xplace(xplace(sTempDate, "/", ""), "\", ""), "-", "") & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        ' The section field is blank after AccYear 2012. Earlier years write 92A
                        ' when the deductor's type code is one of A, S, D, E, G, H, L or N, and
                        ' 92B otherwise. The type code comes from GetCompTypeCode applied to
                        ' sheetDeductor cell (15, 1); each comparison repeats that lookup.
                        If AccYear > 2012 Then
                            sblineTxt.Append("" & AddDelimiter)
                        Else
                            If Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "A" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" _
                                                         Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "D" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" _
                                                         Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "G" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" _
                                                         Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "L" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
                                sblineTxt.Append("92A" & AddDelimiter)
                            Else
                                sblineTxt.Append("92B" & AddDelimiter)
                            End If
                        End If

                        ' Deposited amounts are written component by component: tax, surcharge,
                        ' cess, interest, other, then the total.
                        sblineTxt.Append(FormatNumber(Val(rowCh("TDSInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("Surcharge")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("EducationCess")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        sblineTxt.Append("" & AddDelimiter) 'Match Flag blank

                        ' For 24Q the "as per deductee" figures are read from challan-row columns
                        ' rather than computed from deductee rows. Only an exact zero is replaced
                        ' with "0", so negative values pass through as negatives.
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TotalTaxDepositedAsPerDeductee")) = 0, "0", Val(rowCh("TotalTaxDepositedAsPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TDSAsPerDeductee")) = 0, 0, Val(rowCh("TDSAsPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("SurchargeAsPerDeductee")) = 0, 0, Val(rowCh("SurchargeAsPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("EducationCessAsPerDeducteeDetails")) = 0, "0", Val(rowCh("EducationCessAsPerDeducteeDetails"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(rowCh("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("InterestAmount")) = 0, "0", Val(rowCh("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("OtherAmount")) = 0, 0, Val(rowCh("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        ' This is a side effect on the spreadsheet and not on the output line. A
                        ' cash challan with a blank cheque/DD number puts "0" into its own
                        ' Cheque/DD cell, column 9 of its row of the challan sheet.
                        If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "N" Then
                            If Trim(rowCh("Cheque_DDNo").Trim) = "" Then
                                sheetChallan.Cells(CInt(ActRowNO), 9).SetValue("0")
                            End If
                        End If
                        ' Cheque/DD field: after AccYear 2012 it is always blank. Before that it
                        ' is blank only for a book-entry challan of one of the listed deductor
                        ' types.
                        If Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "A" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" _
                                                             Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "D" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" _
                                                             Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "G" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" _
                                                             Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "L" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
                            If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                sblineTxt.Append("" & AddDelimiter)
                            Else
                                If AccYear > 2012 Then
                                    sblineTxt.Append("" & AddDelimiter)
                                Else
                                    ' When the transfer voucher number has more than one
                                    ' character, the cheque text goes out as typed. Otherwise it
                                    ' goes through Val, so "00123" becomes "123" and a blank
                                    ' becomes "0".
                                    sblineTxt.Append(IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 1, Trim(rowCh("Cheque_DDNo")), Val(Trim(rowCh("Cheque_DDNo"))) & "") & AddDelimiter)
                                End If
                            End If
                        Else

                            If AccYear < 2013 Then
                                sblineTxt.Append(IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 1, Trim(rowCh("Cheque_DDNo")), Val(Trim(rowCh("Cheque_DDNo"))) & "") & AddDelimiter)
                            Else
                                sblineTxt.Append("" & AddDelimiter)
                            End If
                        End If

                        ' The book-entry flag is uppercased and remarks are uppercased and
                        ' trimmed, so mixed-case sheet input yields uppercase fields.
                        sblineTxt.Append(UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) & AddDelimiter)
                        sblineTxt.Append(UCase(rowCh("Remarks")).Trim & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        ' Tail fields depend on the year. Before 2012 there are two blanks. In
                        ' 2012 there is the late fee and a blank. After 2012 there is the late fee
                        ' and the minor head, which is blank for book-entry challans. Each choice
                        ' ends the line.
                        If AccYear < 2012 Then
                            sblineTxt.Append("" & AddDelimiter)
                            sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                        ElseIf AccYear = 2012 Then
                            sblineTxt.Append(FormatNumber(Val(rowCh("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                            sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                        ElseIf AccYear > 2012 Then
                            sblineTxt.Append(FormatNumber(Val(rowCh("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                            If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                            Else
                                sblineTxt.Append(rowCh("Minorhead") & AddDelimiter & Environment.NewLine)
                            End If

                        End If
                    End If

                    ' The challan line is written before the deductee writer runs, so in the
                    ' output it comes ahead of its own deductee lines.
                    sw_txt.Write(sblineTxt)
                    ' The deductee writer receives the row's SerialNo, the current line number,
                    ' this challan number with its delimiter, iDupChln, isNilChallan and the
                    ' deposit date formatted above.
                    sblineTxt.Append(setDeducteeInfo24Q(rowCh("SerialNo"), "1", CInt(iLineCount), iChlnSrno & AddDelimiter, iDupChln, isNilChallan, sTempDate))   ' Deductee information has been written here..........

                    ' Clearing here starts the next challan from an empty builder. As a result,
                    ' the string returned after the loop carries no challan text; the lines reach
                    ' the file only through sw_txt.
                    sblineTxt.Clear()
                    ' When the deductee writer sets iDupChln, the run stops after the message and
                    ' returns Nothing. Challans already written stay in sw_txt, and later challans
                    ' are not processed.
                    If iDupChln Then
                        MsgBox("You haven't deposit Amount inspite of deduction (Rate greater than zero)")
                        Exit Function
                    End If
                Next
            Else  'form 26Q/27Q
                ' The number of challans to emit. Rows beyond this count are never written.
                iTotalNoChallan = TotalNochallan()
                For Each rowCh As DataRow In dtvCh.ToTable(True).Rows

                    ' 26Q, 27Q and 27EQ number challans by position 1, 2, 3… in SerialNo order,
                    ' ignoring the SerialNo values. For example, SerialNos 5, 8, 9 with a total of
                    ' 2 produce challans 1 and 2, and the row with SerialNo 9 is skipped.
                    iChlnSrno = iChlnSrno + 1

                    If iChlnSrno > iTotalNoChallan Then
                        Exit For
                    End If

                    sblineTxt.Append(iLineCount & AddDelimiter)
                    sblineTxt.Append("CD" & AddDelimiter)
                    sblineTxt.Append(1 & AddDelimiter)
                    CD4 = CStr(iChlnSrno) & AddDelimiter
                    sblineTxt.Append(iChlnSrno & AddDelimiter)

                    ' From AccYear 2013, the last positional challan gets the nil-record deductee
                    ' count. Unlike 24Q, there is no check on the deductee table being empty.
                    If AccYear > 2012 And iChlnSrno = iTotalNoChallan Then
                        TotalDeducteeCalculate = GetTotalDeducteeWithNilRecord(iChlnSrno)
                        sblineTxt.Append(CStr(TotalDeducteeCalculate) & AddDelimiter)

                    Else
                        ' Counts are looked up by the positional challan number, while the
                        ' deductee writer below receives the row's own SerialNo.
                        sblineTxt.Append(CStr(getNumberOfDeductee(iChlnSrno)) & AddDelimiter)
                    End If

                    sblineTxt.Append("N" & AddDelimiter)

                    ' Same 2026 layout as in the 24Q branch, field for field.
                    If AccYear >= 2026 Then
                        sblineTxt.Append("" & AddDelimiter)

                        dNumber = Val(rowCh("TDSInChallan")) + Val(rowCh("Surcharge")) + Val(rowCh("EducationCess"))
                        sblineTxt.Append(FormatNumber(IIf(Val(dNumber) = 0, "0", Val(dNumber)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        If rowCh("WhetherTdsDepositedbyBookEntry").Trim = "Y" Then
                            sblineTxt.Append("B" & AddDelimiter)
                        Else
                            sblineTxt.Append("C" & AddDelimiter)
                        End If

                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append(AddZero(rowCh("BSRCode").ToString.Trim, 7) & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        If Len(Trim(rowCh("BankChallanNo"))) > 0 Then
                            sblineTxt.Append(AddZero(Trim(rowCh("BankChallanNo")), 5) & AddDelimiter)
                        Else
                            sblineTxt.Append("" & "" & IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 0, AddZero(Trim(rowCh("TransferVoucherNo")), 5), "") & AddDelimiter)
                        End If

                        sblineTxt.Append("" & AddDelimiter)
                        Dim dtTempDate As Date = rowCh("DAteOnWhichTAxDeposited")
                        sTempDate = dtTempDate.ToString("ddMMyyyy")
                        sblineTxt.Append(xplace(xplace(xplace(sTempDate, "/", ""), "\", ""), "-", "") & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(rowCh("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter) 'Total TDS as Per DEducteecs 
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(rowCh("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                            sblineTxt.Append("" & AddDelimiter)
                        Else
                            sblineTxt.Append(rowCh("Minorhead") & AddDelimiter)
                        End If

                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("InterestAmount")) = 0, "0", Val(rowCh("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("OtherAmount")) = 0, 0, Val(rowCh("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                    Else
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)  'Blank VV
                        sblineTxt.Append("" & AddDelimiter) 'Blank VV
                        sblineTxt.Append("" & AddDelimiter) 'Blank VV
                        sblineTxt.Append("" & AddDelimiter) 'Blank VV
                        ' Here the bank challan number is passed untrimmed to PreAddZero, and the
                        ' BSR code below also uses PreAddZero, where 24Q uses AddZero.
                        If Len(rowCh("BankChallanNo").ToString.Trim) > 0 Then
                            sblineTxt.Append(PreAddZero(rowCh("BankChallanNo"), 5) & AddDelimiter)
                        Else
                            sblineTxt.Append("" & AddDelimiter)
                        End If

                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & "" & IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 0, AddZero(Trim(rowCh("TransferVoucherNo")), 5), "") & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter) 'Boolean Value for Remark2 Blank
                        If Len(rowCh("BSRCode").ToString.Trim) > 0 Then
                            If rowCh("WhetherTdsDepositedbyBookEntry").ToString.Trim = "Y" Then
                                If AccYear > 2009 Then
                                    sblineTxt.Append(PreAddZero(rowCh("BSRCode").ToString.Trim, 7) & AddDelimiter)
                                Else
                                    sblineTxt.Append("" & AddDelimiter)
                                End If
                            Else
                                sblineTxt.Append(PreAddZero(rowCh("BSRCode").ToString.Trim, 7) & AddDelimiter)
                            End If
                        Else
                            sblineTxt.Append("" & AddDelimiter)
                        End If
                        ' Same govsec rule as in 24Q; the latch in iFlagChallansrno is shared by
                        ' every challan in this call.
                        If rowCh("WhetherTdsDepositedbyBookEntry").ToString.Trim = "Y" Then
                            If iFlagChallansrno = 1 Then
                                govsec = False
                            Else
                                govsec = True
                            End If
                        Else
                            iFlagChallansrno = 1
                            govsec = False
                        End If
                        sblineTxt.Append("" & AddDelimiter) 'Date of Deposite
                        Dim dtTempDate As Date = rowCh("DAteOnWhichTAxDeposited")
                        sTempDate = dtTempDate.ToString("ddMMyyyy")
                        sblineTxt.Append(xplace(xplace(xplace(sTempDate, "/", ""), "\", ""), "-", "") & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)
                        sblineTxt.Append("" & AddDelimiter)

                        ' Before AccYear 2013 the section comes from the row's own section column
                        ' through getSectionCode, rather than from the deductor type as in 24Q.
                        If AccYear > 2012 Then
                            sblineTxt.Append("" & AddDelimiter)
                        Else
                            sblineTxt.Append(Trim(getSectionCode(rowCh("section"))) & AddDelimiter)

                        End If
                        sblineTxt.Append(FormatNumber(Val(rowCh("TDSInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("Surcharge")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("EducationCess")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(Val(rowCh("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        sblineTxt.Append("" & AddDelimiter) 'Match Flag blank

                        ' "As per deductee" totals are computed per component from the deductee
                        ' data for this positional challan. Zero or negative results become "0",
                        ' so -5 is written as "0.00". Each total is fetched twice, once for the
                        ' test and once for the value.
                        sblineTxt.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("TotalTaxDeposited", iChlnSrno)) <= 0, "0", Val(GetTotalAsPerDeductee("TotalTaxDeposited", iChlnSrno))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("TDS", iChlnSrno)) <= 0, "0", Val(GetTotalAsPerDeductee("TDS", iChlnSrno))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        sblineTxt.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("Surcharge", iChlnSrno)) <= 0, "0", Val(GetTotalAsPerDeductee("Surcharge", iChlnSrno))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("EducationCess", iChlnSrno)) <= 0, "0", Val(GetTotalAsPerDeductee("EducationCess", iChlnSrno))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("TotalAmountOfTaxDeducted", iChlnSrno)) <= 0, "0", Val(GetTotalAsPerDeductee("TotalAmountOfTaxDeducted", iChlnSrno))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        ' These checks use <= 0, so negative interest, other amount or late fee is
                        ' written as zero here, unlike the 24Q branch.
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("InterestAmount")) <= 0, "0", Val(rowCh("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sblineTxt.Append(FormatNumber(IIf(Val(rowCh("OtherAmount")) <= 0, 0, Val(rowCh("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)


                        ' Cheque/DD field exists only before AccYear 2013. For the listed deductor
                        ' types, a book-entry challan leaves it blank; the test trims and
                        ' uppercases the flag. Other types and cash challans get the cheque
                        ' value under the same Val rule as 24Q.
                        If AccYear < 2013 Then
                            If Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "A" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" _
                                                              Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "D" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" _
                                                              Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "G" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" _
                                                              Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "L" Or Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
                                If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                    sblineTxt.Append("" & AddDelimiter)
                                Else
                                    sblineTxt.Append(IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 1, Trim(rowCh("Cheque_DDNo")), Val(Trim(rowCh("Cheque_DDNo"))) & "") & AddDelimiter)
                                End If
                            Else
                                sblineTxt.Append(IIf(Len(Trim(rowCh("TransferVoucherNo"))) > 1, Trim(rowCh("Cheque_DDNo")), Val(Trim(rowCh("Cheque_DDNo"))) & "") & AddDelimiter)
                            End If
                        Else
                            sblineTxt.Append("" & AddDelimiter)
                        End If

                        ' The flag is trimmed but not uppercased here. Unlike the 24Q layout, no
                        ' remarks value follows it before the next blank field.
                        sblineTxt.Append(rowCh("WhetherTdsDepositedbyBookEntry").Trim & AddDelimiter)
                        If UCase(Trim(rowCh("WhetherTdsDepositedbyBookEntry"))) = "N" Then

                        End If
                        sblineTxt.Append("" & AddDelimiter)

                        ' Same year-dependent tail as 24Q. The late fee is clamped at zero, and
                        ' after 2012 the minor head is written only for challans that are not book
                        ' entries.
                        If AccYear < 2012 Then
                            sblineTxt.Append("" & AddDelimiter)
                            sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                        ElseIf AccYear = 2012 Then
                            sblineTxt.Append(FormatNumber(IIf(Val(rowCh("Latefee")) <= 0, 0, Val(rowCh("Latefee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                            sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                        ElseIf AccYear > 2012 Then
                            sblineTxt.Append(FormatNumber(IIf(Val(rowCh("Latefee")) <= 0, 0, Val(rowCh("Latefee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                            If UCase(rowCh("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                sblineTxt.Append("" & AddDelimiter & Environment.NewLine)
                            Else
                                sblineTxt.Append(rowCh("Minorhead") & AddDelimiter & Environment.NewLine)
                            End If

                        End If
                    End If

                    sw_txt.Write(sblineTxt)

                    ' Deductee lines are written by the writer matching FormName. Any other form
                    ' name writes the challan lines with no deductee lines. None of these writers
                    ' receives the deposit date.
                    If FormName = "26Q" Then
                        sblineTxt.Append(setDeducteeInfo(rowCh("SerialNo"), "1", CInt(iLineCount), iChlnSrno & AddDelimiter, iDupChln, isNilChallan))   ' Deductee information has been written here..........
                    ElseIf FormName = "27Q" Then
                        sblineTxt.Append(setDeducteeInfo27Q(rowCh("SerialNo"), "1", CInt(iLineCount), iChlnSrno & AddDelimiter, iDupChln, isNilChallan))   ' Deductee information has been written here..........
                    ElseIf FormName = "27EQ" Then
                        sblineTxt.Append(setDeducteeInfo27EQ(rowCh("SerialNo"), "1", CInt(iLineCount), iChlnSrno & AddDelimiter, iDupChln, isNilChallan))   ' Deductee information has been written here..........
                    End If
                    sblineTxt.Clear()
                    ' As in 24Q, a True iDupChln ends the run after the current challan and its
                    ' deductees have been written.
                    If iDupChln Then
                        MsgBox("You haven't deposit Amount inspite of deduction (Rate greater than zero)")
                        Exit Function
                    End If
                Next

            End If

            ' After a complete run the builder has just been cleared, so the text returned here
            ' does not repeat the lines already sent to sw_txt.
            Return sblineTxt.ToString

        Catch ex As Exception
            ' Any failure, such as a bad deposit date or a missing column, is logged with the form
            ' and method names and shown to the user. The function then returns Nothing, and lines
            ' already written stay in sw_txt.
            FinishWaiting()
            CreateLog(ex, Me.Name, "CreateChallanDetails")
            MsgBox(ex.Message.ToString)
        End Try
    End Function

End Class
