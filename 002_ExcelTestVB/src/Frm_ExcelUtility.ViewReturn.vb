Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "View Return data"

    ''' <summary>
    ''' Fills DT_DeductorDetails with one row read from the "Deductor Details" sheet, where each
    ''' field sits on its own row with the value in column B (a few rows carry a second value in
    ''' column C). The report reads this row as DS.Tables(2): a bookmark named after a column
    ''' prints that column, and "qtrend" and "cstm_gdn" read the extra columns Q and ComState
    ''' added here. From AccYear 2026 the branch, the responsible person's mobile and the STD
    ''' code move to column C, as in the return file. The deductor values the report takes from
    ''' module fields (organisation, e-mail, mobile, AIN) and the quarter with its period dates
    ''' are set here too, since the View Return job reads them right after this call.
    ''' </summary>
    Private Sub Fill_Deductor(ByVal AccYear As String)
        Try
            workbook = SpreadsheetControl1.Document
            sheetDeductor = workbook.Worksheets("Deductor Details")
            Dim cell = Function(r As Integer, c As Integer) Trim(sheetDeductor.Cells(r, c).DisplayText)

            CreateDeductorDetails_table()
            DT_DeductorDetails.Columns.Add("Q", GetType(String))
            DT_DeductorDetails.Columns.Add("ComState", GetType(String))

            Dim dr As DataRow = DT_DeductorDetails.NewRow
            dr("TANNo") = cell(0, 1).ToUpper
            dr("PANNo") = cell(1, 1).ToUpper
            dr("OrgName") = cell(2, 1)
            If Val(AccYear) >= 2026 Then
                dr("BsrDvision") = cell(11, 2)
            Else
                dr("BsrDvision") = cell(3, 1)
            End If
            dr("Block1") = cell(4, 1)
            dr("Build2") = cell(5, 1)
            dr("PostOffice3") = cell(6, 1)
            dr("SubDivi4") = cell(7, 1)
            dr("Town") = cell(8, 1)
            dr("State") = cell(9, 1)
            ' A state government's name is its state, which cstm_gdn prints from ComState.
            dr("ComState") = cell(9, 1)
            dr("Pincode") = cell(10, 1)
            dr("TelePhone") = cell(12, 1)
            dr("Email") = cell(13, 1)
            dr("chkOrgAddChange") = cell(14, 1)
            ' Kept as the sheet's text ("Company", "Central Government", ...), which the report
            ' compares with "Central Government" and "State Government".
            dr("OrgType") = cell(15, 1)
            dr("RespName") = cell(16, 1)
            dr("ResPan") = cell(16, 2).ToUpper
            dr("RespFatherName") = ""
            dr("RespDesignation") = cell(17, 1)
            dr("RespAddress1") = cell(18, 1)
            dr("RespAddress2") = cell(19, 1)
            dr("RespAddress3") = cell(20, 1)
            dr("RespAddress4") = cell(21, 1)
            dr("RespAddress5") = cell(22, 1)
            dr("RespState") = cell(23, 1)
            dr("RespPincode") = cell(24, 1)
            dr("RespTelePhone") = cell(25, 2)
            If Val(AccYear) >= 2026 Then
                dr("ResMobileNo") = cell(22, 2)
            ElseIf Val(AccYear) > 2009 Then
                dr("ResMobileNo") = cell(26, 1)
            Else
                dr("ResMobileNo") = cell(42, 1)
            End If
            dr("PAO_Code") = cell(38, 1)
            dr("DDO_Code") = cell(39, 1)
            dr("MinistryName") = cell(40, 1)
            ' 24Q keeps the AIN on row 51; the other forms on row 49.
            If FormName = "24Q" Then
                dr("AIN") = cell(51, 1)
            Else
                dr("AIN") = cell(49, 1)
            End If
            dr("Q") = cell(31, 1).ToUpper
            DT_DeductorDetails.Rows.Add(dr)
            DT_DeductorDetails.AcceptChanges()

            strOrgnaisation = dr("OrgName")
            strDeductorEmail = dr("Email")
            MobileNo = dr("ResMobileNo")
            strAinNo = dr("AIN")

            ' The quarter and its period. Q4 runs into the next calendar year: for AccYear 2024,
            ' Q1 is 01/04/2024 to 30/06/2024 and Q4 is 01/01/2025 to 31/03/2025. The dates are
            ' kept in the current culture's short form, so CDate(GetQuarterPeriodTo) reads them
            ' back in the deductee fills.
            nQuarter = dr("Q")
            Dim y As Integer = CInt(Val(AccYear))
            If y > 0 Then
                If nQuarter = "Q1" Then
                    GetQuarterPeriodFrom = New Date(y, 4, 1).ToShortDateString
                    GetQuarterPeriodTo = New Date(y, 6, 30).ToShortDateString
                ElseIf nQuarter = "Q2" Then
                    GetQuarterPeriodFrom = New Date(y, 7, 1).ToShortDateString
                    GetQuarterPeriodTo = New Date(y, 9, 30).ToShortDateString
                ElseIf nQuarter = "Q3" Then
                    GetQuarterPeriodFrom = New Date(y, 10, 1).ToShortDateString
                    GetQuarterPeriodTo = New Date(y, 12, 31).ToShortDateString
                ElseIf nQuarter = "Q4" Then
                    GetQuarterPeriodFrom = New Date(y + 1, 1, 1).ToShortDateString
                    GetQuarterPeriodTo = New Date(y + 1, 3, 31).ToShortDateString
                End If
            End If
        Catch ex As Exception
            CreateLog(ex, Me.Name, "Fill_Deductor")
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds DT_ChallanDetails from the "Challan Details" sheet for the View Return report
    ''' (26Q and 27Q). Data starts at row index 3 and ends at the first row whose columns 0, 2
    ''' and 3 are all blank. Besides the columns Verify_Challan26Q fills, each row gets the ones
    ''' the report reads: TDS, ChallanInterest, ChallanOthers, TotalTAX, EDUCess, BSRCodeChallan,
    ''' Bookentry, TransferChallanNo (the bank challan number, or the transfer voucher number for
    ''' book entry) and DateoftaxdepositedChallan (the deposit date as a Date). The same rows also
    ''' go into DT_Report26Challan, the challan table of the view-return schema.
    ''' </summary>
    Private Sub CreateChallan26Q_Data()
        CreateChallanDetails_table()
        CreateReport26Challan_ViewReturn()
        Dim R As Integer = 3
        Try
            workbook = SpreadsheetControl1.Document
            sheetChallan = workbook.Worksheets("Challan Details")
            Dim cell = Function(row As Integer, c As Integer) Trim(sheetChallan.Cells(row, c).DisplayText)
            Dim lastRow As Integer = sheetChallan.GetDataRange.BottomRowIndex

            For R = 3 To lastRow
                If cell(R, 0) = "" And cell(R, 2) = "" And cell(R, 3) = "" Then Exit For

                Dim dr As DataRow = DT_ChallanDetails.NewRow
                dr("SerialNo") = Val(cell(R, 0))
                ' 27EQ keeps the collection code in column 25; the other forms the section in 1.
                If FormName = "27EQ" Then
                    dr("section") = cell(R, 25)
                Else
                    dr("section") = cell(R, 1)
                End If
                dr("TDSInChallan") = Val(cell(R, 2))
                dr("TDS") = Val(cell(R, 2))
                dr("Surcharge") = Val(cell(R, 3))
                dr("EducationCess") = Val(cell(R, 4))
                dr("EDUCess") = Val(cell(R, 4))
                dr("InterestInChallan") = Val(cell(R, 5))
                dr("Interest") = Val(cell(R, 5))
                dr("ChallanInterest") = Val(cell(R, 5))
                dr("OtherAmountInChallan") = Val(cell(R, 6))
                dr("Others") = Val(cell(R, 6))
                dr("ChallanOthers") = Val(cell(R, 6))
                dr("Latefee") = Val(cell(R, 7))
                dr("TotalTAxDepositedInChallan") = Val(cell(R, 8))
                dr("TotalTAX") = Val(cell(R, 8))
                dr("Cheque_DDNo") = cell(R, 9)
                dr("BSRCode") = cell(R, 10)
                dr("BSRCodeChallan") = cell(R, 10)
                dr("DAteOnWhichTAxDeposited") = cell(R, 11)
                ' The sheet writes dates as dd/MM/yyyy; a date the cell shows in another form is
                ' read in the current culture. An unreadable date stays DBNull.
                Dim dtDeposit As Date
                If Date.TryParseExact(cell(R, 11), New String() {"dd/MM/yyyy", "d/M/yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDeposit) OrElse Date.TryParse(cell(R, 11), dtDeposit) Then
                    dr("DateoftaxdepositedChallan") = dtDeposit
                End If
                dr("WhetherTdsDepositedbyBookEntry") = cell(R, 12).ToUpper
                dr("Bookentry") = cell(R, 12).ToUpper
                dr("BankChallanNo") = cell(R, 13)
                dr("TransferVoucherNo") = cell(R, 14)
                If cell(R, 13) <> "" Then
                    dr("TransferChallanNo") = cell(R, 13)
                Else
                    dr("TransferChallanNo") = cell(R, 14)
                End If
                dr("Remarks") = cell(R, 15)
                ' A blank minor head is 200, as verification writes it.
                If cell(R, 16) = "" Then
                    dr("Minorhead") = "200"
                Else
                    dr("Minorhead") = cell(R, 16)
                End If
                dr("NoOfDeductee") = Val(cell(R, 17))
                dr("TDSAsPerDeductee") = Val(cell(R, 18))
                dr("SurchargeAsPerDeductee") = Val(cell(R, 19))
                dr("EducationCessAsPerDeducteeDetails") = Val(cell(R, 20))
                dr("InterestAmount") = Val(cell(R, 21))
                dr("OtherAmount") = Val(cell(R, 22))
                dr("TotalTaxDeductedasPerDeductee") = Val(cell(R, 23))
                dr("TotalTaxDepositedAsPerDeductee") = Val(cell(R, 24))
                DT_ChallanDetails.Rows.Add(dr)

                Dim rc As DataRow = DT_Report26Challan.NewRow
                rc("SerialNo") = dr("SerialNo")
                rc("SectionCode") = dr("section")
                rc("TDS") = dr("TDS")
                rc("Surcharge") = dr("Surcharge")
                rc("EducationCess") = dr("EducationCess")
                rc("Interest") = dr("Interest")
                rc("Others") = dr("Others")
                rc("TotalTAX") = dr("TotalTAX")
                rc("Latefee") = dr("Latefee")
                rc("ChequeDD") = dr("Cheque_DDNo")
                rc("BSRCode") = dr("BSRCode")
                rc("DateofDeposit") = dr("DAteOnWhichTAxDeposited")
                rc("TransferChallanNo") = dr("TransferChallanNo")
                rc("Bookentry") = dr("Bookentry")
                DT_Report26Challan.Rows.Add(rc)
            Next
            DT_ChallanDetails.AcceptChanges()
            DT_Report26Challan.AcceptChanges()
        Catch ex As Exception
            CreateLog(ex, Me.Name, "CreateChallan26Q_Data -R:" & R)
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#End Region

#Region "27Q Deductee Details"

    ''' <summary>
    ''' The 27Q counterpart of FillDeductee26Q_Data: rebuilds DT_DeducteeDetails from the deductee
    ''' sheet, one row per sheet row from row index 2, stopping at the first row whose section and
    ''' deductee name are both blank (as ValidateDeductee27Q counts them). From AccYear 2026 the
    ''' "New Deductee Details" sheet is read, where the new-act section and code take columns 1
    ''' and 2 and every other field sits NewSectionColno (2) columns further right. Columns 0 to 20
    ''' are those of 26Q; the 27Q fields follow: 21 TDS rate as per IT Act/DTAA (TDSCODE), 22
    ''' nature of remittance (its code), 23 Form 15CA acknowledgement, 24 country (its code),
    ''' 25 to 31 address, 34 e-mail, 35 contact number, 36 TIN, 37 to 39 the 194N/194NF amounts
    ''' and 40 opting out of 115BAC.
    ''' </summary>
    Private Sub FillDeductee27Q_Data()
        CreateDeducteeDetails_table()
        Dim R As Integer = 2
        Dim bWorkbookUpdating As Boolean = False
        Try
            iDeducteeInfo = 0
            tmpExptDeducteeSrNo = 0
            workbook = SpreadsheetControl1.Document
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If
            Dim S As Integer = NewSectionColno
            Dim cell = Function(row As Integer, c As Integer) Trim(sheet.Cells(row, c).DisplayText)
            Dim lastRow As Integer = sheet.GetDataRange.BottomRowIndex

            DT_DeducteeDetails.BeginLoadData()
            workbook.BeginUpdate()
            bWorkbookUpdating = True
            CreateLog("Filling in Deductee27Q_Datatable.. Start", "Excel 27Q", "FillDeductee27Q_Data")

            For R = 2 To lastRow
                If cell(R, 0) = "" And cell(R, 4 + S) = "" Then Exit For

                iDeducteeInfo = iDeducteeInfo + 1
                Dim D1 As DataRow = DT_DeducteeDetails.NewRow()
                D1("SerialNo") = iDeducteeInfo
                D1("SrNo") = iDeducteeInfo
                D1("section") = cell(R, 0).ToUpper
                D1("SectionCode") = cell(R, 0).ToUpper
                If Val(AccYear) >= 2026 Then
                    D1("SectionNewITAct") = cell(R, 1)
                    D1("CodeNewITAct") = cell(R, 2)
                End If

                D1("DeducteeCode") = cell(R, 1 + S)
                D1("Status") = cell(R, 1 + S)
                D1("PAN") = cell(R, 2 + S).ToUpper
                D1("PermanentAccountNumber") = cell(R, 2 + S).ToUpper
                D1("PanRefNo") = cell(R, 3 + S)
                D1("NameOfDeductee") = cell(R, 4 + S)
                D1("DeducteeName") = cell(R, 4 + S)

                Dim dAmount As Double = Val(cell(R, 5 + S))
                D1("AmountofPayment") = dAmount
                D1("AmountofPaymentCredit") = dAmount
                D1("DateofPayment") = cell(R, 6 + S)
                D1("DateOnWhichAmountPaid") = cell(R, 6 + S)
                D1("paidByCashCheque") = cell(R, 7 + S)
                D1("Paidbybookentry") = cell(R, 7 + S)
                D1("Rate") = Val(cell(R, 8 + S))
                D1("RateAtWhichTaxDeducted") = Val(cell(R, 8 + S))
                D1("GrossingUpIndicator") = cell(R, 9 + S)

                D1("TDS") = Val(cell(R, 10 + S))
                D1("Surcharge") = Val(cell(R, 11 + S))
                D1("EducationCess") = Val(cell(R, 12 + S))
                D1("TDSDeducted") = Val(cell(R, 10 + S))
                D1("SurchargeDeducted") = Val(cell(R, 11 + S))
                D1("CessDeducted") = Val(cell(R, 12 + S))
                D1("TotalAmountOfTaxDeducted") = Val(cell(R, 13 + S))

                ' As in 26Q, a blank deduction date leaves DateofDeduction DBNull while the other
                ' two date fields take the blank text.
                If cell(R, 14 + S) <> "" Then
                    D1("DateofDeduction") = cell(R, 14 + S)
                End If
                D1("DateOnWhicheTaxDeducted") = cell(R, 14 + S)
                D1("DateofDepositOfTax") = cell(R, 14 + S)
                D1("TotalTaxDeposited") = Val(cell(R, 15 + S))
                D1("BankBranchCode") = cell(R, 16 + S)
                D1("BSRCode") = cell(R, 16 + S)
                D1("ChallanNoGivenByBank") = cell(R, 17 + S)
                D1("ChallanSerialNo") = Val(cell(R, 18 + S))

                Dim strReason As String = cell(R, 19 + S).ToUpper
                D1("ReasonForNonDeduction") = strReason
                D1("Reason") = strReason
                D1("NonLowerDeduction") = strReason
                ' Keeps the first non-blank reason of the sheet, as the 26Q fill does.
                If CertificateReason.Trim = "" And strReason <> "" Then
                    CertificateReason = strReason
                End If
                D1("CertificateNo") = cell(R, 20 + S)

                D1("TDSCODE") = cell(R, 21 + S).ToUpper
                D1("Remittancecode") = If(getRemittanceCode(cell(R, 22 + S)), "")
                D1("AckNoForm15CA") = cell(R, 23 + S)
                D1("CountryCode") = If(getCountryCode(cell(R, 24 + S)), "")
                D1("FlatNo") = cell(R, 25 + S)
                D1("NameOfPremises") = cell(R, 26 + S)
                D1("RoadStreetLane") = cell(R, 27 + S)
                D1("AreaLocality") = cell(R, 28 + S)
                D1("TownDistrictCity") = cell(R, 29 + S)
                D1("State") = cell(R, 30 + S)
                If Val(cell(R, 31 + S)) > 0 Then
                    D1("pin") = Val(cell(R, 31 + S))
                End If
                ' The whole address on one line, as the return file carries it.
                Dim strAddress As String = ""
                For k As Integer = 25 + S To 31 + S
                    strAddress = Trim(strAddress & " " & cell(R, k))
                Next
                D1("Address") = strAddress
                D1("EmailId") = cell(R, 34 + S)
                D1("ContactNo") = cell(R, 35 + S)
                D1("TIN_UID") = cell(R, 36 + S)
                D1("AmountCash_Withdrawal") = Val(cell(R, 37 + S))
                D1("AmountCash_Withdrawal_20Lac") = Val(cell(R, 38 + S))
                D1("AmountCash_Withdrawal_1Crore") = Val(cell(R, 39 + S))
                D1("TAXATION_115BAC") = cell(R, 40 + S).ToUpper

                ' A zero-payment row with no challan serial but a bank challan number takes the
                ' serial of the challan carrying that number.
                If dAmount = 0 And Val(D1("ChallanSerialNo")) = 0 And cell(R, 17 + S) <> "" Then
                    D1("ChallanSerialNo") = Val(GetChallanSrNo(Val(cell(R, 17 + S))))
                End If

                DT_DeducteeDetails.Rows.Add(D1)
            Next

            DT_DeducteeDetails.EndLoadData()
            If iDeducteeInfo > 0 Then
                DT_DeducteeDetails.AcceptChanges()
            End If
            workbook.EndUpdate()
            bWorkbookUpdating = False
            If dlTotalNoDeductee < 1 Then
                MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
            End If
        Catch ex As Exception
            If bWorkbookUpdating Then workbook.EndUpdate()
            CreateLog(ex, Me.Name, "FillDeductee27Q_Data -R:" & R)
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The 27Q counterpart of FillDeductee26QV_ViewReturn: rebuilds DT_DeducteeDetails from a
    ''' snapshot of its own rows, as the report needs them. Rows with a positive Rate are kept;
    ''' on a nil-challan return (ReturnNilChallan) the zero-rate rows follow them. Serials are
    ''' renumbered from 1 in that order, and every row gets the quarter's closing date. Each row
    ''' is copied whole, so the 27Q fields (remittance, country, address, TDSCODE ...) come
    ''' along. When the rounded tax (amount × rate / 100), or for a positive payment whose
    ''' rounded tax is 0 the entered TDS, is not positive, the deduction and deposit dates are
    ''' blanked and the challan serial becomes 0, except that a zero-payment row with a bank
    ''' challan number takes the serial of that challan.
    ''' </summary>
    Private Sub FillDeductee27QV_ViewReturn()
        Dim dtAllDeductees As DataTable = DT_DeducteeDetails.Copy
        CreateDeducteeDetails_table()
        Try
            iDeducteeInfo = 0
            Dim QuarterDate As Date = CDate(GetQuarterPeriodTo)

            Dim rowsToCopy As New List(Of DataRow)(dtAllDeductees.Select("Rate > 0"))
            If ReturnNilChallan = True Then
                rowsToCopy.AddRange(dtAllDeductees.Select("Rate = 0"))
            End If

            For Each row As DataRow In rowsToCopy
                iDeducteeInfo = iDeducteeInfo + 1
                Dim NewRow1 As DataRow = DT_DeducteeDetails.NewRow
                For Each col As DataColumn In DT_DeducteeDetails.Columns
                    If dtAllDeductees.Columns.Contains(col.ColumnName) Then
                        NewRow1(col.ColumnName) = row(col.ColumnName)
                    End If
                Next
                NewRow1("SerialNo") = iDeducteeInfo
                NewRow1("SrNo") = iDeducteeInfo
                NewRow1("QuarterDate") = QuarterDate

                Dim Itax As Double = Math.Round(Val(row("AmountofPayment")) * Val(row("Rate")) / 100, 0)
                If Itax = 0 AndAlso Val(row("AmountofPayment")) > 0 Then Itax = Val(row("TDS"))
                If Itax <= 0 Then
                    NewRow1("DateofDeduction") = DBNull.Value
                    NewRow1("DateOnWhicheTaxDeducted") = ""
                    NewRow1("DateofDepositOfTax") = ""
                    NewRow1("ChallanSerialNo") = 0
                End If
                If Val(NewRow1("AmountofPayment")) = 0 And Val(NewRow1("ChallanSerialNo")) = 0 And Trim(row("ChallanNoGivenByBank").ToString) <> "" Then
                    NewRow1("ChallanSerialNo") = Val(GetChallanSrNo(Val(row("ChallanNoGivenByBank"))))
                End If

                DT_DeducteeDetails.Rows.Add(NewRow1)
            Next

            If iDeducteeInfo > 0 Then
                DT_DeducteeDetails.AcceptChanges()
            End If
        Catch ex As Exception
            CreateLog(ex, Me.Name, "FillDeductee27QV_ViewReturn")
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#End Region

End Class
