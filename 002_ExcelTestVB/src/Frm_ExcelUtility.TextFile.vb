Imports System.IO
Imports System.Text
Imports System.Globalization

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "Text file generation"

    ' Deductee rows grouped by challan serial for the current text file run. Built on first use
    ' and dropped at the start of every GetTextdata run.
    Private dctTextDeductee As Dictionary(Of Double, List(Of DataRow))
    ' Rows with no challan serial and no tax (nil rows). They go under the last challan, or under
    ' the nil challan when the statement has no challan at all.
    Private lstTextNilDeductee As List(Of DataRow)
    ' True when some row carries a deduction (rate, or TDS for 24Q) but no challan serial.
    Private bTextDeductionWithoutChallan As Boolean
    ' Highest challan serial found on the deductee rows (24Q puts the nil rows there).
    Private dTextLastDeducteeChallan As Double
    ' 27Q and 27EQ rows read from the sheet: SerialNo, RowNo (sheet row) and the amounts.
    Private dtTextDeductee As DataTable

    ''' <summary>
    ''' Writes the whole return text file to savewhere through sw_txt: file header, batch header,
    ''' the challan records each followed by its deductee records (or the nil challan with its nil
    ''' deductees when there is no challan), then for 24Q Q4 the salary records and, from 2021, the
    ''' section 194P records. iLineCount numbers every line. Returns an empty string; the text is
    ''' in the file.
    ''' </summary>
    Public Function GetTextdata() As String
        Dim strChallan As String
        Try
            CreateLog("Step A", "GetTextdata - start", "GetTextdata")
            StartWaiting("Please wait ...Generating file")

            SetTextDeducteeSheet()
            dctTextDeductee = Nothing
            lstTextNilDeductee = Nothing
            dtTextDeductee = Nothing

            If DT_ChallanDetails Is Nothing Then
                CreateChallanDetails_table()
            End If
            If DT_DeducteeDetails Is Nothing Then
                CreateDeducteeDetails_table()
            End If
            If FormName = "24Q" And nQuarter = "Q4" And DT_SalaryDetails Is Nothing Then
                If Val(AccYear) >= 2018 Then
                    CreateSalaryDetails2018_table()
                Else
                    CreateSalaryDetails_table()
                End If
            End If

            ' With no challan row the deductees go under one nil challan.
            isNilChallan = (DT_ChallanDetails.Rows.Count = 0)

            sw_txt = New StreamWriter(savewhere, False)

            sw_txt.Write(CreateFileheader())
            CreateLog("Step B", "GetTextdata - File header", "GetTextdata")
            sw_txt.Write(CreateBatchHeader())
            CreateLog("Step C", "GetTextdata - Batch header", "GetTextdata")

            If isNilChallan = False Then
                ' Writes CD lines and, through setDeducteeInfo*, the DD lines. It returns Nothing
                ' when it stopped on an error.
                strChallan = CreateChallanDetails()
                If strChallan Is Nothing Then
                    CreateLog("Step D", "GetTextdata - Challan details stopped", "GetTextdata")
                    Return ""
                End If
            Else
                EnsureTextDeducteeIndex()
                iLineCount = iLineCount + 1
                If FormName = "24Q" Then
                    ' setTotalChallan writes 24Q nil lines from aNilChallan; an empty array
                    ' leaves them to setDeducteeInfo24Q, and iNilChallan is the count in the CD.
                    ReDim aNilChallan(-1)
                    iNilChallan = lstTextNilDeductee.Count
                    setNilChallanEntry(iLineCount, 1, "1", savewhere)
                    Dim bDupChallan As Boolean = False
                    setDeducteeInfo24Q(0, "1", iLineCount, "1" & AddDelimiter(), bDupChallan, True, "")
                Else
                    ' The nil deductee lines come from setNILDeducteeInfo_New/27Q/27EQ inside.
                    setNilChallanEntry(iLineCount, 1, "1", savewhere)
                End If
            End If
            CreateLog("Step D", "GetTextdata - Challan details", "GetTextdata")

            If FormName = "24Q" And nQuarter = "Q4" Then
                ' The salary writers return Nothing when they stopped on an error (already shown).
                Dim strSalary As String = ""
                If DT_SalaryDetails.Rows.Count > 0 Then
                    If Val(AccYear) >= 2018 Then
                        strSalary = setSalaryDetailNew(iLineCount, "1", savewhere, Val(AccYear))
                        ' setSalaryDetailNew leaves the next free line number here.
                        iLineCount = salaryiLineCount
                    Else
                        strSalary = setSalaryDetail(iLineCount, "1", savewhere, Val(AccYear))
                        ' Here it holds the last line written.
                        iLineCount = salaryiLineCount + 1
                    End If
                    If strSalary Is Nothing Then
                        CreateLog("Step E", "GetTextdata - Salary details stopped", "GetTextdata")
                        Return ""
                    End If
                End If
                If Val(AccYear) >= 2021 Then
                    If Not DT_SalarySection194P Is Nothing Then
                        If DT_SalarySection194P.Rows.Count > 0 Then
                            setSalarySection194P(iLineCount, "1", savewhere, Val(AccYear))
                            iLineCount = salaryiLineCount + 1
                        End If
                    End If
                End If
                CreateLog("Step E", "GetTextdata - Salary details", "GetTextdata")
            End If

            CreateLog("Step F", "GetTextdata - end", "GetTextdata")
        Catch ex As Exception
            FinishWaiting()
            CreateLog(ex, Me.Name, "GetTextdata")
            MsgBox(ex.Message.ToString)
        Finally
            If Not sw_txt Is Nothing Then
                sw_txt.Close()
                sw_txt = Nothing
            End If
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Points sheet at the deductee (collectee) sheet of the form and sets NewSectionColno: 2 on
    ''' the "New ..." sheets used from AccYear 2026, else 0.
    ''' </summary>
    Private Sub SetTextDeducteeSheet()
        Dim strSheetName As String
        If FormName = "24Q" Then
            strSheetName = "Deductee Details"
            NewSectionColno = 0
        ElseIf FormName = "27EQ" Then
            If Val(AccYear) >= 2026 Then
                strSheetName = "New Collectee Details"
                NewSectionColno = 2
            Else
                strSheetName = "Collectee Details"
                NewSectionColno = 0
            End If
        Else
            If Val(AccYear) >= 2026 Then
                strSheetName = "New Deductee Details"
                NewSectionColno = 2
            Else
                strSheetName = "Deductee Details"
                NewSectionColno = 0
            End If
        End If
        sheet = Me.SpreadsheetControl1.Document.Worksheets(strSheetName)
    End Sub

#End Region

#Region "Deductee rows"

    ''' <summary>
    ''' The deductee rows of the form: DT_DeducteeDetails for 24Q and 26Q, the rows read from the
    ''' sheet for 27Q and 27EQ (no filled table carries their own columns).
    ''' </summary>
    Private Function GetTextDeducteeSource() As DataTable
        If FormName = "27Q" Or FormName = "27EQ" Then
            If dtTextDeductee Is Nothing Then
                dtTextDeductee = LoadTextDeducteeSheet()
            End If
            Return dtTextDeductee
        End If
        Return DT_DeducteeDetails
    End Function

    ''' <summary>
    ''' Reads the 27Q deductee or 27EQ collectee sheet from row 2 until a row whose section, PAN and
    ''' name cells are blank. Column positions follow the validators (NewSectionColno offset).
    ''' </summary>
    Private Function LoadTextDeducteeSheet() As DataTable
        Dim dtRows As New DataTable
        dtRows.Columns.Add("SerialNo", GetType(Integer))
        dtRows.Columns.Add("RowNo", GetType(Integer))
        dtRows.Columns.Add("ChallanSerialNo", GetType(Decimal))
        dtRows.Columns.Add("Rate", GetType(Decimal))
        dtRows.Columns.Add("TDS", GetType(Decimal))
        dtRows.Columns.Add("Surcharge", GetType(Decimal))
        dtRows.Columns.Add("EducationCess", GetType(Decimal))
        dtRows.Columns.Add("TotalAmountOfTaxDeducted", GetType(Decimal))
        dtRows.Columns.Add("TotalTaxDeposited", GetType(Decimal))

        Dim S As Integer = NewSectionColno
        ' 27EQ has "total value of purchase" at 5, so its later columns sit one place right.
        Dim iShift As Integer = 0
        If FormName = "27EQ" Then
            iShift = 1
        End If

        Dim iLastRow As Integer = sheet.GetDataRange.BottomRowIndex
        Dim iSerial As Integer = 0
        Dim drRow As DataRow
        For r As Integer = 2 To iLastRow
            If Trim(sheet.Cells(r, 0).DisplayText) = "" And Trim(sheet.Cells(r, 2 + S).DisplayText) = "" And Trim(sheet.Cells(r, 4 + S).DisplayText) = "" Then
                Exit For
            End If
            iSerial = iSerial + 1
            drRow = dtRows.NewRow
            drRow("SerialNo") = iSerial
            drRow("RowNo") = r
            drRow("Rate") = Val(sheet.Cells(r, 8 + iShift + S).DisplayText)
            drRow("TDS") = Val(sheet.Cells(r, 10 + iShift + S).DisplayText)
            drRow("Surcharge") = Val(sheet.Cells(r, 11 + iShift + S).DisplayText)
            drRow("EducationCess") = Val(sheet.Cells(r, 12 + iShift + S).DisplayText)
            drRow("TotalAmountOfTaxDeducted") = Val(sheet.Cells(r, 13 + iShift + S).DisplayText)
            drRow("TotalTaxDeposited") = Val(sheet.Cells(r, 15 + iShift + S).DisplayText)
            drRow("ChallanSerialNo") = Val(sheet.Cells(r, 18 + iShift + S).DisplayText)
            dtRows.Rows.Add(drRow)
        Next
        Return dtRows
    End Function

    ''' <summary>
    ''' Groups the deductee rows by challan serial, in SerialNo order, and collects the nil rows
    ''' (challan serial 0 and TDS 0). Runs once per GetTextdata run.
    ''' </summary>
    Private Sub EnsureTextDeducteeIndex()
        If Not dctTextDeductee Is Nothing Then
            Exit Sub
        End If
        dctTextDeductee = New Dictionary(Of Double, List(Of DataRow))
        lstTextNilDeductee = New List(Of DataRow)
        bTextDeductionWithoutChallan = False
        dTextLastDeducteeChallan = 0

        Dim dtSource As DataTable = GetTextDeducteeSource()
        If dtSource Is Nothing Then
            Exit Sub
        End If

        Dim dChallan As Double
        For Each drRow As DataRow In dtSource.Select("", "SerialNo ASC")
            dChallan = TextNumber(drRow("ChallanSerialNo"))
            If dChallan > dTextLastDeducteeChallan Then
                dTextLastDeducteeChallan = dChallan
            End If
            If dChallan = 0 Then
                If TextNumber(drRow("TDS")) = 0 Then
                    lstTextNilDeductee.Add(drRow)
                End If
                If FormName = "24Q" Then
                    If TextNumber(drRow("TDS")) > 0 Then
                        bTextDeductionWithoutChallan = True
                    End If
                ElseIf TextNumber(drRow("Rate")) > 0 Then
                    bTextDeductionWithoutChallan = True
                End If
            Else
                If dctTextDeductee.ContainsKey(dChallan) = False Then
                    dctTextDeductee.Add(dChallan, New List(Of DataRow))
                End If
                dctTextDeductee(dChallan).Add(drRow)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deductee rows of one challan serial, in sheet order.
    ''' </summary>
    Private Function GetTextDeducteeRows(ByVal dChallanSrNo As Double) As List(Of DataRow)
        EnsureTextDeducteeIndex()
        If dctTextDeductee.ContainsKey(dChallanSrNo) Then
            Return dctTextDeductee(dChallanSrNo)
        End If
        Return New List(Of DataRow)
    End Function

    ''' <summary>
    ''' True for the challan that also carries the nil rows, the same challan CreateChallanDetails
    ''' counts with GetTotalDeducteeWithNilRecord: from AccYear 2013, for 24Q the highest challan
    ''' serial on the deductee rows, for the other forms the last challan by position.
    ''' </summary>
    Private Function IsTextNilReceivingChallan(ByVal dChallanSrNo As Double, ByVal dChallanPosition As Double) As Boolean
        EnsureTextDeducteeIndex()
        If Val(AccYear) <= 2012 Then
            Return False
        End If
        If FormName = "24Q" Then
            Return dChallanSrNo = dTextLastDeducteeChallan
        End If
        Return dChallanPosition = Val(TotalNochallan())
    End Function

    ''' <summary>
    ''' Number of deductee records under a challan (rows whose challan serial is iChallanSrNo).
    ''' </summary>
    Private Function getNumberOfDeductee(ByVal iChallanSrNo As Double) As Double
        Try
            Return GetTextDeducteeRows(iChallanSrNo).Count
        Catch ex As Exception
            CreateLog(ex, Me.Name, "getNumberOfDeductee")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Number of deductee records under the last challan: its own rows plus the nil rows.
    ''' </summary>
    Private Function GetTotalDeducteeWithNilRecord(ByVal iChallanSrNo As Double) As Double
        Try
            EnsureTextDeducteeIndex()
            Return GetTextDeducteeRows(iChallanSrNo).Count + lstTextNilDeductee.Count
        Catch ex As Exception
            CreateLog(ex, Me.Name, "GetTotalDeducteeWithNilRecord")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sum of one deductee column (TDS, Surcharge, EducationCess, TotalAmountOfTaxDeducted,
    ''' TotalTaxDeposited) over the deductee records written under the challan, nil rows included
    ''' on the challan that carries them.
    ''' </summary>
    Private Function GetTotalAsPerDeductee(ByVal strField As String, ByVal iChallanSrNo As Double) As Double
        Dim dTotal As Double = 0
        Try
            For Each drRow As DataRow In GetTextDeducteeRows(iChallanSrNo)
                dTotal = dTotal + TextNumber(drRow(strField))
            Next
            If IsTextNilReceivingChallan(iChallanSrNo, iChallanSrNo) Then
                For Each drRow As DataRow In lstTextNilDeductee
                    dTotal = dTotal + TextNumber(drRow(strField))
                Next
            End If
        Catch ex As Exception
            CreateLog(ex, Me.Name, "GetTotalAsPerDeductee")
        End Try
        Return dTotal
    End Function

