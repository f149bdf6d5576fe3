' Loads a comma-separated deductee file into a DataTable and looks up challan serial numbers in a
' spreadsheet. CSVToDataTable builds a new table with a fixed schema keyed on SerialNo and counts
' the file's lines. It then turns each line into a row, using one of two field layouts chosen by
' AccYear, shows progress through StartWaiting and logs the row count and any error through
' CreateLog. CSVToDataTable_old maps only the older layout and appends to the shared
' DT_DeducteeDetails table instead of a new one. GetChallanSrNo scans the workbook's "Challan
' Details" sheet in a column chosen by FormName and returns the first-column text of the first
' matching row.
Imports System.IO
Imports DevExpress.Spreadsheet
Imports unvell.ReoGrid.CellTypes
Imports System.Data.OleDb
Imports System.Math


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every line, including the first, is treated as data. When a line fails, the handler logs the
    ''' error and returns the table holding the rows added before that line.
    ''' </summary>
    Private Function CSVToDataTable(ByVal path As String) As DataTable
        Dim DT As DataTable
        Try
            DT = Nothing
            ' Column types drive conversion on assignment: a string put into an Integer or Decimal
            ' column is converted by the row, and text that cannot convert throws. The loop never
            ' fills some columns, such as QuarterDate, LstPartyEmpPANRefNo and the address and
            ' contact fields, so they stay DBNull.
            DT = New DataTable
            DT.Columns.Add("SerialNo", GetType(Integer))
            DT.Columns.Add("QuarterDate", GetType(String))
            DT.Columns.Add("section", GetType(String))
            DT.Columns.Add("SectionCode", GetType(String))
            DT.Columns.Add("SectionNewITAct", GetType(String))
            DT.Columns.Add("CodeNewITAct", GetType(String))
            DT.Columns.Add("Paidbybookentry", GetType(String))
            DT.Columns.Add("PAN", GetType(String))
            DT.Columns.Add("Status", GetType(String))
            DT.Columns.Add("DeducteeCode", GetType(String))
            DT.Columns.Add("PermanentAccountNumber", GetType(String))
            DT.Columns.Add("PanRefNo", GetType(String))
            DT.Columns.Add("LstPartyEmpPANRefNo", GetType(String))
            DT.Columns.Add("NameOfDeductee", GetType(String))
            DT.Columns.Add("DeducteeName", GetType(String))
            DT.Columns.Add("AmountofPaymentCredit", GetType(Decimal))
            DT.Columns.Add("AmountofPayment", GetType(Decimal))
            DT.Columns.Add("TotalValueofPurchases", GetType(Decimal))
            DT.Columns.Add("DateOnWhichAmountPaid", GetType(String))
            DT.Columns.Add("DateofPayment", GetType(String))
            DT.Columns.Add("SecRate", GetType(String))
            DT.Columns.Add("paidByCashCheque", GetType(String))
            DT.Columns.Add("RateAtWhichTaxDeducted", GetType(String))
            DT.Columns.Add("Rate", GetType(Decimal))
            DT.Columns.Add("GrossingUpIndicator", GetType(String))
            DT.Columns.Add("TDS", GetType(Decimal))
            DT.Columns.Add("Surcharge", GetType(Decimal))
            DT.Columns.Add("EducationCess", GetType(Decimal))
            DT.Columns.Add("Interest", GetType(Decimal))
            DT.Columns.Add("Others", GetType(Decimal))
            DT.Columns.Add("TotalAmountOfTaxDeducted", GetType(Decimal))
            DT.Columns.Add("TDSDeducted", GetType(Decimal))
            DT.Columns.Add("SurchargeDeducted", GetType(Decimal))
            DT.Columns.Add("CessDeducted", GetType(Decimal))
            DT.Columns.Add("BSRCode", GetType(String))
            DT.Columns.Add("DateOnWhicheTaxDeducted", GetType(String))
            DT.Columns.Add("DateofDeduction", GetType(String))
            DT.Columns.Add("DateofDepositOfTax", GetType(String))
            DT.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            DT.Columns.Add("BankBranchCode", GetType(String))
            DT.Columns.Add("ChallanNoGivenByBank", GetType(String))
            DT.Columns.Add("ChallanSerialNo", GetType(Decimal))
            DT.Columns.Add("ReasonForNonDeduction", GetType(String))
            DT.Columns.Add("Reason", GetType(String))
            DT.Columns.Add("NonLowerDeduction", GetType(String))
            DT.Columns.Add("TotalTDS", GetType(Decimal))
            DT.Columns.Add("SrNo", GetType(String))
            DT.Columns.Add("AmountCash_Withdrawal", GetType(Decimal))
            DT.Columns.Add("AmountCash_Withdrawal_20Lac", GetType(Decimal))
            DT.Columns.Add("AmountCash_Withdrawal_1Crore", GetType(Decimal))
            DT.Columns.Add("CertificateNo", GetType(String))
            DT.Columns.Add("TmpDeletedChallanNo", GetType(String))
            DT.Columns.Add("TDSCODE", GetType(String))
            DT.Columns.Add("Remittancecode", GetType(String))
            DT.Columns.Add("AckNoForm15CA", GetType(String))
            DT.Columns.Add("CountryCode", GetType(String))
            DT.Columns.Add("FlatNo", GetType(String))
            DT.Columns.Add("NameOfPremises", GetType(String))
            DT.Columns.Add("RoadStreetLane", GetType(String))
            DT.Columns.Add("AreaLocality", GetType(String))
            DT.Columns.Add("TownDistrictCity", GetType(String))
            DT.Columns.Add("State", GetType(String))
            DT.Columns.Add("pin", GetType(Integer))
            DT.Columns.Add("EmailId", GetType(String))
            DT.Columns.Add("ContactNo", GetType(String))
            DT.Columns.Add("TIN_UID", GetType(String))
            DT.Columns.Add("whetherTDSDeducted", GetType(String))
            DT.Columns.Add("ChallanNumberforFG", GetType(String))
            DT.Columns.Add("DateofPaymentforFG", GetType(String))
            DT.Columns.Add("CollecteeNonResident", GetType(String))
            DT.Columns.Add("Permanent_Establishment_India", GetType(String))
            DT.Columns.Add("Address", GetType(String))
            DT.Columns.Add("TAXATION_115BAC", GetType(String))

            ' SerialNo must be non-null and unique within the file. Because BeginLoadData suspends
            ' constraints, a repeated value is only reported when EndLoadData runs.
            DT.PrimaryKey = New DataColumn() {DT.Columns("SerialNo")}
        Catch ex1 As Exception
            Exit Try
        End Try

        ' RowNumber counts the rows processed so far and also drives the progress test.
        Dim RowNumber As Integer = 0
        Dim totalLines As Integer = 0
        Try
            ' This first pass only counts lines so that progress messages can show the total. The
            ' file is then opened and read a second time by File.ReadLines below.
            Using reader As New System.IO.StreamReader(path)
                While Not reader.ReadLine() Is Nothing
                    totalLines += 1
                End While
            End Using

            ' BeginLoadData turns off notifications, index maintenance and constraints while rows
            ' are added. EndLoadData turns them back on.
            DT.BeginLoadData()
            ' This gives about twenty progress updates per file. With 1000 lines, batchSize is 50
            ' and messages appear at rows 0, 50, …, 950. With 7 lines, 7 \ 20 is 0, which Max
            ' raises to 1, so every row reports and Mod never divides by zero.
            Dim batchSize As Integer = Max(1, totalLines \ 20)

            For Each line As String In File.ReadLines(path)
                If RowNumber Mod batchSize = 0 Then
                    StartWaiting("Generating Data file - Total Deductee Row Is:" & totalLines & " Current Row Is:" & RowNumber)
                End If
                ' Fields are split on every comma, with no quote handling, so a value containing a
                ' comma moves all later fields. A blank line, or one shorter than the fixed
                ' indexes read below, throws before Rows.Add and ends the load.
                Dim LineValues As String() = line.Split(CChar(","))

                Dim dr As DataRow = DT.NewRow()
                ' Val reads leading digits, so "2026-27" gives 2026. A year of 2026 or later
                ' selects the wider layout, which puts SrNo at index 3 and the two new-act fields
                ' at 4 and 5. This moves every later field two places right of the older layout;
                ' for example, DeducteeCode is read from index 6 here but from 4 below.
                If Val(AccYear) >= 2026 Then
                    dr.Item("SerialNo") = LineValues(0)
                    dr.Item("section") = LineValues(1)
                    dr.Item("SectionCode") = LineValues(2)
                    If CDbl(AccYear) >= 2026 Then

                        dr.Item("SectionNewITAct") = LineValues(4)
                        dr.Item("CodeNewITAct") = LineValues(5)
                    End If
                    dr.Item("SrNo") = LineValues(3)
                    dr.Item("DeducteeCode") = LineValues(6)
                    dr.Item("Status") = LineValues(7)
                    dr.Item("PAN") = LineValues(8)
                    dr.Item("PermanentAccountNumber") = LineValues(9)
                    dr.Item("PanRefNo") = LineValues(10)
                    dr.Item("NameOfDeductee") = LineValues(11)
                    dr.Item("DeducteeName") = LineValues(12)
                    Dim amt As Double
                    ' Each amount is parsed with Double.TryParse under the current culture, and
                    ' blank or unparseable text gives 0. The Double is then converted to the
                    ' Decimal column on assignment. One amt variable is reused for every parse.
                    dr.Item("AmountofPayment") = If(Double.TryParse(LineValues(13), amt), amt, 0)
                    dr.Item("AmountofPaymentCredit") = If(Double.TryParse(LineValues(14), amt), amt, 0)
                    dr.Item("DateofPayment") = LineValues(15)
                    dr.Item("DateOnWhichAmountPaid") = LineValues(16)
                    dr.Item("paidByCashCheque") = LineValues(17)
                    dr.Item("Paidbybookentry") = LineValues(18)
                    dr.Item("Rate") = If(Double.TryParse(LineValues(19), amt), amt, 0)
                    dr.Item("RateAtWhichTaxDeducted") = If(Double.TryParse(LineValues(20), amt), amt, 0)
                    dr.Item("GrossingUpIndicator") = LineValues(21)
                    dr.Item("TDS") = If(Double.TryParse(LineValues(22), amt), amt, 0)
                    dr.Item("Surcharge") = If(Double.TryParse(LineValues(23), amt), amt, 0)
                    dr.Item("EducationCess") = If(Double.TryParse(LineValues(24), amt), amt, 0)
                    dr.Item("TotalAmountOfTaxDeducted") = If(Double.TryParse(LineValues(25), amt), amt, 0)
                    dr.Item("TDSDeducted") = If(Double.TryParse(LineValues(26), amt), amt, 0)
                    dr.Item("SurchargeDeducted") = If(Double.TryParse(LineValues(27), amt), amt, 0)
                    dr.Item("CessDeducted") = If(Double.TryParse(LineValues(28), amt), amt, 0)
                    ' DateofDeduction is set only when field 29 is non-blank, so otherwise it
                    ' stays DBNull.
                    If LineValues(29).Trim() <> "" Then
                        dr.Item("DateofDeduction") = LineValues(29)
                        dr.Item("DateOnWhicheTaxDeducted") = LineValues(30)
                        dr.Item("DateofDepositOfTax") = LineValues(31)
                    Else
                        dr.Item("DateOnWhicheTaxDeducted") = ""
                        dr.Item("DateofDepositOfTax") = ""
                    End If
                    ' These run after the branch, so both columns always end up holding the raw
                    ' fields 30 and 31. Only DateofDeduction depends on the blank test.
                    dr.Item("DateOnWhicheTaxDeducted") = LineValues(30)
                    dr.Item("DateofDepositOfTax") = LineValues(31)
                    dr.Item("TotalTaxDeposited") = If(Double.TryParse(LineValues(32), amt), amt, 0)

                    dr.Item("BankBranchCode") = LineValues(33)
                    dr.Item("BSRCode") = LineValues(34)
                    dr.Item("ChallanNoGivenByBank") = LineValues(35)
                    dr.Item("ChallanSerialNo") = If(Double.TryParse(LineValues(36), amt), amt, 0)
                    ' Trailing fields are optional. More than 40 fields fills the reason and
                    ' certificate columns, and 44 or more also fills the three cash-withdrawal
                    ' amounts. For example, a 42-field line sets CertificateNo from index 40 and
                    ' zeroes the amounts.
                    If LineValues.Length > 40 Then
                        dr.Item("ReasonForNonDeduction") = LineValues(37)
                        dr.Item("Reason") = LineValues(38)
                        dr.Item("NonLowerDeduction") = LineValues(39)


                        ' CertificateNo needs more than one non-space character, so a blank or
                        ' single-letter value is stored as empty.
                        If LineValues(40).Trim().Length > 1 Then

                            dr.Item("CertificateNo") = LineValues(40)
                        ElseIf LineValues(40).Trim().Length > 1 Then

                            dr.Item("CertificateNo") = LineValues(40)
                        Else
                            dr.Item("CertificateNo") = ""
                        End If
                        If LineValues.Length > 43 Then
                            dr.Item("AmountCash_Withdrawal") = If(Double.TryParse(LineValues(41), amt), amt, 0)
                            dr.Item("AmountCash_Withdrawal_20Lac") = If(Double.TryParse(LineValues(42), amt), amt, 0)
                            dr.Item("AmountCash_Withdrawal_1Crore") = If(Double.TryParse(LineValues(43), amt), amt, 0)
                        Else
                            dr.Item("AmountCash_Withdrawal") = 0
                            dr.Item("AmountCash_Withdrawal_20Lac") = 0
                            dr.Item("AmountCash_Withdrawal_1Crore") = 0
                        End If
                    Else
                        dr.Item("ReasonForNonDeduction") = ""
                        dr.Item("Reason") = ""
                        dr.Item("NonLowerDeduction") = ""
                        dr.Item("CertificateNo") = ""
                        dr.Item("AmountCash_Withdrawal") = 0
                        dr.Item("AmountCash_Withdrawal_20Lac") = 0
                        dr.Item("AmountCash_Withdrawal_1Crore") = 0
                    End If

                Else
                    ' In the older layout several columns share one field. SerialNo and SrNo both
                    ' come from index 0, section and SectionCode from 1, DeducteeCode and Status
                    ' from 4, and so on. Indexes 2, 3, 5, 7, 10, 28 and 29 are not read here.
                    dr.Item("SerialNo") = LineValues(0)
                    dr.Item("section") = LineValues(1)
                    dr.Item("SectionCode") = LineValues(1)
                    dr.Item("SrNo") = LineValues(0)
                    dr.Item("DeducteeCode") = LineValues(4)
                    dr.Item("Status") = LineValues(4)
                    dr.Item("PAN") = LineValues(6)
                    dr.Item("PermanentAccountNumber") = LineValues(6)
                    dr.Item("PanRefNo") = LineValues(8)
                    dr.Item("NameOfDeductee") = LineValues(9)
                    dr.Item("DeducteeName") = LineValues(9)
                    Dim amt As Double
                    dr.Item("AmountofPayment") = If(Double.TryParse(LineValues(11), amt), amt, 0)
                    dr.Item("AmountofPaymentCredit") = If(Double.TryParse(LineValues(12), amt), amt, 0)
                    dr.Item("DateofPayment") = LineValues(13)
                    dr.Item("DateOnWhichAmountPaid") = LineValues(14)
                    dr.Item("paidByCashCheque") = LineValues(15)
                    dr.Item("Paidbybookentry") = LineValues(16)
                    dr.Item("Rate") = If(Double.TryParse(LineValues(17), amt), amt, 0)
                    dr.Item("RateAtWhichTaxDeducted") = If(Double.TryParse(LineValues(18), amt), amt, 0)
                    dr.Item("GrossingUpIndicator") = LineValues(19)
                    dr.Item("TDS") = If(Double.TryParse(LineValues(20), amt), amt, 0)
                    dr.Item("Surcharge") = If(Double.TryParse(LineValues(21), amt), amt, 0)
                    dr.Item("EducationCess") = If(Double.TryParse(LineValues(22), amt), amt, 0)
                    dr.Item("TotalAmountOfTaxDeducted") = If(Double.TryParse(LineValues(23), amt), amt, 0)
                    dr.Item("TDSDeducted") = If(Double.TryParse(LineValues(24), amt), amt, 0)
                    dr.Item("SurchargeDeducted") = If(Double.TryParse(LineValues(25), amt), amt, 0)
                    dr.Item("CessDeducted") = If(Double.TryParse(LineValues(26), amt), amt, 0)
                    ' All three date columns are taken from the single field at index 27.
                    If LineValues(27).Trim() <> "" Then
                        dr.Item("DateofDeduction") = LineValues(27)
                        dr.Item("DateOnWhicheTaxDeducted") = LineValues(27)
                        dr.Item("DateofDepositOfTax") = LineValues(27)
                    Else
                        dr.Item("DateOnWhicheTaxDeducted") = ""
                        dr.Item("DateofDepositOfTax") = ""
                    End If
                    dr.Item("DateOnWhicheTaxDeducted") = LineValues(27)
                    dr.Item("DateofDepositOfTax") = LineValues(27)

                    ' Indexes 28 and 29 are skipped, so TotalTaxDeposited comes from index 30.
                    dr.Item("TotalTaxDeposited") = If(Double.TryParse(LineValues(30), amt), amt, 0)
                    dr.Item("BankBranchCode") = LineValues(31)
                    dr.Item("BSRCode") = LineValues(32)
                    dr.Item("ChallanNoGivenByBank") = LineValues(33)
                    dr.Item("ChallanSerialNo") = If(Double.TryParse(LineValues(34), amt), amt, 0)
                    ' Lines with 38 or fewer fields get empty reason and certificate values and
                    ' zero cash-withdrawal amounts.
                    If LineValues.Length > 38 Then
                        dr.Item("ReasonForNonDeduction") = LineValues(35)
                        dr.Item("Reason") = LineValues(36)
                        dr.Item("NonLowerDeduction") = LineValues(36)
                        ' The certificate is taken from index 37 first and from 38 as a fallback,
                        ' each needing more than one character. For example, fields "" and "C1"
                        ' give "C1", while "A" and "" give empty.
                        If LineValues(37).Trim().Length > 1 Then

                            dr.Item("CertificateNo") = LineValues(37)
                        ElseIf LineValues(38).Trim().Length > 1 Then

                            dr.Item("CertificateNo") = LineValues(38)
                        Else
                            dr.Item("CertificateNo") = ""
                        End If
                        ' All three amounts are read only when the line has at least 42 fields,
                        ' which reaches index 41. Otherwise all three are zero.
                        If LineValues.Length > 41 Then
                            dr.Item("AmountCash_Withdrawal") = If(Double.TryParse(LineValues(39), amt), amt, 0)
                            dr.Item("AmountCash_Withdrawal_20Lac") = If(Double.TryParse(LineValues(40), amt), amt, 0)
                            dr.Item("AmountCash_Withdrawal_1Crore") = If(Double.TryParse(LineValues(41), amt), amt, 0)
                        Else

                            dr.Item("AmountCash_Withdrawal") = 0
                            dr.Item("AmountCash_Withdrawal_20Lac") = 0
                            dr.Item("AmountCash_Withdrawal_1Crore") = 0
                        End If
                    Else
                        dr.Item("ReasonForNonDeduction") = ""
                        dr.Item("Reason") = ""
                        dr.Item("NonLowerDeduction") = ""
                        dr.Item("CertificateNo") = ""
                        dr.Item("AmountCash_Withdrawal") = 0
                        dr.Item("AmountCash_Withdrawal_20Lac") = 0
                        dr.Item("AmountCash_Withdrawal_1Crore") = 0
                    End If
                End If
                ' The row is added only after all of its fields are set, so a failure midway
                ' through a line leaves that line out of the table.
                RowNumber += 1
                DT.Rows.Add(dr)
            Next
            ' Constraints and indexes are restored here, and a duplicate SerialNo raises
            ' ConstraintException at this point.
            DT.EndLoadData()
            ' Logs the number of rows loaded, whether or not it is zero.
            CreateLog("Step 1", "CSVToDataTable", "DT.Count-" & DT.Rows.Count)
            If DT.Rows.Count > 0 Then
                DT.EndLoadData()
                ' AcceptChanges marks every loaded row as Unchanged, so later change tracking does
                ' not treat them as Added.
                DT.AcceptChanges()
            End If

            Return DT
        Catch ex As Exception
            ' On failure, the rows already added are kept and accepted as long as there is more
            ' than one, and the same table is returned.
            If DT IsNot Nothing AndAlso DT.Rows.Count > 1 Then
                DT.EndLoadData()
                DT.AcceptChanges()
            End If
            CreateLog(ex, Me.Name, "CSVToDataTable")
            Return DT
        End Try
    End Function
    ''' <summary>
    ''' Appends rows to the shared DT_DeducteeDetails table, whose schema must already contain every
    ''' column assigned here. Rows from repeated calls build up in that table.
    ''' </summary>
    Private Function CSVToDataTable_old(ByVal path As String) As DataTable
        Dim sr As StreamReader = Nothing

        Try
            ' The whole file is read into memory only to count its lines for the progress text.
            ' The StreamReader below then reads it again.
            Dim totalLines As Double = IO.File.ReadAllLines(path).Length
            sr = New StreamReader(path)
            ' Loop through each line in the file

            Dim Row3 As Integer = 0

            ' StartWaiting is called for every line here, not in batches.
            While Not sr.EndOfStream


                StartWaiting("Generating Data file - Total Deductee Row Is:" & totalLines & " Current Row Is:" & Row3)
                ' A limit of -1 returns all substrings. The compare mode makes no difference for a
                ' comma delimiter.
                Dim LineValues As String() = Split(sr.ReadLine, ",", -1, CompareMethod.Text)
                Dim dr As DataRow = DT_DeducteeDetails.NewRow()
                dr.Item("SerialNo") = LineValues(0).ToString
                dr.Item("section") = LineValues(1).ToString
                dr.Item("SectionCode") = LineValues(1).ToString
                dr.Item("SrNo") = LineValues(0).ToString
                dr.Item("DeducteeCode") = LineValues(4).ToString
                dr.Item("Status") = LineValues(4).ToString
                dr.Item("PAN") = LineValues(6).ToString
                dr.Item("PermanentAccountNumber") = LineValues(6).ToString
                dr.Item("PanRefNo") = LineValues(8).ToString
                dr.Item("NameOfDeductee") = LineValues(9).ToString
                dr.Item("DeducteeName") = LineValues(9).ToString
                ' Val reads leading numeric characters using a period as the decimal separator,
                ' whatever the culture. For example, "12.5abc" gives 12.5 and "abc" gives 0.
                dr.Item("AmountofPayment") = Val(LineValues(11).ToString)
                dr.Item("AmountofPaymentCredit") = Val(LineValues(12).ToString)
                dr.Item("DateofPayment") = LineValues(13).ToString
                dr.Item("DateOnWhichAmountPaid") = LineValues(14).ToString
                dr.Item("paidByCashCheque") = LineValues(15).ToString
                dr.Item("Paidbybookentry") = LineValues(16).ToString
                dr.Item("Rate") = Val(LineValues(17).ToString)
                dr.Item("RateAtWhichTaxDeducted") = Val(LineValues(18).ToString)
                dr.Item("GrossingUpIndicator") = LineValues(19).ToString
                dr.Item("TDS") = Val(LineValues(20).ToString)
                dr.Item("Surcharge") = Val(LineValues(21).ToString)
                dr.Item("EducationCess") = Val(LineValues(22).ToString)
                dr.Item("TotalAmountOfTaxDeducted") = Val(LineValues(23).ToString)
                dr.Item("TDSDeducted") = Val(LineValues(24).ToString)
                dr.Item("SurchargeDeducted") = Val(LineValues(25).ToString)
                dr.Item("CessDeducted") = Val(LineValues(26).ToString)


                ' Uses the same date rule as the older layout above: all three date columns come
                ' from index 27, and DateofDeduction stays DBNull when that field is blank.
                If LineValues(27).ToString.Trim() <> "" Then
                    dr.Item("DateofDeduction") = LineValues(27).ToString
                    dr.Item("DateOnWhicheTaxDeducted") = LineValues(27).ToString
                    dr.Item("DateofDepositOfTax") = LineValues(27).ToString
                Else
                    dr.Item("DateOnWhicheTaxDeducted") = ""
                    dr.Item("DateofDepositOfTax") = ""
                End If
                dr.Item("DateOnWhicheTaxDeducted") = LineValues(27).ToString
                dr.Item("DateofDepositOfTax") = LineValues(27).ToString
                dr.Item("TotalTaxDeposited") = Val(LineValues(30).ToString)

                dr.Item("BankBranchCode") = LineValues(31).ToString
                dr.Item("BSRCode") = LineValues(32).ToString
                dr.Item("ChallanNoGivenByBank") = LineValues(33).ToString
                ' Appending "" hands Val a string for the conversion.
                dr.Item("ChallanSerialNo") = Val(LineValues(34).ToString & "")
                If LineValues.Length > 35 AndAlso LineValues(35).ToString <> "" Then
                    LineValues(35).ToString()
                End If
                If LineValues.Length > 37 AndAlso LineValues(37).ToString <> "" Then
                    LineValues(37).ToString()
                End If
                If LineValues.Length > 38 AndAlso LineValues(38).ToString <> "" Then
                    LineValues(38).ToString()
                End If
                ' More than 38 fields fills the reason and certificate columns, and 42 or more
                ' also fills the cash-withdrawal amounts. Otherwise these get empty strings and
                ' zeros.
                If LineValues.Length > 38 Then
                    dr.Item("ReasonForNonDeduction") = LineValues(35).ToString
                    dr.Item("Reason") = LineValues(36).ToString
                    dr.Item("NonLowerDeduction") = LineValues(36).ToString
                    If LineValues(37).ToString.Trim().Length > 1 Then

                        dr.Item("CertificateNo") = LineValues(37).ToString
                    ElseIf LineValues(38).ToString().Trim().Length > 1 Then

                        dr.Item("CertificateNo") = LineValues(38).ToString
                    Else
                        dr.Item("CertificateNo") = ""
                    End If
                    If LineValues.Length > 41 Then
                        dr.Item("AmountCash_Withdrawal") = Val(LineValues(39).ToString)
                        dr.Item("AmountCash_Withdrawal_20Lac") = Val(LineValues(40).ToString)
                        dr.Item("AmountCash_Withdrawal_1Crore") = Val(LineValues(41).ToString)
                    Else
                        dr.Item("AmountCash_Withdrawal") = 0
                        dr.Item("AmountCash_Withdrawal_20Lac") = 0
                        dr.Item("AmountCash_Withdrawal_1Crore") = 0
                    End If
                Else
                    dr.Item("ReasonForNonDeduction") = ""
                    dr.Item("Reason") = ""
                    dr.Item("NonLowerDeduction") = ""
                    dr.Item("CertificateNo") = ""
                    dr.Item("AmountCash_Withdrawal") = 0
                    dr.Item("AmountCash_Withdrawal_20Lac") = 0
                    dr.Item("AmountCash_Withdrawal_1Crore") = 0
                End If
                Row3 += 1
                ' Rows go into the shared table, so they are visible to other members as soon as
                ' they are added.
                DT_DeducteeDetails.Rows.Add(dr)
            End While
            CreateLog("Step 1", "CSVToDataTable", "DT_DeducteeDetails.Count-" & DT_DeducteeDetails.Rows.Count)
            ' Rows are accepted only when there are at least two, so a single loaded row keeps its
            ' Added state.
            If DT_DeducteeDetails.Rows.Count > 1 Then
                DT_DeducteeDetails.AcceptChanges()

            End If
            Return DT_DeducteeDetails
        Catch ex As Exception
            CreateLog(ex, Me.Name, "CSVToDataTable")
            If DT_DeducteeDetails.Rows.Count > 1 Then
                DT_DeducteeDetails.AcceptChanges()

            End If
            Return DT_DeducteeDetails
        Finally
            ' The reader is closed on both the success path and the failure path.
            If sr IsNot Nothing Then sr.Close()
        End Try


    End Function
    ''' <summary>
    ''' Returns the text in column 0 of the first Challan Details row whose challan-number cell
    ''' equals BankChallanNo. It returns an empty string when no row matches or when reading the
    ''' sheet fails.
    ''' </summary>
    Private Function GetChallanSrNo(ByVal BankChallanNo As Double) As String
        Dim k As Integer
        Dim SerialNum As String

        SerialNum = ""
        Try
            ' This assigns the class-level sheetChallan field, so other members that use it see
            ' this sheet afterwards.
            sheetChallan = workbook.Worksheets.Item("Challan Details")
            Dim Rangeq As DevExpress.Spreadsheet.Range = sheetChallan.GetDataRange()
            ' BottomRowIndex is zero-based. A data range ending at row index 9 gives rowCount3 =
            ' 10, and the loop then runs k from 2 to 10.
            Dim rowCount3 As Integer = Rangeq.BottomRowIndex + 1

            ' FormName selects the column that is searched: zero-based column 12 for "24Q" and
            ' column 13 for every other form.
            If FormName = "24Q" Then
                ' Row indexes 0 and 1 are skipped, and the search starts on the third row.
                For k = 2 To rowCount3
                    ' Val turns the cell text into a number, which is compared exactly with the
                    ' Double. The cell text "12345" matches 12345, and text that does not start
                    ' with a digit reads as 0.
                    If Val(sheetChallan.Cells(k, 12).Value.ToString) = BankChallanNo Then
                        SerialNum = sheetChallan.Cells(k, 0).Value.ToString
                        Exit For
                    End If
                Next
            Else
                For k = 2 To rowCount3
                    If Val(sheetChallan.Cells(k, 13).Value.ToString) = BankChallanNo Then
                        SerialNum = sheetChallan.Cells(k, 0).Value.ToString
                        Exit For
                    End If
                Next
            End If
            ' SerialNum keeps its initial empty value when no row matches.
            Return SerialNum
        Catch ex As Exception
            ' Any failure while reading the sheet is logged with the form's name, and an empty
            ' string is returned.
            CreateLog(ex, Me.Name, "GetChallanSrNo")
            Return SerialNum
        End Try

    End Function
End Class
