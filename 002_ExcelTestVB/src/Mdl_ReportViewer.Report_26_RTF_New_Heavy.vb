' Builds the quarterly 26Q return as a single RTF file by filling bookmarks in templates copied
' from Reports\26Q with values from the in-memory challan, deductee and deductor tables. Challan
' rows are sorted into the shared DataSet DS, zero-rate deductees are marked deleted, and each
' deductee row receives its challan's transfer number, deposit date, interest, BSR code, total tax
' and late fee. A header plus challan summary is saved as page 0.rtf, one annexure per distinct
' challan serial follows as 1.rtf, 2.rtf and so on, and a verification page comes last. The pages
' are merged in numeric order into Report_26Q_Return.rtf, which is then opened. When a bookmark
' name repeats, each occurrence reads the next table row, counted per name.
#Region "Imports"

Imports System.IO

Imports ExcelTestVB.MdlMain

Imports Net.Sgoliver.NRtfTree.Core

#End Region

Partial Module Mdl_ReportViewer

    ''' <summary>
    ''' Receipt_No and isrevised are printed in header bookmarks. The quarter is read from mdl_Qtr
    ''' and the year from Global_FYear, not from the parameters. Every stage reports progress
    ''' through StartWaiting and must end with FinishWaiting, which each exit path below calls
    ''' before returning or showing a message.
    ''' </summary>
    Public Async Sub Report_26_RTF_New_Heavy(ByVal Report As String, ByVal Receipt_No As String, ByVal isrevised As String, ByVal qurt As String)

        CreateLog("Start Report", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")
        StartWaiting("Preparing Report ...")

        Dim ObjData As New DataSet()

        ' DS is rebuilt on every run, and the order of the Add calls fixes the indexes used below:
        ' Tables(0) is the challan table, Tables(1) the deductee table and Tables(2) the deductor
        ' table. Changing that order changes what every DS.Tables(n) read returns.
        DS = New DataSet

        Dim EntryRecordCount As Integer = 0
        Dim DeducteeRecordCount As Integer = 0
        Dim DT_Challans As DataTable

        ' ToTable(True) keeps only distinct rows. Rows that match in every column collapse into
        ' one, while two rows with the same SerialNo but any other difference both stay. They end
        ' up next to each other because SerialNo is the first sort key.
        DT_Challans = (New DataView(DT_ChallanDetails) With {
            .Sort = "SerialNo,DateoftaxdepositedChallan Asc"
            }).ToTable(True)

        ' The name lets the annexure loop look this table up as Report26challan. DataSet lookup by
        ' name falls back to a case-insensitive match when there is no exact one.
        DT_Challans.TableName = "Report26Challan"
        DS.Tables.Add(DT_Challans.Copy)

        ' Creating or recreating the page folder is best effort. An exception from Directory is
        ' ignored here, and a folder that is still missing makes the enumeration just below fail
        ' in the outer caller.
        If Not Directory.Exists(Application.StartupPath + " \TDS_Report\Report_26Q_Return") Then
            Try
                Directory.CreateDirectory(Application.StartupPath + "\TDS_Report\Report_26Q_Return")
            Catch
            End Try
        Else
            Try
                Directory.Delete(Application.StartupPath + " \TDS_Report\Report_26Q_Return", True)
                Directory.CreateDirectory(Application.StartupPath + "\TDS_Report\Report_26Q_Return")
            Catch ex As Exception

            End Try
        End If

        ' Any numbered page files left from an earlier run are deleted. Otherwise the final merge,
        ' which takes every file in this folder, would include pages that do not belong to this
        ' report.
        Dim directoryPath As String = Application.StartupPath + "\TDS_Report\Report_26Q_Return"

        ' Check if the directory contains any files
        If Directory.EnumerateFiles(directoryPath).Count > 0 Then
            ' Get all file paths in the directory
            Dim filePaths As String() = Directory.GetFiles(directoryPath)

            ' Delete each file
            For Each filePath In filePaths
                File.Delete(filePath)
            Next
        End If

        Dim TotalChallan As Integer = Math.Round(Val(NullCheckString(DT_ChallanDetails.Compute("MAX(SerialNo)", ""))))

        ' Delete only marks these rows as Deleted. They stay in the table until AcceptChanges, but
        ' Select, Compute and DataView work on current rows only, so every later count, total and
        ' filter skips zero-rate deductees.
        Dim drs As DataRow() = DT_DeducteeDetails.Select("Rate = 0")

        If drs.Length > 0 Then
            Array.ForEach(drs.AsEnumerable().ToArray(), Sub(dr) dr.Delete())
        End If

        Dim DT_Challan26Q As New DataTable

        ' Both branches for years after 2011 do the same work: add the challan columns to the
        ' deductee table if missing, then copy the values over. They differ only in the type of
        ' DateoftaxdepositedChallan, which is Double for MULTIUSER and DateTime otherwise.
        If Global_FYear > 2011 Then
            If Glb_TDSType = "MULTIUSER" Then

                ' Each column is added only when absent, so a deductee table that already carries
                ' these columns from an earlier run keeps its type and data, and the copy loop
                ' overwrites the values.
                If Not DT_DeducteeDetails.Columns.Contains("TransferChallanNo") Then
                    DT_DeducteeDetails.Columns.Add("TransferChallanNo", Type.GetType("System.String"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("Latefee") Then
                    DT_DeducteeDetails.Columns.Add("Latefee", Type.GetType("System.Double"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("TotalTAX") Then
                    DT_DeducteeDetails.Columns.Add("TotalTAX", Type.GetType("System.Double"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("BSRCodeChallan") Then
                    DT_DeducteeDetails.Columns.Add("BSRCodeChallan", Type.GetType("System.String"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("DateoftaxdepositedChallan") Then
                    DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", Type.GetType("System.Double"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("ChallanInterest") Then
                    DT_DeducteeDetails.Columns.Add("ChallanInterest", Type.GetType("System.Double"))
                End If

                ' Deductees are linked to a challan by ChallanSerialNo equal to the challan's
                ' SerialNo, read through Val so the filter compares numbers. For example, SerialNo
                ' "3" gives the filter ChallanSerialNo =3. If two challan rows share a serial, the
                ' later one in DT_ChallanDetails is written last and its values remain.
                For Each DRM As DataRow In DT_ChallanDetails.Rows
                    Dim ChallanDeductees() = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(DRM.Item("SerialNo")))

                    If ChallanDeductees.Length > 0 Then

                        ' Each ForEach writes one challan field into every matched deductee row.
                        ' Deductee-level bookmarks in the annexure, such as transferchallanno and
                        ' challaninterest, read these copied values instead of looking the challan
                        ' up.
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("TransferChallanNo") = DRM.Item("TransferChallanNo"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("DateoftaxdepositedChallan") = DRM.Item("Dateoftaxdeposited"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("ChallanInterest") = DRM.Item("Interest"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("BSRCodeChallan") = DRM.Item("BSRCode"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("TotalTAX") = DRM.Item("TOTALTAX"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("Latefee") = DRM.Item("Latefee"))
                    End If
                Next
                ' The annexure code finds the per-challan copy of this table by the name
                ' Report26Deductee, so the name has to be set before the table is copied into DS.
                DT_DeducteeDetails.TableName = "Report26Deductee"

            Else
                ' Same as the MULTIUSER branch, except that DateoftaxdepositedChallan is created
                ' as a DateTime column.
                If Not DT_DeducteeDetails.Columns.Contains("TransferChallanNo") Then
                    DT_DeducteeDetails.Columns.Add("TransferChallanNo", Type.GetType("System.String"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("Latefee") Then
                    DT_DeducteeDetails.Columns.Add("Latefee", Type.GetType("System.Double"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("TotalTAX") Then
                    DT_DeducteeDetails.Columns.Add("TotalTAX", Type.GetType("System.Double"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("BSRCodeChallan") Then
                    DT_DeducteeDetails.Columns.Add("BSRCodeChallan", Type.GetType("System.String"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("DateoftaxdepositedChallan") Then
                    DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", Type.GetType("System.DateTime"))
                End If
                If Not DT_DeducteeDetails.Columns.Contains("ChallanInterest") Then
                    DT_DeducteeDetails.Columns.Add("ChallanInterest", Type.GetType("System.Double"))
                End If

                For Each DRM As DataRow In DT_ChallanDetails.Rows
                    Dim ChallanDeductees() = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(DRM.Item("SerialNo")))

                    If ChallanDeductees.Length > 0 Then

                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("TransferChallanNo") = DRM.Item("TransferChallanNo"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("DateoftaxdepositedChallan") = DRM.Item("Dateoftaxdeposited"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("ChallanInterest") = DRM.Item("Interest"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("BSRCodeChallan") = DRM.Item("BSRCode"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("TotalTAX") = DRM.Item("TOTALTAX"))
                        Array.ForEach(ChallanDeductees.AsEnumerable().ToArray(), Sub(DR) DR.Item("Latefee") = DRM.Item("Latefee"))
                    End If
                Next
                DT_DeducteeDetails.TableName = "Report26Deductee"

            End If
        Else
            If Glb_TDSType = "MULTIUSER" Then
                strSQL = "Select Report26Deductee.ID as ID,Report26Deductee.SerialNo as SerialNo,Report26Deductee.SectionCode as SectionCode,Report26Deductee.DeducteeCode as DeducteeCode,Report26Deductee.PAN as PAN,Report26Deductee.DeducteeName as DeducteeName,cast(Report26Deductee.DateofPayment as date) as DateofPayment,Report26Deductee.AmountofPayment as AmountofPayment,Report26Deductee.Paidbybookentry as Paidbybookentry,Report26Deductee.TDS as TDS,Report26Deductee.Surcharge as Surcharge,Report26Deductee.EducationCess as EducationCess,cast(Report26Deductee.DateofDeduction as date) as DateofDeduction,Report26Deductee.Rate as Rate,Report26Deductee.NonLowerDeduction as NonLowerDeduction,Report26Deductee.TDSDeducted as TDSDeducted,Report26Deductee.SurchargeDeducted as SurchargeDeducted,Report26Deductee.CessDeducted as CessDeducted,Report26Deductee.BSRCode as BSRCode,cast(Report26Deductee.DateOfDeposite as date) as DateOfDeposite,Report26Deductee.Interest as Interest,Report26Deductee.Others as Others,cast(Report26Deductee.QuarterDate as date) as QuarterDate,Report26Deductee.status as status,Report26Deductee.Reason as Reason,c.TransferChallanNo  from  Report26Deductee ,report26challan as c where c.serialno=Report26Deductee.serialno  order by DeducteeName,DateofPayment"
            Else
                strSQL = "Select d.*,c.TransferChallanNo from  Report26Deductee d,report26challan as c where c.serialno=d.serialno  order by DateofPayment,DeducteeName"
            End If
        End If
        ' Because a copy is added, changes made to DT_DeducteeDetails after this point do not
        ' reach DS.Tables(1). The copy carries the Deleted row states, so its Select calls still
        ' skip zero-rate rows.
        DS.Tables.Add(DT_DeducteeDetails.Copy)

        ' Select with no filter returns only current rows, so this count leaves out the deleted
        ' zero-rate deductees. It is the denominator in the progress message.
        EntryRecordCount = DT_DeducteeDetails.Select().Length
        Dim TdsTotal, InterestTotal, OtherTotal, LateFeeTotal, TotalTax, ChallanTdsDeducted, ChallanSurchargeDeducted, ChallanCessDeducted, PaymentTotal, CashWithdrawalTotal As Double
        ' The deductor copy becomes DS.Tables(2). Header, summary and verification bookmarks read
        ' only its first row, so with no rows each such read throws inside its bookmark's Try and
        ' the bookmark is left unfilled.
        DS.Tables.Add(DT_DeductorDetails.Copy)

        ' The grand totals are summed over DT_ChallanDetails itself, not the distinct copy, so a
        ' fully duplicated challan row is counted twice. Each Compute result goes through
        ' NullCheckString and Val, which turns an unparseable result into 0. These totals feed
        ' only the challan summary page.
        TdsTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TDS)", "")))
        InterestTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanInterest)", "")))
        OtherTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanOthers)", "")))
        LateFeeTotal = Val(NullCheckString(DT_ChallanDetails.Compute("sum(Latefee)", "")))
        TotalTax = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TotalTAX)", "")))

        CreateLog("Master Data Filled in DataSet Report", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

        ' TDS Annexure
        Try

            ' The three fields are module-level and are set freshly on each run. If any template
            ' is missing, the run stops before any page is written.
            objCheck = New RtfTree
            objUnCheck = New RtfTree
            objPgBrk = New RtfTree

            objCheck.LoadRtfFile(Application.StartupPath + "\Check.rtf")
            objUnCheck.LoadRtfFile(Application.StartupPath + "\UnCheck.rtf")
            objPgBrk.LoadRtfFile(Application.StartupPath + "\PgBreak.rtf")

        Catch ex As Exception
            ' GoTo jumps to the label at the end of the Sub. None of the report pages is built,
            ' and the waiting indicator has already been closed.
            MessageBox.Show("Please put the templates in the target folder.")
            FinishWaiting()
            GoTo SkipTDS_26Q
        End Try


        Try
            ' objTDSReportMain holds the header page. objTDSReport is declared without a value and
            ' is passed to AppendSchedule and AddPageBreak twice, first for the header and then
            ' for the summary. It is saved as 0.rtf, so both parts end up in that one page file.
            Dim objTDSReportMain As New RtfTree()
            Dim objTDSReportMainPath As String = ""
            Dim objTDSReport As RtfTree

            Try
                If Not Directory.Exists(Application.StartupPath + "\RTFReporting") Then
                    Directory.CreateDirectory(Application.StartupPath + "\RTFReporting")
                End If
                objTDSReportMainPath = Application.StartupPath + "\RTFReporting\TDS Main 26Q.rtf"
                ' The template is copied into RTFReporting on each run, overwriting the old copy,
                ' and loaded from that copy. A failure here ends the report with an error message.
                File.Copy(Application.StartupPath + "\Reports\26Q\TDS Main 26Q.rtf", objTDSReportMainPath, True)

                ' Loading from the overwritten copy in RTFReporting means the template under
                ' Reports is only read and never changed by filling bookmarks.
                objTDSReportMain.LoadRtfFile(objTDSReportMainPath)
            Catch ex As Exception
                Throw
            End Try


            '----------------------------------------------------------------------------------
            For Each objResultNode As RtfTreeNode In objTDSReportMain.RootNode.SelectNodes("bkmkstart")

                ' Every bookmark is handled in its own Try with an empty Catch. A missing column,
                ' a missing row or a failed conversion leaves only that bookmark unfilled and the
                ' loop moves on to the next.
                Try
                    Dim arrBkmkValue As ArrayList = GetBkmkName(objResultNode)

                    ' GetBkmkName gives the bookmark name at index 0 and the node to fill at index
                    ' 1. Names that are blank or have no target node are skipped before any
                    ' lookup.
                    If (arrBkmkValue.Item(0).ToString() = "") Or (arrBkmkValue.Item(1) Is Nothing) Then
                        Continue For
                    End If

                    ' A bookmark named after a deductor column is filled from the first deductor
                    ' row. Names starting with cstm_ are not columns, so they fall through to the
                    ' Else chain of custom values.
                    If (DS.Tables(2).Columns.Contains(arrBkmkValue.Item(0))) Then
                        ' The TAN comes from Global_TANNo, not from the deductor row. A
                        ' dateofdeduction bookmark matches a column but is deliberately left
                        ' unfilled here.
                        If arrBkmkValue.Item(0).ToString.ToLower = "tanno" Then
                            SetbkmkValue(arrBkmkValue.Item(1), Global_TANNo)
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "dateofdeduction" Then
                        Else
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item(arrBkmkValue.Item(0))))
                        End If
                    Else

                        ' The token number is always written as an empty string.
                        If arrBkmkValue.Item(0).ToString.ToLower = "cstm_tokenno" Then
                            SetbkmkValue(arrBkmkValue.Item(1), "")
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "qtrend" Then

                            ' The quarter-end text comes from the deductor column Q.
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("Q")))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_isrevised" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(isrevised))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_receiptno" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(Receipt_No))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_strstatus" Then
                            ' The organisation type is passed through without NullCheckString, so
                            ' a DBNull value reaches SetbkmkValue as it is.
                            SetbkmkValue(arrBkmkValue.Item(1), DS.Tables(2).Rows(0).Item("orgtype"))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_fy" Then
                            ' The financial year is shown as two years. For example, Global_FYear
                            ' 2023 prints "2023-2024".
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(Global_FYear) + "-" + NullCheckString(Global_FYear + 1))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_email1" Then
                            SetbkmkValue(arrBkmkValue.Item(1), strResEmail)
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_gdn" Then

                            ' The government name depends on the organisation type, compared
                            ' without regard to case: "Central Government" gives OrgName, "State
                            ' Government" gives ComState, and any other type gives an empty
                            ' string.
                            Dim OrgType As String = DS.Tables(2).Rows(0).Item("OrgType")
                            Dim GovernmentName As String = ""

                            If UCase(OrgType) = UCase("Central Government") Then
                                GovernmentName = NullCheckString(DS.Tables(2).Rows(0).Item("OrgName"))
                            ElseIf UCase(OrgType) = UCase("State Government") Then
                                GovernmentName = NullCheckString(DS.Tables(2).Rows(0).Item("ComState"))
                            Else
                                GovernmentName = ""

                            End If

                            SetbkmkValue(arrBkmkValue.Item(1), GovernmentName)

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_datefi" Then

                            Dim Qenddate As String = ""

                            ' mdl_Qtr is compared with the upper-case codes Q1 to Q4, so a
                            ' lower-case value matches none of them and prints an empty date.
                            If mdl_Qtr = "q1".ToUpper() Then
                                Qenddate = "30 June"
                            ElseIf mdl_Qtr = "q2".ToUpper() Then
                                Qenddate = "30 September"
                            ElseIf mdl_Qtr = "q3".ToUpper() Then
                                Qenddate = "31 December"
                            ElseIf mdl_Qtr = "q4".ToUpper() Then
                                Qenddate = "31 March"
                            End If
                            SetbkmkValue(arrBkmkValue.Item(1), Qenddate)

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_Qtrend".ToLower Then

                            Dim finyear As String = ""

                            ' Q1 to Q3 fall in the starting year of the financial year and Q4
                            ' falls in the next one. For example, FY 2023 with Q2 prints 2023, and
                            ' with Q4 prints 2024.
                            If mdl_Qtr = "q1".ToUpper() Or mdl_Qtr = "q2".ToUpper() Or mdl_Qtr = "q3".ToUpper() Then
                                finyear = Global_FYear
                            ElseIf mdl_Qtr = "q4".ToUpper() Then
                                finyear = Global_FYear + 1
                            End If
                            SetbkmkValue(arrBkmkValue.Item(1), finyear)

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_name1" Then

                            ' The ministry name is shown only for state or central government
                            ' deductors. Every other organisation type gets a blank value.
                            If (DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "STATE GOVERNMENT".ToUpper Or DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "Central Government".ToUpper) Then
                                SetbkmkValue(arrBkmkValue.Item(1), MinistryName)
                            Else
                                SetbkmkValue(arrBkmkValue.Item(1), "")
                            End If

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_tanreg" Then
                            SetbkmkValue(arrBkmkValue.Item(1), Global_TANNo)

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_aincode" Then

                            ' The AIN code is printed under the same government-only rule as the
                            ' ministry name.
                            If (DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "STATE GOVERNMENT".ToUpper Or DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "central GOVERNMENT".ToUpper) Then
                                SetbkmkValue(arrBkmkValue.Item(1), strAinNo)
                            Else
                                SetbkmkValue(arrBkmkValue.Item(1), "")
                            End If


                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_mobilenum".ToLower Then
                            SetbkmkValue(arrBkmkValue.Item(1), MobileNo)

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_Panno".ToLower Then

                            ' The responsible person's PAN is read from the respan column and
                            ' passed without NullCheckString.
                            SetbkmkValue(arrBkmkValue.Item(1), DS.Tables(2).Rows(0).Item("respan"))

                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

            ' Append the schedules to main rtf
            AppendSchedule(objTDSReport, objTDSReportMain)
            ' objTDSReportMain1 stays Nothing here. It is the target each annexure is appended
            ' into, and it is set back to Nothing after each annexure page is saved.
            Dim objTDSReportMain1 As RtfTree
            AddPageBreak(objTDSReport)

            '-------------------------------------------------------------------------------------------------
            Dim objTDSReportMain2 As New RtfTree()
            Dim objTDSReportMain2Path As String = ""
            ' A failure to copy or load TT.rtf is ignored, and the summary then works on an empty
            ' tree with no bookmarks to fill.
            Try
                If Not Directory.Exists(Application.StartupPath + "\RTFReporting") Then
                    Directory.CreateDirectory(Application.StartupPath + "\RTFReporting")
                End If
                objTDSReportMain2Path = Application.StartupPath + "\RTFReporting\TT.rtf"
                File.Copy(Application.StartupPath + "\Reports\26Q\TT.rtf", objTDSReportMain2Path, True)

                objTDSReportMain2.LoadRtfFile(objTDSReportMain2Path)
            Catch ex As Exception

            End Try

            ' The row count passed is the number of challan rows minus one. For example, 4 rows in
            ' DS.Tables(0) pass 3. Every challan row is counted, including rows that repeat a
            ' serial.
            AddRows("1", objTDSReportMain2, DS.Tables(0).Rows.Count - 1)
            ' The counter keeps one entry per bookmark name. It maps the nth occurrence of a name
            ' to challan row n−1, so a template row repeated once per challan reads its own
            ' challan.
            Dim SummaryBookmarkCounts As Hashtable = New Hashtable
            For Each objResultNode As RtfTreeNode In objTDSReportMain2.RootNode.SelectNodes("bkmkstart")
                Try
                    Dim arrBkmkValue As ArrayList = GetBkmkName(objResultNode)

                    If (arrBkmkValue.Item(0).ToString() = "") Or (arrBkmkValue.Item(1) Is Nothing) Then
                        Continue For
                    End If
                    ' ------------------------------------------------------------------
                    Dim currentRow As Integer = -1

                    ' The first occurrence of a name stores 0. Each later occurrence raises the
                    ' stored value by one and uses the new value. For example, three SerialNo
                    ' bookmarks read rows 0, 1 and 2.
                    If (SummaryBookmarkCounts(arrBkmkValue.Item(0)) IsNot Nothing) Then
                        currentRow = SummaryBookmarkCounts(arrBkmkValue.Item(0))
                        SummaryBookmarkCounts(arrBkmkValue.Item(0)) = currentRow + 1
                        currentRow = SummaryBookmarkCounts(arrBkmkValue.Item(0))
                    Else
                        SummaryBookmarkCounts.Add(arrBkmkValue.Item(0), 0)
                        currentRow = SummaryBookmarkCounts(arrBkmkValue.Item(0))
                    End If
                    ' ------------------------------------------------------------------

                    If (arrBkmkValue.Item(0).ToString.ToLower = "cstm_rtotal0") Then
                        ' The running serial shown is the row index plus one, so rows are numbered
                        ' 1, 2, 3 and so on.
                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(currentRow + 1))
                    ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_modeofdep".ToLower) Then
                        ' The mode of deposit is printed as "B" when BookEntry is "Y" and as "C"
                        ' for anything else, including an empty value.
                        If NullCheckString(DS.Tables(0).Rows(currentRow).Item("BookEntry")) = "Y" Then
                            SetbkmkValue(arrBkmkValue.Item(1), "B")
                        Else
                            SetbkmkValue(arrBkmkValue.Item(1), "C")
                        End If
                    ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_minorchallanhead") Then
                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(currentRow).Item("Minorhead").ToString))
                    ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_bsrcode") Then
                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(currentRow).Item("BSRCodeChallan").ToString))
                    Else

                        ' Custom totals and text are set only when the bookmark is not itself a
                        ' challan column. Totals use the grand totals computed earlier, and
                        ' per-row values use currentRow.
                        If DS.Tables(0).Columns.Contains(arrBkmkValue.Item(0)) = False Then

                            If arrBkmkValue.Item(0).ToString.ToLower = "cstm_tds" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(TdsTotal))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_dateoftaxdeposited" Then
                                ' A deposit date that reads as "0" prints blank instead of zero.
                                If NullCheckString(DS.Tables(0).Rows(currentRow).Item("DateoftaxdepositedChallan")) <> "0" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(currentRow).Item("DateoftaxdepositedChallan")))
                                Else
                                    SetbkmkValue(arrBkmkValue.Item(1), "")
                                End If
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_interest" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(InterestTotal))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_other" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(OtherTotal))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaltax" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(TotalTax))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_surcharge" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(LateFeeTotal))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_respname" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_town") Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                            ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_printdate") Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(Date.Now.ToString("dd/MM/yyyy")))
                            ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_respname1") Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf (arrBkmkValue.Item(0).ToString.ToLower = "cstm_respdesignation") Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_transferchallanno".ToLower Then
                                ' The transfer challan number is passed without NullCheckString.
                                SetbkmkValue(arrBkmkValue.Item(1), DS.Tables(0).Rows(currentRow).Item("transferchallanno"))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "interest" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(currentRow).Item("ChallanInterest").ToString))

                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "others" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(currentRow).Item("ChallanOthers").ToString))

                            End If
                        End If

                        ' Every name except addrow1 is also written from the challan column of the
                        ' same name. For a cstm_ name with no such column, that read throws, and
                        ' the empty Catch leaves in place the value set just above.
                        If Not arrBkmkValue.Item(0).ToString.ToLower = "addrow1" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(currentRow).Item(arrBkmkValue.Item(0))))
                        End If


                    End If
                Catch ex As Exception
                End Try
            Next

            ' The summary is appended after the header in the same objTDSReport tree and followed
            ' by a page break before the tree is saved as page 0.
            AppendSchedule(objTDSReport, objTDSReportMain2)
            AddPageBreak(objTDSReport)

            ' The challan summary is page file 0.rtf, so its number sorts first.
            objTDSReport.SaveRtf(Application.StartupPath + "\TDS_Report\Report_26Q_Return\0.rtf")

            'Deductee Details Foriegn Loop using Challan Table Query


            Dim test As New ArrayList
            ' CurrentChallanSerial starts at 0 as a "no challan yet" marker, so the first non-zero
            ' serial always starts a new annexure.
            Dim CurrentChallanSerial As Integer = 0
            ' The counter is replaced with a new Hashtable for each annexure. Row lookups by
            ' bookmark occurrence therefore restart at row 0 for each challan's deductees.
            Dim AnnexureBookmarkCounts As Hashtable = New Hashtable
            Dim FileCount As Integer = 0
            ' RowNo starts at −1 and is raised before use, so it equals the zero-based index of
            ' drs1. For example, the third challan row has RowNo 2.
            Dim RowNo As Integer = -1
            Dim ChallanRowNumber As Integer = 0
            Dim FileCount1 As Integer = 0
            ' TotalChallanFind counts every row of the challan table, repeats included, while
            ' currentChallan counts only distinct serials.
            Dim TotalChallanFind As Double = DS.Tables("Report26challan").Rows.Count
            Dim currentChallan As Double = 0
            Dim ProgressMessage As String = ""

            For Each drs1 As DataRow In DS.Tables("Report26challan").Rows

                ' ChallanRowNumber is the one-based position of the row, counting repeats. It is
                ' what the cstm_count bookmark prints.
                RowNo = RowNo + 1
                Dim DedRefRow As Integer = 0
                ChallanRowNumber = ChallanRowNumber + 1
                ' Rows are sorted by SerialNo, so repeats of one serial are adjacent and only the
                ' first builds an annexure. RowNo and ChallanRowNumber still advance on every row.
                ' RowNo is the index of drs1 in DS.Tables(0), which is the same table, so
                ' challan-level bookmarks below read the current challan. A serial of 0 never
                ' differs from the starting flag and gets no annexure.
                If (drs1.Item("serialno") <> CurrentChallanSerial) Then
                    ' The new serial is remembered, so the following rows with the same serial
                    ' skip the annexure block and only update the progress message.
                    CurrentChallanSerial = drs1.Item("serialno")
                    currentChallan = currentChallan + 1
                    ' DT_Deductee2 holds this challan's current deductees, distinct, sorted by
                    ' name, section and rate. That sort order decides which deductee each repeated
                    ' bookmark occurrence reads.
                    Dim DT_Deductee2 As DataTable
                    'Filtering Data As Per Sorting For Actual Report 

                    DT_Deductee2 = (New DataView(DT_DeducteeDetails) With {
                        .Sort = "DeducteeName,SectionCode,Rate Asc",
                        .RowFilter = "ChallanSerialNo=" & CurrentChallanSerial
                        }).ToTable(True)

                    ' The deductee count is added up across challans and is used only in the
                    ' progress message.
                    DeducteeRecordCount += DT_Deductee2.Rows.Count

                    CreateLog("challanDDRecordcount = " & DeducteeRecordCount & " ## dtble.Rows.Count = " & DT_Deductee2.Rows.Count, "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                    ' Example: the second distinct challan of 5 rows, with 40 of 120 deductees
                    ' done, shows "Preparing...2 Challan out of 5 and 40 deductees out of 120.".
                    ProgressMessage = "Preparing..." & currentChallan & " Challan out of " & TotalChallanFind & " and " & DeducteeRecordCount & " deductees out of " & EntryRecordCount & "."

                    ' DoEvents lets the form repaint and update the waiting message, because the
                    ' whole report runs on the calling thread.
                    Application.DoEvents()
                    StartWaiting(ProgressMessage)

                    ' DR1 gives the annexure code a table named Report26Deductee that holds only
                    ' this challan's rows, so row indexes from the bookmark counter refer to this
                    ' challan.
                    Dim DR1 As New DataSet
                    DR1.Tables.Add(DT_Deductee2.Copy)

                    ' The summary has already used the grand total, so from here TotalTax is
                    ' reused for the current challan: TDS plus surcharge plus cess deducted.
                    TotalTax = 0

                    ' Prefixing with an empty string turns the Compute result into a string before
                    ' Val, so a result that is not numeric becomes 0.
                    ChallanTdsDeducted = Val("" & DR1.Tables("Report26Deductee").Compute("sum(TDSDeducted)", "ChallanSerialNo=" & CurrentChallanSerial))
                    ChallanSurchargeDeducted = Val("" & DR1.Tables("Report26Deductee").Compute("sum(SurchargeDeducted)", "ChallanSerialNo=" & CurrentChallanSerial))
                    ChallanCessDeducted = Val("" & DR1.Tables("Report26Deductee").Compute("sum(CessDeducted)", "ChallanSerialNo=" & CurrentChallanSerial))
                    ' Example: TDS 1,000, surcharge 0 and cess 40 give TotalTax 1,040 for this
                    ' challan.
                    TotalTax = ChallanTdsDeducted + ChallanSurchargeDeducted + ChallanCessDeducted

                    ' Section 194N payments are summed apart from all other sections. The first
                    ' sum feeds the cash-withdrawal total and the second the payment total.
                    CashWithdrawalTotal = Val("" & DR1.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & CurrentChallanSerial & "and SectionCode= '194N'"))
                    PaymentTotal = Val("" & DR1.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & CurrentChallanSerial & "and SectionCode <>'194N'"))

                    ' Rtotal1 numbers the cstm_rtotal0 bookmarks of this annexure 1, 2, 3 and so
                    ' on. It is reset for each challan.
                    Dim Rtotal1 As Integer = 0
                    Dim objTDSAnnexure = New RtfTree()
                    Dim objTDSAnnexurePath As String = ""
                    Dim section As String = ""
                    Dim TOTALDEDUCT As Double = 0
                    AnnexureBookmarkCounts = New Hashtable()

                    ' A failure to copy or load the annexure template is ignored, and the annexure
                    ' then has no bookmarks to fill.
                    Try
                        If Not Directory.Exists(Application.StartupPath + "\RTFReporting") Then
                            Directory.CreateDirectory(Application.StartupPath + "\RTFReporting")
                        End If
                        objTDSAnnexurePath = Application.StartupPath + "\RTFReporting\Annexure.rtf"
                        File.Copy(Application.StartupPath + "\Reports\26Q\Annexure.rtf", objTDSAnnexurePath, True)
                        objTDSAnnexure.LoadRtfFile(objTDSAnnexurePath)
                    Catch ex As Exception
                    End Try

                    CreateLog("Start AddRows() DS12.Tables(0).Rows.Count = " & DR1.Tables(0).Rows.Count, "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                    ' As with the summary, the count passed is one less than the number of rows,
                    ' here the deductees of this challan. ProgressMessage is passed along with it.
                    AddRowsWithProgress("1", objTDSAnnexure, DR1.Tables(0).Rows.Count - 1, ProgressMessage)

                    CreateLog("Finish AddRows()", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                    For Each objResultNode As RtfTreeNode In objTDSAnnexure.RootNode.SelectNodes("bkmkstart")

                        ' Each bookmark is handled in its own Try, as elsewhere. A row index past
                        ' the end of this challan's deductees throws and leaves that bookmark
                        ' unfilled.
                        Try
                            Dim arrBkmkValue As ArrayList = GetBkmkName(objResultNode)
                            If (arrBkmkValue.Item(0).ToString() = "") Or (arrBkmkValue.Item(1) Is Nothing) Then
                                Continue For
                            End If
                            ' ------------------------------------------------------------------
                            Dim currentRow As Integer = -1
                            ' The nth occurrence of a name reads deductee row n−1 of DR1, using
                            ' the same counting as the summary page.
                            If (AnnexureBookmarkCounts(arrBkmkValue.Item(0)) IsNot Nothing) Then
                                currentRow = AnnexureBookmarkCounts(arrBkmkValue.Item(0))
                                AnnexureBookmarkCounts(arrBkmkValue.Item(0)) = currentRow + 1
                                currentRow = AnnexureBookmarkCounts(arrBkmkValue.Item(0))
                            Else
                                AnnexureBookmarkCounts.Add(arrBkmkValue.Item(0), 0)
                                currentRow = AnnexureBookmarkCounts(arrBkmkValue.Item(0))
                            End If

                            ' ------------------------------------------------------------------
                            If arrBkmkValue.Item(0).ToString.ToLower = "cstm_rtotal0" Then
                                ' The running number is kept in its own counter rather than taken
                                ' from the occurrence index, giving 1 for the first row and 2 for
                                ' the second.
                                Rtotal1 = Rtotal1 + 1
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(Rtotal1))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_bsrcode".ToLower Then
                                ' Challan-level values come from the current challan row through
                                ' RowNo, not from the deductee rows.
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(RowNo).Item("BSRCodeChallan").ToString))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_challaninterest" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(RowNo).Item("ChallanInterest").ToString))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_transferchallanno" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(RowNo).Item("transferchallanno").ToString))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "transferchallanno" Then
                                ' Names without the cstm_ prefix read per-deductee values,
                                ' including the challan fields copied onto each deductee earlier.
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("transferchallanno").ToString))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_quarterdate" Then
                                ' The stored value is converted to text, parsed with CDate and
                                ' shown as a short date in the current culture. A value that
                                ' cannot be parsed throws and leaves the bookmark blank.
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(FormatDateTime(CDate(DR1.Tables("Report26Deductee").Rows(currentRow).Item("QuarterDate").ToString), DateFormat.ShortDate)))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "xdepositedchallan" Then
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(FormatDateTime(CDate(DR1.Tables("Report26Deductee").Rows(currentRow).Item("DateoftaxdepositedChallan").ToString), DateFormat.ShortDate)))
                            ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_amountchallan" Then
                                ' The challan amount is the challan row's totaltax, not a sum of
                                ' the deductee rows.
                                SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(0).Rows(RowNo).Item("totaltax").ToString))
                            ElseIf Not arrBkmkValue.Item(0).ToString.ToLower = "cstm_rtotal1" Then
                                If arrBkmkValue.Item(0).ToString.ToLower = "cstm_tds" Then
                                    ' These challan totals are passed as Doubles without
                                    ' NullCheckString.
                                    SetbkmkValue(arrBkmkValue.Item(1), ChallanTdsDeducted)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_surcharge" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), ChallanSurchargeDeducted)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_educationcess" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), ChallanCessDeducted)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaltaxdeducted2" Then
                                    ' Both numbered total-tax bookmarks show the same per-challan
                                    ' sum.
                                    SetbkmkValue(arrBkmkValue.Item(1), TotalTax)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaltaxdeducted3" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), TotalTax)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaldeposit" Then
                                    ' The deposit total sums TDS, Surcharge and EducationCess over
                                    ' this challan's deductees in the DS deductee copy. For
                                    ' example, rows of 1,000 + 0 + 40 and 500 + 0 + 20 give 1,560.
                                    Dim subtotalforchallanDedTot As Double = 0

                                    ' The filter uses the current challan row's serial, which
                                    ' equals CurrentChallanSerial inside this block, and Select
                                    ' skips the deleted zero-rate rows.
                                    For Each dr As DataRow In DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & drs1.Item("serialno"))
                                        subtotalforchallanDedTot = subtotalforchallanDedTot + Val("" & dr("TDS")) + Val("" & dr("Surcharge")) + Val("" & dr("EducationCess"))
                                    Next

                                    SetbkmkValue(arrBkmkValue.Item(1), subtotalforchallanDedTot)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "challaninterest" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("ChallanInterest").ToString))

                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_strcompname" Then
                                    ' The organisation name and TAN come from module-level values,
                                    ' not from the deductor table.
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(strOrgnaisation))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_strtan" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(Global_TANNo))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_rtotal" Then
                                    ' A single space is written, so the bookmark prints blank.
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(" "))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_deducteecode" Then
                                    ' A status of "2" or "3" prints deductee code "1", and any
                                    ' other status prints "2". A DBNull status fails on trim and
                                    ' leaves the bookmark unfilled.
                                    If DR1.Tables("Report26Deductee").Rows(currentRow).Item("status").trim() = "2" Or DR1.Tables("Report26Deductee").Rows(currentRow).Item("status").trim() = "3" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString("1"))
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString("2"))
                                    End If
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "addrow1" Then
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_section" Then
                                    Dim DeducteeReasonForFillInFORM As String = ""
                                    ' For 194J from FY 2020, the call-centre text is chosen when
                                    ' SecRate is 2 or 1.5, whatever the reason; any other rate gets
                                    ' the professional or technical services text. This text is
                                    ' passed to getSectionCode to pick the sub-section.
                                    If DR1.Tables("Report26Deductee").Rows(currentRow).Item("SectionCode").ToString.Trim = "194J" AndAlso Global_FYear >= 2020 Then
                                        If (Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SecRate")) = 2 OrElse Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SecRate")) = 1.5) AndAlso (DR1.Tables("Report26Deductee").Rows(currentRow).Item("Reason").ToString.Trim.ToUpper = "B" Or DR1.Tables("Report26Deductee").Rows(currentRow).Item("Reason").ToString.Trim.ToUpper = "D") Then '194J(ba)
                                            DeducteeReasonForFillInFORM = "Business of operation of call centre"

                                        ElseIf Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SecRate")) = 2 Or Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SecRate")) = 1.5 Then  '194J(ba)
                                            'As replied by CPC on 10/1/2023  For 1.5% rate in 194J section (Ambulance Driver) hence same as operator of call
                                            DeducteeReasonForFillInFORM = "Business of operation of call centre"
                                            '194J(ba): Where there is no role of a medical professional in an ambulance is operated, and the ambulance driver (the payee) is in receipt of any remuneration or fee for such services from an ambulance services provider, and such remuneration or fee is payable in excess of twenty thousand rupees, the payer (ambulance service provider) shall deduct income-tax under section 194J at the rate of 2 per cent, if the payee is a person engaged in operation of call centre and at the rate of 1.5 per cent, if the payee is an ambulance driver.
                                        Else
                                            DeducteeReasonForFillInFORM = "Fees for Professional or Technical Services"
                                        End If
                                    ElseIf DR1.Tables("Report26Deductee").Rows(currentRow).Item("SectionCode").ToString.Trim = "194I" Then

                                        If (Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SecRate")) <= 2) Then
                                            DeducteeReasonForFillInFORM = "Rent on Machinery"
                                        Else
                                            DeducteeReasonForFillInFORM = "Rent on Land and Building"
                                        End If
                                    End If
                                    ' The section bookmark also sets section, which stays set for
                                    ' later bookmarks of this annexure. The cash-withdrawal and
                                    ' amountofpayment bookmarks of a row therefore need the row's
                                    ' cstm_section bookmark to come first in the template. Before
                                    ' the first one, section is empty.
                                    section = getSectionCode(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SectionCode"), DeducteeReasonForFillInFORM)
                                    ' Section 94I is split by the row's rate formatted to four
                                    ' decimals. For example, Rate 2 gives "2.0000" and prints
                                    ' "4IA", Rate 10 prints "4IB", and any other rate prints
                                    ' "94I".
                                    If section = "94I" And NullCheckString(Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("Rate")).ToString("0.0000")) = "2.0000" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString("4IA"))
                                    ElseIf section = "94I" And NullCheckString(Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("Rate")).ToString("0.0000")) = "10.0000" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString("4IB"))
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(section))
                                    End If


                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_amtofcashwithdraw" Then
                                    ' Only section 94N rows show their payment as a cash
                                    ' withdrawal. All other sections show "0".
                                    If section = "94N" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("AmountofPayment")))
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), "0")
                                    End If
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "reason".ToLower Then
                                    ' Example: reason "D" becomes "B". For a 194J row from FY 2020
                                    ' that "B" then becomes empty, while the same reason on 194C
                                    ' stays "B".
                                    Dim DeducteeReasonForFillInFORM As String = NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("Reason").ToString).Trim
                                    If DeducteeReasonForFillInFORM.Trim = "D" Then DeducteeReasonForFillInFORM = "B"

                                    'CPC has advised for 194J Section,  
                                    '194 J(a) FTS (not otherwise covered) for FY 2020-21
                                    '194 J(b) FPS, Other reason and BDO with the rate of 10% for FY 2020-21
                                    '194 J(ba) BDO with the rate of 2% or 1.5% (for call centre) FY 2020-21
                                    If Global_FYear >= 2020 AndAlso DR1.Tables("Report26Deductee").Rows(currentRow).Item("SectionCode").ToString.Trim = "194J" AndAlso DeducteeReasonForFillInFORM = "B" Then DeducteeReasonForFillInFORM = ""
                                    SetbkmkValue(arrBkmkValue.Item(1), DeducteeReasonForFillInFORM)

                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaltaxdeducted1" Then
                                    ' The total deducted for one deductee is TDS plus surcharge
                                    ' plus cess deducted, each read through Val, so a missing or
                                    ' non-numeric part adds 0.
                                    TOTALDEDUCT = Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("TDSDeducted")) + Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("SurchargeDeducted")) + Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("CessDeducted"))
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(TOTALDEDUCT))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_rate1" Then
                                    ' A 192A row whose PAN is one of the three placeholder values
                                    ' prints a fixed rate string instead of its own rate.
                                    If (DR1.Tables("Report26Deductee").Rows(currentRow).Item("SectionCode") = "192A" And (DR1.Tables("Report26Deductee").Rows(currentRow).Item("PAN").ToString.ToUpper.Trim = "PANNOTAVBL" Or DR1.Tables("Report26Deductee").Rows(currentRow).Item("PAN").ToString.ToUpper.Trim = "PANINVALID" Or DR1.Tables("Report26Deductee").Rows(currentRow).Item("PAN").ToString.ToUpper.Trim = "PANAPPLIED")) Then
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString("34.6080"))

                                    Else
                                        ' Any other row shows its rate with two decimals, so a
                                        ' rate of 7.5 prints "7.50".
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("Rate")).ToString("0.00")))

                                    End If
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "amountofpayment" Then
                                    ' Section 94N rows print 0 here because their payment is shown
                                    ' in the cash-withdrawal bookmark instead.
                                    If section = "94N" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), "0")
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("amountofpayment")))
                                    End If
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_amountofpayment" Then
                                    ' The payment and cash-withdrawal totals are the per-challan
                                    ' sums split by 194N earlier.
                                    SetbkmkValue(arrBkmkValue.Item(1), PaymentTotal)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totalamountofcashwithdraw" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(CashWithdrawalTotal))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaltaxdeducted" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(TotalTax))

                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_totaltaxdeposited" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(TotalTax))

                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_dateofdeposite" Then
                                    ' A deposit date that reads as "0" prints blank.
                                    If NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("DateoftaxdepositedChallan")) <> "0" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item("DateoftaxdepositedChallan")))
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), "")
                                    End If
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_dateofpayment" Then
                                    ' The payment date is passed as the raw stored value, without
                                    ' formatting.
                                    SetbkmkValue(arrBkmkValue.Item(1), DR1.Tables("Report26Deductee").Rows(currentRow).Item("dateofpayment"))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_dateofdeduction" Then
                                    ' The deduction date is printed only when the rate, read
                                    ' through Val and stripped of spaces, is not "0".
                                    If NullCheckString(Val(DR1.Tables("Report26Deductee").Rows(currentRow).Item("Rate"))).Replace(" ", "") <> "0" Then
                                        SetbkmkValue(arrBkmkValue.Item(1), DR1.Tables("Report26Deductee").Rows(currentRow).Item("Dateofdeduction"))
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), "")
                                    End If
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_tdsrateasper" Then
                                    ' A single space is written, so the column prints blank.
                                    SetbkmkValue(arrBkmkValue.Item(1), " ")

                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_tottaxded1" Then
                                    SetbkmkValue(arrBkmkValue.Item(1), DR1.Tables("Report26Deductee").Rows(currentRow).Item("TDSDEducted"))
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_count".ToLower Then
                                    ' ChallanRowNumber counts repeated serial rows too, so with a
                                    ' repeated serial the count printed on a later annexure can be
                                    ' larger than its page number.
                                    SetbkmkValue(arrBkmkValue.Item(1), ChallanRowNumber)
                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_dedref".ToLower Then

                                    ' DedRefRow counts "cstm_dedref" bookmarks in this annexure and
                                    ' picks the row at that position among this challan's
                                    ' deductees. A reference (the ID passed through AddZero with
                                    ' 10) is printed only for the three placeholder PANs. Going
                                    ' past the last row throws and leaves the bookmark unfilled.
                                    Dim drSelectt As DataRow = DR1.Tables("Report26Deductee").Rows(DedRefRow)

                                    If drSelectt("PAN").ToString.ToUpper = "PANNOTAVBL".ToUpper Or drSelectt("PAN").ToString.ToUpper = "PANAPPLIED".ToUpper Or drSelectt("PAN").ToString.ToUpper = "PANINVALID".ToUpper Then
                                        SetbkmkValue(arrBkmkValue.Item(1), AddZero(drSelectt("ID"), 10))
                                    Else
                                        SetbkmkValue(arrBkmkValue.Item(1), "")

                                    End If

                                    DedRefRow = DedRefRow + 1

                                ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_tottaxded2" Then
                                    ' cstm_tottaxded1 and cstm_tottaxded2 both show only
                                    ' TDSDeducted, without surcharge or cess.
                                    SetbkmkValue(arrBkmkValue.Item(1), DR1.Tables("Report26Deductee").Rows(currentRow).Item("TDSDEducted"))
                                Else
                                    ' Any other bookmark is read as a deductee column of the same
                                    ' name. If the column does not exist, the read throws and the
                                    ' bookmark is left unfilled.
                                    SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DR1.Tables("Report26Deductee").Rows(currentRow).Item(arrBkmkValue.Item(0))))

                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Each annexure is appended into objTDSReportMain1, which is Nothing at this
                    ' point for every challan, then given a page break and saved as its own
                    ' numbered page.
                    AppendSchedule(objTDSReportMain1, objTDSAnnexure)
                    AddPageBreak(objTDSReportMain1)
                    ' FileCount1 names the saved page file. Its value after the loop equals the
                    ' number of distinct non-zero serials, and the verification page takes the
                    ' next number.
                    FileCount = FileCount + 1
                    FileCount1 = FileCount1 + 1

                    CreateLog("Save  filecount = " & FileCount1, "mdl_ReportViewer", "Report_26_RTF_New_Heavy")
                    ' Example: with three distinct challans the loop writes 1.rtf, 2.rtf and 3.rtf
                    ' after 0.rtf, and the verification page becomes 4.rtf.
                    objTDSReportMain1.SaveRtf(Application.StartupPath + "\TDS_Report\Report_26Q_Return\" & FileCount1 & ".rtf")
                    ' The references to this challan's tree and tables are dropped here, so the
                    ' garbage collection that follows can reclaim them before the next annexure is
                    ' built.
                    objTDSReportMain1 = Nothing
                    DR1 = Nothing

                    DT_Deductee2 = Nothing

                    objTDSAnnexure = Nothing

                    ' A full collection is forced after each annexure so that memory held by one
                    ' challan's RTF tree does not pile up over many challans.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
                ' The progress message is refreshed after every challan row, including the rows
                ' that repeat a serial and build no annexure.
                Application.DoEvents()

                ProgressMessage = "Preparing..." & currentChallan & " Challan out of " & TotalChallanFind & " and " & DeducteeRecordCount & " deductees out of " & EntryRecordCount & "."
                StartWaiting(ProgressMessage)
                Application.DoEvents()
            Next

            Application.DoEvents()
            ' The message changes for the last stage: filling the verification page and merging
            ' all page files.
            StartWaiting("Please wait final report merging..")

            ' TDS Code Verification

            Dim objTDSMain As New RtfTree()
            Dim objTDSMainPath As String = ""

            ' A failure to copy or load the verification template is ignored, and the page is then
            ' built from an empty tree.
            Try
                If Not Directory.Exists(Application.StartupPath + "\RTFReporting") Then
                    Directory.CreateDirectory(Application.StartupPath + "\RTFReporting")
                End If
                objTDSMainPath = Application.StartupPath + "\RTFReporting\Verification.rtf"
                File.Copy(Application.StartupPath + "\Reports\26Q\Verification.rtf", objTDSMainPath, True)

                objTDSMain.LoadRtfFile(objTDSMainPath)
            Catch ex As Exception

            End Try

            '-----------------------------------------------------------------------------------------------
            For Each objResultNode As RtfTreeNode In objTDSMain.RootNode.SelectNodes("bkmkstart")
                ' Each bookmark is filled inside its own Try, so one failure leaves only that
                ' bookmark empty.
                Try
                    Dim arrBkmkValue As ArrayList = GetBkmkName(objResultNode)
                    If (arrBkmkValue.Item(0).ToString() = "") Or (arrBkmkValue.Item(1) Is Nothing) Then
                        Continue For
                    End If

                    ' When a bookmark name matches a deductor column, only respname and town are
                    ' filled. Every other matching name is left as it is in the template.
                    If (DS.Tables(2).Columns.Contains(arrBkmkValue.Item(0))) Then

                        If arrBkmkValue.Item(0).ToString.ToLower = "cstm_respname" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "town" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        End If
                    Else
                        ' Among non-column names, respname, respname1, designation, town and
                        ' printdate get their own values, and cstm_strstatus is left unfilled.
                        If arrBkmkValue.Item(0).ToString.ToLower = "cstm_respname" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_respname1" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_designation" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "cstm_strstatus" Then

                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "town" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        ElseIf arrBkmkValue.Item(0).ToString.ToLower = "printdate" Then
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(FormatDateTime(Today, DateFormat.ShortDate)))
                        Else

                            ' Any other non-column bookmark on this page receives the Town value.
                            SetbkmkValue(arrBkmkValue.Item(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        End If


                    End If
                Catch ex As Exception
                End Try

            Next
            Application.DoEvents()

            'Append main for master data()
            Dim objTDSMainRtf As RtfTree
            ' The verification page gets no page break after it, because it is the last page of
            ' the merge.
            AppendSchedule(objTDSMainRtf, objTDSMain)
            ' The page is written after FormatRtf, then written again to the same path after
            ' RemoveNilbkmk. The file on disk therefore holds the tree with both steps applied.
            FormatRtf(objTDSMainRtf)
            objTDSMainRtf.SaveRtf(Application.StartupPath + "\TDS_Report\Report_26Q_Return\" & FileCount1 + 1 & ".rtf")
            RemoveNilbkmk(objTDSMainRtf)
            objTDSMainRtf.SaveRtf(Application.StartupPath + "\TDS_Report\Report_26Q_Return\" & FileCount1 + 1 & ".rtf")


            ' The result folder is created if missing. A failure there is ignored, and the save
            ' and merge that follow report their own errors.
            Try
                If Not Directory.Exists(Application.StartupPath + "\TDS_Report") Then
                    Try
                        Directory.CreateDirectory(Application.StartupPath + "\TDS_Report")
                    Catch
                    End Try
                End If
                Application.DoEvents()
                Try
                    Dim objresult As String
                    ' An old merged report is deleted first, so that the merge writes a new file.
                    objresult = Application.StartupPath + "\TDS_Report\Report_26Q_Return.rtf"

                    If System.IO.File.Exists(objresult) = True Then
                        System.IO.File.Delete(objresult)
                    End If

                    ' Every file in the page folder is merged. This is why leftover pages from an
                    ' earlier run were deleted at the start.
                    Dim fileEntries As String() = Directory.GetFiles(Application.StartupPath + "\TDS_Report\Report_26Q_Return")
                    ' Pages are merged in the numeric order of their file names, so the page
                    ' order is 0.rtf, then one file per challan, then the verification page.
                    ' Sorting by plain name would put 10.rtf before 2.rtf.
                    Merge(fileEntries.OrderBy(Function(d) Val(Path.GetFileNameWithoutExtension(d))).ToArray(), objresult)

                    ' The waiting indicator is closed before the report is opened. Process.Start
                    ' opens the RTF with its default program through the shell.
                    FinishWaiting()
                    System.Diagnostics.Process.Start(Application.StartupPath + "\TDS_Report\Report_26Q_Return.rtf")
                Catch ex As Exception
                    FinishWaiting()
                    ' Failures while deleting, merging or opening the report all land here with
                    ' the same message, which asks the user to close an open report.
                    MessageBox.Show("Please Close Print Report First Then Print The Form.... Error:" & ex.Message)
                End Try
            Catch ex As Exception
                ' Errors outside the merge block are only logged, with no message shown.
                CreateLog(ex, "Mdl_ReportViewer", "Report_26_RTF_New")
            End Try

            ' Exit Sub keeps the normal path from running on into the outer Catch and the skip
            ' label.
            Exit Sub
        Catch ex As Exception
            ' Any error in building the pages, including a missing main template, closes the
            ' waiting indicator and shows the error message. Page files already written stay in
            ' the folder until the next run deletes them.
            FinishWaiting()
            MsgBox("Error ! Generating Report." & ex.Message, MsgBoxStyle.Critical, "WEB-e-TDS")

        End Try
' Reached only by the GoTo after a template fails to load, and the Sub ends here.
SkipTDS_26Q:


    End Sub

End Module