#End Region

#Region "Deductee writers"

    ''' <summary>
    ''' 26Q deductee (DD) records of one challan, written to sw_txt right after its CD line.
    ''' intChallanSrNo picks the rows by their challan serial, CD4 is the challan record number with
    ''' its delimiter, and the lines are numbered from iLineNo + 1. iLineCount is left on the next
    ''' free line. iDupChln turns True when a row has a deduction but no challan.
    ''' </summary>
    Private Function setDeducteeInfo(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal CD4 As String, ByRef iDupChln As Boolean, ByVal isNilChallan As Boolean) As String
        Return WriteTextDeductees(intChallanSrNo, BH3, iLineNo, CD4, iDupChln, isNilChallan, "", "setDeducteeInfo")
    End Function

    ''' <summary>
    ''' 24Q deductee (DD) records of one challan; as setDeducteeInfo. sDepositDate is the challan's
    ''' deposit date (ddMMyyyy), used by the layouts up to AccYear 2012.
    ''' </summary>
    Private Function setDeducteeInfo24Q(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal CD4 As String, ByRef iDupChln As Boolean, ByVal isNilChallan As Boolean, Optional ByVal sDepositDate As String = "") As String
        Return WriteTextDeductees(intChallanSrNo, BH3, iLineNo, CD4, iDupChln, isNilChallan, sDepositDate, "setDeducteeInfo24Q")
    End Function

    ''' <summary>
    ''' 27Q deductee (DD) records of one challan; as setDeducteeInfo, with the cells read from the
    ''' deductee sheet.
    ''' </summary>
    Private Function setDeducteeInfo27Q(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal CD4 As String, ByRef iDupChln As Boolean, ByVal isNilChallan As Boolean) As String
        Return WriteTextDeductees(intChallanSrNo, BH3, iLineNo, CD4, iDupChln, isNilChallan, "", "setDeducteeInfo27Q")
    End Function

    ''' <summary>
    ''' 27EQ collectee (DD) records of one challan; as setDeducteeInfo, with the cells read from the
    ''' collectee sheet.
    ''' </summary>
    Private Function setDeducteeInfo27EQ(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal CD4 As String, ByRef iDupChln As Boolean, ByVal isNilChallan As Boolean) As String
        Return WriteTextDeductees(intChallanSrNo, BH3, iLineNo, CD4, iDupChln, isNilChallan, "", "setDeducteeInfo27EQ")
    End Function

    ''' <summary>
    ''' Shared body of the setDeducteeInfo writers. The challan's own rows come first; the nil rows
    ''' follow on the challan that carries them, or are the only rows when isNilChallan is True.
    ''' The text goes to sw_txt here, so the empty string is returned.
    ''' </summary>
    Private Function WriteTextDeductees(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal CD4 As String, ByRef iDupChln As Boolean, ByVal isNilChallan As Boolean, ByVal sDepositDate As String, ByVal strCaller As String) As String
        Try
            EnsureTextDeducteeIndex()
            Dim lstRows As New List(Of DataRow)
            If isNilChallan Then
                lstRows.AddRange(lstTextNilDeductee)
            Else
                lstRows.AddRange(GetTextDeducteeRows(intChallanSrNo))
                If IsTextNilReceivingChallan(intChallanSrNo, Val(xplace(CD4, AddDelimiter(), ""))) Then
                    lstRows.AddRange(lstTextNilDeductee)
                End If
            End If

            If bTextDeductionWithoutChallan Then
                iDupChln = True
            End If

            sw_txt.Write(BuildTextDeducteeLines(lstRows, BH3, iLineNo, CD4, sDepositDate))
            ' The next challan line takes the number after the last deductee line.
            iLineCount = iLineCount + 1
            Return ""
        Catch ex As Exception
            FinishWaiting()
            CreateLog(ex, Me.Name, strCaller)
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 26Q nil deductee records under the nil challan written by setTotalChallan. intChallanSrNo is
    ''' the nil marker (11111); the rows are those with no challan serial and no tax. The lines are
    ''' returned (setNilChallanEntry writes them after the CD line) and numbered from iLineNo + 1;
    ''' iLineCount is left on the next free line. bAbondon turns True when a row has a deduction but
    ''' no challan.
    ''' </summary>
    Private Function setNILDeducteeInfo_New(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal iChallanLine As Double, ByRef bAbondon As Boolean, ByVal isNilChallan As Boolean) As String
        Return BuildTextNilDeductees(BH3, iLineNo, iChallanLine, bAbondon, "setNILDeducteeInfo_New")
    End Function

    ''' <summary>
    ''' 27Q nil deductee records; as setNILDeducteeInfo_New.
    ''' </summary>
    Private Function setNILDeducteeInfo27Q(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal iChallanLine As Double, ByRef bAbondon As Boolean, ByVal isNilChallan As Boolean) As String
        Return BuildTextNilDeductees(BH3, iLineNo, iChallanLine, bAbondon, "setNILDeducteeInfo27Q")
    End Function

    ''' <summary>
    ''' 27EQ nil collectee records; as setNILDeducteeInfo_New.
    ''' </summary>
    Private Function setNILDeducteeInfo27EQ(ByVal intChallanSrNo As Double, ByVal BH3 As String, ByVal iLineNo As Double, ByVal iChallanLine As Double, ByRef bAbondon As Boolean, ByVal isNilChallan As Boolean) As String
        Return BuildTextNilDeductees(BH3, iLineNo, iChallanLine, bAbondon, "setNILDeducteeInfo27EQ")
    End Function

    Private Function BuildTextNilDeductees(ByVal BH3 As String, ByVal iLineNo As Double, ByVal iChallanLine As Double, ByRef bAbondon As Boolean, ByVal strCaller As String) As String
        Dim strText As String = ""
        Try
            EnsureTextDeducteeIndex()
            If bTextDeductionWithoutChallan Then
                bAbondon = True
            End If
            strText = BuildTextDeducteeLines(lstTextNilDeductee, BH3, iLineNo, iChallanLine & AddDelimiter(), "")
            iLineCount = iLineCount + 1
        Catch ex As Exception
            FinishWaiting()
            CreateLog(ex, Me.Name, strCaller)
        End Try
        Return strText
    End Function

    ''' <summary>
    ''' One DD line per row, for the current form. Lines are numbered from iLineNo + 1 and the
    ''' deductee record numbers restart at 1 under each challan. iLineCount ends on the last line
    ''' written (iLineNo when there is none).
    ''' </summary>
    Private Function BuildTextDeducteeLines(ByVal lstRows As List(Of DataRow), ByVal BH3 As String, ByVal iLineNo As Double, ByVal CD4 As String, ByVal sDepositDate As String) As String
        Dim sbText As New StringBuilder
        Dim iSerial As Double = 0
        iLineCount = iLineNo
        For Each drRow As DataRow In lstRows
            iLineCount = iLineCount + 1
            iSerial = iSerial + 1
            If iSerial Mod 500 = 1 Then
                StartWaiting("Deductee Record No :" & iSerial)
            End If
            If FormName = "24Q" Then
                sbText.Append(Text24QDeducteeLine(drRow, BH3, CD4, iSerial, sDepositDate))
            ElseIf FormName = "27Q" Then
                sbText.Append(Text27QDeducteeLine(CInt(drRow("RowNo")), BH3, CD4, iSerial))
            ElseIf FormName = "27EQ" Then
                sbText.Append(Text27EQDeducteeLine(CInt(drRow("RowNo")), BH3, CD4, iSerial))
            Else
                sbText.Append(Text26QDeducteeLine(drRow, BH3, CD4, iSerial))
            End If
        Next
        Return sbText.ToString
    End Function

    ''' <summary>
    ''' 24Q DD record from a DT_DeducteeDetails row (FillDeducteeDetails24Q_DT). Fields follow the
    ''' deductee detail record of the return format: 1 line no., 2 DD, 3 batch, 4 challan record,
    ''' 5 deductee record, 6 mode O, 7-9 n.a., 10 PAN, 11 n.a., 12 PAN ref., 13 name, 14-17 TDS,
    ''' surcharge, cess, total deducted, 18 n.a., 19 deposited, 20-21 n.a., 22 amount, 23 date paid,
    ''' 24 date deducted, 25 date of deposit (up to 2012), 26-29 n.a., 30 reason, 31-32 n.a.,
    ''' 33 section (92A/92B/92C, from 2013), 34 certificate no., 35-47 not used for 24Q.
    ''' </summary>
    Private Function Text24QDeducteeLine(ByVal drRow As DataRow, ByVal BH3 As String, ByVal CD4 As String, ByVal iSerial As Double, ByVal sDepositDate As String) As String
        Dim lstFields As New List(Of String)
        lstFields.Add(CStr(iLineCount))
        lstFields.Add("DD")
        lstFields.Add(BH3)
        lstFields.Add(xplace(CD4, AddDelimiter(), ""))
        lstFields.Add(CStr(iSerial))
        lstFields.Add("O")
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add(UCase(Trim("" & drRow("PermanentAccountNumber"))))
        lstFields.Add("")
        lstFields.Add(Trim("" & drRow("PanRefNo")))
        lstFields.Add(ReplaceSplChr(Trim("" & drRow("NameOfDeductee"))))
        lstFields.Add(TextAmount(drRow("TDS")))
        lstFields.Add(TextAmount(drRow("Surcharge")))
        lstFields.Add(TextAmount(drRow("EducationCess")))
        lstFields.Add(TextAmount(drRow("TotalAmountOfTaxDeducted")))
        lstFields.Add("")
        lstFields.Add(TextAmount(drRow("TotalTaxDeposited")))
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add(TextAmount(drRow("AmountofPaymentCredit")))
        lstFields.Add(TextDate(drRow("DateOnWhichAmountPaid")))
        lstFields.Add(TextDate(drRow("DateOnWhicheTaxDeducted")))
        If Val(AccYear) > 2012 Then
            lstFields.Add("")
        ElseIf TextDate(drRow("DateofDepositOfTax")) <> "" Then
            lstFields.Add(TextDate(drRow("DateofDepositOfTax")))
        Else
            lstFields.Add(sDepositDate)
        End If
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add(UCase(Trim("" & drRow("ReasonForNonDeduction"))))
        lstFields.Add("")
        lstFields.Add("")
        If Val(AccYear) > 2012 Then
            lstFields.Add(Trim("" & drRow("section")))
        Else
            lstFields.Add("")
        End If
        lstFields.Add(Trim("" & drRow("CertificateNo")))
        For iField As Integer = 35 To 47
            lstFields.Add("")
        Next
        Return TextRecordLine(lstFields)
    End Function

    ''' <summary>
    ''' 26Q DD record from a DT_DeducteeDetails row (FillDeductee26Q_Data). Fields 1-34 as the 24Q
    ''' record, with 8 deductee code, 26 rate (4 decimals), 28 book entry (up to 2012) and 33 the
    ''' section code (the new-Act code from AccYear 2026); 35-42 are the 27Q-only fields (empty),
    ''' 43 cash withdrawal over 1 crore (194N), 44-45 the 194NF amounts, 46-47 empty.
    ''' </summary>
    Private Function Text26QDeducteeLine(ByVal drRow As DataRow, ByVal BH3 As String, ByVal CD4 As String, ByVal iSerial As Double) As String
        Dim lstFields As New List(Of String)
        Dim strSection As String = UCase(Trim("" & drRow("section")))
        lstFields.Add(CStr(iLineCount))
        lstFields.Add("DD")
        lstFields.Add(BH3)
        lstFields.Add(xplace(CD4, AddDelimiter(), ""))
        lstFields.Add(CStr(iSerial))
        lstFields.Add("O")
        lstFields.Add("")
        lstFields.Add(TextDeducteeCode(drRow("DeducteeCode")))
        lstFields.Add("")
        lstFields.Add(UCase(Trim("" & drRow("PAN"))))
        lstFields.Add("")
        lstFields.Add(Trim("" & drRow("PanRefNo")))
        lstFields.Add(ReplaceSplChr(Trim("" & drRow("NameOfDeductee"))))
        lstFields.Add(TextAmount(drRow("TDS")))
        lstFields.Add(TextAmount(drRow("Surcharge")))
        lstFields.Add(TextAmount(drRow("EducationCess")))
        lstFields.Add(TextAmount(drRow("TotalAmountOfTaxDeducted")))
        lstFields.Add("")
        lstFields.Add(TextAmount(drRow("TotalTaxDeposited")))
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add(TextAmount(drRow("AmountofPayment")))
        lstFields.Add(TextDate(drRow("DateofPayment")))
        lstFields.Add(TextDate(drRow("DateOnWhicheTaxDeducted")))
        lstFields.Add("")
        lstFields.Add(TextRate(drRow("Rate")))
        lstFields.Add("")
        If Val(AccYear) > 2012 Then
            lstFields.Add("")
        Else
            lstFields.Add(UCase(Trim("" & drRow("Paidbybookentry"))))
        End If
        lstFields.Add("")
        lstFields.Add(UCase(Trim("" & drRow("ReasonForNonDeduction"))))
        lstFields.Add("")
        lstFields.Add("")
        If Val(AccYear) >= 2026 And Trim("" & drRow("CodeNewITAct")) <> "" Then
            lstFields.Add(Trim("" & drRow("CodeNewITAct")))
        ElseIf Val(AccYear) > 2012 Then
            lstFields.Add("" & getSectionCodeFY2013(strSection))
        Else
            lstFields.Add("")
        End If
        lstFields.Add(Trim("" & drRow("CertificateNo")))
        For iField As Integer = 35 To 42
            lstFields.Add("")
        Next
        If strSection = "194N" Then
            lstFields.Add(TextAmount(drRow("AmountCash_Withdrawal")))
        Else
            lstFields.Add("")
        End If
        If strSection = "194NF" Or strSection = "194N-F" Then
            lstFields.Add(TextAmount(drRow("AmountCash_Withdrawal_20Lac")))
            lstFields.Add(TextAmount(drRow("AmountCash_Withdrawal_1Crore")))
        Else
            lstFields.Add("")
            lstFields.Add("")
        End If
        lstFields.Add("")
        lstFields.Add("")
        Return TextRecordLine(lstFields)
    End Function

    ''' <summary>
    ''' 27Q DD record from sheet row iRow of the deductee sheet, in the field order of
    ''' setDeducteeInfo27QNew_OLD: 1-34 as 26Q; from 2013 35 TDS rate as per IT Act/DTAA,
    ''' 36 nature of remittance code, 37 15CA acknowledgement, 38 country code; from 2016, for a
    ''' PAN-less deductee at a rate under 20, 39 email, 40 contact no., 41 address, 42 TIN;
    ''' 43-45 the 194N/194NF amounts; 46 opting out of 115BAC(1A) (from 2023); 47 empty.
    ''' </summary>
    Private Function Text27QDeducteeLine(ByVal iRow As Integer, ByVal BH3 As String, ByVal CD4 As String, ByVal iSerial As Double) As String
        Dim S As Integer = NewSectionColno
        Dim lstFields As New List(Of String)
        Dim strSection As String = UCase(TextCell(iRow, 0))
        Dim strPAN As String = UCase(TextCell(iRow, 2 + S))
        Dim dRate As Double = Val(TextCell(iRow, 8 + S))

        lstFields.Add(CStr(iLineCount))
        lstFields.Add("DD")
        lstFields.Add(BH3)
        lstFields.Add(xplace(CD4, AddDelimiter(), ""))
        lstFields.Add(CStr(iSerial))
        lstFields.Add("O")
        lstFields.Add("")
        lstFields.Add(TextDeducteeCode(TextCell(iRow, 1 + S)))
        lstFields.Add("")
        lstFields.Add(strPAN)
        lstFields.Add("")
        lstFields.Add(TextCell(iRow, 3 + S))
        lstFields.Add(ReplaceSplChr(TextCell(iRow, 4 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 10 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 11 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 12 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 13 + S)))
        lstFields.Add("")
        lstFields.Add(TextAmount(TextCell(iRow, 15 + S)))
        lstFields.Add("")
        lstFields.Add("")
        lstFields.Add(TextAmount(TextCell(iRow, 5 + S)))
        lstFields.Add(TextDate(TextCell(iRow, 6 + S)))
        lstFields.Add(TextDate(TextCell(iRow, 14 + S)))
        lstFields.Add("")
        lstFields.Add(TextRate(TextCell(iRow, 8 + S)))
        lstFields.Add("")
        If Val(AccYear) > 2012 Then
            lstFields.Add("")
        Else
            lstFields.Add(UCase(TextCell(iRow, 7 + S)))
        End If
        lstFields.Add("")
        lstFields.Add(UCase(TextCell(iRow, 19 + S)))
        lstFields.Add("")
        lstFields.Add("")

        If Val(AccYear) > 2012 Then
            If Val(AccYear) >= 2026 And TextCell(iRow, 2) <> "" Then
                lstFields.Add(TextCell(iRow, 2))
            Else
                Dim strCode As String = "" & getSectionCode27(strSection)
                If strCode = "" Then
                    strCode = "" & getSectionCodeFY2013(strSection)
                End If
                lstFields.Add(strCode)
            End If
            lstFields.Add(TextCell(iRow, 20 + S))
            lstFields.Add(UCase(TextCell(iRow, 21 + S)))
            lstFields.Add("" & getRemittanceCode(TextCell(iRow, 22 + S)))
            lstFields.Add(TextCell(iRow, 23 + S))
            lstFields.Add("" & getCountryCode(TextCell(iRow, 24 + S)))
        Else
            For iField As Integer = 33 To 38
                lstFields.Add("")
            Next
        End If

        If Val(AccYear) >= 2016 And dRate < 20 And (strPAN = "PANNOTAVBL" Or strPAN = "PANINVALID" Or strPAN = "PANAPPLIED") Then
            ' The address joins columns 25 to 31 with single spaces, blanks dropped.
            Dim strAddress As String = ""
            For iCol As Integer = 25 To 31
                If TextCell(iRow, iCol + S) <> "" Then
                    strAddress = Trim(strAddress & " " & UCase(TextCell(iRow, iCol + S)))
                End If
            Next
            lstFields.Add(UCase(TextCell(iRow, 34 + S)))
            lstFields.Add(UCase(TextCell(iRow, 35 + S)))
            lstFields.Add(strAddress)
            lstFields.Add(UCase(TextCell(iRow, 36 + S)))
        Else
            lstFields.Add("")
            lstFields.Add("")
            lstFields.Add("")
            lstFields.Add("")
        End If

        If strSection = "194N" Then
            lstFields.Add(TextAmount(TextCell(iRow, 37 + S)))
        Else
            lstFields.Add("")
        End If
        If strSection = "194NF" Or strSection = "194N-F" Then
            lstFields.Add(TextAmount(TextCell(iRow, 38 + S)))
            lstFields.Add(TextAmount(TextCell(iRow, 39 + S)))
        Else
            lstFields.Add("")
            lstFields.Add("")
        End If
        If Val(AccYear) >= 2023 Then
            lstFields.Add(TextYesNo(TextCell(iRow, 40 + S)))
        Else
            lstFields.Add("")
        End If
        lstFields.Add("")
        Return TextRecordLine(lstFields)
    End Function

    ''' <summary>
    ''' 27EQ DD (collectee) record from sheet row iRow of the collectee sheet: 1-34 as 26Q with
    ''' 14-17 the tax collected, 21 total value of purchase, 22 amount received/debited, 23 its
    ''' date, 24 date of collection, 26 rate, 33 collection code; then 35 collectee non-resident,
    ''' 36 permanent establishment in India, 37 whether TDS deducted, 38 its challan no., 39 its
    ''' date of payment, 40 opting out of 115BAC(1A) (from 2023), 41 empty.
    ''' </summary>
    Private Function Text27EQDeducteeLine(ByVal iRow As Integer, ByVal BH3 As String, ByVal CD4 As String, ByVal iSerial As Double) As String
        Dim S As Integer = NewSectionColno
        Dim lstFields As New List(Of String)
        Dim strSection As String = UCase(TextCell(iRow, 0))

        lstFields.Add(CStr(iLineCount))
        lstFields.Add("DD")
        lstFields.Add(BH3)
        lstFields.Add(xplace(CD4, AddDelimiter(), ""))
        lstFields.Add(CStr(iSerial))
        lstFields.Add("O")
        lstFields.Add("")
        lstFields.Add(TextDeducteeCode(TextCell(iRow, 1 + S)))
        lstFields.Add("")
        lstFields.Add(UCase(TextCell(iRow, 2 + S)))
        lstFields.Add("")
        lstFields.Add(TextCell(iRow, 3 + S))
        lstFields.Add(ReplaceSplChr(TextCell(iRow, 4 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 11 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 12 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 13 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 14 + S)))
        lstFields.Add("")
        lstFields.Add(TextAmount(TextCell(iRow, 16 + S)))
        lstFields.Add("")
        lstFields.Add(TextAmount(TextCell(iRow, 5 + S)))
        lstFields.Add(TextAmount(TextCell(iRow, 6 + S)))
        lstFields.Add(TextDate(TextCell(iRow, 7 + S)))
        lstFields.Add(TextDate(TextCell(iRow, 15 + S)))
        lstFields.Add("")
        lstFields.Add(TextRate(TextCell(iRow, 9 + S)))
        lstFields.Add("")
        If Val(AccYear) > 2012 Then
            lstFields.Add("")
        Else
            lstFields.Add(UCase(TextCell(iRow, 8 + S)))
        End If
        lstFields.Add("")
        lstFields.Add(UCase(TextCell(iRow, 20 + S)))
        lstFields.Add("")
        lstFields.Add("")
        If Val(AccYear) >= 2026 And TextCell(iRow, 2) <> "" Then
            lstFields.Add(TextCell(iRow, 2))
        ElseIf Val(AccYear) > 2012 Then
            lstFields.Add(strSection)
        Else
            lstFields.Add("" & getSectionCode27E(strSection))
        End If
        lstFields.Add(TextCell(iRow, 21 + S))
        lstFields.Add(TextYesNo(TextCell(iRow, 29 + S)))
        lstFields.Add(TextYesNo(TextCell(iRow, 30 + S)))
        lstFields.Add(TextYesNo(TextCell(iRow, 31 + S)))
        lstFields.Add(TextCell(iRow, 32 + S))
        lstFields.Add(TextDate(TextCell(iRow, 33 + S)))
        If Val(AccYear) >= 2023 Then
            lstFields.Add(TextYesNo(TextCell(iRow, 34 + S)))
        Else
            lstFields.Add("")
        End If
        lstFields.Add("")
        Return TextRecordLine(lstFields)
    End Function

#End Region

#Region "Salary deductions (C6A)"

    ''' <summary>
    ''' Chapter VI-A (C6A) lines of one salary row, the DataRow form of setDeductionDetailsNew: from
    ''' AccYear 2018 one line per section with an amount (OTHERS, 80C, 80CCC, 80CCD(1), 80CCD(1B),
    ''' 80CCD(2), 80D, 80E, 80G, 80TTA) with deductible, gross and qualifying amounts, amounts left
    ''' out on the new tax regime except 80CCD(2); before 2018 the 80CCE, 80CCF and OTHERS lines.
    ''' iLineno is the last line already written; salaryiLineCount is left on the last line here.
    ''' </summary>
    Private Function setDeductionDetailsNew_DT(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal savewhere As String, ByRef DR As DataRow) As String
        Dim sbSchedule As New StringBuilder
        Dim jLines As Double = 1
        Dim strZero As String = "0.00"
        Try
            If Val(AccYear) >= 2018 Then
                ' New regime: "YES" to opting for 115BAC for 2020 to 2022, "NO" to opting out of it
                ' from 2023, as in set16Details_DT.
                Dim strOpting As String = ""
                If DR.Table.Columns.Contains("Whether_Opting_Taxtion") Then
                    strOpting = UCase(Trim("" & DR("Whether_Opting_Taxtion")))
                End If
                Dim bNewRegime As Boolean = ((strOpting = "YES" Or strOpting = "Y") And Val(AccYear) >= 2020 And Val(AccYear) <= 2022) Or ((strOpting = "NO" Or strOpting = "N") And Val(AccYear) >= 2023)

                If TextNumber(DR("OtherDeduction_chapterVIA")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "OTHERS", strZero, strZero, strZero))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "OTHERS", TextAmount(DR("OtherDeductible_chapterVIA")), TextAmount(DR("OtherDeduction_chapterVIA")), TextAmount(DR("OtherQual_chapterVIA"))))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80C")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80C", strZero, strZero, ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80C", TextAmount(DR("Deductible80C")), TextAmount(DR("Deduction80C")), ""))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80CCC")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCC", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCC", TextAmount(DR("Deductible80CCC")), TextAmount(DR("Deduction80CCC")), ""))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80CCD_1")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCD(1)", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCD(1)", TextAmount(DR("Deductible80CCD_1")), TextAmount(DR("Deduction80CCD_1")), ""))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80CCD_IB")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCD(1B)", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCD(1B)", TextAmount(DR("Deductible80CCD_IB")), TextAmount(DR("Deduction80CCD_IB")), ""))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80CCD_2")) > 0 Then
                    ' Allowed on both regimes, so the amounts are always written.
                    iLineno = iLineno + 1
                    sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCD(2)", TextAmount(DR("Deductible80CCD_2")), TextAmount(DR("Deduction80CCD_2")), ""))
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80D")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80D", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80D", TextAmount(DR("Deductible80D")), TextAmount(DR("Deduction80D")), ""))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80E")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80E", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80E", TextAmount(DR("Deductible80E")), TextAmount(DR("Deduction80E")), ""))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80G")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80G", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80G", TextAmount(DR("Deductible80G")), TextAmount(DR("Deduction80G")), TextAmount(DR("Qual80G"))))
                    End If
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Deduction80TTA")) > 0 Then
                    iLineno = iLineno + 1
                    If bNewRegime Then
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80TTA", "", "", ""))
                    Else
                        sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80TTA", TextAmount(DR("Deductible80TTA")), TextAmount(DR("Deduction80TTA")), TextAmount(DR("Qual80TTA"))))
                    End If
                    jLines = jLines + 1
                End If
            Else
                ' Before 2018 one amount per section, the other two fields empty.
                If TextNumber(DR("Ded80CCE")) > 0 Then
                    iLineno = iLineno + 1
                    sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCE", TextAmount(DR("Ded80CCE")), "", ""))
                    jLines = jLines + 1
                End If
                If TextNumber(DR("Ded80CCF")) > 0 Then
                    iLineno = iLineno + 1
                    sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "80CCF", TextAmount(DR("Ded80CCF")), "", ""))
                    jLines = jLines + 1
                End If
                If TextNumber(DR("OtherDeduction")) > 0 Then
                    iLineno = iLineno + 1
                    sbSchedule.Append(TextChapterVIALine(iLineno, BH3, SD4, jLines, "OTHERS", TextAmount(DR("OtherDeduction")), "", ""))
                    jLines = jLines + 1
                End If
            End If
        Catch ex As Exception
            CreateLog(ex, Me.Name, "setDeductionDetailsNew_DT")
        End Try
        ' The caller reads the last line number from here.
        salaryiLineCount = iLineno
        Return sbSchedule.ToString()
    End Function

    ''' <summary>
    ''' One C6A line: line no., C6A, batch, salary record (SD4 already carries its delimiter),
    ''' chapter VI-A record no., section and the three amounts.
    ''' </summary>
    Private Function TextChapterVIALine(ByVal iLineno As Double, ByVal BH3 As String, ByVal SD4 As String, ByVal jLines As Double, ByVal strSection As String, ByVal strAmount1 As String, ByVal strAmount2 As String, ByVal strAmount3 As String) As String
        Return iLineno & AddDelimiter() & "C6A" & AddDelimiter() & BH3 & AddDelimiter() & SD4 & jLines & AddDelimiter() &
               strSection & AddDelimiter() & strAmount1 & AddDelimiter() & strAmount2 & AddDelimiter() & strAmount3 & AddDelimiter() & Environment.NewLine
    End Function

