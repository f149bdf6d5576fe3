' Builds the challan-detail ("CD") records of a delimited return text file from the challan and
' deductee tables. Each record is written to sw_txt, and then the challan is handed to a deductee
' routine for the current form. For 24Q each challan row supplies its own SerialNo. For 26Q, 27Q
' and 27EQ the rows are numbered 1, 2, 3… and the loop stops at the count TotalNochallan returns.
' AccYear picks the field layout: a newer one from 2026, and an older one below that with further
' cut-offs at 2009, 2012 and 2013. Form-level state (iLineCount, CD4, govsec, AddDelimiter, the
' sheets) is read or set on the way, and a deposit-error flag set by the deductee routine stops
' the run.
Imports WebtelPostActivity
Imports System.Text
Imports System.Data
Imports System.Windows.Forms
Imports ctrl = ControlChars
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports unvell.ReoGrid.Events
Imports MySql.Data.MySqlClient
Imports ExtExpress
Imports System.Net.Http
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is the builder's text at ExitFn, but the builder is cleared after every challan,
    ''' so a completed run returns an empty string and the records reach the file only through
    ''' sw_txt.Write. A deposit error leaves through Exit Function and an exception leaves through
    ''' the Catch; both return the function's default of Nothing.
    ''' </summary>
    Public Function CreateChallanDetails() As String
        Try
            ' Holds GetTotalDeducteeWithNilRecord's result, which is used only for the challan
            ' that qualifies as the last one.
            Dim dlTotalND As Double = 0
            Dim strtotalDateddmmyy As String
            Dim sbChallanDetails As New System.Text.StringBuilder()
            Dim row As Double
            ' iku starts at 0 and becomes 1 at the first challan not deposited by book entry, and
            ' nothing sets it back. That is why govsec can be True only while every challan seen
            ' so far was a book entry.
            Dim iku As Integer = 0
            Dim sectionCode As String
            Dim DAteOnWhichTAxDeposited As Date
            Dim totalCount As Double = 0
            ' The counter is reset at the start of each run, so a value left from an earlier call
            ' does not carry into this one.
            MdlMain.dlTotalNoChallan = 0
            ' row never changes after this line. Its only use is as the row index for the "0"
            ' written into sheetChallan in the 24Q loop, so every such write lands in the same
            ' cell.
            row = 2
            MdlMain.FinishWaiting()
            ' This flag is passed to each deductee routine and tested right after that call. Once
            ' True, it ends the run at that challan.
            Dim blnDepositError As Boolean
            blnDepositError = False
            ' In the 24Q loop this value is read from each row. In the other loop it is a running
            ' counter that starts at 0 and is raised before each record.
            Dim snochallan As Integer
            snochallan = 0

            ' The worksheet must be named exactly "Challan Details". sheetChallan is a form field
            ' that the 24Q loop later writes into.
            sheetChallan = SpreadsheetControl1.Document.Worksheets.Item("Challan Details")
            Dim rrc As Range = sheetChallan.GetDataRange
            ' DV orders deductee rows by ChallanSerialNo so that DT11, the distinct list built
            ' from it, ends with the last serial in that order. DV1 orders challans by SerialNo,
            ' and ToTable keeps the view's order for both loops.
            Dim DV = New DataView(DT_DeducteeDetails)
            Dim DV1 As New DataView(DT_ChallanDetails)
            DV.Sort = "ChallanSerialNo Asc"
            DV1.Sort = "SerialNo Asc"
            Dim DT11 As DataTable
            Dim DT12 As DataTable

            ' For example, deductee rows for challans 1, 1, 2, 3, 3 give DT11 rows 1, 2, 3, so
            ' challan 3 is the one treated as last below.
            DT11 = DV.ToTable(True, "ChallanSerialNo")
            ' Within this method iLineCount is raised only here, before either loop. Each CD
            ' record prints the value it holds when that record starts.
            iLineCount = iLineCount + 1
            ' 24Q has its own loop and jumps to ExitFn at its end, so the counted loop further
            ' down runs only for other form names.
            If FormName = "24Q" Then
                ' ToTable(True) drops rows that match in every column, so a duplicated challan row
                ' yields one record.
                For Each dr1 As DataRow In DV1.ToTable(True).Rows
                    ' Val reads only a leading number, so a blank or non-numeric SerialNo gives 0.
                    snochallan = Val(dr1("SerialNo"))
                    'line No
                    'Form Type
                    ' serial No of challan
                    'challan serial No
                    'deductee information serial no
                    sbChallanDetails.Append(iLineCount & AddDelimiter)
                    ' Every record opens with the line number, the record type CD, a fixed 1 and
                    ' the challan serial, each field closed by AddDelimiter.
                    sbChallanDetails.Append("CD" & AddDelimiter)
                    sbChallanDetails.Append("1" & AddDelimiter)
                    ' CD4 keeps this challan's serial with its delimiter for as long as this
                    ' challan and its deductees are being processed.
                    CD4 = snochallan & AddDelimiter
                    sbChallanDetails.Append(snochallan & AddDelimiter)
                    ' Number of deductee
                    If DT11.Rows.Count > 0 Then
                        ' Only from 2013, and only for the challan whose serial equals DT11's last
                        ' row, is the count taken with nil records included. With DT11 = 1, 2, 3,
                        ' challans 1 and 2 use getNumberOfDeductee and challan 3 uses
                        ' GetTotalDeducteeWithNilRecord.
                        If AccYear > 2012 And snochallan = Val(DT11.Rows(DT11.Rows.Count - 1).Item("ChallanSerialNo")) Then
                            dlTotalND = GetTotalDeducteeWithNilRecord(snochallan)
                            sbChallanDetails.Append(dlTotalND & AddDelimiter)
                            Dim XrTotalND As Double
                            XrTotalND = Val(Replace(dlTotalND, "^", ""))
                        Else
                            Dim inumberOfDeductee As Integer
                            inumberOfDeductee = getNumberOfDeductee(snochallan)

                            sbChallanDetails.Append(inumberOfDeductee & AddDelimiter)
                        End If
                    Else
                        ' When the deductee table has no rows at all, every challan reports 0
                        ' deductees and neither counting helper is called.
                        sbChallanDetails.Append("0" & AddDelimiter)
                    End If
                    'income type

                    sbChallanDetails.Append("N" & AddDelimiter)
                    ' From AccYear 2026 the record uses the newer field order and is completed
                    ' inside this branch. Any earlier year falls to the Else layout.
                    If AccYear >= 2026 Then

                        'Nil
                        sbChallanDetails.Append("" & AddDelimiter)
                        'Total Amount deposited through challan
                        Dim dlAmount As Double
                        ' The challan total is the sum of its three tax parts. For example, TDS
                        ' 1000, surcharge 0 and cess 40 give 1040, written as "1040.00".
                        dlAmount = Val(dr1("TDSInChallan")) + Val(dr1("Surcharge")) + Val(dr1("EducationCess"))

                        ' FormatNumber gives two decimals, a leading zero, a minus sign rather
                        ' than parentheses, and no digit grouping: 0.5 becomes "0.50" and 123456
                        ' becomes "123456.00". The IIf zero arm still comes out as "0.00".
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dlAmount) = 0, "0", Val(dlAmount)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid 
                        ' Amount of interest deposited through challan
                        sbChallanDetails.Append(FormatNumber(Val(dr1("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        'Latefee
                        sbChallanDetails.Append(FormatNumber(Val(dr1("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        'other amount
                        sbChallanDetails.Append(FormatNumber(Val(dr1("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        'total amount deposited
                        sbChallanDetails.Append(FormatNumber(Val(dr1("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        ' For PAN column

                        If UCase(dr1("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                            ' This test ignores case, so a lower-case "y" gives "B" here, as
                            ' the UCase test below also treats it as a book entry.
                            sbChallanDetails.Append("B" & AddDelimiter)
                        Else
                            ' Any flag other than Y, including a blank one, is written as C.
                            sbChallanDetails.Append("C" & AddDelimiter)
                        End If

                        'Income tax amount
                        sbChallanDetails.Append("" & AddDelimiter)
                        'Minor head of the tax
                        sbChallanDetails.Append(AddZero(dr1("BSRCode").ToString.Trim, 7) & AddDelimiter)
                        'CIN
                        sbChallanDetails.Append(AddDelimiter)
                        ' challan number
                        If Len(Trim(dr1("BankChallanNo"))) > 0 Then
                            ' The bank challan number takes priority. The transfer voucher number
                            ' is used only when the bank number is blank, and when both are blank
                            ' the field is empty.
                            sbChallanDetails.Append(AddZero(Trim(dr1("BankChallanNo")), 5) & AddDelimiter)
                        Else
                            ' IIf evaluates both arms, so AddZero runs on the voucher text even
                            ' when that text is blank.
                            sbChallanDetails.Append("" & IIf(Len(Trim(dr1("TransferVoucherNo"))) > 0, AddZero(Trim(dr1("TransferVoucherNo")), 5), "") & AddDelimiter)
                        End If
                        'Jdate
                        sbChallanDetails.Append(AddDelimiter)

                        ' The row value is assigned straight to a Date, so a DBNull or non-date
                        ' value throws here and ends in the Catch. strtotalDateddmmyy is also
                        ' handed to setDeducteeInfo24Q after the record.
                        DAteOnWhichTAxDeposited = dr1("DAteOnWhichTAxDeposited")
                        strtotalDateddmmyy = DAteOnWhichTAxDeposited.ToString("ddMMyyyy")

                        ' The ddMMyyyy format produces no separator characters, so the xplace
                        ' passes leave the text as it is: day 5, month 3 gives "0503" followed by
                        ' the four-digit year.
                        sbChallanDetails.Append(xplace(xplace(xplace(strtotalDateddmmyy, "/", ""), "\", ""), "-", "") & AddDelimiter)  'deposited date
                        'total amount deducted as per deductee
                        sbChallanDetails.Append(AddDelimiter)

                        ' The same TotalTaxDeductedasPerDeductee value fills two consecutive
                        ' fields in this layout.
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(dr1("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(dr1("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid 
                        ' Minorhead is written only for challans not deposited by book entry;
                        ' book-entry challans leave this field empty.
                        If UCase(dr1("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                            sbChallanDetails.Append(AddDelimiter)
                        Else
                            sbChallanDetails.Append(dr1("Minorhead") & AddDelimiter)
                        End If

                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("InterestAmount")) = 0, "0", Val(dr1("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        ' The zero arm here is the number 0 rather than "0", which formats to the
                        ' same "0.00".
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("OtherAmount")) = 0, 0, Val(dr1("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        ' surcharge tax
                        sbChallanDetails.Append(AddDelimiter)
                        'cess tax
                        sbChallanDetails.Append(AddDelimiter)
                        ' These empty fields, and the closing delimiter with the newline on the
                        ' next step, finish the 2026 record.
                        sbChallanDetails.Append(AddDelimiter)

                        sbChallanDetails.Append(AddDelimiter & Environment.NewLine)
                    Else


                        ' The older layout starts with five empty fields: nil, challan total,
                        ' interest, late fee and other amount.
                        sbChallanDetails.Append(AddDelimiter)   'Nil 
                        sbChallanDetails.Append(AddDelimiter)   ' Total Amount of Tax Deposited Through Challan
                        ' Tax amount deposited through challan in respect of interest on regular assessment
                        sbChallanDetails.Append(AddDelimiter)
                        ' Latefee
                        sbChallanDetails.Append(AddDelimiter) 'No Late Fee in the Form 24Q
                        'other amount
                        sbChallanDetails.Append(AddDelimiter)

                        ' For PAN column

                        ' Minor head of the tax 
                        If Len(Trim(dr1("BankChallanNo"))) > 0 Then
                            sbChallanDetails.Append(AddZero(Trim(dr1("BankChallanNo")), 5) & AddDelimiter)
                        Else
                            ' A blank bank challan number leaves this field empty; no voucher
                            ' fallback is used at this position.
                            sbChallanDetails.Append(AddDelimiter)
                        End If
                        'CIN
                        sbChallanDetails.Append(AddDelimiter)
                        'Jdate
                        sbChallanDetails.Append("" & IIf(Len(Trim(dr1("TransferVoucherNo"))) > 0, AddZero(Trim(dr1("TransferVoucherNo")), 5), "") & AddDelimiter)

                        sbChallanDetails.Append(AddDelimiter)
                        ' A blank BSR code gives an empty field. A non-blank code is always
                        ' written for challans not deposited by book entry, and for book-entry
                        ' challans only when AccYear is above 2009.
                        If Len(dr1("BSRCode").ToString.Trim) > 0 Then
                            'PAN
                            If dr1("WhetherTdsDepositedbyBookEntry").Trim = "Y" Then
                                If AccYear > 2009 Then
                                    sbChallanDetails.Append(AddZero(dr1("BSRCode").ToString.Trim, 7) & AddDelimiter)
                                Else
                                    sbChallanDetails.Append(AddDelimiter)
                                End If
                            Else
                                sbChallanDetails.Append(AddZero(dr1("BSRCode").ToString.Trim, 7) & AddDelimiter)
                            End If
                        Else
                            sbChallanDetails.Append(AddDelimiter)
                        End If

                        ' govsec is True for book-entry challans seen before the first
                        ' non-book-entry one, and False from then on. For example, flags Y, Y, N,
                        ' Y give True, True, False, False.
                        If dr1("WhetherTdsDepositedbyBookEntry").Trim = "Y" Then
                            If iku = 1 Then
                                govsec = False
                            Else
                                govsec = True
                            End If
                        Else
                            iku = 1
                            govsec = False
                        End If


                        'Minor head of code (for other code) 
                        sbChallanDetails.Append(AddDelimiter)
                        ' The deposit date is read again from the same column, so a bad value
                        ' throws here just as in the newer layout.
                        DAteOnWhichTAxDeposited = dr1("DAteOnWhichTAxDeposited")
                        strtotalDateddmmyy = DAteOnWhichTAxDeposited.ToString("ddMMyyyy")

                        sbChallanDetails.Append(xplace(xplace(xplace(strtotalDateddmmyy, "/", ""), "\", ""), "-", "") & AddDelimiter)  'deposited date
                        ' Section of deductee transaction
                        sbChallanDetails.Append(AddDelimiter)
                        ' surcharge tax
                        sbChallanDetails.Append(AddDelimiter)
                        ' For Year greater than 2012 & Filing For 24Q
                        If AccYear > 2012 Then
                            sbChallanDetails.Append(AddDelimiter) 'nil
                        Else
                            ' VB's Or does not short-circuit, so GetCompTypeCode runs on the
                            ' deductor cell at row 15, column 1 for all eight comparisons every
                            ' time. The codes A, S, D, E, G, H, L and N choose 92A; any other code
                            ' chooses 92B.
                            If Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "A" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "D" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "G" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "L" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
                                sbChallanDetails.Append("92A" & AddDelimiter)
                            Else
                                sbChallanDetails.Append("92B" & AddDelimiter)
                            End If
                        End If

                        ' The challan amounts are written as stored, with no zero or negative
                        ' clamp, so a negative value prints with a minus sign.
                        sbChallanDetails.Append(FormatNumber(Val(dr1("TDSInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        'surc

                        sbChallanDetails.Append(FormatNumber(Val(dr1("Surcharge")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        'cess
                        sbChallanDetails.Append(FormatNumber(Val(dr1("EducationCess")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        sbChallanDetails.Append(FormatNumber(Val(dr1("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        sbChallanDetails.Append(FormatNumber(Val(dr1("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        sbChallanDetails.Append(FormatNumber(Val(dr1("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid


                        ' total Amount of tax deposited by book entry (amount of tax deposits through book entry)
                        sbChallanDetails.Append(AddDelimiter) 'nil

                        ' These as-per-deductee amounts come straight from the challan row's own
                        ' columns, unlike the 26Q-family loop, which totals them through
                        ' GetTotalAsPerDeductee.
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("TotalTaxDepositedAsPerDeductee")) = 0, "0", Val(dr1("TotalTaxDepositedAsPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        'total amount of tax deposited (amount of tax deposits through book entry)
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("TDSAsPerDeductee")) = 0, 0, Val(dr1("TDSAsPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        'surc

                        'total amount of tax deposited (amount of tax deposits through book entry)
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("SurchargeAsPerDeductee")) = 0, 0, Val(dr1("SurchargeAsPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        'cess

                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("EducationCessAsPerDeducteeDetails")) = 0, "0", Val(dr1("EducationCessAsPerDeducteeDetails"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(dr1("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("InterestAmount")) = 0, "0", Val(dr1("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Interest Amount as Per Deductee
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr1("OtherAmount")) = 0, 0, Val(dr1("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter) ' Other Amount as Per Deductee

                        ' Only for a challan not deposited by book entry that has a blank
                        ' Cheque_DDNo does this write "0" into sheetChallan. Because row is fixed
                        ' at 2, every such challan writes the same cell, at row 2, column 8.
                        If UCase(dr1("WhetherTdsDepositedbyBookEntry").Trim) = "N" Then
                            If Trim(dr1("Cheque_DDNo").Trim) = "" Then
                                sheetChallan.Cells(row, 8).SetValue("0") ' addzero
                            End If
                        End If
                        ' A government-type deductor leaves the cheque field empty for book entry
                        ' or from 2013 onward. Other deductors fill it only before 2013.
                        If Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "A" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "D" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "G" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "L" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
                            If UCase(dr1("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                sbChallanDetails.Append(AddDelimiter) ' challan serial no
                            Else
                                If AccYear > 2012 Then
                                    sbChallanDetails.Append(AddDelimiter)
                                Else
                                    ' When TransferVoucherNo is longer than one character, the
                                    ' trimmed cheque text is kept as it is; otherwise Val turns it
                                    ' into a number, so "00123" becomes 123 and a blank gives 0.
                                    ' IIf evaluates both arms either way.
                                    sbChallanDetails.Append(IIf(Len(Trim(dr1("TransferVoucherNo"))) > 1, Trim(dr1("Cheque_DDNo")), Val(Trim(dr1("Cheque_DDNo")))) & AddDelimiter)
                                End If
                            End If
                        Else
                            ' For non-government deductors, the cheque value appears only before
                            ' 2013, whatever the book-entry flag is.
                            If AccYear < 2013 Then
                                sbChallanDetails.Append(IIf(Len(Trim(dr1("TransferVoucherNo"))) > 1, Trim(dr1("Cheque_DDNo")), Val(Trim(dr1("Cheque_DDNo")))) & AddDelimiter)
                            Else
                                sbChallanDetails.Append(AddDelimiter)
                            End If
                        End If


                        ' The flag is upper-cased here, so a "y" in the sheet is written as "Y".
                        sbChallanDetails.Append(UCase(dr1("WhetherTdsDepositedbyBookEntry").Trim) & AddDelimiter)

                        'b. Nature of Challan: N 
                        'no need to consider 
                        'interest does not mean the ledger head of interest. it means govt. interest head under ledger. it must be defined by the administrator.
                        'if govt. interest head is defined then nature of challan will be B instead of N.
                        ' Remarks
                        sbChallanDetails.Append(UCase(dr1("Remarks")).Trim & AddDelimiter)
                        'Interest amount n other amount is same of this block


                        If AccYear < 2012 Then
                            ' Before 2012 the record closes with two empty fields. In 2012 it
                            ' closes with the late fee and one empty field.
                            sbChallanDetails.Append(AddDelimiter)
                            sbChallanDetails.Append(AddDelimiter & Environment.NewLine)
                        ElseIf AccYear = 2012 Then

                            'Late fee
                            sbChallanDetails.Append(FormatNumber(Val(dr1("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                            sbChallanDetails.Append(AddDelimiter & Environment.NewLine)

                        ElseIf AccYear > 2012 Then
                            ' After 2012 the late fee is followed by Minorhead for non-book-entry
                            ' challans, or by an empty field for book-entry ones, and then the
                            ' newline.
                            sbChallanDetails.Append(FormatNumber(Val(dr1("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                            If UCase(dr1("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                sbChallanDetails.Append(AddDelimiter & Environment.NewLine)
                            Else
                                sbChallanDetails.Append(dr1("Minorhead") & AddDelimiter & Environment.NewLine)
                            End If
                        End If
                    End If

                    ' The record is written before the deductee routine is called, so it sits in
                    ' the file ahead of anything that routine writes to sw_txt.
                    sw_txt.Write(sbChallanDetails)

                    ' The raw SerialNo, a fixed "1", the current line count, the serial with its
                    ' delimiter, the error flag, isNilChallan and this challan's date string are
                    ' passed in. Whatever the call returns is appended and then dropped by the
                    ' Clear that follows.
                    sbChallanDetails.Append(setDeducteeInfo24Q(dr1("SerialNo"), "1", iLineCount, snochallan & AddDelimiter, blnDepositError, isNilChallan, strtotalDateddmmyy))
                    ' Clearing here lets the next challan start from an empty builder, so no
                    ' record is written twice.
                    sbChallanDetails.Clear()

                    iLineCount = iLineCount
                    ' The run stops at the first challan whose deductee call sets the flag.
                    ' Records for earlier challans are already in sw_txt at that point.
                    If blnDepositError Then
                        MsgBox("You haven't deposit Amount inspite of deduction (Rate greater than zero)")
                        Exit Function
                    End If
                Next

                ' This jump keeps 24Q out of the counted loop below.
                GoTo ExitFn
            End If

            Dim totalChallan As String
            ' TotalNochallan returns a string that is converted implicitly to Integer on the next
            ' line. A non-numeric value throws there and ends in the Catch.
            totalChallan = TotalNochallan()
            Dim totalChallannumber As Integer
            totalChallannumber = totalChallan
            ' Serials here come from the counter, not from the row's SerialNo, so they follow the
            ' row's position in the sorted distinct table.
            For Each dr As DataRow In DV1.ToTable(True).Rows
                snochallan = snochallan + 1
                ' For example, five challan rows with a TotalNochallan of "3" produce records for
                ' the first three rows only, numbered 1, 2 and 3.
                If snochallan > totalChallannumber Then Exit For
                'line No
                'Form Type
                ' serial No of challan
                'challan serial No
                'deductee information serial no
                sbChallanDetails.Append(iLineCount & AddDelimiter)
                sbChallanDetails.Append("CD" & AddDelimiter)
                sbChallanDetails.Append("1" & AddDelimiter)
                CD4 = snochallan & AddDelimiter
                sbChallanDetails.Append(snochallan & AddDelimiter)
                ' Number of deductee
                If AccYear > 2012 And snochallan = totalChallannumber Then
                    dlTotalND = GetTotalDeducteeWithNilRecord(snochallan)
                    sbChallanDetails.Append(dlTotalND & AddDelimiter)
                    Dim XrTotalND As Double
                    XrTotalND = Val(Replace(dlTotalND, "^", ""))
                Else

                    Dim inumberOfDeductee As Integer
                    inumberOfDeductee = getNumberOfDeductee(snochallan)

                    sbChallanDetails.Append(inumberOfDeductee & AddDelimiter)
                End If

                'income type

                sbChallanDetails.Append("N" & AddDelimiter)
                ' Same 2026 layout as in the 24Q loop, with this loop's row in place of dr1.
                If AccYear >= 2026 Then
                    'Nil
                    sbChallanDetails.Append("" & AddDelimiter)
                    Dim amount As Double
                    ' As in the 24Q loop, TDS 1000, surcharge 0 and cess 40 give 1040, written as
                    ' "1040.00".
                    amount = Val(dr("TDSInChallan")) + Val(dr("Surcharge")) + Val(dr("EducationCess"))
                    'Total Amount deposited through challan
                    sbChallanDetails.Append(FormatNumber(IIf(Val(amount) = 0, "0", Val(amount)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    ' Amount of interest deposited through challan
                    sbChallanDetails.Append(FormatNumber(Val(dr("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    'Latefee
                    sbChallanDetails.Append(FormatNumber(Val(dr("Latefee")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    'other amount
                    sbChallanDetails.Append(FormatNumber(Val(dr("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    'total amount deposited
                    sbChallanDetails.Append(FormatNumber(Val(dr("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                    ' For PAN column

                    If dr("WhetherTdsDepositedbyBookEntry").Trim = "Y" Then
                        sbChallanDetails.Append("B" & AddDelimiter)
                    Else
                        sbChallanDetails.Append("C" & AddDelimiter)
                    End If

                    'Income tax amount
                    sbChallanDetails.Append("" & AddDelimiter)
                    'Minor head of the tax
                    sbChallanDetails.Append(AddZero(dr("BSRCode").ToString.Trim, 7) & AddDelimiter)
                    'CIN
                    sbChallanDetails.Append(AddDelimiter)
                    ' challan number
                    If Len(Trim(dr("BankChallanNo"))) > 0 Then
                        sbChallanDetails.Append(AddZero(Trim(dr("BankChallanNo")), 5) & AddDelimiter)
                    Else
                        ' IIf evaluates both arms, so AddZero runs on the voucher text even when
                        ' it is blank.
                        sbChallanDetails.Append("" & IIf(Len(Trim(dr("TransferVoucherNo"))) > 0, AddZero(Trim(dr("TransferVoucherNo")), 5), "") & AddDelimiter)
                    End If
                    'Jdate
                    sbChallanDetails.Append(AddDelimiter)

                    ' A DBNull or non-date deposit date throws on this assignment and ends in the
                    ' Catch.
                    DAteOnWhichTAxDeposited = dr("DAteOnWhichTAxDeposited")
                    strtotalDateddmmyy = DAteOnWhichTAxDeposited.ToString("ddMMyyyy")

                    sbChallanDetails.Append(xplace(xplace(xplace(strtotalDateddmmyy, "/", ""), "\", ""), "-", "") & AddDelimiter)  'deposited date


                    'total amount deducted as per deductee
                    sbChallanDetails.Append(AddDelimiter)

                    ' TotalTaxDeductedasPerDeductee again fills two consecutive fields.
                    sbChallanDetails.Append(FormatNumber(IIf(Val(dr("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(dr("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    sbChallanDetails.Append(FormatNumber(IIf(Val(dr("TotalTaxDeductedasPerDeductee")) = 0, "0", Val(dr("TotalTaxDeductedasPerDeductee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid 
                    If UCase(dr("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                        sbChallanDetails.Append(AddDelimiter)
                    Else
                        sbChallanDetails.Append(dr("Minorhead") & AddDelimiter)
                    End If

                    sbChallanDetails.Append(FormatNumber(IIf(Val(dr("InterestAmount")) = 0, "0", Val(dr("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    sbChallanDetails.Append(FormatNumber(IIf(Val(dr("OtherAmount")) = 0, 0, Val(dr("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    ' surcharge tax
                    sbChallanDetails.Append(AddDelimiter)
                    'cess tax
                    sbChallanDetails.Append(AddDelimiter)
                    sbChallanDetails.Append(AddDelimiter)

                    sbChallanDetails.Append(AddDelimiter & Environment.NewLine)
                Else
                    ' Older layout. It starts with the same five empty fields as in the 24Q loop.
                    sbChallanDetails.Append(AddDelimiter)   'Nil 
                    sbChallanDetails.Append(AddDelimiter)   ' Total Amount of Tax Deposited Through Challan
                    ' Tax amount deposited through challan in respect of interest on regular assessment
                    sbChallanDetails.Append(AddDelimiter)
                    ' Latefee
                    sbChallanDetails.Append(AddDelimiter) 'No Late Fee in the Form 24Q
                    'other amount
                    sbChallanDetails.Append(AddDelimiter)

                    ' For PAN column

                    ' Minor head of the tax 
                    If Len(dr("BankChallanNo").ToString.Trim) > 0 Then
                        ' This loop passes bank challan and BSR numbers through PreAddZero, while
                        ' the 24Q loop uses AddZero, with the same arguments of 5 and 7.
                        sbChallanDetails.Append(PreAddZero(dr("BankChallanNo"), 5) & AddDelimiter)
                    Else
                        sbChallanDetails.Append(AddDelimiter)
                    End If
                    'CIN
                    sbChallanDetails.Append(AddDelimiter)
                    'Jdate
                    sbChallanDetails.Append("" & IIf(Len(Trim(dr("TransferVoucherNo"))) > 0, AddZero(Trim(dr("TransferVoucherNo")), 5), "") & AddDelimiter)

                    sbChallanDetails.Append(AddDelimiter)
                    ' The BSR rules match the 24Q loop: the code is always written for
                    ' non-book-entry challans, and for book-entry challans only above AccYear
                    ' 2009.
                    If Len(dr("BSRCode").ToString.Trim) > 0 Then
                        'PAN
                        If dr("WhetherTdsDepositedbyBookEntry").ToString.Trim = "Y" Then
                            If AccYear > 2009 Then
                                sbChallanDetails.Append(PreAddZero(dr("BSRCode").ToString.Trim, 7) & AddDelimiter)
                            Else
                                sbChallanDetails.Append(AddDelimiter)
                            End If
                        Else
                            sbChallanDetails.Append(PreAddZero(dr("BSRCode").ToString.Trim, 7) & AddDelimiter)
                        End If
                    Else
                        sbChallanDetails.Append(AddDelimiter)
                    End If
                    'govsec

                    If dr("WhetherTdsDepositedbyBookEntry").ToString.Trim = "Y" Then
                        If iku = 1 Then
                            govsec = False
                        Else
                            govsec = True
                        End If
                    Else
                        iku = 1
                        govsec = False
                    End If

                    sbChallanDetails.Append(AddDelimiter)
                    ' The deposit date is reloaded for this row, replacing any date string left
                    ' from the previous challan.
                    DAteOnWhichTAxDeposited = dr("DAteOnWhichTAxDeposited")
                    strtotalDateddmmyy = DAteOnWhichTAxDeposited.ToString("ddMMyyyy")

                    sbChallanDetails.Append(xplace(xplace(xplace(strtotalDateddmmyy, "/", ""), "\", ""), "-", "") & AddDelimiter)  'deposited date
                    ' Section of deductee transaction
                    sbChallanDetails.Append(AddDelimiter)
                    ' surcharge tax
                    sbChallanDetails.Append(AddDelimiter)
                    ' For Year greater than 2012
                    If AccYear > 2012 Then
                        ' From 2013 the section field is empty. Earlier years write what
                        ' getSectionCode returns for this challan's section column, where the 24Q
                        ' loop chose between 92A and 92B.
                        sbChallanDetails.Append(AddDelimiter) 'nil
                    Else
                        'Filing For 26Q
                        sbChallanDetails.Append(Trim(getSectionCode(dr("section"))) & AddDelimiter)
                    End If

                    ' The challan's own amounts are written unclamped, so a negative value keeps
                    ' its minus sign.
                    sbChallanDetails.Append(FormatNumber(Val(dr("TDSInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    'surc
                    sbChallanDetails.Append(FormatNumber(Val(dr("Surcharge")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    'cess

                    sbChallanDetails.Append(FormatNumber(Val(dr("EducationCess")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                    sbChallanDetails.Append(FormatNumber(Val(dr("InterestInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    sbChallanDetails.Append(FormatNumber(Val(dr("OtherAmountInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    sbChallanDetails.Append(FormatNumber(Val(dr("TotalTAxDepositedInChallan")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid

                    sbChallanDetails.Append(AddDelimiter)  ' Tax to be paid

                    ' The as-per-deductee totals are fetched by name for this challan's counted
                    ' serial, and each helper runs twice because IIf evaluates both arms. Results
                    ' of zero or below become "0.00", so -12.5 gives "0.00" and 2500 gives
                    ' "2500.00".
                    sbChallanDetails.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("TotalTaxDeposited", snochallan)) <= 0, "0", Val(GetTotalAsPerDeductee("TotalTaxDeposited", snochallan))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    sbChallanDetails.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("TDS", snochallan)) <= 0, "0", Val(GetTotalAsPerDeductee("TDS", snochallan))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    'surc

                    'cess

                    sbChallanDetails.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("Surcharge", snochallan)) <= 0, "0", Val(GetTotalAsPerDeductee("Surcharge", snochallan))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    sbChallanDetails.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("EducationCess", snochallan)) <= 0, "0", Val(GetTotalAsPerDeductee("EducationCess", snochallan))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid


                    ' The total tax deducted uses the same clamp: any value of zero or below is
                    ' written as "0.00".
                    sbChallanDetails.Append(FormatNumber(IIf(Val(GetTotalAsPerDeductee("TotalAmountOfTaxDeducted", snochallan)) <= 0, "0", Val(GetTotalAsPerDeductee("TotalAmountOfTaxDeducted", snochallan))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Tax to be paid
                    ' Here the interest and other amounts are clamped at zero or below, where the
                    ' 24Q loop only replaces an exact zero.
                    sbChallanDetails.Append(FormatNumber(IIf(Val(dr("InterestAmount")) <= 0, "0", Val(dr("InterestAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)  ' Interest Amount as Per Deductee
                    sbChallanDetails.Append(FormatNumber(IIf(Val(dr("OtherAmount")) <= 0, 0, Val(dr("OtherAmount"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter) ' Other Amount as Per Deductee


                    ' Before 2013, a government-type deductor leaves the cheque field empty for
                    ' book entry and writes the cheque value otherwise, while other deductors
                    ' always write it. From 2013 the field is empty.
                    If AccYear < 2013 Then
                        If Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "A" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "S" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "D" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "E" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "G" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "H" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "L" Or Trim(MdlMain.GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).Value.ToString))) = "N" Then
                            If UCase(dr("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                                sbChallanDetails.Append(AddDelimiter) ' challan serial no
                            Else
                                ' When TransferVoucherNo is longer than one character, the raw
                                ' trimmed cheque text is written; otherwise its Val is written, so
                                ' "00123" becomes 123.
                                sbChallanDetails.Append(IIf(Len(Trim(dr("TransferVoucherNo"))) > 1, Trim(dr("Cheque_DDNo")), Val(Trim(dr("Cheque_DDNo")))) & AddDelimiter)

                            End If
                        Else
                            sbChallanDetails.Append(IIf(Len(Trim(dr("TransferVoucherNo"))) > 1, Trim(dr("Cheque_DDNo")), Val(Trim(dr("Cheque_DDNo")))) & AddDelimiter)


                        End If
                    Else
                        sbChallanDetails.Append(AddDelimiter)
                    End If

                    ' The flag is written trimmed but not upper-cased, unlike the 24Q loop.
                    sbChallanDetails.Append(dr("WhetherTdsDepositedbyBookEntry").Trim & AddDelimiter)

                    If UCase(Trim(dr("WhetherTdsDepositedbyBookEntry"))) = "N" Then
                    End If

                    'blank column 
                    sbChallanDetails.Append(AddDelimiter)
                    'Interest amount n other amount is same of this block

                    If AccYear < 2012 Then
                        ' Before 2012 two empty fields close the record.
                        sbChallanDetails.Append(AddDelimiter)
                        sbChallanDetails.Append(AddDelimiter & Environment.NewLine)
                    ElseIf AccYear = 2012 Then

                        'Late fee
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr("Latefee")) <= 0, 0, Val(dr("Latefee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)

                        ' In 2012 the record ends with the clamped late fee, one empty field and
                        ' the newline.
                        sbChallanDetails.Append(AddDelimiter & Environment.NewLine)

                    ElseIf AccYear > 2012 Then
                        ' After 2012 a late fee of zero or below becomes "0.00", and Minorhead
                        ' follows it only for challans not deposited by book entry.
                        sbChallanDetails.Append(FormatNumber(IIf(Val(dr("Latefee")) <= 0, 0, Val(dr("Latefee"))), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter)
                        If UCase(dr("WhetherTdsDepositedbyBookEntry").Trim) = "Y" Then
                            sbChallanDetails.Append(AddDelimiter & Environment.NewLine)
                        Else
                            sbChallanDetails.Append(dr("Minorhead") & AddDelimiter & Environment.NewLine)
                        End If
                    End If
                End If

                ' The record is written before the form's deductee routine runs, so it sits in the
                ' file ahead of anything that routine writes to sw_txt.
                sw_txt.Write(sbChallanDetails)

                Dim TotalND As Integer
                Dim strtdmndigit As Double = MdlMain.dlTotalNoChallan
                TotalND = strtdmndigit

                ' Only 26Q, 27Q and 27EQ get a deductee routine. Any other form name still gets
                ' its CD records, with no deductee call.
                If FormName = "26Q" Then
                    sbChallanDetails.Append(setDeducteeInfo(dr("SerialNo"), "1", iLineCount, snochallan & AddDelimiter, blnDepositError, isNilChallan))
                ElseIf FormName = "27Q" Then
                    sbChallanDetails.Append(setDeducteeInfo27Q(dr("SerialNo"), "1", iLineCount, snochallan & AddDelimiter, blnDepositError, isNilChallan))
                ElseIf FormName = "27EQ" Then
                    sbChallanDetails.Append(setDeducteeInfo27EQ(dr("SerialNo"), "1", iLineCount, snochallan & AddDelimiter, blnDepositError, isNilChallan))
                End If

                ' Clearing here means the deductee routine's returned text never reaches the
                ' function result.
                sbChallanDetails.Clear()
                iLineCount = iLineCount
                ' The first deposit error shows the message and returns Nothing. Challans already
                ' processed stay in sw_txt.
                If blnDepositError Then
                    MsgBox("You haven't deposit Amount inspite of deduction (Rate greater than zero)")
                    Exit Function
                End If
            Next

' Both the 24Q jump and the end of the counted loop arrive here.
ExitFn:
            ' At this point the builder is empty after any processed challan, so the value
            ' returned is an empty string.
            CreateChallanDetails = sbChallanDetails.ToString
        Catch ex As Exception
            ' On any exception, the error is logged with the form's name and the method name, its
            ' message is shown, and the function returns Nothing.
            FinishWaiting()
            CreateLog(ex, Me.Name, "CreateChallanDetails")
            MsgBox(ex.Message.ToString)
        End Try
    End Function
End Class
