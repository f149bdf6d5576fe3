' Builds the 26Q return report as numbered RTF page files in one folder and merges them into a
' single Report_26Q_Return.rtf. The challan, deductee and deductor tables are copied into the
' module-level DS, in that order, and a cover page plus a challan summary are filled and saved as
' 0.rtf. Each challan then gets its own annexure file numbered from 1, except that a challan with
' more than 1000 deductees goes to SplitChallan. A verification page is saved as the next number,
' and the files are merged in numeric order. Bookmarks are filled by name; when a name repeats, a
' per-name counter maps its n-th occurrence to data row n.
Imports System.IO

Partial Module Mdl_ReportViewer
    ''' <summary>
    ''' Receipt_No and isrevised are printed on the cover page as passed. Every quarter-dependent
    ''' field takes its quarter from the module's mdl_Qtr.
    ''' </summary>
    Async Sub Report_26_RTF_New_Heavy_Split(ByVal Report As String, ByVal Receipt_No As String, ByVal isrevised As String, ByVal qurt As String)

        CreateLog("Start Report", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")
        ' The wait message stays up until FinishWaiting runs. FinishWaiting is called on the
        ' template-error exit, in each catch below, and just before the finished report or folder
        ' is opened.
        StartWaiting("Preparing Report ...")
        Dim CmpInfo As New DataSet
        Dim dsCompanyExt As DataSet
        ' DS is module-level and is replaced here, so tables from an earlier report are dropped.
        ' The three Add calls below must keep challans at index 0, deductees at 1 and the deductor
        ' at 2, because the bookmark code reads DS.Tables(0) and DS.Tables(2) by position.
        mdl_ReportViewer.DS = New DataSet
        Dim destinationDirectory As String = ""
        Dim filecount As Integer = 0

        Dim TdsTotal As Double
        Dim InterestTotal As Double
        Dim OtherTotal As Double
        Dim LateFee As Double

        Dim totaltax As Double
        Dim Surcharge As Double
        Dim EducationCess As Double
        Dim totaldeducted As Double
        Dim dblAmountWithdrawal As Double
        Dim dblPaymentTotal As Double
        Dim DeducteeRecCount As Integer = 0
        Dim totaldeducteercd As Integer = 0
        ' This module-level counter is reset for every run. The annexure loop combines it with
        ' filecountaftersplit to choose the next page-file number.
        mdl_ReportViewer.filecountwithoutsplit = 0

        ' Challan Models
        Dim dtview As DataView

        ' sort challan on serial no and date of deposit for excel
        dtview = New DataView(DT_ChallanDetails) With {.Sort = "SerialNo,DateoftaxdepositedChallan Asc"}
        ' ToTable(True, empty array) keeps every column and drops rows that are identical in all
        ' of them, so an exact duplicate challan appears only once. The rows keep the view's
        ' order: by serial number, then by deposit date.
        Dim dtSum As DataTable = dtview.ToTable(True, New String() {})
        ' The challan loop later fetches this table as "Report26challan". That works because
        ' DataSet table lookup ignores case when only one table matches.
        dtSum.TableName = "Report26Challan"
        DS.Tables.Add(dtSum.Copy)

        ''check Folder Exist for dest direcctory if not then create directory (folder)


        If Not Directory.Exists(Application.StartupPath & " \TDS_Report\Report_26Q_Return") Then
            Try
                Directory.CreateDirectory(Application.StartupPath & "\TDS_Report\Report_26Q_Return")
            Catch wx As Exception

            End Try

        Else
            Try
                Directory.Delete(Application.StartupPath & " \TDS_Report\Report_26Q_Return", True)
                Directory.CreateDirectory(Application.StartupPath & "\TDS_Report\Report_26Q_Return")
            Catch ex As Exception

            End Try
        End If

        Dim FullPath As String = Application.StartupPath & "\TDS_Report\Report_26Q_Return"

        ' Files still left at the top of the folder are deleted one by one. GetFiles does not
        ' recurse, so subfolders are not touched here.
        If Directory.EnumerateFiles(FullPath).Count > 0 Then
            For Each deloldrtf In Directory.GetFiles(FullPath)
                File.Delete(deloldrtf)
            Next
        End If

        'loop in each challan

        Dim reccount As Integer = CInt(Math.Round(Val(NullCheckString(DT_ChallanDetails.Compute("MAX(SerialNo)", "")))))
        'code standerdisatoin 06 Dec
        Dim deactivedeductee() As DataRow 'get all the deductee name who not have any challan
        deactivedeductee = DT_DeducteeDetails.Select("Rate = 0")

        'get challan wise deductee 22 jan 2019
        Dim transferchallan As New DataTable
        ' In multi-user mode each deductee's challan text fields become "##"-joined strings: an empty
        ' TransferChallanNo plus challan "T1" becomes "##T1". Columns are added only when missing,
        ' so calling this again on the same table adds no duplicates.
        If mdlregistrationcheck.Glb_TDSType = "MULTIUSER" Then
            ' The columns are added to the shared DT_DeducteeDetails itself, not to a copy, so
            ' they remain on that table after this report finishes.
            If Not DT_DeducteeDetails.Columns.Contains("TransferChallanNo") Then
                DT_DeducteeDetails.Columns.Add("TransferChallanNo", GetType(String))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("Latefee") Then
                DT_DeducteeDetails.Columns.Add("Latefee", GetType(Double))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("TotalTAX") Then
                DT_DeducteeDetails.Columns.Add("TotalTAX", GetType(Double))
            End If


            If Not DT_DeducteeDetails.Columns.Contains("BSRCodeChallan") Then
                DT_DeducteeDetails.Columns.Add("BSRCodeChallan", GetType(String))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("DateoftaxdepositedChallan") Then
                DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("ChallanInterest") Then
                DT_DeducteeDetails.Columns.Add("ChallanInterest", GetType(Double))
            End If


            ' Each challan row pushes its values onto the deductees whose ChallanSerialNo equals
            ' its serial number. A deductee that matches no challan is left unchanged. When two
            ' challan rows share a serial number, both append, giving for example "##T1##T2".
            For Each chrow As DataRow In DT_ChallanDetails.Rows
                ' Val turns the serial into a number, so the filter text becomes, for example,
                ' "ChallanSerialNo =7" and the comparison is numeric.
                Dim did() As DataRow = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(chrow("SerialNo")))
                If did.Length > 0 Then
                    Array.ForEach(Of DataRow)(did.ToArray, Sub(rw)
                                                               rw("TransferChallanNo") = NullCheckString(rw("TransferChallanNo")) + "##" + chrow("TransferChallanNo")
                                                           End Sub)


                    Array.ForEach(Of DataRow)(did.ToArray, Sub(rw)
                                                               rw("BSRCodeChallan") = NullCheckString(rw("BSRCodeChallan")) + "##" + NullCheckString(chrow("BSRCodeChallan"))
                                                           End Sub)


                    ' A "##"-joined text can't go into this Date column: the deductee takes its
                    ' challan's deposit date.
                    Array.ForEach(Of DataRow)(did.ToArray, Sub(rw)
                                                               rw("DateoftaxdepositedChallan") = chrow("DateoftaxdepositedChallan")
                                                           End Sub)


                End If
            Next

            ' The table is renamed so that its copy in DS, and every view taken from it later,
            ' carry the name Report26Deductee. The per-challan lookups
            ' ds12.Tables("Report26Deductee") depend on that name.
            DT_DeducteeDetails.TableName = "Report26Deductee"
        Else
            If Not DT_DeducteeDetails.Columns.Contains("TransferChallanNo") Then
                DT_DeducteeDetails.Columns.Add("TransferChallanNo", GetType(String))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("Latefee") Then
                DT_DeducteeDetails.Columns.Add("Latefee", GetType(Double))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("TotalTAX") Then
                DT_DeducteeDetails.Columns.Add("TotalTAX", GetType(Double))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("BSRCodeChallan") Then
                DT_DeducteeDetails.Columns.Add("BSRCodeChallan", GetType(String))
            End If

            If Not DT_DeducteeDetails.Columns.Contains("DateoftaxdepositedChallan") Then
                DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
            End If


            If Not DT_DeducteeDetails.Columns.Contains("ChallanInterest") Then
                DT_DeducteeDetails.Columns.Add("ChallanInterest", GetType(Double))
            End If


            ' Outside multi-user mode the text fields only pass through NullCheckString. Nothing
            ' is joined, and each deductee keeps its own transfer challan number and BSR code.
            For Each chrow As DataRow In DT_ChallanDetails.Rows
                Dim did() As DataRow = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(chrow("SerialNo")))
                If did.Length > 0 Then
                    Array.ForEach(Of DataRow)(did.ToArray, Sub(rw)
                                                               rw("TransferChallanNo") = NullCheckString(rw("TransferChallanNo"))
                                                           End Sub)


                    Array.ForEach(Of DataRow)(did.ToArray, Sub(rw)
                                                               rw("BSRCodeChallan") = NullCheckString(rw("BSRCodeChallan"))
                                                           End Sub)

                    ' The deductee takes its challan's deposit date: the blank text NullCheckString gives for
                    ' a deductee that has none can't go into this Date column.
                    Array.ForEach(Of DataRow)(did.ToArray, Sub(rw)
                                                               rw("DateoftaxdepositedChallan") = chrow("DateoftaxdepositedChallan")
                                                           End Sub)


                End If
            Next

            DT_DeducteeDetails.TableName = "Report26Deductee"
        End If

        ' DS gets a copy, so later changes to DT_DeducteeDetails do not reach DS.Tables(1). The
        ' per-challan views in the loop below, however, read DT_DeducteeDetails directly.
        DS.Tables.Add(DT_DeducteeDetails.Copy())

        ' The total deductee count is the denominator in the progress message ("… deductees out of
        ' N").
        DeducteeRecCount = DT_DeducteeDetails.Rows.Count

        DS.Tables.Add(DT_DeductorDetails.Copy())

        ' These are report-wide totals over every challan row, printed on the summary page.
        ' Compute gives DBNull when there are no rows. Val reads only the leading number of the
        ' text, so text without one becomes 0.
        TdsTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TDS)", "")))
        InterestTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanInterest)", "")))
        OtherTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanOthers)", "")))
        LateFee = Val(NullCheckString(DT_ChallanDetails.Compute("sum(Latefee)", "")))
        totaltax = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TotalTAX)", "")))

        ' From this point the three DS tables are in place, and the page builders read them by
        ' position.
        CreateLog("Master Data Filled in DataSet Report", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")
        'Code standerdisation 
        Try

            ' The check, uncheck and page-break trees are module-level and are loaded before any
            ' page is built. If any of the three files cannot be loaded, the method stops here
            ' with a message, and no page file is written.
            objCheck = New Net.Sgoliver.NRtfTree.Core.RtfTree
            objUnCheck = New Net.Sgoliver.NRtfTree.Core.RtfTree
            objPgBrk = New Net.Sgoliver.NRtfTree.Core.RtfTree

            objCheck.LoadRtfFile(Application.StartupPath & "\Check.rtf")
            objUnCheck.LoadRtfFile(Application.StartupPath & "\UnCheck.rtf")
            objPgBrk.LoadRtfFile(Application.StartupPath + "\PgBreak.rtf")
        Catch ex As Exception
            FinishWaiting()
            MessageBox.Show("Please put the templates in the target folder.")
            Exit Sub
        End Try

        Try
            '22-10-2018
            '-------------Start Top page creation and filling
            Dim objtoppg As Net.Sgoliver.NRtfTree.Core.RtfTree

            Dim objSchvi As New Net.Sgoliver.NRtfTree.Core.RtfTree
            Dim strPrefil As String = ""

            Try
                If Not Directory.Exists(Application.StartupPath & "\RTFReporting") Then
                    Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                End If

                ' The template is copied and then loaded from the copy, so the file under Reports
                ' is never written. If the copy or load fails, the report ends with an error
                ' message.
                strPrefil = Application.StartupPath + "\RTFReporting\TDS Main 26Q.rtf"
                File.Copy(Application.StartupPath + "\Reports\26Q\TDS Main 26Q.rtf", strPrefil, True)
                objSchvi.LoadRtfFile(strPrefil)
            Catch ex As Exception
                Throw
            End Try

            ' GetBkmkName returns the bookmark's name at index 0 and, at index 1, the item that
            ' SetbkmkValue writes to. Entries with an empty name or no item are skipped.
            For Each bkmkst In objSchvi.RootNode.SelectNodes("bkmkstart")
                ' Each bookmark has its own Try, so a failure such as a missing column leaves only
                ' that bookmark unfilled and the loop carries on. Every bookmark loop in this
                ' method works the same way.
                Try
                    Dim a As ArrayList = GetBkmkName(bkmkst)

                    If a(0).ToString() = "" Or a(1) Is Nothing Then
                        Continue For
                    End If

                    ' A name that matches a deductor column is filled from deductor row 0, with
                    ' two exceptions: tanno takes the global TAN and dateofdeduction is left as it
                    ' is. The cstm_ names below are checked only when the name is not a deductor
                    ' column.
                    If mdl_ReportViewer.DS.Tables(2).Columns.Contains(a(0)) Then
                        If a(0).ToString().ToLower() = "tanno" Then
                            SetbkmkValue(a(1), mdlData.Global_TANNo)
                        ElseIf a(0).ToString().ToLower() = "dateofdeduction" Then

                        Else
                            SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item(a(0))))
                        End If
                    ElseIf a(0).ToString().ToLower() = "cstm_tokenno" Then
                        SetbkmkValue(a(1), "")
                    ElseIf a(0).ToString().ToLower() = "qtrend" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("Q")))
                    ElseIf a(0).ToString().ToLower() = "cstm_isrevised" Then
                        SetbkmkValue(a(1), NullCheckString(isrevised))
                    ElseIf a(0).ToString().ToLower() = "cstm_receiptno" Then
                        SetbkmkValue(a(1), NullCheckString(Receipt_No))
                    ElseIf a(0).ToString().ToLower() = "cstm_strstatus" Then
                        SetbkmkValue(a(1), mdl_ReportViewer.DS.Tables(2).Rows(0).Item("orgtype"))
                    ElseIf a(0).ToString().ToLower() = "cstm_fy" Then
                        ' The financial year is printed as a span. For example, a Global_FYear of
                        ' 2019 prints "2019-2020".
                        SetbkmkValue(a(1), NullCheckString(mdlregistrationcheck.Global_FYear) & "-" & NullCheckString(mdlregistrationcheck.Global_FYear + 1)) '12 Mar 2019
                    ElseIf a(0).ToString().ToLower() = "cstm_email1" Then
                        SetbkmkValue(a(1), strResEmail)
                    ElseIf a(0).ToString().ToLower() = "cstm_gdn" Then
                        ' The GDN text depends on the organisation type, compared without regard
                        ' to case. Central government prints OrgName, state government prints
                        ' State, and any other type prints nothing.
                        Dim strOrgType As String = mdl_ReportViewer.DS.Tables(2).Rows(0).Item("OrgType")
                        Dim strGDN As String = ""
                        If UCase(strOrgType) = UCase("Central Government") Then
                            strGDN = NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("OrgName"))
                        ElseIf UCase(strOrgType) = UCase("State Government") Then
                            strGDN = NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("State"))
                        Else
                            strGDN = ""
                        End If
                        SetbkmkValue(a(1), strGDN)
                    ElseIf a(0).ToString().ToLower() = "cstm_datefi" Then
                        Dim strdateof As String = ""

                        ' mdl_Qtr is compared with upper-case "Q1" to "Q4", so a lower-case
                        ' quarter or any other value prints an empty date.
                        If mdl_Qtr = "q1".ToUpper() Then
                            strdateof = "30 June"
                        ElseIf mdl_Qtr = "q2".ToUpper() Then
                            strdateof = "30 September"
                        ElseIf mdl_Qtr = "q3".ToUpper() Then
                            strdateof = "31 December"
                        ElseIf mdl_Qtr = "q4".ToUpper() Then
                            strdateof = "31 March"
                        End If

                        SetbkmkValue(a(1), strdateof)
                    ElseIf a(0).ToString().ToLower() = "cstm_Qtrend".ToLower() Then
                        Dim strdate As String = ""

                        ' Quarters 1 to 3 end in the starting year and quarter 4 ends in the next
                        ' year. With Global_FYear 2019, Q2 prints 2019 and Q4 prints 2020.
                        If mdl_Qtr = "q1".ToUpper() Or mdl_Qtr = "q2".ToUpper() Or mdl_Qtr = "q3".ToUpper() Then
                            strdate = CStr(mdlregistrationcheck.Global_FYear)
                        ElseIf mdl_Qtr = "q4".ToUpper() Then
                            strdate = CStr(mdlregistrationcheck.Global_FYear + 1)
                        End If

                        SetbkmkValue(a(1), strdate)

                    ElseIf a(0).ToString().ToLower() = "cstm_name1" Then
                        ' The ministry name is printed only for state or central government
                        ' deductors, compared in upper case. Every other organisation type gets a
                        ' blank; the AIN code below follows the same rule.
                        If mdl_ReportViewer.DS.Tables(2).Rows(0).Item("orgtype").ToString().ToUpper() = "STATE GOVERNMENT".ToUpper Or mdl_ReportViewer.DS.Tables(2).Rows(0).Item("orgtype").ToString().ToUpper() = "Central Government".ToUpper Then
                            SetbkmkValue(a(1), MinistryName)
                        Else
                            SetbkmkValue(a(1), "")
                        End If
                    ElseIf a(0).ToString().ToLower() = "cstm_tanreg" Then
                        SetbkmkValue(a(1), mdlData.Global_TANNo)
                    ElseIf a(0).ToString().ToLower() = "cstm_aincode" Then
                        '18 Mar

                        If mdl_ReportViewer.DS.Tables(2).Rows(0).Item("orgtype").ToString().ToUpper() = "STATE GOVERNMENT".ToUpper Or mdl_ReportViewer.DS.Tables(2).Rows(0).Item("orgtype").ToString().ToUpper() = "central GOVERNMENT".ToUpper Then
                            SetbkmkValue(a(1), strAinNo)
                        Else
                            SetbkmkValue(a(1), "")
                        End If
                    ElseIf a(0).ToString().ToLower() = "cstm_mobilenum".ToLower() Then
                        ' dsCompanyExt is never filled; the mobile number is the one the normal report prints.
                        SetbkmkValue(a(1), MobileNo)
                    ElseIf a(0).ToString().ToLower() = "cstm_Panno".ToLower() Then
                        SetbkmkValue(a(1), mdl_ReportViewer.DS.Tables(2).Rows(0).Item("respan"))
                    End If
                Catch ex As Exception
                End Try
            Next

            ' The filled cover page is appended to objtoppg and followed by a page break. The
            ' challan summary is added to the same tree, and both are saved together as 0.rtf.
            AppendSchedule(objtoppg, objSchvi)
            AddPageBreak(objtoppg)

            '----- Start Second Page Part

            Dim objSchTT As New Net.Sgoliver.NRtfTree.Core.RtfTree
            Dim strPrefil1 As String = ""

            ' Unlike the cover page, a failure to copy or load TT.rtf is not reported here, and
            ' the method goes on with objSchTT as it was before the load.
            Try
                If Not Directory.Exists(Application.StartupPath & "\RTFReporting") Then
                    Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                End If

                strPrefil1 = Application.StartupPath + "\RTFReporting\TT.rtf"
                File.Copy(Application.StartupPath + "\Reports\26Q\TT.rtf", strPrefil1, True)
                objSchTT.LoadRtfFile(strPrefil1)
            Catch ex As Exception

            End Try

            ' AddRows is given the challan count minus one. The counters below map the n-th
            ' occurrence of a name to challan row n, so the page needs one occurrence of each row
            ' bookmark per challan.
            AddRows("1", objSchTT, mdl_ReportViewer.DS.Tables(0).Rows.Count - 1)

            ' This table counts how often each bookmark name has been seen on the summary page.
            ' The first occurrence maps to 0, the next to 1, and so on: with three challans, the
            ' third cstm_bsrcode reads challan row 2. Keys are the names as written, so case
            ' matters.
            Dim SummaryBookmarkCounts As New Hashtable

            For Each bkmkst In objSchTT.RootNode.SelectNodes("bkmkstart")
                Try
                    Dim a As ArrayList = GetBkmkName(bkmkst)

                    If a(0).ToString() = "" Or a(1) Is Nothing Then
                        Continue For
                    End If

                    Dim intCount As Integer = -1


                    If SummaryBookmarkCounts.Item(a(0)) IsNot Nothing Then
                        intCount = SummaryBookmarkCounts.Item(a(0))
                        SummaryBookmarkCounts.Item(a(0)) = intCount + 1
                        intCount = SummaryBookmarkCounts.Item(a(0))
                    Else
                        SummaryBookmarkCounts.Add(a(0), 0)
                        intCount = SummaryBookmarkCounts.Item(a(0))
                    End If
                    'code standerdisation 06 Dec
                    If a(0).ToString().ToLower() = "cstm_rtotal0" Then
                        SetbkmkValue(a(1), NullCheckString(intCount + 1))
                    ElseIf a(0).ToString().ToLower() = "cstm_modeofdep".ToLower() Then
                        ' A BookEntry of "Y" prints mode B. Any other value, blank included,
                        ' prints C.
                        If NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("BookEntry")) = "Y" Then
                            SetbkmkValue(a(1), "B")
                        Else
                            SetbkmkValue(a(1), "C")
                        End If
                    ElseIf a(0).ToString().ToLower() = "cstm_minorchallanhead" Then
                        ' The minor head always comes from the first challan row, whatever the
                        ' occurrence.
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(0).Item("Minorhead")))
                    ElseIf a(0).ToString().ToLower() = "cstm_bsrcode" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("BSRCodeChallan").ToString()))
                    ElseIf mdl_ReportViewer.DS.Tables(0).Columns.Contains(a(0)) Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item(a(0))))
                    ElseIf a(0).ToString().ToLower() = "cstm_tds" Then
                        SetbkmkValue(a(1), NullCheckString(TdsTotal))
                    ElseIf a(0).ToString().ToLower() = "cstm_dateoftaxdeposited" Then
                        ' A deposit date whose text is "0" prints as a blank instead.
                        If NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("DateoftaxdepositedChallan")) <> "0" Then
                            SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("DateoftaxdepositedChallan")))
                        Else
                            SetbkmkValue(a(1), "")
                        End If
                    ElseIf a(0).ToString().ToLower() = "cstm_interest" Then
                        SetbkmkValue(a(1), NullCheckString(InterestTotal))
                    ElseIf a(0).ToString().ToLower() = "cstm_other" Then
                        SetbkmkValue(a(1), NullCheckString(OtherTotal))
                    ElseIf a(0).ToString().ToLower() = "cstm_totaltax" Then
                        SetbkmkValue(a(1), NullCheckString(totaltax))
                    ElseIf a(0).ToString().ToLower() = "cstm_surcharge" Then
                        SetbkmkValue(a(1), NullCheckString(LateFee))
                    ElseIf a(0).ToString().ToLower() = "cstm_respname" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespName")))
                    ElseIf a(0).ToString().ToLower() = "cstm_town" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("Town")))
                    ElseIf a(0).ToString().ToLower() = "cstm_printdate" Then
                        ' The print date is today's date in day/month/four-digit-year form,
                        ' independent of the system date format.
                        SetbkmkValue(a(1), NullCheckString(DateTime.Now.ToString("dd/MM/yyyy")))
                    ElseIf a(0).ToString().ToLower() = "cstm_respname1" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespName")))
                    ElseIf a(0).ToString().ToLower() = "cstm_respdesignation" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespDesignation")))
                    ElseIf a(0).ToString().ToLower() = "cstm_transferchallanno".ToLower() Then
                        SetbkmkValue(a(1), mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("transferchallanno"))
                    ElseIf a(0).ToString().ToLower() = "Interest".ToLower() Then
                        SetbkmkValue(a(1), mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("ChallanInterest"))
                    ElseIf a(0).ToString().ToLower() = "others".ToLower() Then
                        SetbkmkValue(a(1), mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item("ChallanOthers"))
                    ElseIf a(0).ToString().ToLower() = "addrow1" Then
                    ElseIf a(0).ToString().ToLower() = "insert1".ToLower() Then
                    Else
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(intCount).Item(a(0))))
                    End If

                Catch ex As Exception
                End Try
            Next




            ' The summary page joins the cover in objtoppg, followed by a page break, before the
            ' pair is saved.
            AppendSchedule(objtoppg, objSchTT)
            AddPageBreak(objtoppg)

            ' Page 0 is numbered first, so it opens the merged report.
            objtoppg.SaveRtf(Application.StartupPath + "\TDS_Report\Report_26Q_Return\" + "0" + ".rtf")

            ' No file is added to this list in this method.
            Dim filearray1 As New ArrayList

            '------------------------------------------------------------------------------------------------------------------------------------

            Dim Counterofcallan As Integer = 0

            ' hstbl is replaced for each challan that is not split, so bookmark counting restarts
            ' at 0 in every annexure.
            Dim hstbl As New Hashtable
            ' This is the 1-based position of the row in the challan table. It counts every row,
            ' including skipped repeats, and cstm_count prints it.
            Dim ChallanRowNumber As Integer = 0
            ' dcr is the 0-based index of the current row in DS.Tables(0). Challan-level fields in
            ' the annexure are read from Rows(dcr), which lines up because the loop walks that
            ' same table in order.
            Dim dcr As Integer = -1
            Dim deducteecountforcallanwithoutsplit As Integer = 0
            ' The annexure pages of one challan are collected in this tree. It is set to Nothing
            ' after each save, so every page file holds a single challan.
            Dim objSchChallan As Net.Sgoliver.NRtfTree.Core.RtfTree

            ' The challan row count is the denominator in the progress text, and perdone counts
            ' the challans actually processed.
            Dim chdb As Double = DS.Tables("Report26challan").Rows.Count
            Dim perdone As Double = 0
            Dim ProgressMessage = ""

            For Each dr As DataRow In DS.Tables("Report26challan").Rows
                dcr = dcr + 1
                Dim cal_Tot_Dedcts = 0
                ChallanRowNumber = ChallanRowNumber + 1
                ' The rows are sorted by serial number, so a row whose serial equals the previous
                ' row's is skipped. A challan with serial 0 equals the starting value and is
                ' skipped as well.
                If dr("serialno") <> Counterofcallan Then
                    Counterofcallan = CInt(dr("serialno"))
                    perdone += 1

                    ' The view gives this challan's deductees only, sorted by name, section and
                    ' rate, and the distinct ToTable drops rows that are identical in every
                    ' column. Because the view reads DT_DeducteeDetails, the multi-user joined
                    ' fields are included.
                    dtview = New DataView(DT_DeducteeDetails) With {.Sort = "DeducteeName,SectionCode,Rate Asc", .RowFilter = "ChallanSerialNo=" & Counterofcallan}
                    Dim dtdeductee As DataTable = dtview.ToTable(True, New String() {})

                    ' This is a running deductee total across challans, used only in the log and
                    ' the progress text.
                    totaldeducteercd = totaldeducteercd + dtdeductee.Rows.Count
                    CreateLog("challanDDRecordcount = " + CStr(totaldeducteercd) + " ## dtble.Rows.Count = " + CStr(dtdeductee.Rows.Count), "mdl_ReportViewer", "Report_26_RTF_New_Heavy_Split")

                    ProgressMessage = "Preparing..." & perdone & " Challan out of " & chdb & " and " & totaldeducteercd & " deductees out of " & DeducteeRecCount & "."

                    ' DoEvents lets the form repaint while this long loop holds the UI thread.
                    ' Glb_Generating_OutputMsg is set to the same progress text that StartWaiting
                    ' shows.
                    Application.DoEvents()
                    Glb_Generating_OutputMsg = ProgressMessage
                    Application.DoEvents()
                    StartWaiting(ProgressMessage)

                    ' sort serial no
                    Dim ds12 As New DataSet
                    ' The copied table keeps the source name Report26Deductee, because
                    ' DataView.ToTable copies the table name. Every
                    ' ds12.Tables("Report26Deductee") lookup below depends on this.
                    ds12.Tables.Add(dtdeductee.Copy)

                    '---------------------------------------NEW CODE----------------------------------------

                    If ds12.Tables(0).Rows.Count > 1000 Then
                        ' Only challans with more than 1000 deductees are split; exactly 1000
                        ' still go through the normal annexure. ChallanNoCount is not declared in
                        ' this method and counts these split challans.
                        ChallanNoCount = ChallanNoCount + 1
                        ' SplitChallan returns the paths of the files it wrote, joined by commas.
                        ' The split below drops empty entries.
                        Dim NewFilename As String = SplitChallan(DS, ds12, Counterofcallan, dcr, ChallanRowNumber, cal_Tot_Dedcts, ProgressMessage)

                        Dim arrayPropFile As String() =
                       NewFilename.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

                        If arrayPropFile.Count > 0 Then
                            ' The folder dialog appears only for the first split challan, and
                            ' later ones reuse the chosen folder. dirpathfirstindex keeps the
                            ' first file's name relative to the DeducteeFiles folder and later
                            ' becomes the name of the copied merged report.
                            If destinationDirectory.Length = 0 Then
                                Dim folderselect As New FolderBrowserDialog
                                If (folderselect.ShowDialog = Windows.Forms.DialogResult.OK) Then
                                    destinationDirectory = folderselect.SelectedPath
                                    dirpathfirstindex = arrayPropFile(0).Replace(Application.StartupPath & "\TDS_Report\Report_26Q_Return\DeducteeFiles\", "")
                                End If

                            End If
                        Else
                            destinationDirectory = arrayPropFile(0).ToString()
                        End If


                        ' With the folder dialog cancelled, the split files stay where they were written.
                        If destinationDirectory.Length > 0 Then
                            For i As Integer = 0 To arrayPropFile.Count - 1
                                ' Each file is copied under its own name, taken after the last
                                ' backslash. File.Copy without overwrite throws if that name
                                ' already exists in the folder, which ends in the outer error
                                ' message.
                                File.Copy(arrayPropFile(i).ToString(), destinationDirectory & "\" & arrayPropFile(i).Split("\")(arrayPropFile(i).Split("\").Count - 1))
                            Next
                        End If
                        ' filecount also steps once for each split challan. The
                        ' filecountaftersplit flag below decides whether a later annexure numbers
                        ' from filecount or from filecountwithoutsplit.
                        filecount = filecount + 1
                        CreateLog("Save  filecount = " + CStr(filecount), "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                    Else
                        totaldeducted = 0
                        ' Val("" & x) turns a DBNull sum into 0.
                        ' TdsTotal is overwritten here with this challan's TDS. The summary page
                        ' already used the all-challan total, so it must stay filled and saved
                        ' before this loop starts.
                        TdsTotal = Val("" & ds12.Tables("Report26Deductee").Compute("sum(TDSDeducted)", "ChallanSerialNo=" & Counterofcallan))
                        ' Surcharge and cess are this challan's sums, taken in the same way as its
                        ' TDS.
                        Surcharge = Val("" & ds12.Tables("Report26Deductee").Compute("sum(SurchargeDeducted)", "ChallanSerialNo=" & Counterofcallan))
                        EducationCess = Val("" & ds12.Tables("Report26Deductee").Compute("sum(CessDeducted)", "ChallanSerialNo=" & Counterofcallan))
                        ' totaldeducted is TDS plus surcharge plus cess for this challan, for
                        ' example 1000 + 0 + 40 = 1040. The same value prints in all four
                        ' total-deducted and total-deposited bookmarks.
                        totaldeducted = TdsTotal + Surcharge + EducationCess
                        ' Payments are split by section. Rows with SectionCode 194N are summed as
                        ' cash withdrawal, and every other section is summed as payment.
                        dblAmountWithdrawal = Val("" & ds12.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & Counterofcallan & "and SectionCode= '194N'"))
                        dblPaymentTotal = Val("" & ds12.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & Counterofcallan & "and SectionCode <>'194N'"))
                        Dim dcr1 As Integer = 0
                        Dim objPanSchedule As New Net.Sgoliver.NRtfTree.Core.RtfTree
                        Dim strTFFileVi As String = ""
                        Dim secval As String = ""
                        Dim Totdedtot As Double = 0
                        hstbl = New Hashtable

                        ' A failure to copy or load the annexure template is not reported, and the
                        ' bookmark loop runs on whatever objPanSchedule then holds.
                        Try
                            If Not Directory.Exists(Application.StartupPath & "\RTFReporting") Then
                                Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                            End If

                            strTFFileVi = Application.StartupPath + "\RTFReporting\Annexure.rtf"
                            File.Copy(Application.StartupPath + "\Reports\26Q\Annexure.rtf", strTFFileVi, True)
                            objPanSchedule.LoadRtfFile(strTFFileVi)
                        Catch ex As Exception

                        End Try
                        CreateLog("Start AddRows() DS12.Tables(0).Rows.Count = " + CStr(ds12.Tables(0).Rows.Count), "mdl_ReportViewer", "Report_26_RTF_New_Heavy_Split")

                        ' As on the summary page, the row count minus one is passed, so each row
                        ' bookmark occurs once per deductee. The progress text is passed along so
                        ' it can be shown while rows are added.
                        AddRowsWithProgress("1", objPanSchedule, ds12.Tables(0).Rows.Count - 1, ProgressMessage)
                        CreateLog("Finish AddRows()", "mdl_ReportViewer", "Report_26_RTF_New_Heavy_Split")

                        For Each bkmkst In objPanSchedule.RootNode.SelectNodes("bkmkstart")
                            Try
                                Dim a As ArrayList = GetBkmkName(bkmkst)

                                If a(0).ToString() = "" Or a(1) Is Nothing Then
                                    Continue For
                                End If

                                Dim intCount As Integer = -1


                                ' Per-name occurrence counting works as on the summary page. The
                                ' n-th occurrence reads deductee row n of ds12.
                                If hstbl.Item(a(0)) IsNot Nothing Then
                                    intCount = hstbl.Item(a(0))
                                    hstbl.Item(a(0)) = intCount + 1
                                    intCount = hstbl.Item(a(0))
                                Else
                                    hstbl.Add(a(0), 0)
                                    intCount = hstbl.Item(a(0))
                                End If

                                ' dcr1 counts cstm_rtotal0 occurrences on its own, giving deductee
                                ' serials 1, 2, 3 within this challan.
                                If a(0).ToString().ToLower() = "cstm_rtotal0" Then
                                    dcr1 += 1
                                    SetbkmkValue(a(1), NullCheckString(dcr1))
                                ElseIf a(0).ToString().ToLower() = "cstm_bsrcode".ToLower() Then
                                    ' Challan-level fields come from the current challan row at
                                    ' dcr, so the same value prints at every occurrence.
                                    SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(dcr).Item("BSRCodeChallan").ToString()))
                                ElseIf a(0).ToString().ToLower() = "cstm_challaninterest" Then
                                    SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(dcr).Item("ChallanInterest").ToString()))
                                ElseIf a(0).ToString().ToLower() = "cstm_transferchallanno" Then
                                    SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(dcr).Item("transferchallanno").ToString()))
                                ElseIf a(0).ToString().ToLower() = "transferchallanno" Then
                                    ' The lower-case name without the cstm_ prefix reads the
                                    ' deductee row. In multi-user mode that row holds the
                                    ' "##"-joined text.
                                    SetbkmkValue(a(1), NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("transferchallanno").ToString()))

                                ElseIf a(0).ToString().ToLower() = "cstm_quarterdate" Then
                                    ' The value is converted to a short date using the machine's
                                    ' regional format. A value that is not a date throws, and the
                                    ' bookmark stays unfilled.
                                    SetbkmkValue(a(1), NullCheckString(FormatDateTime(ds12.Tables("Report26Deductee").Rows(intCount).Item("QuarterDate").ToString, DateFormat.ShortDate)))

                                ElseIf a(0).ToString().ToLower() = "xdepositedchallan" Then
                                    SetbkmkValue(a(1), NullCheckString(FormatDateTime(ds12.Tables("Report26Deductee").Rows(intCount).Item("DateoftaxdepositedChallan").ToString, DateFormat.ShortDate)))
                                ElseIf a(0).ToString().ToLower() = "cstm_amountchallan" Then
                                    SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(0).Rows(dcr).Item("totaltax").ToString()))
                                ElseIf a(0).ToString().ToLower() = "cstm_rtotal1" Then
                                ElseIf a(0).ToString().ToLower() = "cstm_tds" Then
                                    ' These four totals are per challan, set just before the
                                    ' bookmark loop, not report-wide.
                                    SetbkmkValue(a(1), TdsTotal)
                                ElseIf a(0).ToString().ToLower() = "cstm_surcharge" Then
                                    SetbkmkValue(a(1), Surcharge)
                                ElseIf a(0).ToString().ToLower() = "cstm_educationcess" Then
                                    SetbkmkValue(a(1), EducationCess)
                                ElseIf a(0).ToString().ToLower() = "cstm_totaltaxdeducted2" Then
                                    SetbkmkValue(a(1), totaldeducted)
                                ElseIf a(0).ToString().ToLower() = "cstm_totaltaxdeducted3" Then
                                    SetbkmkValue(a(1), totaldeducted)
                                ElseIf a(0).ToString().ToLower() = "cstm_totaldeposit" Then
                                    ' The deposit total is summed over the whole DS deductee table
                                    ' for this challan's serial, from the columns TDS, Surcharge
                                    ' and EducationCess. Val("" & x) turns missing values into 0:
                                    ' rows of 100+0+4 and 50+0+2 give 156.
                                    Dim dctemp As Double = 0
                                    For Each drcal As DataRow In DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & dr("serialno"))
                                        dctemp = dctemp + Val("" & drcal("TDS")) + Val("" & drcal("Surcharge")) + Val("" & drcal("EducationCess"))
                                    Next
                                    SetbkmkValue(a(1), dctemp)
                                ElseIf a(0).ToString().ToLower() = "challaninterest" Then
                                    SetbkmkValue(a(1), NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("ChallanInterest").ToString()))
                                ElseIf a(0).ToString().ToLower() = "cstm_strcompname" Then
                                    SetbkmkValue(a(1), NullCheckString(strOrgnaisation))

                                ElseIf a(0).ToString().ToLower() = "cstm_strtan" Then
                                    SetbkmkValue(a(1), NullCheckString(mdlData.Global_TANNo))
                                ElseIf a(0).ToString().ToLower() = "cstm_rtotal" Then
                                    SetbkmkValue(a(1), NullCheckString(" "))
                                ElseIf a(0).ToString().ToLower() = "cstm_deducteecode" Then
                                    ' A status of "2" or "3" (after trimming) prints deductee code
                                    ' 1. Anything else prints 2.
                                    If ds12.Tables("Report26Deductee").Rows(intCount).Item("status").trim = "2" Or ds12.Tables("Report26Deductee").Rows(intCount).Item("status").trim = "3" Then
                                        SetbkmkValue(a(1), NullCheckString("1"))
                                    Else
                                        SetbkmkValue(a(1), NullCheckString("2"))
                                    End If
                                ElseIf a(0).ToString().ToLower() = "addrow1" Then
                                ElseIf a(0).ToString().ToLower() = "cstm_section" Then
                                    Dim secondval As String = ""
                                    ' Only 194J from financial year 2020, and 194I, choose a
                                    ' description. Every other section passes an empty description
                                    ' to getSectionCode.
                                    If ds12.Tables("Report26Deductee").Rows(intCount).Item("SectionCode").ToString().Trim() = "194J" AndAlso global_fyear >= 2020 Then
                                        ' From FY 2020, section 194J with SecRate 2 or 1.5 gives
                                        ' the call-centre description, whatever the reason;
                                        ' anything else gives professional or technical services.
                                        If (Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("SecRate")) = 2 OrElse Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("SecRate")) = 1.5) AndAlso (ds12.Tables("Report26Deductee").Rows(intCount).Item("Reason").ToString().Trim().ToUpper() = "B" Or ds12.Tables("Report26Deductee").Rows(intCount).Item("Reason").ToString().Trim().ToUpper() = "D") Then
                                            secondval = "Business of operation of call centre"
                                        ElseIf Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("SecRate")) = 2 Or Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("SecRate")) = 1.5 Then
                                            secondval = "Business of operation of call centre"
                                        Else
                                            secondval = "Fees for Professional or Technical Services"
                                        End If
                                    ElseIf ds12.Tables("Report26Deductee").Rows(intCount).Item("SectionCode").ToString().Trim() = "194I" Then
                                        ' A 194I row with SecRate up to 2, such as 2 or 1.5, is
                                        ' described as machinery. Above 2, such as 10, it is land
                                        ' and building.
                                        If Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("SecRate")) <= 2 Then
                                            secondval = "Rent on Machinery"
                                        Else
                                            secondval = "Rent on Land and Building"
                                        End If
                                    End If

                                    ' secval is kept for the rest of this challan's bookmarks. The
                                    ' cash-withdrawal and amountofpayment branches read the value
                                    ' set by the latest cstm_section, so each row's section
                                    ' bookmark must come before those two in the template.
                                    secval = getSectionCode(ds12.Tables("Report26Deductee").Rows(intCount).Item("SectionCode"), secondval)
                                    ' Rate is formatted to four decimals before the comparison, so
                                    ' 2 and 2.0 both match "2.0000". A rate of 2.5 gives "2.5000"
                                    ' and falls through to the plain code.
                                    If secval = "94I" And NullCheckString(Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("Rate")).ToString("0.0000")) = "2.0000" Then
                                        SetbkmkValue(a(1), NullCheckString("4IA"))
                                    ElseIf secval = "94I" And NullCheckString(Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("Rate")).ToString("0.0000")) = "10.0000" Then
                                        SetbkmkValue(a(1), NullCheckString("4IB"))
                                    Else
                                        SetbkmkValue(a(1), NullCheckString(secval))
                                    End If
                                ElseIf a(0).ToString().ToLower() = "cstm_amtofcashwithdraw" Then
                                    ' A 94N row prints its amount here as a cash withdrawal, and
                                    ' amountofpayment below prints 0 for it. Other rows do the
                                    ' reverse, so each amount appears in exactly one of the two
                                    ' columns.
                                    If secval = "94N" Then
                                        SetbkmkValue(a(1), NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("AmountofPayment")))
                                    Else
                                        SetbkmkValue(a(1), "0")
                                    End If
                                Else
                                    If a(0).ToString().ToLower() = "Reason".ToLower() Then

                                        Dim mreason As String = NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("Reason").ToString()).Trim()

                                        ' Reason D prints as B. From financial year 2020, a 194J
                                        ' row with B, whether original or mapped from D, prints
                                        ' blank. So D on 194J in 2021 becomes B and then blank,
                                        ' while D on another section stays B.
                                        If mreason.Trim() = "D" Then
                                            mreason = "B"
                                        End If

                                        If global_fyear >= 2020 AndAlso ds12.Tables("Report26Deductee").Rows(intCount).Item("SectionCode").ToString().Trim() = "194J" Then
                                            If mreason = "B" Then
                                                mreason = ""
                                            End If
                                        End If

                                        SetbkmkValue(a(1), mreason)
                                    ElseIf a(0).ToString().ToLower() = "cstm_totaltaxdeducted1" Then
                                        ' The row total is TDS plus surcharge plus cess of this
                                        ' deductee, for example 250 + 0 + 10 = 260.
                                        Totdedtot = Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("TDSDeducted")) + Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("SurchargeDeducted")) + Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("CessDeducted"))
                                        SetbkmkValue(a(1), NullCheckString(Totdedtot))
                                    ElseIf a(0).ToString().ToLower() = "cstm_rate1" Then 'condition for rule 37ba deduction rate.
                                        ' For section 192A with one of the three PAN placeholders,
                                        ' a fixed rate text is printed. Otherwise Rate is printed
                                        ' with two decimals: 7.5 prints 7.50.
                                        If ds12.Tables("Report26Deductee").Rows(intCount).Item("SectionCode") = "192A" And (ds12.Tables("Report26Deductee").Rows(intCount).Item("PAN").ToString.ToUpper.Trim = "PANNOTAVBL" Or ds12.Tables("Report26Deductee").Rows(intCount).Item("PAN").ToString.ToUpper.Trim = "PANINVALID" Or ds12.Tables("Report26Deductee").Rows(intCount).Item("PAN").ToString.ToUpper.Trim = "PANAPPLIED") Then
                                            SetbkmkValue(a(1), NullCheckString("34.6080"))
                                        Else
                                            SetbkmkValue(a(1), NullCheckString(Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("Rate")).ToString("0.00")))
                                        End If
                                    ElseIf a(0).ToString().ToLower() = "amountofpayment" Then
                                        If secval = "94N" Then
                                            SetbkmkValue(a(1), "0")
                                        Else
                                            SetbkmkValue(a(1), NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("amountofpayment")))
                                        End If

                                    ElseIf a(0).ToString().ToLower() = "cstm_amountofpayment" Then
                                        SetbkmkValue(a(1), dblPaymentTotal)
                                    ElseIf a(0).ToString().ToLower() = "cstm_totalamountofcashwithdraw" Then
                                        SetbkmkValue(a(1), NullCheckString(dblAmountWithdrawal))
                                    ElseIf a(0).ToString().ToLower() = "cstm_totaltaxdeducted" Then
                                        SetbkmkValue(a(1), NullCheckString(totaldeducted))
                                    ElseIf a(0).ToString().ToLower() = "cstm_totaltaxdeposited" Then
                                        SetbkmkValue(a(1), NullCheckString(totaldeducted))

                                    ElseIf a(0).ToString().ToLower() = "cstm_dateofdeposite" Then
                                        If NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("DateoftaxdepositedChallan")) <> "0" Then
                                            SetbkmkValue(a(1), NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item("DateoftaxdepositedChallan")))
                                        Else
                                            SetbkmkValue(a(1), "")
                                        End If
                                    ElseIf a(0).ToString().ToLower() = "cstm_dateofpayment" Then
                                        ' In multi-user mode dateofpayment is held as a number
                                        ' that GetNumberDate converts. CLng throws on a
                                        ' non-numeric value, leaving the bookmark unfilled.
                                        If mdlregistrationcheck.Glb_TDSType = "MULTIUSER" Then
                                            SetbkmkValue(a(1), CStr(GetNumberDate(CLng(ds12.Tables("Report26Deductee").Rows(intCount).Item("dateofpayment")))))
                                        Else
                                            SetbkmkValue(a(1), CStr(ds12.Tables("Report26Deductee").Rows(intCount).Item("dateofpayment")))
                                        End If

                                    ElseIf a(0).ToString().ToLower() = "cstm_dateofdeduction" Then

                                        ' Rate is read with Val and its spaces are removed, so a
                                        ' zero or blank rate gives "0" and no deduction date is
                                        ' printed.
                                        If NullCheckString(Val(ds12.Tables("Report26Deductee").Rows(intCount).Item("Rate"))).Replace(" ", "") <> "0" Then
                                            SetbkmkValue(a(1), CStr(ds12.Tables("Report26Deductee").Rows(intCount).Item("Dateofdeduction")))
                                        Else
                                            SetbkmkValue(a(1), "")
                                        End If
                                    ElseIf a(0).ToString().ToLower() = "cstm_tdsrateasper" Then
                                        SetbkmkValue(a(1), " ")
                                    ElseIf a(0).ToString().ToLower() = "cstm_tottaxded1" Then
                                        SetbkmkValue(a(1), CStr(ds12.Tables("Report26Deductee").Rows(intCount).Item("TDSDEducted")))
                                    ElseIf a(0).ToString().ToLower() = "cstm_count".ToLower() Then
                                        ' This is the 1-based position of the challan's row in the
                                        ' challan table, so it is the same for every deductee of
                                        ' the challan.
                                        SetbkmkValue(a(1), CStr(ChallanRowNumber))
                                    ElseIf a(0).ToString().ToLower() = "cstm_dedref".ToLower() Then

                                        ' cal_Tot_Dedcts is a per-challan counter kept apart from
                                        ' hstbl: the k-th cstm_dedref reads the k-th row that
                                        ' Select returns for this challan. For a PAN placeholder,
                                        ' the deductee's SerialNo goes through AddZero with 10;
                                        ' otherwise the bookmark is blank.
                                        Dim rdl As DataRow = ds12.Tables("Report26Deductee").Select("ChallanSerialNo=" & dr("serialno"))(cal_Tot_Dedcts)
                                        If rdl("PAN").ToString().ToUpper = "PANNOTAVBL".ToUpper Or rdl("PAN").ToString().ToUpper = "PANAPPLIED".ToUpper Or rdl("PAN").ToString().ToUpper = "PANINVALID".ToUpper Then
                                            SetbkmkValue(a(1), AddZero(rdl("SerialNo"), 10))
                                        Else
                                            SetbkmkValue(a(1), "")
                                        End If
                                        cal_Tot_Dedcts = cal_Tot_Dedcts + 1

                                    ElseIf a(0).ToString().ToLower() = "cstm_tottaxded2" Then
                                        SetbkmkValue(a(1), CStr(ds12.Tables("Report26Deductee").Rows(intCount).Item("TDSDEducted")))
                                    ElseIf a(0).ToString().ToLower() = "insert1".ToLower() Then
                                    Else
                                        SetbkmkValue(a(1), NullCheckString(ds12.Tables("Report26Deductee").Rows(intCount).Item(a(0))))
                                    End If
                                End If

                            Catch ex As Exception
                            End Try

                        Next

                        ' The filled annexure joins this challan's tree and is followed by a page
                        ' break.
                        AppendSchedule(objSchChallan, objPanSchedule)
                        AddPageBreak(objSchChallan)
                        deducteecountforcallanwithoutsplit = deducteecountforcallanwithoutsplit + 1

                        ' filecountaftersplit is not set in this method. Either way,
                        ' filecountwithoutsplit then records the number just used, so the next
                        ' annexure gets the next number: 3.rtf follows 2.rtf.
                        If filecountaftersplit Then
                            filecount = filecountwithoutsplit + 1
                        Else
                            filecount = filecount + 1
                            CreateLog("Save  filecount = " + CStr(filecount), "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                        End If
                        ' The first challan's annexure becomes 1.rtf, right after the cover and
                        ' summary in 0.rtf.
                        objSchChallan.SaveRtf(Application.StartupPath + "\TDS_Report\Report_26Q_Return\" & filecount & ".rtf")
                        ' The tree and tables are released and a collection is forced, so memory
                        ' held by one challan can be reclaimed before the next is built.
                        objSchChallan = Nothing
                        filecountwithoutsplit = filecount
                        ds12 = Nothing
                        dtdeductee = Nothing
                        objPanSchedule = Nothing

                        GC.Collect()
                        GC.WaitForPendingFinalizers()
                    End If
                End If
                Application.DoEvents()
                ' The progress text is refreshed after every row, including skipped repeats and
                ' split challans.
                ProgressMessage = "Preparing..." & perdone & " Challan out of " & chdb & " and " & totaldeducteercd & " deductees out of " & DeducteeRecCount & "."

                StartWaiting(ProgressMessage)
                Application.DoEvents()
            Next

            Application.DoEvents()
            StartWaiting("Please wait final report merging..")
            ' The verification page is built in its own tree, and its bookmarks are filled from
            ' deductor row 0.
            Dim objSchVER As New Net.Sgoliver.NRtfTree.Core.RtfTree
            Dim strVefrifyFilepath As String = ""

            Try
                If Not Directory.Exists(Application.StartupPath & "\RTFReporting") Then
                    Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                End If

                strVefrifyFilepath = Application.StartupPath + "\RTFReporting\Verification.rtf"
                File.Copy(Application.StartupPath + "\Reports\26Q\Verification.rtf", strVefrifyFilepath, True)
                objSchVER.LoadRtfFile(strVefrifyFilepath)
            Catch ex As Exception

            End Try

            For Each bkmkst In objSchVER.RootNode.SelectNodes("bkmkstart")
                Try
                    Dim a As ArrayList = GetBkmkName(bkmkst)

                    If a(0).ToString() = "" Or a(1) Is Nothing Then
                        Continue For
                    End If

                    ' A name that is a deductor column fills only cstm_respname or town, and any
                    ' other such name is left unfilled. Names that are not columns fall to the
                    ' list below, where town and every unlisted name print Town.
                    If mdl_ReportViewer.DS.Tables(2).Columns.Contains(a(0)) Then
                        If a(0).ToString().ToLower() = "cstm_respname" Then
                            SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf a(0).ToString().ToLower() = "town" Then
                            SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("Town")))
                        End If
                    ElseIf a(0).ToString().ToLower() = "cstm_respname" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespName")))
                    ElseIf a(0).ToString().ToLower() = "cstm_respname1" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespName")))
                    ElseIf a(0).ToString().ToLower() = "cstm_designation" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("RespDesignation")))
                    ElseIf a(0).ToString().ToLower() = "cstm_strstatus" Then
                    ElseIf a(0).ToString().ToLower() = "town" Then
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("Town")))
                    ElseIf a(0).ToString().ToLower() = "printdate" Then
                        ' The print date is today's date in the machine's short-date format.
                        SetbkmkValue(a(1), NullCheckString(FormatDateTime(Today, DateFormat.ShortDate)))
                    Else
                        SetbkmkValue(a(1), NullCheckString(mdl_ReportViewer.DS.Tables(2).Rows(0).Item("Town")))
                    End If
                Catch ex As Exception
                End Try
            Next


            Application.DoEvents()
            Dim objSchFinal As Net.Sgoliver.NRtfTree.Core.RtfTree
            AppendSchedule(objSchFinal, objSchVER)

            FormatRtf(objSchFinal)

            ' The verification page is saved as the number after the last page file (5.rtf after
            ' 4.rtf), so it merges last. It is written, then written again after RemoveNilbkmk, so
            ' the file on disk is the later version.
            objSchFinal.SaveRtf(Application.StartupPath & "\TDS_Report\Report_26Q_Return\" + CStr(filecount + 1) & ".rtf")
            RemoveNilbkmk(objSchFinal)
            objSchFinal.SaveRtf(Application.StartupPath & "\TDS_Report\Report_26Q_Return\" + CStr(filecount + 1) & ".rtf")
            Try
                If Not Directory.Exists(Application.StartupPath & "\TDS_Report") Then
                    Try
                        Directory.CreateDirectory(Application.StartupPath & "\TDS_Report")
                    Catch ex As Exception
                    End Try
                End If
                Application.DoEvents()

                Try
                    ' Any previous merged report is deleted first. If it is open elsewhere, Delete
                    ' throws and the catch asks the user to close it.
                    Dim PrtPath As String = Application.StartupPath & "\TDS_Report\Report_26Q_Return.rtf"
                    If File.Exists(PrtPath) Then
                        File.Delete(PrtPath)
                    End If

                    Dim pageFiles() As String = Directory.GetFiles(Application.StartupPath & "\TDS_Report\Report_26Q_Return")


                    ' Files are merged in the numeric order of their names: pages 0.rtf, 1.rtf …
                    ' 10.rtf, whereas a plain name sort would put 10.rtf before 2.rtf. GetFiles
                    ' does not recurse, so files in the DeducteeFiles subfolder are not part of
                    ' this merge.
                    Merge(pageFiles.OrderBy(Function(d) Val(Path.GetFileNameWithoutExtension(d))).ToArray, PrtPath)
                    Obj_Frm_ExcelUtility.Label7.Visible = False

                    ' destinationDirectory is set only when a split challan occurred and a folder
                    ' was chosen. In that case the merged report is copied there as
                    ' dirpathfirstindex, or onto the path itself when it contains ".rtf", and the
                    ' folder is opened; otherwise the merged report opens directly.
                    If Directory.Exists(destinationDirectory) Then
                        If destinationDirectory.Contains(".rtf") Then
                            File.Copy(Application.StartupPath + "\TDS_Report\Report_26Q_Return.rtf", destinationDirectory, True)
                        Else
                            File.Copy(Application.StartupPath + "\TDS_Report\Report_26Q_Return.rtf", destinationDirectory & "\" & dirpathfirstindex, True)
                        End If
                        FinishWaiting()
                        Process.Start(destinationDirectory)
                    Else
                        FinishWaiting()
                        Process.Start(Application.StartupPath + "\TDS_Report\Report_26Q_Return.rtf")
                    End If

                    ' With a destination folder, every file in it, including any that were already
                    ' there, is merged again into the report path in order of last write time. The
                    ' split files copied earlier come before the merged report copied last.
                    If Directory.Exists(destinationDirectory) Then
                        Dim destinationFiles As String() = Directory.GetFiles(destinationDirectory)
                        Dim sortedArray1() As String = destinationFiles.OrderBy(Function(d) New FileInfo(d).LastWriteTime).ToArray



                        If File.Exists(PrtPath) Then
                            File.Delete(PrtPath)
                        End If

                        Merge3(sortedArray1, PrtPath)
                    End If
                    Obj_Frm_ExcelUtility.Label7.Visible = False
                Catch ex As Exception
                    Obj_Frm_ExcelUtility.Label7.Visible = False
                    FinishWaiting()
                    MessageBox.Show("Please Close Print Report First Then Print The Form.... Error:" & ex.Message)
                End Try
            Catch ex As Exception
                Obj_Frm_ExcelUtility.Label7.Visible = False
                FinishWaiting()
                ' The exception is only logged here, with no message to the user.
                CreateLog(ex, "Mdl_ReportViewer", "Report_26_RTF_New")
            End Try

        Catch ex As Exception
            Obj_Frm_ExcelUtility.Label7.Visible = False
            FinishWaiting()
            ' This outer handler catches failures from the page builders and the challan loop,
            ' including a rethrown cover-template error, and shows the error text.
            MsgBox("Error ! Generating Report." + ex.Message, MsgBoxStyle.Critical, "WEB-e-TDS")
        End Try
    End Sub
End Module