#End Region

#Region "Batch header totals"

    ''' <summary>
    ''' Batch total of deposits as per challan: sum of TotalTAxDepositedInChallan over the distinct
    ''' challan rows that CreateChallanDetails writes.
    ''' </summary>
    Public Function TotalChallanDepositAmount() As Double
        Dim dTotal As Double = 0
        Try
            If DT_ChallanDetails Is Nothing Then
                Return 0
            End If
            Dim dvChallan As New DataView(DT_ChallanDetails)
            For Each drRow As DataRow In dvChallan.ToTable(True).Rows
                dTotal = dTotal + TextNumber(drRow("TotalTAxDepositedInChallan"))
            Next
        Catch ex As Exception
            CreateLog(ex, Me.Name, "TotalChallanDepositAmount")
        End Try
        Return dTotal
    End Function

    ''' <summary>
    ''' Count of salary detail (SD) records for the 24Q Q4 batch header: one per DT_SalaryDetails row.
    ''' </summary>
    Public Function CountofGrossIncomeForC4() As Double
        If DT_SalaryDetails Is Nothing Then
            Return 0
        End If
        Return DT_SalaryDetails.Rows.Count
    End Function

    ''' <summary>
    ''' Batch total of gross total income as per the salary detail records.
    ''' </summary>
    Public Function getTotalSalary() As Double
        Dim dTotal As Double = 0
        Try
            If DT_SalaryDetails Is Nothing Then
                Return 0
            End If
            For Each drRow As DataRow In DT_SalaryDetails.Rows
                dTotal = dTotal + TextNumber(drRow("GrossTotalIncome"))
            Next
        Catch ex As Exception
            CreateLog(ex, Me.Name, "getTotalSalary")
        End Try
        Return dTotal
    End Function

