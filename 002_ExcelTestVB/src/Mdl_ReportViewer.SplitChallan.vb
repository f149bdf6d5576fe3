' Builds the deductee annexure for one challan as a series of RTF part files and merges them into
' one report. It first clears the DeducteeFiles folder and computes challan-wide totals from DS12,
' filtered by srno. It then splits DS12.Tables(0) into chunks of up to 1000 rows. For each chunk
' it loads a template, adds row slots with AddRowsWithProgress, and fills every bkmkstart bookmark
' from one of three sources: the challan row ab of DS_Data, the precomputed totals or globals, or
' a chunk row picked by a per-name occurrence counter. Each chunk is saved as a numbered part, and
' the parts are merged by Merge1 in write order.
Imports System.IO
Imports Net.Sgoliver.NRtfTree.Core

Partial Module Mdl_ReportViewer

    ''' <summary>
    ''' srno is concatenated unquoted into DataTable filter expressions, so it must read as a
    ''' numeric literal, e.g. "3" gives "ChallanSerialNo=3". ab selects the challan row in
    ''' DS_Data.Tables(0), and xy is written into every cstm_count bookmark. The result is whatever
    ''' Merge1 returns, or "" if an exception reaches the outer Catch.
    ''' </summary>
    Public Function SplitChallan(DS_Data As DataSet, DS12 As DataSet, srno As String, ab As Integer, xy As Integer, ByRef cntclm As Integer, strProgressMsg As String) As String
        Dim mergedfilepath As Object = ""
        Dim mergedfilepath1 As Object = ""
        Dim filecount As Integer = 0
        Try

            Application.DoEvents()
            ' The folder is wiped and recreated because the merge step collects every file in it,
            ' so part files left from an earlier run would otherwise be merged into this report.
            If Directory.Exists(Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\") = True Then
                Directory.Delete(Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\", True)
            End If
            Directory.CreateDirectory(Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\")
            Dim TdsTotal, SurchargeTotal, CessTotal As Double
            Dim TaxDeductedTotal As Double
            ' When no row matches the filter, Compute returns DBNull; concatenating it with ""
            ' gives "", and Val("") is 0, so each total defaults to 0 instead of failing.
            TdsTotal = Val("" & DS12.Tables("Report26Deductee").Compute("sum(TDSDeducted)", "ChallanSerialNo=" & srno))
            SurchargeTotal = Val("" & DS12.Tables("Report26Deductee").Compute("sum(SurchargeDeducted)", "ChallanSerialNo=" & srno))
            CessTotal = Val("" & DS12.Tables("Report26Deductee").Compute("sum(CessDeducted)", "ChallanSerialNo=" & srno))
            ' Example: TDS 1000, surcharge 0 and cess 40 give 1040. This one figure feeds
            ' cstm_totaltaxdeducted2/3, cstm_totaltaxdeducted and cstm_totaltaxdeposited.
            TaxDeductedTotal = TdsTotal + SurchargeTotal + CessTotal

            Dim CashWithdrawalTotal As Double
            Dim PaymentTotal As Double
            ' CashWithdrawalTotal sums only 194N rows, and PaymentTotal sums every other section.
            ' They feed cstm_totalamountofcashwithdraw and cstm_amountofpayment respectively.
            CashWithdrawalTotal = Val("" & DS12.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & srno & "and SectionCode= '194N'"))
            PaymentTotal = Val("" & DS12.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & srno & "and SectionCode <>'194N'"))
            ' This is the chunk size and the running offset; each chunk becomes one RTF part file.
            Dim xRowcount As Integer = 1000
            Dim xSkipRows As Integer = 0
            Dim rowsBatch As DataRow() = Nothing
            Dim ds As New DataSet

            ' The batches come from DS12.Tables(0) as a whole, without the ChallanSerialNo filter
            ' used for the totals above.
            Do
                ' Select 1000 rows from the table
                rowsBatch = DS12.Tables(0).AsEnumerable().Skip(xSkipRows).Take(xRowcount).ToArray()
                ' Example: 2500 rows give batches of 1000, 1000 and 500, and the fourth, empty
                ' batch ends the loop, so ds holds three tables. With 0 rows no table is added and
                ' the page loop below never runs.
                If rowsBatch.Length > 0 Then
                    ' Create a new datatable from the selected rows
                    Dim newTbl As DataTable
                    ' CopyToDataTable keeps the source columns, so the bookmark names used as
                    ' column names below still resolve in each chunk.
                    newTbl = rowsBatch.CopyToDataTable()
                    ' Add a new datatable with the selected rows to the dataset
                    ds.Tables.Add(newTbl)
                End If
                ' The offset grows by a full batch even after a short batch; the next Skip then
                ' returns nothing, which ends the loop.
                xSkipRows += xRowcount
            Loop While rowsBatch.Length > 0


            ' This counter is declared outside the chunk loop, so cstm_rtotal0 numbering continues
            ' across part files instead of restarting at 1 in each one.
            Dim CntReportPageNo As Integer = 0

            For i As Integer = 0 To ds.Tables.Count - 1
                Dim rtfTree As New RtfTree
                Dim Srtffile As String = ""
                Dim sectioncode As String = ""
                Dim cmp_nm As String = ""
                Dim RowTaxDeducted As Double = 0.0
                ' This counts occurrences of each bookmark name within one chunk's tree and is
                ' recreated per chunk. The nth occurrence of a name maps to row n-1 of the chunk,
                ' which is how repeated row bookmarks line up with data rows.
                Dim hashKeyTracker As New Hashtable
                Dim rtfText1 As RtfTree

                ' Errors while copying or loading the template are swallowed, so processing
                ' continues with rtfTree as it stands.
                Try
                    If Directory.Exists(Application.StartupPath & "\RTFReporting") = False Then
                        Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                    End If

                    Srtffile = Application.StartupPath & "\RTFReporting\Annexure.rtf"
                    ' The first chunk uses the full Annexure template and every later chunk the
                    ' AnnexurePart template. Both are copied over the same working file, which is
                    ' overwritten on each pass.
                    If i = 0 Then
                        File.Copy(Application.StartupPath & "\Reports\26Q\Annexure.rtf", Srtffile, True)
                    Else
                        File.Copy(Application.StartupPath & "\Reports\26Q\AnnexurePart.rtf", Srtffile, True)
                    End If

                    rtfTree.LoadRtfFile(Srtffile)

                Catch ex As Exception

                End Try

                CreateLog("Start AddRows() DS12.Tables(0).Rows.Count = " & ds.Tables(i).Rows.Count, "mdl_ReportViewer", "Report_26_RTF_New_Heavy")
                ' This runs before the bookmarks are selected, so the walk below sees the tree as
                ' this call leaves it. The value passed is the chunk's last row index, e.g. 999
                ' for a full chunk.
                AddRowsWithProgress("1", rtfTree, ds.Tables(i).Rows.Count - 1, strProgressMsg)

                CreateLog("Finish AddRows()", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                ' Bookmarks are visited in document order, and that order matters: the occurrence
                ' counters and the shared sectioncode variable both depend on it.
                For Each bm As RtfTreeNode In rtfTree.RootNode.SelectNodes("bkmkstart")
                    ' Each bookmark has its own Try, so a bad value (an unparsable date, a missing
                    ' column, a row index past the chunk end) leaves only that bookmark unset and
                    ' the walk goes on.
                    Try

                        Dim bkmkValues As ArrayList = GetBkmkName(bm)
                        ' Entry 0 is used as the bookmark name and entry 1 as the target passed to
                        ' SetbkmkValue; a blank name or a missing target is skipped before the
                        ' counter is touched.
                        If bkmkValues(0).ToString() = "" Or bkmkValues(1) Is Nothing Then Continue For

                        Dim hashCounter As Integer = 0
                        ' The first sighting stores 0 and uses it; later sightings increment and
                        ' use the new value. Example: the third "PAN" bookmark gets counter 2 and
                        ' reads row 2 of the chunk.
                        If hashKeyTracker(bkmkValues(0)) IsNot Nothing Then
                            hashCounter = hashKeyTracker(bkmkValues(0))
                            hashKeyTracker(bkmkValues(0)) = hashCounter + 1
                            hashCounter = hashKeyTracker(bkmkValues(0))
                        Else
                            hashKeyTracker.Add(bkmkValues(0), 0)
                            hashCounter = hashKeyTracker(bkmkValues(0))
                        End If

                        If bkmkValues(0).ToString().ToLower() = "cstm_rtotal0" Then
                            CntReportPageNo = CntReportPageNo + 1
                            SetbkmkValue(bkmkValues(1), NullCheckString(CntReportPageNo))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_bsrcode".ToLower Then
                            ' Challan-level bookmarks read row ab of DS_Data.Tables(0), so every
                            ' part file shows the same challan values.
                            SetbkmkValue(bkmkValues(1), NullCheckString(DS_Data.Tables(0).Rows(ab).Item("BSRCodeChallan").ToString))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_challaninterest" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(DS_Data.Tables(0).Rows(ab).Item("ChallanInterest").ToString))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_transferchallanno" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(DS_Data.Tables(0).Rows(ab).Item("transferchallanno").ToString))
                        ElseIf bkmkValues(0).ToString().ToLower() = "transferchallanno" Then
                            ' The bare name (without the cstm_ prefix) reads from the current
                            ' chunk row, unlike cstm_transferchallanno above, which reads the
                            ' challan row.
                            SetbkmkValue(bkmkValues(1), NullCheckString(ds.Tables(i).Rows(hashCounter).Item("transferchallanno").ToString))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_quarterdate" Then
                            ' The stored value goes through its string form, is parsed by CDate,
                            ' and is shown as a short date in the current culture's format.
                            SetbkmkValue(bkmkValues(1), NullCheckString(FormatDateTime(CDate(ds.Tables(i).Rows(hashCounter).Item("QuarterDate").ToString), DateFormat.ShortDate)))
                        ElseIf bkmkValues(0).ToString().ToLower() = "xdepositedchallan" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(FormatDateTime(CDate(ds.Tables(i).Rows(hashCounter).Item("DateoftaxdepositedChallan").ToString), DateFormat.ShortDate)))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_amountchallan" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(DS_Data.Tables(0).Rows(ab).Item("totaltax").ToString))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_rtotal1" Then
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_tds" Then
                            ' Unlike most branches, the raw Double total is passed here without
                            ' NullCheckString.
                            SetbkmkValue(bkmkValues(1), TdsTotal)
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_surcharge" Then
                            SetbkmkValue(bkmkValues(1), SurchargeTotal)
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_educationcess" Then
                            SetbkmkValue(bkmkValues(1), CessTotal)
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totaltaxdeducted2" Then
                            SetbkmkValue(bkmkValues(1), TaxDeductedTotal)
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totaltaxdeducted3" Then
                            SetbkmkValue(bkmkValues(1), TaxDeductedTotal)
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totaldeposit" Then
                            ' This total is summed from DS_Data's Report26Deductee using its TDS,
                            ' Surcharge and EducationCess columns, not from the DS12 totals.
                            ' Example: a row with 500, 0 and 20 adds 520, and a DBNull cell adds 0
                            ' through Val("").
                            Dim totaldeposit As Double = 0
                            Dim DRvDeducteeF26Row() As DataRow = DS_Data.Tables("Report26Deductee").Select("ChallanSerialNo=" & srno)
                            For Each dr12 As DataRow In DRvDeducteeF26Row
                                totaldeposit = totaldeposit + Val("" & dr12("TDS")) + Val("" & dr12("Surcharge")) + Val("" & dr12("EducationCess"))
                            Next
                            SetbkmkValue(bkmkValues(1), totaldeposit)
                        ElseIf bkmkValues(0).ToString().ToLower() = "challaninterest" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(ds.Tables(i).Rows(hashCounter).Item("ChallanInterest").ToString))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_strcompname" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(strOrgnaisation))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_strtan" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(Global_TANNo))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_rtotal" Then
                            SetbkmkValue(bkmkValues(1), NullCheckString(" "))

                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_deducteecode" Then
                            ' Status "2" or "3" maps to deductee code "1"; any other status maps
                            ' to "2".
                            If ds.Tables(i).Rows(hashCounter).Item("status").trim = "2" Or ds.Tables(i).Rows(hashCounter).Item("status").trim = "3" Then
                                SetbkmkValue(bkmkValues(1), NullCheckString("1"))
                            Else
                                SetbkmkValue(bkmkValues(1), NullCheckString("2"))
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "addrow1" Then
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_section" Then
                            Dim strNature As String = ""
                            ' Only 194J (from FY 2020) and 194I receive a nature text; every other
                            ' section passes "" to getSectionCode. For 194I, a SecRate of 2 or
                            ' less gives machinery, e.g. 2 gives machinery and 10 gives land and
                            ' building.
                            If ds.Tables(i).Rows(hashCounter).Item("SectionCode").ToString.Trim = "194J" AndAlso Global_FYear >= 2020 Then
                                ' Together with the Else branch, call centre results whenever
                                ' SecRate is 2 or 1.5, whatever the reason.
                                If (Val(ds.Tables(i).Rows(hashCounter).Item("SecRate")) = 2 OrElse Val(ds.Tables(i).Rows(hashCounter).Item("SecRate")) = 1.5) AndAlso (ds.Tables(i).Rows(hashCounter).Item("Reason").ToString.Trim.ToUpper = "B" Or ds.Tables(i).Rows(hashCounter).Item("Reason").ToString.Trim.ToUpper = "D") Then
                                    strNature = "Business of operation of call centre"
                                Else
                                    If Val(ds.Tables(i).Rows(hashCounter).Item("SecRate")) = 2 Or Val(ds.Tables(i).Rows(hashCounter).Item("SecRate")) = 1.5 Then
                                        strNature = "Business of operation of call centre"
                                    Else
                                        strNature = "Fees for Professional or Technical Services"
                                    End If

                                End If
                            ElseIf ds.Tables(i).Rows(hashCounter).Item("SectionCode").ToString.Trim = "194I" Then
                                If Val(ds.Tables(i).Rows(hashCounter).Item("SecRate")) <= 2 Then
                                    strNature = "Rent on Machinery"
                                Else
                                    strNature = "Rent on Land and Building"
                                End If

                            End If

                            ' sectioncode outlives this bookmark within the chunk. The later
                            ' cstm_amtofcashwithdraw and amountofpayment bookmarks test it, so
                            ' they reflect the most recent cstm_section seen in document order.
                            sectioncode = getSectionCode(ds.Tables(i).Rows(hashCounter).Item("SectionCode"), strNature)
                            ' Rate is formatted to four decimals before comparing. Example: a Rate
                            ' of 2 becomes "2.0000" and yields 4IA, 10 becomes "10.0000" and
                            ' yields 4IB, and any other rate keeps the code from getSectionCode.
                            If sectioncode = "94I" And NullCheckString(Val(ds.Tables(i).Rows(hashCounter).Item("Rate")).ToString("0.0000")) = "2.0000" Then
                                SetbkmkValue(bkmkValues(1), NullCheckString("4IA"))
                            ElseIf sectioncode = "94I" And NullCheckString(Val(ds.Tables(i).Rows(hashCounter).Item("Rate")).ToString("0.0000")) = "10.0000" Then
                                SetbkmkValue(bkmkValues(1), NullCheckString("4IB"))
                            Else
                                SetbkmkValue(bkmkValues(1), NullCheckString(sectioncode))

                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_amtofcashwithdraw" Then
                            ' If no cstm_section bookmark has run yet in this chunk, sectioncode
                            ' is still "" and the branch writes "0".
                            If sectioncode = "94N" Then
                                SetbkmkValue(bkmkValues(1), NullCheckString(ds.Tables(i).Rows(hashCounter).Item("AmountofPayment")))
                            Else
                                SetbkmkValue(bkmkValues(1), "0")

                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "reason".ToLower() Then
                            ' Reason "D" is first folded into "B". Then, for 194J from FY 2020,
                            ' "B" is blanked, so both "B" and "D" end up empty for those rows.
                            Dim strreason As String = NullCheckString(ds.Tables(i).Rows(hashCounter).Item("Reason").ToString()).Trim
                            If strreason.Trim = "D" Then
                                strreason = "B"
                            End If
                            If Global_FYear >= 2020 AndAlso ds.Tables(i).Rows(hashCounter).Item("SectionCode").ToString.Trim = "194J" Then
                                If strreason = "B" Then
                                    strreason = ""
                                End If
                            End If
                            SetbkmkValue(bkmkValues(1), strreason)

                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totaltaxdeducted1" Then
                            ' This is the per-row sum, e.g. 100 + 0 + 4 = 104; DBNull or blank
                            ' cells count as 0 through Val.
                            RowTaxDeducted = Val(ds.Tables(i).Rows(hashCounter).Item("TDSDeducted")) + Val(ds.Tables(i).Rows(hashCounter).Item("SurchargeDeducted")) + Val(ds.Tables(i).Rows(hashCounter).Item("CessDeducted"))
                            SetbkmkValue(bkmkValues(1), NullCheckString(RowTaxDeducted))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_rate1" Then
                            ' Section 192A rows whose PAN holds one of the three placeholder
                            ' values get a fixed rate string. All other rows show Rate to two
                            ' decimals, e.g. 10 becomes "10.00".
                            If ds.Tables(i).Rows(hashCounter).Item("SectionCode") = "192A" And (ds.Tables(i).Rows(hashCounter).Item("PAN").ToString.ToUpper.Trim = "PANNOTAVBL" Or ds.Tables(i).Rows(hashCounter).Item("PAN").ToString.ToUpper.Trim = "PANINVALID" Or ds.Tables(i).Rows(hashCounter).Item("PAN").ToString.ToUpper.Trim = "PANAPPLIED") Then
                                SetbkmkValue(bkmkValues(1), NullCheckString("34.6080"))
                            Else
                                SetbkmkValue(bkmkValues(1), NullCheckString(Val(ds.Tables(i).Rows(hashCounter).Item("Rate")).ToString("0.00")))
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "amountofpayment" Then
                            ' 94N rows show 0 here because their amount appears in the
                            ' cash-withdrawal column instead.
                            If sectioncode = "94N" Then
                                SetbkmkValue(bkmkValues(1), "0")
                            Else
                                SetbkmkValue(bkmkValues(1), NullCheckString(ds.Tables(i).Rows(hashCounter).Item("amountofpayment")))
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_amountofpayment" Then
                            ' The column totals are written only into the last chunk's part and
                            ' left blank in earlier parts, so each total appears once, at the end
                            ' of the merged report.
                            If i = ds.Tables.Count - 1 Then
                                SetbkmkValue(bkmkValues(1), PaymentTotal)
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totalamountofcashwithdraw" Then
                            If i = ds.Tables.Count - 1 Then
                                SetbkmkValue(bkmkValues(1), NullCheckString(CashWithdrawalTotal))
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If

                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totaltaxdeducted" Then
                            If i = ds.Tables.Count - 1 Then
                                SetbkmkValue(bkmkValues(1), NullCheckString(TaxDeductedTotal))
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If

                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_totaltaxdeposited" Then
                            If i = ds.Tables.Count - 1 Then
                                SetbkmkValue(bkmkValues(1), NullCheckString(TaxDeductedTotal))
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_dateofdeposite" Then
                            ' A value whose NullCheckString form is "0" is treated as no deposit
                            ' date and left blank.
                            If NullCheckString(ds.Tables(i).Rows(hashCounter).Item("DateoftaxdepositedChallan")) <> "0" Then
                                SetbkmkValue(bkmkValues(1), NullCheckString(ds.Tables(i).Rows(hashCounter).Item("DateoftaxdepositedChallan")))
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_dateofpayment" Then
                            SetbkmkValue(bkmkValues(1), ds.Tables(i).Rows(hashCounter).Item("dateofpayment"))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_dateofdeduction" Then
                            ' The deduction date is shown only when Rate, converted by Val and
                            ' stripped of spaces, is not "0".
                            If NullCheckString(Val(ds.Tables(i).Rows(hashCounter).Item("Rate"))).Replace(" ", "") <> "0" Then
                                SetbkmkValue(bkmkValues(1), ds.Tables(i).Rows(hashCounter).Item("Dateofdeduction"))
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_tdsrateasper" Then
                            SetbkmkValue(bkmkValues(1), " ")
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_tottaxded1" Then
                            SetbkmkValue(bkmkValues(1), ds.Tables(i).Rows(hashCounter).Item("TDSDEducted"))
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_count".ToLower Then
                            SetbkmkValue(bkmkValues(1), xy)
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_dedref".ToLower Then
                            Dim PanCard As String = NullCheckString(ds.Tables(i).Rows(hashCounter).Item("PAN"))
                            ' A deductee reference is written only for the three PAN placeholder
                            ' values: SerialNo is passed through AddZero with width 10. Every
                            ' other PAN leaves the reference blank.
                            If PanCard.ToString.ToUpper = "PANNOTAVBL".ToUpper Or PanCard.ToString.ToUpper = "PANAPPLIED".ToUpper Or PanCard.ToString.ToUpper = "PANINVALID".ToUpper Then
                                SetbkmkValue(bkmkValues(1), AddZero(ds.Tables(i).Rows(hashCounter).Item("SerialNo"), 10))
                            Else
                                SetbkmkValue(bkmkValues(1), "")
                            End If
                        ElseIf bkmkValues(0).ToString().ToLower() = "insert1" Then
                        ElseIf bkmkValues(0).ToString().ToLower() = "cstm_tottaxded2" Then
                            SetbkmkValue(bkmkValues(1), ds.Tables(i).Rows(hashCounter).Item("TDSDEducted"))
                        Else
                            ' Any other bookmark name is used directly as a column name of the
                            ' chunk row; if no such column exists, the exception is swallowed and
                            ' the bookmark stays unset.
                            SetbkmkValue(bkmkValues(1), NullCheckString(ds.Tables(i).Rows(hashCounter).Item(bkmkValues(0))))
                        End If
                    Catch ex As Exception

                    End Try
                Next

                ' The filled tree goes to AppendSchedule together with rtfText1, and rtfText1 then
                ' receives a page break and is the object saved as this chunk's part.
                AppendSchedule(rtfText1, rtfTree)
                AddPageBreak(rtfText1)

                ' Parts are numbered from 1 in chunk order, e.g. DeductePart_1.rtf and
                ' DeductePart_2.rtf.
                filecount = filecount + 1
                CreateLog("Save  filecount = " & filecount, "mdl_ReportViewer", "SplitChallan")
                rtfText1.SaveRtf(Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\DeductePart_" & filecount & ".rtf")
                ' Both trees are dropped and a collection is forced before the next chunk is
                ' built, which keeps memory bounded when a challan has many chunks.
                rtfTree = Nothing
                rtfText1 = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()

            Next

            mergedfilepath1 = Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\Report_26Q_Return.rtf"
            ' The merge target sits in the same folder that is scanned next, so any existing copy
            ' is removed first and does not feed into its own merge.
            If IO.File.Exists(mergedfilepath1) = True Then
                IO.File.Delete(mergedfilepath1)
            End If
            Dim filePaths As String() = Directory.GetFiles(Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\")
            ' Sorting by write time keeps the parts in creation order. A name sort would put
            ' DeductePart_10 before DeductePart_2.
            Dim filePaths1 As String() = filePaths.OrderBy(Function(d) New FileInfo(d).LastWriteTime).ToArray()
            mergedfilepath = Merge1(filePaths1, mergedfilepath1)
        Catch ex As Exception
            ' Any exception outside the per-bookmark and template Try blocks is logged here and
            ' turns the result into "".
            CreateLog("Exception = " & ex.Message, "Mdl_ReportViewer", "SplitChallan")
            mergedfilepath = ""
        End Try
        Return mergedfilepath
    End Function

End Module
