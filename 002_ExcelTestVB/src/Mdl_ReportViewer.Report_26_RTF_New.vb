' Builds a Form 26Q TDS return as one RTF document from the module-level challan, deductee and
' deductor tables. The tables are copied into DS in a fixed order: challans at index 0, deductees
' at 1, deductor at 2. The bookmark loops read them by position, so that order must not change.
' Four kinds of templates are copied from Reports\26Q into RTFReporting, loaded from the copy,
' filled bookmark by bookmark and appended to ObjTDSReturn: the main form, the challan table, one
' annexure per challan serial number, and the verification page. The assembled tree is then saved
' under TDS_Report and opened.
Imports System.IO
Imports Net.Sgoliver.NRtfTree.Core

Partial Module Mdl_ReportViewer


    ''' <summary>
    ''' Receipt_No and isrevised are written verbatim into the cstm_receiptno and cstm_isrevised
    ''' bookmarks of the main form. The quarter used for dates comes from the module value mdl_Qtr.
    ''' The financial year comes from Global_FYear.
    ''' </summary>
    Public Sub Report_26_RTF_New(ByVal Report As String, ByVal Receipt_No As String, ByVal isrevised As String, ByVal qurt As String)
        Dim dsStatus As New DataSet
        ' DS is module-level and is replaced here, so each run starts with an empty collection.
        ' This makes the Tables(0..2) positions below line up with the three Add calls.
        DS = New DataSet
        Dim dblFYear As Double = Val(mdlregistrationcheck.Global_FYear)

        Glb_Generating_OutputMsg = "Preparing Report ..."
        ' DoEvents lets the form repaint before the long, synchronous build starts, so the
        ' progress message is visible.
        Application.DoEvents()
        Obj_Frm_ExcelUtility.ProgressOutputmsg(Glb_Generating_OutputMsg)


        Dim Tot_TotalAmt As Double = 0
        Dim Total_sur As Double = 0
        Dim Total_Ecess As Double = 0
        Dim PaymentTotal As Double = 0
        Dim CashWithdrawalTotal As Double = 0

        Dim DTView64 = New DataView(DT_ChallanDetails)
        ' Rows are ordered by SerialNo and then by deposit date. The annexure loop relies on rows
        ' with the same serial number being adjacent.
        DTView64.Sort = "SerialNo,DAteOnWhichTAxDeposited Asc"


        ' ToTable(True) keeps only distinct rows, so two challan rows identical in every column
        ' collapse to one row before numbering and annexure building.
        Dim DT64 = DTView64.ToTable(True)
        DT64.TableName = "Report26Challan"

        ' Added first, so this sorted copy is DS.Tables(0). The challan and annexure loops index
        ' it by row number, and the annexure loop also looks it up by its name; DataSet name
        ' lookup ignores case when the match is unique.
        DS.Tables.Add(DT64.Copy)
        ' The output folders are created if absent, and creation errors are ignored. The
        ' enumeration calls below therefore depend on each folder existing by the time they run.
        If Directory.Exists(Application.StartupPath & " \TDS_Report\Report_26Q_Return") = False Then
            Try
                Directory.CreateDirectory(Application.StartupPath & "\TDS_Report\Report_26Q_Return")
            Catch
            End Try
        End If
        If Directory.Exists(Application.StartupPath & " \TDS_Report\Report_26Q_Return_2") = False Then
            Try
                Directory.CreateDirectory(Application.StartupPath & "\TDS_Report\Report_26Q_Return_2")
            Catch
            End Try
        End If
        If Directory.Exists(Application.StartupPath & " \TDS_Report\FinalReport") = False Then
            Try
                Directory.CreateDirectory(Application.StartupPath & "\TDS_Report\FinalReport")
            Catch
            End Try
        End If
        Dim ReturnFolder As String = Application.StartupPath & "\TDS_Report\Report_26Q_Return"

        ' Every file left in the folder from an earlier run is deleted. A file that is open
        ' elsewhere makes File.Delete throw, and nothing in this method catches that.
        If Directory.EnumerateFiles(ReturnFolder).Count > 0 Then
            Dim filePaths As String() = Directory.GetFiles(ReturnFolder)
            For Each fi As String In filePaths
                File.Delete(fi)
            Next
        End If

        Dim Return2Folder As String = Application.StartupPath & "\TDS_Report\Report_26Q_Return_2"

        If Directory.EnumerateFiles(Return2Folder).Count > 0 Then
            Dim filePaths As String() = Directory.GetFiles(Return2Folder)
            For Each fi As String In filePaths
                File.Delete(fi)
            Next
        End If

        Dim FinalReportFolder As String = Application.StartupPath & "\TDS_Report\FinalReport"

        If Directory.EnumerateFiles(FinalReportFolder).Count > 0 Then
            Dim filePaths As String() = Directory.GetFiles(FinalReportFolder)
            For Each fi As String In filePaths
                File.Delete(fi)
            Next
        End If
        ' Each filled template is handed to AppendSchedule together with this tree. FormatRtf,
        ' RemoveNilbkmk and SaveRtf are applied to it at the end.
        Dim ObjTDSReturn As RtfTree
        ' Compute returns DBNull when the table has no rows, so the result goes through
        ' NullCheckString before Val.
        Dim CntChallan As Integer = Val(NullCheckString(DT_ChallanDetails.Compute("MAX(SerialNo)", "")))
        ' Deductee rows with Rate = 0 are passed to DeleteRows_DeducteeDetails before any later
        ' step reads the table. The ForEach runs over a separate array built by ToArray, not over
        ' the table's live row collection.
        Dim dllDed As DataRow() = DT_DeducteeDetails.Select("Rate = 0")

        If dllDed.Length > 0 Then
            Array.ForEach(dllDed.AsEnumerable.ToArray, AddressOf DeleteRows_DeducteeDetails)
        End If

        Dim DTView65 As New DataTable
        If Glb_TDSType = "MULTIUSER" Then
            ' The six challan-level columns are added to the deductee table only when missing.
            ' This makes a second run against the same table add nothing. The MULTIUSER and
            ' non-MULTIUSER branches perform the same steps.
            If DT_DeducteeDetails.Columns.Contains("TransferChallanNo") = False Then
                DT_DeducteeDetails.Columns.Add("TransferChallanNo", GetType(String))
            End If
            If DT_DeducteeDetails.Columns.Contains("Latefee") = False Then
                DT_DeducteeDetails.Columns.Add("Latefee", GetType(Double))
            End If
            If DT_DeducteeDetails.Columns.Contains("TotalTAX") = False Then
                DT_DeducteeDetails.Columns.Add("TotalTAX", GetType(Double))
            End If
            If DT_DeducteeDetails.Columns.Contains("BSRCodeChallan") = False Then
                DT_DeducteeDetails.Columns.Add("BSRCodeChallan", GetType(String))
            End If
            If DT_DeducteeDetails.Columns.Contains("DateoftaxdepositedChallan") = False Then
                DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", GetType(DateTime))
            End If
            If DT_DeducteeDetails.Columns.Contains("ChallanInterest") = False Then
                DT_DeducteeDetails.Columns.Add("ChallanInterest", GetType(Double))
            End If
            For Each rw As DataRow In DT_ChallanDetails.Rows
                ' Matches deductees to their challan by number; Val turns a SerialNo of "3" into
                ' the filter "ChallanSerialNo =3". When several challan rows share a SerialNo, the
                ' last one visited overwrites the copied values.
                Dim dllTransfer As DataRow() = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(rw("SerialNo")))
                If dllTransfer.Length > 0 Then
                    ' Six separate passes copy the challan's transfer number, late fee, total tax,
                    ' BSR code, deposit date and interest onto every matched deductee row. The
                    ' annexure can then read challan data from deductee rows.
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("TransferChallanNo") = rw("TransferChallanNo"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("Latefee") = rw("Latefee"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("TotalTAX") = rw("TotalTAX"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("BSRCodeChallan") = rw("BSRCodeChallan"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("DateoftaxdepositedChallan") = rw("DateoftaxdepositedChallan"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("ChallanInterest") = rw("ChallanInterest"))
                End If
            Next
        Else
            If DT_DeducteeDetails.Columns.Contains("TransferChallanNo") = False Then
                DT_DeducteeDetails.Columns.Add("TransferChallanNo", GetType(String))
            End If
            If DT_DeducteeDetails.Columns.Contains("Latefee") = False Then
                DT_DeducteeDetails.Columns.Add("Latefee", GetType(Double))
            End If
            If DT_DeducteeDetails.Columns.Contains("TotalTAX") = False Then
                DT_DeducteeDetails.Columns.Add("TotalTAX", GetType(Double))
            End If
            If DT_DeducteeDetails.Columns.Contains("BSRCodeChallan") = False Then
                DT_DeducteeDetails.Columns.Add("BSRCodeChallan", GetType(String))
            End If
            If DT_DeducteeDetails.Columns.Contains("DateoftaxdepositedChallan") = False Then
                DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", GetType(DateTime))
            End If
            If DT_DeducteeDetails.Columns.Contains("ChallanInterest") = False Then
                DT_DeducteeDetails.Columns.Add("ChallanInterest", GetType(Double))
            End If
            For Each rw As DataRow In DT_ChallanDetails.Rows
                ' This is the same copy-down as the MULTIUSER branch: for each challan, its six
                ' fields are written onto every deductee row whose ChallanSerialNo equals its
                ' SerialNo.
                Dim dllTransfer As DataRow() = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(rw("SerialNo")))
                If dllTransfer.Length > 0 Then
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("TransferChallanNo") = rw("TransferChallanNo"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("Latefee") = rw("Latefee"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("TotalTAX") = rw("TotalTAX"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("BSRCodeChallan") = rw("BSRCodeChallan"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("DateoftaxdepositedChallan") = rw("DateoftaxdepositedChallan"))
                    Array.ForEach(dllTransfer.AsEnumerable.ToArray, Sub(row) row("ChallanInterest") = rw("ChallanInterest"))
                End If
            Next
        End If

        ' The name is set before copying because DataView.ToTable keeps the source table's name.
        ' This is what lets the per-challan tables built later from DT_DeducteeDetails be
        ' addressed as "Report26Deductee".
        DT_DeducteeDetails.TableName = "Report26Deductee"
        ' This copy becomes DS.Tables(1). Only the cstm_totaldeposit bookmark reads it back, by
        ' name.
        DS.Tables.Add(DT_DeducteeDetails.Copy)
        Dim cntDeductee As Integer = DT_DeducteeDetails.Rows.Count


        ' The deductor copy becomes DS.Tables(2). Every later lookup reads its Rows(0), so the
        ' deductor table must hold at least one row or those bookmarks fail and stay empty.
        DS.Tables.Add(DT_DeductorDetails.Copy)

        Dim TDS As Double
        ' Return-wide totals are computed over all challans. An empty table gives DBNull, which
        ' NullCheckString and Val turn into the number printed in the cstm_ totals.
        TDS = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TDS)", "")))

        Dim Interest As Double
        Interest = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanInterest)", "")))

        Dim Others As Double
        Others = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanOthers)", "")))

        Dim Surcharge As Double
        ' The variable named Surcharge holds the sum of the Latefee column, and it fills the
        ' cstm_surcharge bookmark on the challan page.
        Surcharge = Val(NullCheckString(DT_ChallanDetails.Compute("sum(Latefee)", "")))

        Dim Total As Double
        Total = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TotalTAX)", "")))

        Try
            ' The check, uncheck and page-break trees are module fields. They are loaded before
            ' any template is touched, so a missing file stops the method before the output folder
            ' receives anything.
            objCheck = New RtfTree()
            objUnCheck = New RtfTree()
            objPgBrk = New RtfTree()

            objCheck.LoadRtfFile(Application.StartupPath & "\Check.rtf")
            objUnCheck.LoadRtfFile(Application.StartupPath & "\UnCheck.rtf")
            objPgBrk.LoadRtfFile(Application.StartupPath & "\PgBreak.rtf")
        Catch ex As Exception
            MessageBox.Show("Please put the templates in the target folder.")
            Exit Sub
        End Try
        Try
            Dim objRootNode As RtfTreeNode
            Dim oKeyRows As Hashtable
            Dim tdsmain26Obj As New RtfTree
            Dim tdsqahObj As New RtfTree
            Dim tdsmain26 As String = ""
            Dim tdsqah As String = ""

            ' The template is copied into RTFReporting with overwrite and loaded from the copy. If
            ' the copy or load fails, a message is shown and the method returns before anything
            ' is written.
            Try
                If Directory.Exists(Application.StartupPath & "\RTFReporting") = False Then
                    Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                End If
                tdsmain26 = Application.StartupPath & "\RTFReporting\TDS Main 26Q.rtf"
                System.IO.File.Copy(Application.StartupPath & "\Reports\26Q\TDS Main 26Q.rtf", tdsmain26, True)

                tdsmain26Obj.LoadRtfFile(tdsmain26)
            Catch ex As Exception
                MessageBox.Show("Please put the templates in the target folder.")
                Exit Sub
            End Try

            ' Each bookmark start in the main form is resolved by GetBkmkName. Element 0 is used
            ' as the bookmark name and element 1 as the target handed to SetbkmkValue. An empty
            ' name or a missing target is skipped, and any exception inside one bookmark is
            ' swallowed so only that bookmark stays unfilled.
            For Each objRootNode In tdsmain26Obj.RootNode.SelectNodes("bkmkstart")
                Try
                    Dim ar As ArrayList
                    ar = GetBkmkName(objRootNode)
                    If ar(0).ToString = "" Or ar(1) Is Nothing Then
                        Continue For
                    Else
                        ' A name matching a deductor column is filled straight from the deductor
                        ' row. A dateofdeduction match sets nothing. The tanno branch and the
                        ' general branch do the same thing.
                        If DS.Tables(2).Columns.Contains(ar(0)) Then
                            If ar(0).ToString.ToLower = "tanno" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item(ar(0))))
                            ElseIf ar(0).ToString.ToLower = "dateofdeduction" Then
                            Else
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item(ar(0))))
                            End If
                        Else
                            ' A name that is not a deductor column is matched against the custom
                            ' cstm_ names. An unmatched name gets no value.
                            If ar(0).ToString.ToLower = "cstm_tokenno" Then
                                SetbkmkValue(ar(1), "")
                            ElseIf ar(0).ToString.ToLower = "qtrend" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("Q")))
                            ElseIf ar(0).ToString.ToLower = "cstm_isrevised" Then
                                SetbkmkValue(ar(1), NullCheckString(isrevised))
                            ElseIf ar(0).ToString.ToLower = "cstm_receiptno" Then
                                SetbkmkValue(ar(1), NullCheckString(Receipt_No))
                            ElseIf ar(0).ToString.ToLower = "cstm_strstatus" Then
                                SetbkmkValue(ar(1), DS.Tables(2).Rows(0).Item("orgtype"))
                            ElseIf ar(0).ToString.ToLower = "cstm_fy" Then
                                ' Shows the financial year as a range. For example, Global_FYear
                                ' 2023 gives "2023-2024".
                                SetbkmkValue(ar(1), NullCheckString(Global_FYear) & "-" & NullCheckString(Global_FYear + 1))
                            ElseIf ar(0).ToString.ToLower = "cstm_email1" Then
                                SetbkmkValue(ar(1), strResEmail)
                            ElseIf ar(0).ToString.ToLower = "cstm_gdn" Then
                                Dim OrgType As String
                                Dim GovernmentName As String
                                ' Central Government takes OrgName and State Government takes
                                ' ComState, compared without regard to case. Any other
                                ' organisation type gives an empty string.
                                OrgType = DS.Tables(2).Rows(0).Item("OrgType")
                                GovernmentName = ""
                                If UCase(OrgType) = UCase("Central Government") Then
                                    GovernmentName = NullCheckString(DS.Tables(2).Rows(0).Item("OrgName"))
                                ElseIf UCase(OrgType) = UCase("State Government") Then
                                    GovernmentName = NullCheckString(DS.Tables(2).Rows(0).Item("ComState"))
                                Else
                                    GovernmentName = ""
                                End If
                                SetbkmkValue(ar(1), GovernmentName)
                            ElseIf ar(0).ToString.ToLower = "cstm_datefi" Then
                                Dim strDate As String = ""
                                ' The literals are upper-cased before comparing, so mdl_Qtr must
                                ' hold "Q1".."Q4" in capitals. Any other value leaves the date
                                ' empty.
                                If mdl_Qtr = "q1".ToUpper Then
                                    strDate = "30 June"
                                ElseIf mdl_Qtr = "q2".ToUpper Then
                                    strDate = "30 September"
                                ElseIf mdl_Qtr = "q3".ToUpper Then
                                    strDate = "31 December"
                                ElseIf mdl_Qtr = "q4".ToUpper Then
                                    strDate = "31 March"
                                End If
                                SetbkmkValue(ar(1), strDate)
                            ElseIf ar(0).ToString.ToLower = "cstm_Qtrend".ToLower Then
                                Dim strend As String = ""
                                ' The quarter-end year is the financial-year start for Q1 to Q3
                                ' and the next year for Q4. For example, FY 2023 with Q4 gives
                                ' 2024, matching "31 March" from cstm_datefi.
                                If mdl_Qtr = "q1".ToUpper Or mdl_Qtr = "q2".ToUpper Or mdl_Qtr = "q3".ToUpper Then
                                    strend = Global_FYear
                                ElseIf mdl_Qtr = "q4".ToUpper Then
                                    strend = Global_FYear + 1
                                End If
                                SetbkmkValue(ar(1), strend)
                            ElseIf ar(0).ToString.ToLower = "cstm_name1" Then
                                ' The ministry name and the AIN below are printed only for State
                                ' Government or Central Government deductors. Every other type
                                ' gets an empty value.
                                If DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "STATE GOVERNMENT".ToUpper Or DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "Central Government".ToUpper Then
                                    SetbkmkValue(ar(1), MinistryName)
                                Else
                                    SetbkmkValue(ar(1), "")
                                End If
                            ElseIf ar(0).ToString.ToLower = "cstm_tanreg" Then
                                SetbkmkValue(ar(1), DS.Tables(2).Rows(0).Item("TanNo"))
                            ElseIf ar(0).ToString.ToLower = "cstm_aincode" Then
                                If DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "STATE GOVERNMENT".ToUpper Or DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "central GOVERNMENT".ToUpper Then
                                    SetbkmkValue(ar(1), strAinNo)
                                Else
                                    SetbkmkValue(ar(1), "")
                                End If
                            ElseIf ar(0).ToString.ToLower = "cstm_mobilenum".ToLower Then
                                SetbkmkValue(ar(1), MobileNo)
                            ElseIf ar(0).ToString.ToLower = "cstm_Panno".ToLower Then
                                SetbkmkValue(ar(1), DS.Tables(2).Rows(0).Item("respan"))
                            End If
                        End If

                    End If
                Catch ex As Exception

                End Try
            Next
            ' The main form goes first in the output and is followed by a page break, so the
            ' challan table starts on a new page.
            AppendSchedule(ObjTDSReturn, tdsmain26Obj)
            AddPageBreak(ObjTDSReturn)
            Dim tdschallanObj As New RtfTree
            Dim tdschallan As String = ""
            ' The challan template is recopied over any earlier copy on each run. Unlike the main
            ' form, a copy or load failure here is ignored and the method continues with
            ' tdschallanObj as it stands.
            Try
                If Directory.Exists(Application.StartupPath & "\RTFReporting") = False Then
                    Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                End If
                tdschallan = Application.StartupPath & "\RTFReporting\TT.rtf"
                System.IO.File.Copy(Application.StartupPath & "\Reports\26Q\TT.rtf", tdschallan, True)
                tdschallanObj.LoadRtfFile(tdschallan)
            Catch ex As Exception

            End Try

            ' The last argument is the challan count minus one; for example, four challans pass 3.
            ' The bookmark loop below expects one set of row bookmarks per challan row.
            AddRows("1", tdschallanObj, DS.Tables(0).Rows.Count - 1)

            ' oKeyRows counts how often each bookmark name has been seen. The first occurrence
            ' maps to row 0, the next to row 1, and so on. For example, the third cstm_bsrcode in
            ' document order reads DS.Tables(0).Rows(2). A name that appears more often than there
            ' are challans throws on Rows(nRow), and the catch leaves it blank.
            oKeyRows = New Hashtable()
            For Each objRootNode In tdschallanObj.RootNode.SelectNodes("bkmkstart")
                Try
                    Dim ar As ArrayList
                    ar = GetBkmkName(objRootNode)
                    If ar(0).ToString = "" Or ar(1) Is Nothing Then
                        Continue For
                    Else

                        Dim nRow As Integer = -1

                        If oKeyRows(ar(0)) IsNot Nothing Then
                            nRow = oKeyRows(ar(0))
                            oKeyRows(ar(0)) = nRow + 1
                            nRow = oKeyRows(ar(0))
                        Else
                            oKeyRows.Add(ar(0), 0)
                            nRow = oKeyRows(ar(0))
                        End If

                        If ar(0).ToString.ToLower = "cstm_rtotal0" Then
                            ' The serial column is the 1-based position of the bookmark
                            ' occurrence, so the first challan row shows 1.
                            SetbkmkValue(ar(1), NullCheckString(nRow + 1))
                        ElseIf ar(0).ToString.ToLower = "cstm_modeofdep".ToLower Then
                            ' BookEntry "Y" prints "B". Any other value, including an empty one,
                            ' prints "C".
                            If NullCheckString(DS.Tables(0).Rows(nRow).Item("BookEntry")) = "Y" Then
                                SetbkmkValue(ar(1), "B")
                            Else
                                SetbkmkValue(ar(1), "C")
                            End If
                        ElseIf ar(0).ToString.ToLower = "cstm_minorchallanhead" Then
                            SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(nRow).Item("Minorhead").ToString))
                        ElseIf ar(0).ToString.ToLower = "cstm_bsrcode" Then
                            SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(nRow).Item("BSRCodeChallan").ToString))
                        Else
                            ' Names that are not challan columns get return-wide totals or
                            ' deductor fields. Per-challan values come from row nRow.
                            If DS.Tables(0).Columns.Contains(ar(0)) = False Then

                                If ar(0).ToString.ToLower = "cstm_tds" Then
                                    SetbkmkValue(ar(1), NullCheckString(TDS))
                                ElseIf ar(0).ToString.ToLower = "cstm_dateoftaxdeposited" Then
                                    ' A deposit date that NullCheckString returns as "0" is
                                    ' printed blank instead of as a number.
                                    If NullCheckString(DS.Tables(0).Rows(nRow).Item("DateoftaxdepositedChallan")) <> "0" Then
                                        SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(nRow).Item("DateoftaxdepositedChallan")))
                                    Else
                                        SetbkmkValue(ar(1), "")
                                    End If
                                ElseIf ar(0).ToString.ToLower = "cstm_interest" Then
                                    SetbkmkValue(ar(1), NullCheckString(Interest))
                                ElseIf ar(0).ToString.ToLower = "cstm_other" Then
                                    SetbkmkValue(ar(1), NullCheckString(Others))
                                ElseIf ar(0).ToString.ToLower = "cstm_totaltax" Then
                                    SetbkmkValue(ar(1), NullCheckString(Total))
                                ElseIf ar(0).ToString.ToLower = "cstm_surcharge" Then
                                    SetbkmkValue(ar(1), NullCheckString(Surcharge))
                                ElseIf ar(0).ToString.ToLower = "cstm_respname" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                                ElseIf ar(0).ToString.ToLower = "cstm_town" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                                ElseIf ar(0).ToString.ToLower = "cstm_printdate" Then
                                    ' The print date is fixed to dd/MM/yyyy regardless of the
                                    ' machine's culture.
                                    SetbkmkValue(ar(1), NullCheckString(Date.Now.ToString("dd/MM/yyyy")))
                                ElseIf ar(0).ToString.ToLower = "cstm_respname1" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                                ElseIf ar(0).ToString.ToLower = "cstm_respdesignation" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))

                                ElseIf ar(0).ToString.ToLower = "cstm_transferchallanno".ToLower Then
                                    SetbkmkValue(ar(1), DS.Tables(0).Rows(nRow).Item("transferchallanno"))
                                ElseIf ar(0).ToString.ToLower = "interest" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(nRow).Item("ChallanInterest").ToString))
                                ElseIf ar(0).ToString.ToLower = "others" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(nRow).Item("ChallanOthers").ToString))
                                End If

                            End If
                            ' This runs for every name except addrow1 that reached this Else. For
                            ' a challan column it writes that row's value. For any other name,
                            ' Item throws before SetbkmkValue is called, and the catch keeps the
                            ' value set in the block above.
                            If ar(0).ToString.ToLower <> "addrow1" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(nRow).Item(ar(0))))
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
            ' The challan table follows the main form in the output, then a page break separates
            ' it from the first annexure.
            AppendSchedule(ObjTDSReturn, tdschallanObj)
            AddPageBreak(ObjTDSReturn)
            Dim AnnexureBookmarkCounts As New Hashtable()
            Dim nRowChallan As Integer = 0
            Dim ChallanRowNumber As Integer = 0
            ' RecordCount_Challan advances on every challan row, including rows whose serial
            ' number repeats. It therefore stays equal to the current row's index in DS.Tables(0)
            ' for the challan-level annexure fields.
            Dim RecordCount As Integer = -1
            Dim RecordCount_Challan As Integer = -1


            For Each Row As DataRow In DS.Tables("Report26challan").Rows
                Dim sd1 As DataSet
                Dim dtDDS As DataTable
                Dim TdsTotal As Double

                Dim SerialNoNowInner As Integer = 0
                Dim SerialNoNow2 As Integer = 0
                RecordCount = RecordCount + 1
                RecordCount_Challan = RecordCount_Challan + 1
                ChallanRowNumber += 1
                ' An annexure is built only when the serial number differs from the previous row.
                ' Because rows are sorted by SerialNo, serials 1,1,2 produce annexures for rows 0
                ' and 2. nRowChallan starts at 0, so a row with serial 0 never gets one.
                If Row("serialno") <> nRowChallan Then
                    nRowChallan = Row("serialno")
                    sd1 = New DataSet
                    ' Takes this challan's deductees ordered by name, section and rate as distinct
                    ' rows. The table keeps the name Report26Deductee, and nRow counts step
                    ' through rows in this order.
                    dtDDS = New DataView(DT_DeducteeDetails, "ChallanSerialNo=" & nRowChallan, "DeducteeName,SectionCode,Rate Asc", DataViewRowState.CurrentRows).ToTable(True)
                    sd1.Tables.Add(dtDDS.Copy)
                    Tot_TotalAmt = 0

                    TdsTotal = Val("" & sd1.Tables("Report26Deductee").Compute("sum(TDSDeducted)", "ChallanSerialNo=" & nRowChallan))
                    Total_sur = Val("" & sd1.Tables("Report26Deductee").Compute("sum(SurchargeDeducted)", "ChallanSerialNo=" & nRowChallan))
                    Total_Ecess = Val("" & sd1.Tables("Report26Deductee").Compute("sum(CessDeducted)", "ChallanSerialNo=" & nRowChallan))

                    ' The challan's total deducted is TDS plus surcharge plus cess. For example,
                    ' 1000 + 0 + 40 gives 1040. A challan with no deductees gives DBNull, which ""
                    ' & turns into "" and Val into 0.
                    Tot_TotalAmt = TdsTotal + Total_sur + Total_Ecess
                    ' Amounts under section 194N are totalled as cash withdrawals. All other
                    ' sections are totalled as payments, so each amount lands in exactly one of
                    ' the two totals.
                    CashWithdrawalTotal = Val("" & sd1.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & nRowChallan & "and SectionCode= '194N'"))
                    PaymentTotal = Val("" & sd1.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo=" & nRowChallan & "and SectionCode <>'194N'"))
                    SerialNoNow2 = 0
                    Dim tdstransferchallan As RtfTree
                    Dim tdstransferchallanfile As String = ""
                    tdstransferchallan = New RtfTree
                    Dim code As String = ""
                    Dim sum As Double = 0
                    ' The counters are reset for each annexure, so every annexure's repeated
                    ' bookmarks start again at deductee row 0.
                    AnnexureBookmarkCounts = New Hashtable()
                    Try
                        If Directory.Exists(Application.StartupPath & "\RTFReporting") = False Then
                            Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                        End If
                        tdstransferchallanfile = Application.StartupPath & "\RTFReporting\Annexure.rtf"
                        ' The annexure template is recopied and reloaded for every challan. Each
                        ' annexure therefore starts from an unfilled template, not from the
                        ' previous challan's filled one.
                        System.IO.File.Copy(Application.StartupPath & "\Reports\26Q\Annexure.rtf", tdstransferchallanfile, True)
                        tdstransferchallan.LoadRtfFile(tdstransferchallanfile)
                    Catch ex As Exception

                    End Try

                    ' Passes the deductee count minus one, the same convention as the challan
                    ' table. For example, five deductees pass 4.
                    AddRows("1", tdstransferchallan, sd1.Tables(0).Rows.Count - 1)

                    For Each objRootNode In tdstransferchallan.RootNode.SelectNodes("bkmkstart")
                        Try
                            Dim ar As ArrayList
                            ar = GetBkmkName(objRootNode)
                            If ar(0).ToString = "" Or ar(1) Is Nothing Then
                                Continue For
                            Else

                                Dim nRow As Integer = -1

                                ' Uses the same occurrence counting as the challan page, but over
                                ' sd1's deductee rows. The k-th occurrence of a name reads
                                ' deductee row k-1.
                                If AnnexureBookmarkCounts(ar(0)) IsNot Nothing Then
                                    nRow = AnnexureBookmarkCounts(ar(0))
                                    AnnexureBookmarkCounts(ar(0)) = nRow + 1
                                    nRow = AnnexureBookmarkCounts(ar(0))
                                Else
                                    AnnexureBookmarkCounts.Add(ar(0), 0)
                                    nRow = AnnexureBookmarkCounts(ar(0))
                                End If

                                If ar(0).ToString.ToLower = "cstm_rtotal0" Then
                                    ' Deductee serial numbers restart at 1 in each annexure
                                    ' because SerialNoNow2 is reset when a new challan starts.
                                    SerialNoNow2 = SerialNoNow2 + 1
                                    SetbkmkValue(ar(1), NullCheckString(SerialNoNow2))
                                ElseIf ar(0).ToString.ToLower = "cstm_bsrcode".ToLower Then
                                    ' Challan-level fields in the annexure header come from the
                                    ' current challan row of DS.Tables(0), indexed by
                                    ' RecordCount_Challan rather than by the bookmark counter.
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(RecordCount_Challan).Item("BSRCodeChallan").ToString))

                                ElseIf ar(0).ToString.ToLower = "cstm_challaninterest" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(RecordCount_Challan).Item("ChallanInterest").ToString))
                                ElseIf ar(0).ToString.ToLower = "cstm_transferchallanno" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(RecordCount_Challan).Item("transferchallanno").ToString))
                                ElseIf ar(0).ToString.ToLower = "transferchallanno" Then
                                    SetbkmkValue(ar(1), NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("transferchallanno").ToString))
                                ElseIf ar(0).ToString.ToLower = "cstm_quarterdate" Then
                                    SetbkmkValue(ar(1), NullCheckString(FormatDateTime(CDate(sd1.Tables("Report26Deductee").Rows(nRow).Item("QuarterDate").ToString), Microsoft.VisualBasic.DateFormat.ShortDate)))
                                ElseIf ar(0).ToString.ToLower = "xdepositedchallan" Then
                                    SetbkmkValue(ar(1), NullCheckString(FormatDateTime(CDate(sd1.Tables("Report26Deductee").Rows(nRow).Item("DateoftaxdepositedChallan").ToString), Microsoft.VisualBasic.DateFormat.ShortDate)))
                                ElseIf ar(0).ToString.ToLower = "cstm_amountchallan" Then
                                    SetbkmkValue(ar(1), NullCheckString(DS.Tables(0).Rows(RecordCount_Challan).Item("totaltax").ToString))
                                ElseIf ar(0).ToString.ToLower = "cstm_rtotal1" Then
                                Else
                                    If ar(0).ToString.ToLower = "cstm_tds" Then
                                        SetbkmkValue(ar(1), TdsTotal)
                                    ElseIf ar(0).ToString.ToLower = "cstm_surcharge" Then
                                        SetbkmkValue(ar(1), Total_sur)
                                    ElseIf ar(0).ToString.ToLower = "cstm_educationcess" Then
                                        SetbkmkValue(ar(1), Total_Ecess)
                                    ElseIf ar(0).ToString.ToLower = "cstm_totaltaxdeducted2" Then
                                        SetbkmkValue(ar(1), Tot_TotalAmt)
                                    ElseIf ar(0).ToString.ToLower = "cstm_totaltaxdeducted3" Then
                                        SetbkmkValue(ar(1), Tot_TotalAmt)
                                    ElseIf ar(0).ToString.ToLower = "cstm_totaldeposit" Then
                                        Dim amt_totsur As Double = 0
                                        ' The deposit total re-adds the TDS, Surcharge and
                                        ' EducationCess columns of this challan's rows in the DS
                                        ' deductee copy. Val("" & value) counts an empty cell as
                                        ' 0.
                                        For Each RW2 As DataRow In DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & Row("serialno"))
                                            amt_totsur = amt_totsur + Val("" & RW2("TDS")) + Val("" & RW2("Surcharge")) + Val("" & RW2("EducationCess"))
                                        Next
                                        SetbkmkValue(ar(1), amt_totsur)
                                    ElseIf ar(0).ToString.ToLower = "challaninterest" Then
                                        SetbkmkValue(ar(1), NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("ChallanInterest").ToString))
                                    ElseIf ar(0).ToString.ToLower = "cstm_strcompname" Then
                                        SetbkmkValue(ar(1), NullCheckString(strOrgnaisation))
                                    ElseIf ar(0).ToString.ToLower = "cstm_strtan" Then
                                        SetbkmkValue(ar(1), NullCheckString(Global_TANNo))
                                    ElseIf ar(0).ToString.ToLower = "cstm_rtotal" Then
                                        SetbkmkValue(ar(1), NullCheckString(" "))
                                    ElseIf ar(0).ToString.ToLower = "cstm_deducteecode" Then
                                        ' The status is compared after a late-bound trim. "2" or
                                        ' "3" prints deductee code 1, and any other status prints
                                        ' 2.
                                        If sd1.Tables("Report26Deductee").Rows(nRow).Item("status").trim = "2" Or sd1.Tables("Report26Deductee").Rows(nRow).Item("status").trim = "3" Then
                                            SetbkmkValue(ar(1), NullCheckString("1"))
                                        Else
                                            SetbkmkValue(ar(1), NullCheckString("2"))
                                        End If
                                    ElseIf ar(0).ToString.ToLower = "addrow1" Then

                                    ElseIf ar(0).ToString.ToLower = "cstm_section" Then
                                        Dim rsn As String = ""
                                        ' Builds the description passed to getSectionCode. For
                                        ' 194J from FY 2020 on, a SecRate of 2 or 1.5 gives the
                                        ' call-centre text and any other rate gives the
                                        ' professional-fees text. For 194I, a SecRate up to 2
                                        ' gives machinery and a higher rate gives land and
                                        ' building. Other sections pass an empty description.
                                        If sd1.Tables("Report26Deductee").Rows(nRow).Item("SectionCode").ToString.Trim = "194J" AndAlso Val(mdlregistrationcheck.Global_FYear) >= 2020 Then
                                            If (Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("SecRate")) = 2 OrElse Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("SecRate")) = 1.5) AndAlso (sd1.Tables("Report26Deductee").Rows(nRow).Item("Reason").ToString.Trim.ToUpper = "B" Or sd1.Tables("Report26Deductee").Rows(nRow).Item("Reason").ToString.Trim.ToUpper = "D") Then
                                                rsn = "Business of operation of call centre"
                                            ElseIf Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("SecRate")) = 2 Or Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("SecRate")) = 1.5 Then
                                                rsn = "Business of operation of call centre"
                                            Else
                                                rsn = "Fees for Professional or Technical Services"
                                            End If
                                        ElseIf sd1.Tables("Report26Deductee").Rows(nRow).Item("SectionCode").ToString.Trim = "194I" Then
                                            If Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("SecRate")) <= 2 Then
                                                rsn = "Rent on Machinery"
                                            Else
                                                rsn = "Rent on Land and Building"
                                            End If

                                        End If
                                        ' code is kept across bookmarks within the annexure. The
                                        ' cash-withdrawal and amount-of-payment bookmarks read the
                                        ' value left by the most recent cstm_section, so in each
                                        ' template row they must come after it.
                                        code = getSectionCode(sd1.Tables("Report26Deductee").Rows(nRow).Item("SectionCode"), rsn)

                                        ' The Rate is formatted to four decimals before comparing.
                                        ' A 94I row at rate 2 becomes "2.0000" and prints 4IA,
                                        ' rate 10 prints 4IB, and any other rate prints the code
                                        ' unchanged.
                                        Dim IsRentOnMachinery As Boolean = code = "94I" And NullCheckString(Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("Rate")).ToString("0.0000")) = "2.0000"
                                        Dim IsRentOnLandAndBuilding As Boolean = code = "94I" And NullCheckString(Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("Rate")).ToString("0.0000")) = "10.0000"
                                        If IsRentOnMachinery Then
                                            SetbkmkValue(ar(1), NullCheckString("4IA"))
                                        ElseIf IsRentOnLandAndBuilding Then
                                            SetbkmkValue(ar(1), NullCheckString("4IB"))
                                        Else
                                            SetbkmkValue(ar(1), NullCheckString(code))
                                        End If
                                    ElseIf ar(0).ToString.ToLower = "cstm_amtofcashwithdraw" Then
                                        ' Only a row whose last section code was 94N shows its
                                        ' payment as a cash withdrawal. Every other row shows 0
                                        ' here.
                                        If code = "94N" Then
                                            SetbkmkValue(ar(1), NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("AmountofPayment")))
                                        Else
                                            SetbkmkValue(ar(1), "0")
                                        End If
                                    ElseIf ar(0).ToString.ToLower = "reason".ToLower Then
                                        Dim retstr As String = NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("Reason").ToString).Trim
                                        ' A reason of D is reported as B. From FY 2020 on, a 194J
                                        ' row whose reason ends up as B is printed blank.
                                        If retstr.Trim = "D" Then
                                            retstr = "B"
                                        End If
                                        If Val(mdlregistrationcheck.Global_FYear) >= 2020 Then
                                            If sd1.Tables("Report26Deductee").Rows(nRow).Item("SectionCode").ToString.Trim = "194J" AndAlso retstr = "B" Then
                                                retstr = ""
                                            End If
                                        End If
                                        SetbkmkValue(ar(1), retstr)
                                    ElseIf ar(0).ToString.ToLower = "cstm_totaltaxdeducted1" Then 'TotaTaxDeduted
                                        ' The per-row total deducted is TDS plus surcharge plus
                                        ' cess from that deductee row. For example, 500 + 0 + 20
                                        ' prints 520.
                                        sum = Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("TDSDeducted")) + Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("SurchargeDeducted")) + Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("CessDeducted"))
                                        SetbkmkValue(ar(1), NullCheckString(sum))
                                    ElseIf ar(0).ToString.ToLower = "cstm_rate1" Then
                                        ' For section 192A with a PAN placeholder the rate is the
                                        ' fixed text shown. Otherwise the rate is printed with two
                                        ' decimals, so 10 becomes "10.00".
                                        If sd1.Tables("Report26Deductee").Rows(nRow).Item("SectionCode") = "192A" And ((sd1.Tables("Report26Deductee").Rows(nRow).Item("PAN").ToString.ToUpper.Trim = "PANNOTAVBL") Or (sd1.Tables("Report26Deductee").Rows(nRow).Item("PAN").ToString.ToUpper.Trim = "PANINVALID") Or (sd1.Tables("Report26Deductee").Rows(nRow).Item("PAN").ToString.ToUpper.Trim = "PANAPPLIED")) Then
                                            SetbkmkValue(ar(1), NullCheckString("34.6080"))
                                        Else
                                            SetbkmkValue(ar(1), NullCheckString(Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("Rate")).ToString("0.00")))
                                        End If
                                    ElseIf ar(0).ToString.ToLower = "amountofpayment" Then
                                        ' This mirrors the CashWithdrawalTotal and PaymentTotal split: a 194N
                                        ' amount is reported only as a cash withdrawal.
                                        If code = "94N" Then
                                            SetbkmkValue(ar(1), "0")
                                        Else
                                            SetbkmkValue(ar(1), NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("amountofpayment")))
                                        End If

                                    ElseIf ar(0).ToString.ToLower = "cstm_amountofpayment" Then
                                        SetbkmkValue(ar(1), PaymentTotal)
                                    ElseIf ar(0).ToString.ToLower = "cstm_totalamountofcashwithdraw" Then
                                        SetbkmkValue(ar(1), NullCheckString(CashWithdrawalTotal))
                                    ElseIf ar(0).ToString.ToLower = "cstm_totaltaxdeducted" Then
                                        SetbkmkValue(ar(1), NullCheckString(Tot_TotalAmt))
                                    ElseIf ar(0).ToString.ToLower = "cstm_totaltaxdeposited" Then
                                        SetbkmkValue(ar(1), NullCheckString(Tot_TotalAmt))
                                    ElseIf ar(0).ToString.ToLower = "cstm_dateofdeposite" Then
                                        ' With deductee rows, the date comes from the copied
                                        ' challan date on row nRow, and "0" prints blank. With
                                        ' none, it falls back to the challan row's date, parsed
                                        ' and printed as dd/MM/yyyy.
                                        If sd1.Tables("Report26Deductee").Rows.Count > 0 Then
                                            If NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("DateoftaxdepositedChallan")) <> "0" Then
                                                SetbkmkValue(ar(1), NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item("DateoftaxdepositedChallan")))
                                            Else
                                                SetbkmkValue(ar(1), "")
                                            End If
                                        Else

                                            If NullCheckString(DS.Tables(0).Rows(RecordCount_Challan).Item("dateoftaxdepositedchallan").ToString) <> "0" Then
                                                Dim datevalnew2 As DateTime = DateTime.Parse(NullCheckString(DS.Tables(0).Rows(RecordCount_Challan).Item("dateoftaxdepositedchallan").ToString))
                                                SetbkmkValue(ar(1), datevalnew2.ToString("dd/MM/yyyy"))
                                            Else
                                                SetbkmkValue(ar(1), "")
                                            End If
                                        End If
                                    ElseIf ar(0).ToString.ToLower = "cstm_dateofpayment" Then
                                        SetbkmkValue(ar(1), sd1.Tables("Report26Deductee").Rows(nRow).Item("dateofpayment"))
                                    ElseIf ar(0).ToString.ToLower = "cstm_dateofdeduction" Then
                                        ' A row whose rate comes out as "0" prints no deduction
                                        ' date.
                                        If NullCheckString(Val(sd1.Tables("Report26Deductee").Rows(nRow).Item("Rate"))).Replace(" ", "") <> "0" Then
                                            SetbkmkValue(ar(1), sd1.Tables("Report26Deductee").Rows(nRow).Item("Dateofdeduction"))
                                        Else
                                            SetbkmkValue(ar(1), "")
                                        End If
                                    ElseIf ar(0).ToString.ToLower = "cstm_tdsrateasper" Then
                                        SetbkmkValue(ar(1), " ")
                                    ElseIf ar(0).ToString.ToLower = "cstm_tottaxded1" Then
                                        SetbkmkValue(ar(1), sd1.Tables("Report26Deductee").Rows(nRow).Item("TDSDEducted"))
                                    ElseIf ar(0).ToString.ToLower = "cstm_count".ToLower Then
                                        ' ChallanRowNumber counts every challan row, including
                                        ' rows skipped for a repeated serial. With serials 1,1,2,
                                        ' the second annexure shows 3.
                                        SetbkmkValue(ar(1), ChallanRowNumber)
                                    ElseIf ar(0).ToString.ToLower = "cstm_dedref".ToLower Then
                                        ' This uses its own counter, not nRow, to pick the next
                                        ' deductee of the challan. Select without a sort keeps
                                        ' sd1's row order, which is the sorted order above. PAN
                                        ' placeholders print the deductee SerialNo through AddZero
                                        ' with 10, and other PANs print blank.
                                        Dim thisDeducteeRow As DataRow = sd1.Tables("Report26Deductee").Select("ChallanSerialNo=" & Row("serialno"))(SerialNoNowInner)
                                        If (thisDeducteeRow.Item("PAN").ToString.ToUpper = "PANNOTAVBL".ToUpper) Or thisDeducteeRow.Item("PAN").ToString.ToUpper = "PANAPPLIED".ToUpper Or thisDeducteeRow.Item("PAN").ToString.ToUpper = "PANINVALID".ToUpper Then
                                            SetbkmkValue(ar(1), AddZero(thisDeducteeRow.Item("SerialNo"), 10))
                                        Else
                                            SetbkmkValue(ar(1), "")
                                        End If
                                        SerialNoNowInner += 1
                                    ElseIf ar(0).ToString.ToLower = "cstm_tottaxded2" Then
                                        SetbkmkValue(ar(1), sd1.Tables("Report26Deductee").Rows(nRow).Item("TDSDEducted"))
                                    Else
                                        ' Any other name is read as a column of the current
                                        ' deductee row. A name that is not a column throws, and
                                        ' the catch leaves the bookmark unfilled.
                                        SetbkmkValue(ar(1), NullCheckString(sd1.Tables("Report26Deductee").Rows(nRow).Item(ar(0))))
                                    End If
                                End If

                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' Each annexure is appended with its own page break, so every challan serial
                    ' starts on a new page.
                    AppendSchedule(ObjTDSReturn, tdstransferchallan)
                    AddPageBreak(ObjTDSReturn)
                End If

            Next

            Dim tdsVerificationObj As New RtfTree
            Dim tdsVerification As String

            tdsVerification = ""
            Try
                If Directory.Exists(Application.StartupPath & "\RTFReporting") = False Then
                    Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                End If
                tdsVerification = Application.StartupPath & "\RTFReporting\Verification.rtf"
                ' The verification template is copied and loaded like the others. Failures are
                ' ignored and the loop runs on whatever the tree holds.
                System.IO.File.Copy(Application.StartupPath & "\Reports\26Q\Verification.rtf", tdsVerification, True)

                tdsVerificationObj.LoadRtfFile(tdsVerification)
            Catch ex As Exception

            End Try

            For Each objRootNode In tdsVerificationObj.RootNode.SelectNodes("bkmkstart")
                Try
                    Dim ar As ArrayList
                    ar = GetBkmkName(objRootNode)
                    If ar(0).ToString = "" Or ar(1) Is Nothing Then
                        Continue For
                    Else
                        ' For a name that is also a deductor column, only cstm_respname and town
                        ' are filled, and other matches get nothing.
                        If DS.Tables(2).Columns.Contains(ar(0)) Then
                            If ar(0).ToString.ToLower = "cstm_respname" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf ar(0).ToString.ToLower = "town" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                            End If
                        Else
                            ' For names that are not deductor columns, cstm_strstatus sets
                            ' nothing. Any unrecognised name receives the deductor's Town.
                            If ar(0).ToString.ToLower = "cstm_respname" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf ar(0).ToString.ToLower = "cstm_respname1" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf ar(0).ToString.ToLower = "cstm_designation" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))
                            ElseIf ar(0).ToString.ToLower = "cstm_strstatus" Then
                            ElseIf ar(0).ToString.ToLower = "town" Then
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                            ElseIf ar(0).ToString.ToLower = "printdate" Then
                                ' This date uses the system short-date format, unlike
                                ' cstm_printdate on the challan page, which is fixed to
                                ' dd/MM/yyyy.
                                SetbkmkValue(ar(1), NullCheckString(FormatDateTime(Today, DateFormat.ShortDate)))
                            Else
                                SetbkmkValue(ar(1), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                            End If


                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
            AppendSchedule(ObjTDSReturn, tdsVerificationObj)
            ' FormatRtf and RemoveNilbkmk run once, after every section has been appended, so they
            ' act on the whole assembled return.
            FormatRtf(ObjTDSReturn)
            RemoveNilbkmk(ObjTDSReturn)

            Try
                If Directory.Exists(Application.StartupPath & "\TDS_Report") = False Then
                    Try
                        Directory.CreateDirectory(Application.StartupPath & "\TDS_Report")
                    Catch
                    End Try
                End If
                Try
                    ' A fixed file name is used, so each run replaces the previous return.
                    ' Process.Start hands the path to the shell, which opens it with the program
                    ' associated with .rtf files.
                    ObjTDSReturn.SaveRtf(Application.StartupPath & "\TDS_Report\Report_26Q_Return.rtf")
                    Process.Start(Application.StartupPath & "\TDS_Report\Report_26Q_Return.rtf")

                Catch ex As Exception
                    ' A save or open failure, such as the earlier file still being open, is
                    ' reported with the exception text and does not reach the outer handlers.
                    MessageBox.Show("Please Close Print Report First Then Print The Form.... Error:" & ex.Message)

                End Try
            Catch ex As Exception
                ' Errors outside the save attempt but inside this block are logged under this
                ' module and method name instead of being shown.
                Call CreateLog(ex, "Mdl_ReportViewer", "Report_26_RTF_New")
            End Try

        Catch ex As Exception
            ' Any exception not caught by an inner handler ends the build with a critical message.
            ' No output file is written in that case.
            MsgBox("Error ! Generating Report." & ex.Message, MsgBoxStyle.Critical, "WEB-e-TDS")
        End Try

        dsStatus = Nothing

    End Sub

End Module