#End Region

#Region "Deductor type, CSI and processes"

    ''' <summary>
    ''' Sets DeductorType to the type code of the Deductor sheet row 15 (A, S, D, E, G, H, L, N for
    ''' government deductors; K, M, P, T, J, B, Q, F otherwise) and returns it.
    ''' </summary>
    Private Function getDeductorType() As String
        Try
            DeductorType = Trim(GetCompTypeCode(Trim(sheetDeductor.Cells(15, 1).DisplayText.ToString)))
        Catch ex As Exception
            DeductorType = ""
            CreateLog(ex, Me.Name, "getDeductorType")
        End Try
        Return DeductorType
    End Function

    ''' <summary>
    ''' The CSI file is needed for the validation of a non-government deductor's statement.
    ''' </summary>
    Private Function IsneeddownloadCSI() As Boolean
        Select Case getDeductorType()
            Case "A", "S", "D", "E", "G", "H", "L", "N"
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' True while a process of that name runs; the name may carry ".exe".
    ''' </summary>
    Private Function isRunningExe(ByVal strExeName As String) As Boolean
        Try
            Dim strName As String = Trim(strExeName)
            If strName.ToLower.EndsWith(".exe") Then
                strName = strName.Substring(0, strName.Length - 4)
            End If
            Return Process.GetProcessesByName(strName).Length > 0
        Catch ex As Exception
            CreateLog(ex, Me.Name, "isRunningExe")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handle of the window with that title: the main window of a running process, else the
    ''' top-level window FindWindow finds (IntPtr.Zero when none).
    ''' </summary>
    Private Function GetWindowHandleByTitle(ByVal strTitle As String) As IntPtr
        For Each objProcess As Process In Process.GetProcesses()
            Try
                If objProcess.MainWindowHandle <> IntPtr.Zero AndAlso String.Equals(Trim(objProcess.MainWindowTitle), Trim(strTitle), StringComparison.OrdinalIgnoreCase) Then
                    Return objProcess.MainWindowHandle
                End If
            Catch ex As Exception
                ' A process that has ended or cannot be read is skipped.
            End Try
        Next
        Return FindWindow(Nothing, strTitle)
    End Function

#End Region

#Region "Field helpers"

    ''' <summary>
    ''' Joins the fields of one record, each followed by the delimiter, with any delimiter, tab or
    ''' line break inside a value removed, and ends the line.
    ''' </summary>
    Private Function TextRecordLine(ByVal lstFields As List(Of String)) As String
        Dim sbLine As New StringBuilder
        For Each strField As String In lstFields
            sbLine.Append(xplace(xplace(xplace(xplace("" & strField, AddDelimiter(), ""), vbTab, ""), vbCr, ""), vbLf, "") & AddDelimiter())
        Next
        Return sbLine.ToString & Environment.NewLine
    End Function

    ''' <summary>
    ''' Trimmed display text of a cell of sheet.
    ''' </summary>
    Private Function TextCell(ByVal iRow As Integer, ByVal iCol As Integer) As String
        Return Trim("" & sheet.Cells(iRow, iCol).DisplayText)
    End Function

    ''' <summary>
    ''' A number from a cell text or a table value; blank and DBNull give 0.
    ''' </summary>
    Private Function TextNumber(ByVal objValue As Object) As Double
        If objValue Is Nothing OrElse IsDBNull(objValue) Then
            Return 0
        End If
        If TypeOf objValue Is String Then
            Return Val(objValue)
        End If
        Return Convert.ToDouble(objValue)
    End Function

    ''' <summary>
    ''' Amount with two decimals, no grouping: 1500 gives 1500.00.
    ''' </summary>
    Private Function TextAmount(ByVal objValue As Object) As String
        Return FormatNumber(TextNumber(objValue), 2, TriState.True, TriState.False, TriState.False)
    End Function

    ''' <summary>
    ''' Rate with four decimals: 10 gives 10.0000.
    ''' </summary>
    Private Function TextRate(ByVal objValue As Object) As String
        Return FormatNumber(TextNumber(objValue), 4, TriState.True, TriState.False, TriState.False)
    End Function

    ''' <summary>
    ''' Date as ddMMyyyy; blank gives an empty field. Sheet text is dd/MM/yyyy; a text with a time
    ''' part was written by the current culture (CSV rows) and is read back with it.
    ''' </summary>
    Private Function TextDate(ByVal objValue As Object) As String
        If objValue Is Nothing OrElse IsDBNull(objValue) Then
            Return ""
        End If
        Dim dtValue As Date
        If TypeOf objValue Is Date Then
            dtValue = CDate(objValue)
            Return dtValue.ToString("ddMMyyyy")
        End If
        Dim strValue As String = Trim("" & objValue)
        If strValue = "" Then
            Return ""
        End If
        Dim arrFormats() As String = {"dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy", "dd.MM.yyyy", "dd-MMM-yyyy", "ddMMyyyy"}
        If Date.TryParseExact(strValue, arrFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then
            Return dtValue.ToString("ddMMyyyy")
        End If
        ' A date cell read through Value can come as its serial number.
        If IsNumeric(strValue) AndAlso Val(strValue) > 0 AndAlso Val(strValue) < 2958466 Then
            Return Date.FromOADate(Val(strValue)).ToString("ddMMyyyy")
        End If
        If Date.TryParse(strValue, CultureInfo.CurrentCulture, DateTimeStyles.None, dtValue) Then
            Return dtValue.ToString("ddMMyyyy")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Deductee code with two digits: "1" gives "01"; other text is kept.
    ''' </summary>
    Private Function TextDeducteeCode(ByVal objValue As Object) As String
        Dim strValue As String = Trim("" & objValue)
        If strValue <> "" AndAlso IsNumeric(strValue) Then
            Return Format(CInt(Val(strValue)), "00")
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' YES/Y gives Y, NO/N gives N, anything else an empty field.
    ''' </summary>
    Private Function TextYesNo(ByVal strValue As String) As String
        Select Case UCase(Trim("" & strValue))
            Case "YES", "Y"
                Return "Y"
            Case "NO", "N"
                Return "N"
        End Select
        Return ""
    End Function

#End Region

End Class
