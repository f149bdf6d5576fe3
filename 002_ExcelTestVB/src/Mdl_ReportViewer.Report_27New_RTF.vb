' Builds the 27Q return report as one RTF document, saves it under TDS_Report and opens it. The
' procedure first copies challan fields onto the matching deductee rows and gathers challan,
' deductee and deductor tables into the module-level DS, which later steps read by index 0, 1 and
' 2. It then fills templates in a fixed order: main schedule, tax-deducted table, first
' verification, one annexure per challan, and a closing verification. For each template it walks
' the bkmkstart nodes, fills them from DS, globals or running totals, and appends the tree to a
' single report tree, with page breaks between parts.
Imports System.IO
Imports Net.Sgoliver.NRtfTree.Core

Partial Module Mdl_ReportViewer

    ''' <summary>
    ''' Builds and opens the report only when Report matches "Report27New" in any letter case; any
    ''' other value returns without doing anything. Receipt_No and isrevised are printed as given in
    ''' the cstm_receiptno and cstm_isrevised bookmarks of the main schedule. A missing template for
    ''' the main schedule or the three fragments ends the method with a message. A failure on a
    ''' single bookmark is caught for that bookmark alone and leaves it as the template had it.
    ''' </summary>
    Public Sub Report_27New_RTF(ByVal Report As String, ByVal Receipt_No As String, ByVal isrevised As String, ByVal qurt As String)
        ' Carries a deductee serial number between bookmarks of one annexure row.
        ' cstm_deducteecode and cstm_tdsrateasper set it from the current deductee, and
        ' cstm_totaltaxdeducted1, cstm_totaltaxdeducted and cstm_tdsrateasper compare it with the
        ' first column of deductee rows. It is declared outside the challan loop, so a row whose
        ' cstm_deducteecode step fails keeps the previous deductee's value.
        Dim Deducteeserialno As Double = 0
        Global.System.Windows.Forms.Cursor.Current = Global.System.Windows.Forms.Cursors.WaitCursor
        If UCase(Report) = UCase("Report27New") Then
            Dim dscheck As New DataSet
            ' DS is module-level and replaced on each call. The code below adds exactly three
            ' tables in a fixed order: index 0 is the challan table, 1 the deductee table and 2
            ' the deductor details. Later lookups such as DS.Tables(2).Rows(0) depend on that
            ' order, and row 0 is the only deductor row ever read.
            DS = New DataSet
            Dim dsreportchallanheading As New DataSet
            ' Sorts the challans by deposit date and then section. Through ToTable(True) it drops
            ' rows that are identical in every column. The annexure loop visits challans in this
            ' order and numbers them with SrNo. Two rows with the same SerialNo that differ in any
            ' other column both stay.
            Dim dt_ChallanheaderReport As DataTable = New DataView(DT_ChallanDetails, Nothing, "DateoftaxdepositedChallan,section Asc", DataViewRowState.CurrentRows).ToTable(True)
            dt_ChallanheaderReport.TableName = "Report26Challan"
            ' The copy gives DS its own table, named Report26Challan so the annexure loop can find
            ' it by that name.
            DS.Tables.Add(dt_ChallanheaderReport.Copy)
            Dim dtchallanchallanheading As New DataTable

            'Deductee details

            If Val(Global_FYear) > 2011 Then
                If Glb_TDSType = "MULTIUSER" Then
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
                    ' For each challan, Select finds its deductees. The serial number passes
                    ' through Val, so a challan SerialNo of "7" builds the filter "ChallanSerialNo
                    ' =7". A challan with no deductees is skipped, and a deductee whose challan is
                    ' absent keeps DBNull in the six new columns.
                    For Each Dr As DataRow In DT_ChallanDetails.Rows
                        Dim Drarr() As DataRow = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(Dr("SerialNo")))

                        If Drarr.Length > 0 Then
                            ' Each Sub lambda is an assignment, so every matched deductee row
                            ' takes the challan's value for that column. This work runs before any
                            ' Try, so an error here, such as a value the column type cannot hold
                            ' or a bad filter, leaves the method to its caller.
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TransferChallanNo") = Dr.Item("TransferChallanNo"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("Latefee") = Dr.Item("Latefee"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TotalTAX") = Dr.Item("TotalTAX"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("BSRCodeChallan") = Dr.Item("BSRCodeChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("DateoftaxdepositedChallan") = Dr.Item("DateoftaxdepositedChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("ChallanInterest") = Dr.Item("ChallanInterest"))
                        End If
                    Next
                    ' The rename matters beyond this copy. DataView.ToTable keeps the source
                    ' table's name, so the per-challan table built from DT_DeducteeDetails in the
                    ' annexure loop is also named Report26Deductee, and that loop looks it up by
                    ' this name.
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
                    For Each Dr As DataRow In DT_ChallanDetails.Rows
                        Dim Drarr() As DataRow = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(Dr("SerialNo")))

                        If Drarr.Length > 0 Then
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TransferChallanNo") = Dr.Item("TransferChallanNo"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("Latefee") = Dr.Item("Latefee"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TotalTAX") = Dr.Item("TotalTAX"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("BSRCodeChallan") = Dr.Item("BSRCodeChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("DateoftaxdepositedChallan") = Dr.Item("DateoftaxdepositedChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("ChallanInterest") = Dr.Item("ChallanInterest"))
                        End If
                    Next
                    DT_DeducteeDetails.TableName = "Report26Deductee"
                End If
            Else
                If Glb_TDSType = "MULTIUSER" Then
                    DT_DeducteeDetails.Columns.Add("TransferChallanNo", GetType(String))
                    DT_DeducteeDetails.Columns.Add("Latefee", GetType(Double))
                    DT_DeducteeDetails.Columns.Add("TotalTAX", GetType(Double))
                    DT_DeducteeDetails.Columns.Add("BSRCodeChallan", GetType(String))
                    DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
                    DT_DeducteeDetails.Columns.Add("ChallanInterest", GetType(Double))

                    For Each Dr As DataRow In DT_ChallanDetails.Rows
                        Dim Drarr() As DataRow = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(Dr("SerialNo")))

                        If Drarr.Length > 0 Then
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TransferChallanNo") = Dr.Item("TransferChallanNo"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("Latefee") = Dr.Item("Latefee"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TotalTAX") = Dr.Item("TotalTAX"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("BSRCodeChallan") = Dr.Item("BSRCodeChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("DateoftaxdepositedChallan") = Dr.Item("DateoftaxdepositedChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("ChallanInterest") = Dr.Item("ChallanInterest"))
                        End If
                    Next
                    DT_DeducteeDetails.TableName = "Report26Deductee"
                Else
                    DT_DeducteeDetails.Columns.Add("TransferChallanNo", GetType(String))
                    DT_DeducteeDetails.Columns.Add("Latefee", GetType(Double))
                    DT_DeducteeDetails.Columns.Add("TotalTAX", GetType(Double))
                    DT_DeducteeDetails.Columns.Add("BSRCodeChallan", GetType(String))
                    DT_DeducteeDetails.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
                    DT_DeducteeDetails.Columns.Add("ChallanInterest", GetType(Double))
                    For Each Dr As DataRow In DT_ChallanDetails.Rows
                        Dim Drarr() As DataRow = DT_DeducteeDetails.Select("ChallanSerialNo =" & Val(Dr("SerialNo")))
                        If Drarr.Length > 0 Then
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TransferChallanNo") = Dr.Item("TransferChallanNo"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("Latefee") = Dr.Item("Latefee"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("TotalTAX") = Dr.Item("TotalTAX"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("BSRCodeChallan") = Dr.Item("BSRCodeChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("DateoftaxdepositedChallan") = Dr.Item("DateoftaxdepositedChallan"))
                            Array.ForEach(Of DataRow)(Drarr.ToArray, Sub(row) row("ChallanInterest") = Dr.Item("ChallanInterest"))
                        End If
                    Next
                    DT_DeducteeDetails.TableName = "Report26Deductee"
                End If
            End If

            ' Added as DS index 1: a snapshot of the deductee table with the challan columns just
            ' filled. The annexure loop reads both this copy, by name, and DT_DeducteeDetails
            ' itself, through the per-challan view.
            DS.Tables.Add(DT_DeducteeDetails.Copy)

            'Deductor details
            DS.Tables.Add(DT_DeductorDetails.Copy)
            Dim count As Integer
            count = DS.Tables(1).Rows.Count

            'Challan totals
            Dim DcChallan As Double = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TDS)", "")))
            Dim dcInterest As Double = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanInterest)", "")))
            Dim DcOtherChallan As Double = Val(NullCheckString(DT_ChallanDetails.Compute("sum(ChallanOthers)", "")))
            Dim dclatefeechallan As Double = Val(NullCheckString(DT_ChallanDetails.Compute("sum(Latefee)", "")))
            Dim dctottaxchallan As Double = Val(NullCheckString(DT_ChallanDetails.Compute("sum(TotalTAX)", "")))

            Try
                ' The three fragments are loaded into module-level trees before any schedule is
                ' built. If any file under the startup folder is missing or unreadable, the method
                ' shows a message and returns before any report file is written.
                objCheck = New RtfTree
                objUnCheck = New RtfTree
                objPgBrk = New RtfTree

                objCheck.LoadRtfFile(Application.StartupPath & "\Check.rtf")
                objUnCheck.LoadRtfFile(Application.StartupPath & "\UnCheck.rtf")
                objPgBrk.LoadRtfFile(Application.StartupPath & "\PgBreak.rtf")
            Catch ex As Exception
                MessageBox.Show("Please put the templates in the target folder.")
                Exit Sub
            End Try

            Try
                ' The report tree starts as Nothing and is handed to AppendSchedule with each
                ' filled template. FormatRtf, RemoveNilbkmk and SaveRtf later work on whatever
                ' tree those calls leave here, so the tree must be set by the time they run.
                Dim objReportTree As RtfTree = Nothing
                Dim objMainTree As New RtfTree
                Dim mainFile As String = ""
                ' Each template is copied over a working file under RTFReporting, replacing the
                ' previous run's copy, and the copy is loaded. The template under Reports\27Q is
                ' only read. A failed copy or load of the main schedule ends the method with a
                ' message; for the other templates it is swallowed, and the bookmark loop runs on
                ' the tree as it stands.
                Try
                    ' RTFReporting is created on first use. Each later template repeats the check,
                    ' so any of them can be the first to need the folder.
                    If (Directory.Exists(Application.StartupPath & "\RTFReporting") = False) Then
                        Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                    End If
                    mainFile = Application.StartupPath & "\RTFReporting\TDS Main 27Q.rtf"

                    IO.File.Copy(Application.StartupPath & "\Reports\27Q\ScheduleMain27.rtf", mainFile, True)
                    objMainTree.LoadRtfFile(mainFile)
                Catch ex As Exception
                    MessageBox.Show("Please put the templates in the target folder.")
                    Exit Sub
                End Try


                ' Fills the main schedule. A bookmark named after a deductor column (names match
                ' regardless of case) takes that column from deductor row 0. The exceptions are
                ' dateofdeduction, which is left as the template has it, and email, which takes
                ' strDeductorEmail. Any other name is matched against the cstm_ list below, and a
                ' name not in that list is left alone.
                For Each objNod As RtfTreeNode In objMainTree.RootNode.SelectNodes("bkmkstart")
                    Try
                        ' The pair from GetBkmkName is used with item 0 as the bookmark name and
                        ' item 1 as the node to fill. A blank name or a missing node skips the
                        ' bookmark. Because Or evaluates both sides, a Nothing name raises
                        ' instead, and the Catch skips it the same way.
                        Dim _bkmk As ArrayList = GetBkmkName(objNod)
                        If _bkmk(0).ToString = "" Or _bkmk(1) Is Nothing Then

                            Continue For
                        End If

                        If DS.Tables(2).Columns.Contains(_bkmk(0)) Then

                            If _bkmk(0).ToString.ToLower = "tanno" Then

                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item(_bkmk(0))))

                            ElseIf _bkmk(0).ToString.ToLower = "dateofdeduction" Then

                            ElseIf _bkmk(0).ToString.ToLower = "email" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), strDeductorEmail)

                            Else
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item(_bkmk(0))))
                            End If

                        Else
                            If _bkmk(0).ToString.ToLower = "cstm_tokenno" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                            ElseIf _bkmk(0).ToString.ToLower = "qtrend" Then
                                ' qtrend reads deductor column Q, while cstm_qtrend below computes
                                ' a year from mdl_Qtr, so the two names give different values.
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Q")))
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_isrevised" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(isrevised))
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_receiptno" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(Receipt_No))
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_strstatus" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DS.Tables(2).Rows(0).Item("orgtype"))
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_fyear" Then
                                ' Prints the financial-year span from Global_FYear: 2019 gives
                                ' "2019-2020".
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(Global_FYear) & "-" & NullCheckString(Global_FYear + 1))
                            ElseIf _bkmk(0).ToString.ToLower = "email" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), strDeductorEmail)
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_email" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), strResEmail)
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_gdn" Then
                                ' The government name depends on OrgType, compared without regard
                                ' to case. Central Government prints OrgName, State Government
                                ' prints ComState, and any other type prints a blank.
                                Dim OrgType As String = CStr(DS.Tables(2).Rows(0)("OrgType"))
                                Dim strgdn As String = ""
                                If UCase(OrgType) = UCase("Central Government") Then
                                    strgdn = NullCheckString(DS.Tables(2).Rows(0)("OrgName"))
                                ElseIf UCase(OrgType) = UCase("State Government") Then
                                    strgdn = NullCheckString(DS.Tables(2).Rows(0)("ComState"))
                                Else
                                    strgdn = ""
                                End If
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), strgdn)
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_datefi" Then
                                ' Maps the quarter to a day-and-month text. mdl_Qtr is compared
                                ' exactly with upper-case "Q1" to "Q4", so a lower-case or any
                                ' other value prints a blank.
                                Dim filingdate As String = ""
                                If mdl_Qtr = "q1".ToUpper Then
                                    filingdate = "30 June"
                                ElseIf mdl_Qtr = "q2".ToUpper Then
                                    filingdate = "30 September"
                                ElseIf mdl_Qtr = "q3".ToUpper Then
                                    filingdate = "31 December"
                                ElseIf mdl_Qtr = "q4".ToUpper Then
                                    filingdate = "31 March"
                                End If
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), filingdate)
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_Qtrend".ToLower Then
                                ' Prints the calendar year of the quarter end. Q1 to Q3 give
                                ' Global_FYear and Q4 gives the next year, so FY 2019 Q4 prints
                                ' 2020. Any other quarter prints a blank.
                                Dim filingdate As String = ""
                                If mdl_Qtr = "q1".ToUpper Or mdl_Qtr = "q2".ToUpper Or mdl_Qtr = "q3".ToUpper Then
                                    filingdate = Global_FYear
                                ElseIf mdl_Qtr = "q4".ToUpper Then
                                    filingdate = Global_FYear + 1
                                End If
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), filingdate)
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_name1" Then
                                ' The ministry name here, and the strAinNo value for cstm_aincode
                                ' below, are printed only for Central or State Government
                                ' deductors; other organisation types get blanks.
                                If DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "STATE GOVERNMENT".ToUpper Or DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "Central Government".ToUpper Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), MinistryName)
                                Else
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                                End If
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_tanreg" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DS.Tables(2).Rows(0).Item("TanNo"))
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_aincode" Then
                                If DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "STATE GOVERNMENT".ToUpper Or DS.Tables(2).Rows(0).Item("orgtype").ToString.ToUpper = "central GOVERNMENT".ToUpper Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), strAinNo)
                                Else
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                                End If
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_mobileno".ToLower Then

                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), MobileNo)
                            ElseIf _bkmk(0).ToString.ToLower = "cstm_Panno".ToLower Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DS.Tables(2).Rows(0).Item("respan"))
                            End If

                        End If
                    Catch ex As Exception

                    End Try
                Next
                ' Appends the filled main schedule as the first part of the report.
                AppendSchedule(objReportTree, objMainTree)

                Dim objMainTree2 As New RtfTree
                Dim mainFile2 As String = ""
                Try
                    If (Directory.Exists(Application.StartupPath & "\RTFReporting") = False) Then
                        Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                    End If
                    mainFile2 = Application.StartupPath & "\RTFReporting\taxdeducted27.rtf"

                    IO.File.Copy(Application.StartupPath & "\Reports\27Q\taxdeducted27.rtf", mainFile2, True)
                    objMainTree2.LoadRtfFile(mainFile2)

                Catch ex As Exception
                End Try
                ' AddRows is called for row set "1" with the challan count minus one, so 3
                ' challans pass 2. Below, the k-th occurrence of a bookmark name reads challan row
                ' k, counting from 0. An occurrence past the last challan raises on the row index
                ' and is skipped by the Catch.
                AddRows("1", objMainTree2, DS.Tables(0).Rows.Count - 1)

                ' htbter counts how often each bookmark name has been seen: the first occurrence
                ' gets i = 0, the next i = 1, and so on. Hashtable keys compare strings exactly,
                ' so names that differ only in case are counted separately.
                Dim htbter As New Hashtable
                For Each objNod As RtfTreeNode In objMainTree2.RootNode.SelectNodes("bkmkstart")
                    Try
                        Dim _bkmk As ArrayList = GetBkmkName(objNod)
                        If _bkmk(0).ToString = "" Or _bkmk(1) Is Nothing Then

                            Continue For
                        End If
                        Dim i As Integer = -1
                        If htbter(_bkmk(0)) IsNot Nothing Then
                            i = htbter(_bkmk(0))
                            htbter(_bkmk(0)) = i + 1
                            i = htbter(_bkmk(0))
                        Else
                            htbter.Add(_bkmk(0), 0)
                            i = htbter(_bkmk(0))

                        End If
                        ' Prints the challan's position in the table as i + 1, so the third
                        ' occurrence prints 3.
                        If _bkmk(0).ToString.ToLower = "cstm_rtotal0" Then

                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(i + 1))

                        ElseIf _bkmk(0).ToString.ToLower = "cstm_modeofdep" Then

                            ' Mode of deposit: a BookEntry of "Y" prints B, and any other value
                            ' prints C.
                            If NullCheckString(DS.Tables(0).Rows(i)("BookEntry")) = "Y" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "B")
                            Else
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "C")
                            End If

                        ElseIf _bkmk(0).ToString.ToLower = "cstm_minorchallanhead" Then
                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i)("Minorhead").ToString))
                        ElseIf _bkmk(0).ToString.ToLower = "cstm_bsrcode" Then
                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i)("BSRCodeChallan").ToString))
                        Else
                            ' Bookmarks that are not challan columns are filled from whole-return
                            ' totals, deductor row 0 or this challan's row. A name not matched
                            ' here, such as cstm_printdate, is left unset.
                            If DS.Tables(0).Columns.Contains(_bkmk(0)) = False Then

                                If _bkmk(0).ToString.ToLower = "cstm_tds" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DcChallan))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_interest" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dcInterest))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_other" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DcOtherChallan))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_totaltax" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dctottaxchallan))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_surcharge" Then
                                    ' Sums the surcharge column of the challan table row by row. A
                                    ' DBNull in any row raises, and the Catch leaves the bookmark
                                    ' unset. The EDUCess sum below works the same way.
                                    Dim sumSurchage As Double = 0.0
                                    For Each Dr As DataRow In DS.Tables(0).Rows
                                        sumSurchage += Dr.Item("surcharge")
                                    Next
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), sumSurchage)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_respname" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_town" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_printdate" Then
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_respname1" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_latefee" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dclatefeechallan))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_educess" Then
                                    Dim sumedu As Double = 0.0
                                    For Each Dr As DataRow In DS.Tables(0).Rows
                                        sumedu += Dr.Item("EDUCess")
                                    Next
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), sumedu)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_respdesignation" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_transferchallanno".ToLower Then
                                    ' A challan with a bank challan number prints that number;
                                    ' otherwise its transfer challan number is printed.
                                    ' DBNull.ToString gives an empty string, so a null
                                    ' BankChallanNo falls through to the transfer number.
                                    If DS.Tables(0).Rows(i)("BankChallanNo").ToString.Length > 0 Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DS.Tables(0).Rows(i)("BankChallanNo"))
                                    Else
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DS.Tables(0).Rows(i)("transferchallanno"))
                                    End If

                                ElseIf _bkmk(0).ToString.ToLower = "interest" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i)("ChallanInterest").ToString))
                                ElseIf _bkmk(0).ToString.ToLower = "others" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i)("ChallanOthers").ToString))
                                ElseIf _bkmk(0).ToString.ToLower = "dateoftaxdeposited" Then
                                    ' Under MULTIUSER the printed deposit date is trimmed; the
                                    ' other path prints it as NullCheckString returns it.
                                    If Glb_TDSType = "MULTIUSER" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i)("DateoftaxdepositedChallan")).Trim)
                                    Else
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i)("DateoftaxdepositedChallan")))

                                    End If

                                End If

                            End If

                            ' Runs for every bookmark in this branch. For a challan column it
                            ' prints row i's value. For the names handled just above, this lookup
                            ' throws on the missing column and the Catch ends the step, so the
                            ' value already written stays. addrow1 is excluded.
                            If _bkmk(0).ToString.ToLower <> "addrow1" Then
                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(i).Item(_bkmk(0))))
                            End If
                        End If

                    Catch ex As Exception
                    End Try
                Next
                ' Appends the tax-deducted table, then adds a page break so the verification page
                ' starts fresh.
                AppendSchedule(objReportTree, objMainTree2)

                AddPageBreak(objReportTree)
                Dim objMainTree3 As New RtfTree
                Dim mainFile3 As String = ""
                Try
                    If (Directory.Exists(Application.StartupPath & "\RTFReporting") = False) Then
                        Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                    End If
                    mainFile3 = Application.StartupPath & "\RTFReporting\Verification27.rtf"

                    IO.File.Copy(Application.StartupPath & "\Reports\27Q\Verification27.rtf", mainFile3, True)
                    objMainTree3.LoadRtfFile(mainFile3)
                Catch ex As Exception

                End Try

                ' Fills the first verification page. A bookmark named after a deductor column is
                ' filled only when it is cstm_respname or town; other deductor-column names keep
                ' the template text. Among the remaining names, cstm_strstatus is left as it is,
                ' and printdate gets today's short date in the current culture. Any name not
                ' listed prints the deductor's Town.
                For Each objNod3 As RtfTreeNode In objMainTree3.RootNode.SelectNodes("bkmkstart")
                    Try
                        Dim _bkmk3 As ArrayList = GetBkmkName(objNod3)
                        If _bkmk3(0).ToString = "" Or _bkmk3(1) Is Nothing Then
                            Continue For
                        End If
                        If DS.Tables(2).Columns.Contains(_bkmk3(0)) Then
                            If _bkmk3(0).ToString.ToLower = "cstm_respname" Then
                                SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf _bkmk3(0).ToString.ToLower = "town" Then
                                SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                            End If
                        ElseIf _bkmk3(0).ToString.ToLower = "cstm_respname" Then
                            SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf _bkmk3(0).ToString.ToLower = "cstm_strresponsibleperson" Then
                            SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf _bkmk3(0).ToString.ToLower = "cstm_strdesignation" Then
                            SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))
                        ElseIf _bkmk3(0).ToString.ToLower = "cstm_strstatus" Then
                        ElseIf _bkmk3(0).ToString.ToLower = "town" Then
                            SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        ElseIf _bkmk3(0).ToString.ToLower = "printdate" Then
                            SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(FormatDateTime(Today, DateFormat.ShortDate)))
                        Else
                            SetbkmkValue(DirectCast(_bkmk3(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        End If

                    Catch ex As Exception

                    End Try
                Next

                ' Appends the verification page and a page break, so the first challan annexure
                ' begins on a new page.
                AppendSchedule(objReportTree, objMainTree3)
                AddPageBreak(objReportTree)

                Dim htbdedref As New Hashtable
                ' temp_Serial_No holds the serial of the last challan processed. Because it starts
                ' at 0, a challan whose serialno is 0 never gets an annexure. SrNo counts every
                ' challan row visited, including repeats that are skipped, and is printed as
                ' cstm_count.
                Dim temp_Serial_No As Integer = 0
                Dim SrNo As Integer = 0

                Dim intCountChallan As Integer = -1
                Dim intchaloop = -1
                ' intchaloop1 starts at -1 and rises at the top of each pass, so it always equals
                ' the index of drChallanheader in DS.Tables(0). The annexure reads the BSR code,
                ' challan amount, interest and transfer challan number from that row.
                Dim intchaloop1 = -1
                Dim intchaloop2 As Integer = -1
                For Each drChallanheader As DataRow In DS.Tables("Report26Challan").Rows
                    ' Intrownumber restarts at 0 for each challan. It indexes this challan's
                    ' deductees for cstm_dedref and cstm_section.
                    Dim Intrownumber As Integer = 0
                    Dim intdedrefcount As Integer = 0
                    Dim IntDeducteeloop As Integer = 0
                    Dim inttdscodecount As Integer = 0
                    intCountChallan = 1
                    SrNo += 1
                    intchaloop += 1
                    intchaloop1 += 1
                    intchaloop2 += 1
                    ' A row whose serialno equals the serial just handled is skipped, so only
                    ' consecutive repeats merge. For example, serials 5, 5 and 8 build two
                    ' annexures, and the one for 8 is numbered 3 by SrNo.
                    If drChallanheader.Item("serialno") <> temp_Serial_No Then
                        temp_Serial_No = drChallanheader("serialno")
                        Dim Int194n As Integer = 0

                        Dim DcSurcharge As Double = 0
                        Dim DcEducation As Double = 0
                        Dim DcTotal As Double = 0
                        Dim CashWithdrawalTotal As Double = 0
                        Dim PaymentTotal As Double = 0
                        dsreportchallanheading = New DataSet()
                        ' Builds this challan's deductee table: rows whose ChallanSerialNo equals
                        ' temp_Serial_No, sorted by DeducteeName, SectionCode and Rate and made
                        ' distinct. Its name stays Report26Deductee because of the earlier rename,
                        ' which the lookups by name below need. Occurrence i indexes this table,
                        ' so the k-th annexure row shows the k-th deductee in this order.
                        dtchallanchallanheading = New DataView(DT_DeducteeDetails, "ChallanSerialNo=" & temp_Serial_No, "DeducteeName,SectionCode,Rate Asc", DataViewRowState.CurrentRows).ToTable(True)
                        dsreportchallanheading.Tables.Add(dtchallanchallanheading.Copy)
                        DcTotal = 0
                        ' The per-challan totals overwrite the whole-return DcChallan. The "" &
                        ' prefix turns a DBNull sum into text that Val reads as 0. For example,
                        ' 1000 TDS, 100 surcharge and 40 cess give a DcTotal of 1140, printed at
                        ' cstm_totaltaxdeducted2, cstm_totaltaxdeducted3 and
                        ' cstm_totaltaxdeposited.
                        DcChallan = Val("" & dsreportchallanheading.Tables("Report26Deductee").Compute("sum(TDSDeducted)", "ChallanSerialNo =" & temp_Serial_No))
                        DcSurcharge = Val("" & dsreportchallanheading.Tables("Report26Deductee").Compute("sum(SurchargeDeducted)", "ChallanSerialNo =" & temp_Serial_No))
                        DcEducation = Val("" & dsreportchallanheading.Tables("Report26Deductee").Compute("sum(CessDeducted)", "ChallanSerialNo =" & temp_Serial_No))
                        DcTotal = DcChallan + DcSurcharge + DcEducation
                        ' The table already holds only this challan, so this sums its 194N
                        ' payments, and PaymentTotal sums all other sections. Example: 50000
                        ' under 194N and 20000 under another section give 50000 here and 20000
                        ' there.
                        CashWithdrawalTotal = Val("" & dsreportchallanheading.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "SectionCode= '194N'"))
                        ' Holds this challan's 194N deductees in table order.
                        ' cstm_amountofpayment194n reads them one after another through Int194n.
                        Dim Datadeductee As DataRow() = dsreportchallanheading.Tables("Report26Deductee").Select(" ChallanSerialNo =" & temp_Serial_No & "and SectionCode= '194N'")
                        PaymentTotal = Val("" & dsreportchallanheading.Tables("Report26Deductee").Compute("sum(AmountofPayment)", "ChallanSerialNo =" & temp_Serial_No & "and SectionCode <>'194N'"))

                        Dim Deducteerowcount As Integer = 0
                        Dim intdedreference As Integer = 0
                        Dim objDeducteeMainTree2 As New RtfTree
                        Dim mainDeducteeFile2 As String = ""
                        Try
                            If (Directory.Exists(Application.StartupPath & "\RTFReporting") = False) Then
                                Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                            End If
                            mainDeducteeFile2 = Application.StartupPath & "\RTFReporting\ScheduleAnnexure27.rtf"

                            IO.File.Copy(Application.StartupPath & "\Reports\27Q\ScheduleAnnexure27.rtf", mainDeducteeFile2, True)
                            objDeducteeMainTree2.LoadRtfFile(mainDeducteeFile2)

                        Catch ex As Exception

                        End Try

                        ' Row sets "1" and "2" are each given the deductee count minus one, so 4
                        ' deductees pass 3 to both.
                        AddRows("1", objDeducteeMainTree2, dsreportchallanheading.Tables(0).Rows.Count - 1)
                        AddRows("2", objDeducteeMainTree2, dsreportchallanheading.Tables(0).Rows.Count - 1)

                        ' htbdeductee is created anew for each challan, so occurrence numbers i
                        ' restart at 0 in every annexure; it counts the same way as htbter.
                        ' Strsection carries the section code from cstm_section to later bookmarks
                        ' of the same deductee.
                        Dim htbdeductee As New Hashtable
                        Dim Strsection As String = ""
                        For Each objNoddeductee As RtfTreeNode In objDeducteeMainTree2.RootNode.SelectNodes("bkmkstart")
                            Try

                                Dim _bkmk As ArrayList = GetBkmkName(objNoddeductee)
                                If _bkmk(0).ToString = "" Or _bkmk(1) Is Nothing Then

                                    Continue For
                                End If
                                Dim i As Integer = -1
                                If htbdeductee(_bkmk(0)) IsNot Nothing Then
                                    i = htbdeductee(_bkmk(0))
                                    htbdeductee(_bkmk(0)) = i + 1
                                    i = htbdeductee(_bkmk(0))
                                Else
                                    htbdeductee.Add(_bkmk(0), 0)
                                    i = htbdeductee(_bkmk(0))
                                End If
                                ' cstm_rtotal0 numbers the deductee rows 1, 2, 3 through
                                ' Deducteerowcount.
                                If _bkmk(0).ToString.ToLower = "cstm_rtotal0" Then

                                    Deducteerowcount += 1
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(Deducteerowcount))
                                End If

                                ' Once cstm_rtotal0 has counted past the deductees, the whole
                                ' bookmark walk for this annexure stops. With 3 deductees, a
                                ' fourth cstm_rtotal0 is printed as 4, and every bookmark after it
                                ' keeps its template text.
                                If Deducteerowcount > dsreportchallanheading.Tables("Report26Deductee").Rows.Count Then
                                    Exit For
                                End If

                                If intCountChallan >= DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno")).Length Then
                                    intCountChallan = 0
                                End If
                                ' Bookmarks named after a deductee column take row i of this
                                ' challan's table. Column names match without regard to case, so
                                ' the same names further down in this list are reached only when
                                ' the table lacks that column.
                                If dsreportchallanheading.Tables(0).Columns.Contains(_bkmk(0)) Then
                                    If _bkmk(0).ToString.ToLower = "amountofpayment" Then

                                        ' A row whose column at index 2 reads 194n, in any case,
                                        ' prints 0 as its payment amount. 194N amounts appear
                                        ' through cstm_amountofpayment194n and the cash-withdrawal
                                        ' total instead.
                                        If dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item(2).ToString.ToLower = "194n" Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), CStr(0))
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item(_bkmk(0))))
                                        End If


                                    ElseIf _bkmk(0).ToString.ToLower = "reason" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i)("ReasonForNonDeduction")))
                                    Else
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item(_bkmk(0))))
                                    End If
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_bsrcode" Then

                                    ' Challan-level values come from the header row at
                                    ' intchaloop1, so every deductee row in one annexure shows the
                                    ' same BSR code.
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DS.Tables(0).Rows(intchaloop1).Item("BSRCodeChallan"))
                                ElseIf _bkmk(0).ToString.ToLower = "transferchallanno" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("transferchallanno").ToString))

                                ElseIf _bkmk(0).ToString.ToLower = "cstm_quarterdate" Then
                                    ' Under MULTIUSER, row i's QuarterDate is printed. Otherwise
                                    ' the first row of the whole deductee copy is converted with
                                    ' CDate and shown as a short date, the same for every row.
                                    ' Text that CDate cannot read raises and leaves the bookmark
                                    ' unset.
                                    If Glb_TDSType = "MULTIUSER" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("QuarterDate")))

                                    Else

                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(FormatDateTime(CDate(DS.Tables("Report26Deductee").Rows(0).Item("QuarterDate").ToString), DateFormat.ShortDate)))
                                    End If
                                ElseIf _bkmk(0).ToString.ToLower = "xdepositedchallan" Then
                                    ' The challan deposit date is converted with CDate and printed
                                    ' as a short date in the current culture.
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(FormatDateTime(CDate(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("DateoftaxdepositedChallan").ToString), DateFormat.ShortDate)))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_amountchallan" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(intchaloop1).Item("totaltax").ToString))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_rtotal1" Then
                                    ' cstm_rtotal1 numbers its own occurrences 1, 2, 3, separately
                                    ' from cstm_rtotal0.
                                    intdedreference += 1
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), intdedreference)

                                ElseIf _bkmk(0).ToString.ToLower = "cstm_tds" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DcChallan)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_surcharge" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DcSurcharge)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_educationcess" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DcEducation)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_totaltaxdeducted2" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DcTotal)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_totaltaxdeducted3" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), DcTotal)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_totaldeposit" Then
                                    ' Sums TDS, Surcharge and EducationCess over every deductee of
                                    ' this challan in the DS copy. For example, two deductees with
                                    ' 500 + 0 + 20 and 300 + 0 + 12 give 832. The "" & prefix with
                                    ' Val reads a null as 0.
                                    Dim chalantotaldeposit As Double = 0
                                    Dim deducteetotaldepst As DataRow() = DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno"))

                                    For Each drchallan As DataRow In deducteetotaldepst
                                        chalantotaldeposit += Val("" & drchallan.Item("TDS")) + Val("" & drchallan.Item("Surcharge")) + Val("" & drchallan.Item("EducationCess"))
                                    Next
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), chalantotaldeposit)
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_challaninterest" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(intchaloop1).Item("ChallanInterest").ToString))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_strcompname" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(strOrgnaisation))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_strtan" Then

                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(Global_TANNo))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_count" Then
                                    ' Prints SrNo, the challan's position among all challan rows
                                    ' visited.
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), SrNo)

                                ElseIf _bkmk(0).ToString.ToLower = "cstm_rtotal" Then
                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(" "))
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_dedref" Then

                                    Dim DtAdreferance As DataRow() = dsreportchallanheading.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno"))
                                    If DtAdreferance.Length > 0 Then
                                        ' Intrownumber advances only when cstm_totaltaxdeducted1
                                        ' finds its deductee. Within one row, cstm_dedref and
                                        ' cstm_section must therefore come before
                                        ' cstm_totaltaxdeducted1 to describe the same deductee.
                                        ' Both index rows of this challan's deductee table, in
                                        ' the name, section, rate order that i follows. A
                                        ' reference number is printed only for the PAN
                                        ' placeholders PANNOTAVBL, PANAPPLIED and PANINVALID, from
                                        ' SerialNo through AddZero with width 10. A real PAN
                                        ' prints blank.
                                        If DtAdreferance(Intrownumber).Item("PAN").ToString.ToUpper = "PANNOTAVBL".ToUpper Or DtAdreferance(Intrownumber).Item("PAN").ToString.ToUpper = "PANAPPLIED".ToUpper Or DtAdreferance(Intrownumber).Item("PAN").ToString.ToUpper = "PANINVALID".ToUpper Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), AddZero(DtAdreferance(Intrownumber).Item("SerialNo"), 10))
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                                        End If
                                    Else
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                                    End If

                                    intdedrefcount = intdedrefcount + 1
                                ElseIf _bkmk(0).ToString.ToLower = "cstm_deducteecode" Then
                                    ' Sets Deducteeserialno, which the total-tax bookmarks of the
                                    ' same row need, so cstm_deducteecode must come before them.
                                    ' From FY 2018, a status of 3, 4 or 5 prints code 1 and
                                    ' anything else prints 2; before 2018, status 2 or 3 prints 1.
                                    ' For example, status 4 prints 1 in FY 2019 but 2 in FY 2017.
                                    Deducteeserialno = dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("SerialNo")
                                    If Val(Global_FYear) >= 2018 Then
                                        If dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("status") = "3" Or dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("status") = "4" Or dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("status") = "5" Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString("1"))
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString("2"))
                                        End If
                                    Else
                                        If dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("status") = "2" Or dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("status") = "3" Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString("1"))
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString("2"))
                                        End If
                                    End If
                                ElseIf _bkmk(0).ToString.ToLower = "addrow1" Then
                                Else
                                    If _bkmk(0).ToString.ToLower = "cstm_section" Then

                                        Strsection = getSectionCode27(dsreportchallanheading.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno"))(Intrownumber).Item("Section"))
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(Strsection))

                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_totaltaxdeducted1" Then
                                        ' Finds the deductee rows of this challan whose first
                                        ' column equals Deducteeserialno and prints TDS +
                                        ' Surcharge + EducationCess, such as 500 + 0 + 20 = 520.
                                        ' Each match also advances Intrownumber. A row with no
                                        ' match, or a null that raises, leaves it where it was, so
                                        ' cstm_dedref and cstm_section on the next row read the
                                        ' same deductee again.
                                        Dim DtTaxdeduct2 As DataRow() = DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno"))
                                        If DtTaxdeduct2.Length > 0 Then
                                            For J As Integer = 0 To DtTaxdeduct2.Length - 1
                                                If DtTaxdeduct2(J).Item(0) = Deducteeserialno Then
                                                    Dim Totaltdsaddrow1 As Double
                                                    Totaltdsaddrow1 = DtTaxdeduct2(J).Item("TDS") + DtTaxdeduct2(J).Item("Surcharge") + DtTaxdeduct2(J).Item("EducationCess")
                                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), Totaltdsaddrow1)
                                                    Intrownumber += 1
                                                End If
                                            Next
                                        End If

                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_totaltaxdeducted" Then
                                        ' Prints the same total as cstm_totaltaxdeducted1 but
                                        ' advances IntDeducteeloop instead of Intrownumber, so it
                                        ' does not move cstm_dedref or cstm_section forward.
                                        Dim Dtdeducted As DataRow() = DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno"))
                                        If Dtdeducted.Length > 0 Then
                                            For J As Integer = 0 To Dtdeducted.Length - 1
                                                If Dtdeducted(J).Item(0) = Deducteeserialno Then
                                                    Dim Totaltax As Double
                                                    Totaltax = Dtdeducted(J).Item("TDS") + Dtdeducted(J).Item("Surcharge") + Dtdeducted(J).Item("EducationCess")
                                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), Totaltax)
                                                    IntDeducteeloop += 1
                                                End If
                                            Next
                                        End If
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_rate1" Then
                                        ' Under section 192A with a PAN placeholder, the fixed
                                        ' text "34.6080" is printed. Any other row prints the Rate
                                        ' as read by Val with four decimals, so 7.5 prints 7.5000
                                        ' and 10 prints 10.0000.
                                        If dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("Section") = "192A" And (dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("PAN").ToString.ToUpper.Trim = "PANNOTAVBL" Or dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("PAN").ToString.ToUpper.Trim = "PANINVALID" Or dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("PAN").ToString.ToUpper.Trim = "PANAPPLIED") Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString("34.6080"))
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(Val(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("Rate")).ToString("0.0000")))
                                        End If

                                    ElseIf _bkmk(0).ToString.ToLower = "amountofpayment" Then
                                        ' Reached only when the table has no AmountofPayment
                                        ' column. It prints the amount when the section code from
                                        ' cstm_section is "94N", and 0 otherwise.
                                        If Strsection = "94N" Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("amountofpayment")))
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), CStr(0))
                                        End If


                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_amountofpayment194n" Then
                                        If Strsection = "94N" Then
                                            ' Int194n steps through this challan's 194N rows, one
                                            ' per occurrence, so the second occurrence prints the
                                            ' second 194N deductee's AmountofPayment. An
                                            ' occurrence with no row left raises and the bookmark
                                            ' stays unset; any other section prints 0.
                                            Dim amountPaymentChallan As Double = Datadeductee(Int194n).Item("AmountofPayment")
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), amountPaymentChallan)
                                            Int194n += 1
                                        Else
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), CStr(0))
                                        End If
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_amountofpayment" Then

                                        ' Prints this challan's non-194N payment total; the next
                                        ' bookmark prints its 194N total. Both were computed
                                        ' before the walk.
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), PaymentTotal)
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_totalamountofcashwithdraw" Then

                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(CashWithdrawalTotal))

                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_totaltaxdeposited" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DcTotal))
                                    ElseIf _bkmk(0).ToString.ToLower = "country" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("CountryCode")))
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_dateofdeposite" Then
                                        If Glb_TDSType = "MULTIUSER" Then
                                            ' A deposit date that NullCheckString renders as "0"
                                            ' prints as a blank; under MULTIUSER the text is also
                                            ' trimmed.
                                            If NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("DateoftaxdepositedChallan")) <> "0" Then
                                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("DateoftaxdepositedChallan")).Trim)
                                            Else
                                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                                            End If
                                        Else
                                            If NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("DateoftaxdepositedChallan")) <> "0" Then
                                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("DateoftaxdepositedChallan")))
                                            Else
                                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")

                                            End If
                                        End If

                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_transferchallanno" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(DS.Tables(0).Rows(intchaloop1).Item("transferchallanno").ToString))

                                    ElseIf _bkmk(0).ToString.ToLower = "NatureRemittance".ToLower Then

                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables(0).Rows(i).Item("Remittancecode").ToString))
                                    ElseIf _bkmk(0).ToString.ToLower = "uniqackno".ToLower Then

                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), NullCheckString(dsreportchallanheading.Tables(0).Rows(i).Item("AckNoForm15CA").ToString))
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_dateofpayment" Then
                                        SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("dateofpayment"))
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_dateofdeduction" Then
                                        If Glb_TDSType = "MULTIUSER" Then
                                            SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("Dateofdeduction"))
                                        Else
                                            ' Outside MULTIUSER, the deduction date is shown only
                                            ' for a non-zero Rate. The Rate is read by Val, passed
                                            ' through NullCheckString with spaces removed and
                                            ' compared with "0"; when they are equal the date
                                            ' prints blank.
                                            If NullCheckString(Val(dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("Rate"))).Replace(" ", "") <> "0" Then
                                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("Dateofdeduction"))
                                            Else
                                                SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), "")
                                            End If
                                        End If
                                    ElseIf _bkmk(0).ToString.ToLower = "cstm_tdsrateasper" Then
                                        Dim strtdscode As String = ""
                                        ' Resets Deducteeserialno from row i. It then prints the
                                        ' TDSCODE of the first deductee row of this challan whose
                                        ' first column equals that serial, and Exit For stops at
                                        ' that first match.
                                        Deducteeserialno = dsreportchallanheading.Tables("Report26Deductee").Rows(i).Item("serialno")

                                        Dim DtAdreftdscode As DataRow() = DS.Tables("Report26Deductee").Select("ChallanSerialNo=" & drChallanheader("serialno"))
                                        If DtAdreftdscode.Length > 0 Then

                                            For J As Integer = 0 To DtAdreftdscode.Length - 1
                                                If DtAdreftdscode(J).Item(0) = Deducteeserialno Then
                                                    strtdscode = DtAdreftdscode(J).Item("TDSCODE").ToString
                                                    SetbkmkValue(DirectCast(_bkmk(1), RtfTreeNode), strtdscode)
                                                    inttdscodecount = inttdscodecount + 1
                                                    Exit For
                                                End If
                                            Next

                                        End If

                                    End If

                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        ' Appends this challan's annexure and a page break before the next challan
                        ' or the closing verification.
                        AppendSchedule(objReportTree, objDeducteeMainTree2)
                        AddPageBreak(objReportTree)

                    End If
                Next

                Dim objMainTree1 As New RtfTree
                Dim mainFile1 As String = ""
                Try
                    If (Directory.Exists(Application.StartupPath & "\RTFReporting") = False) Then
                        Directory.CreateDirectory(Application.StartupPath & "\RTFReporting")
                    End If
                    mainFile1 = Application.StartupPath & "\RTFReporting\VerificationLast27.rtf"

                    IO.File.Copy(Application.StartupPath & "\Reports\27Q\VerificationLast27.rtf", mainFile1, True)
                    objMainTree1.LoadRtfFile(mainFile1)
                Catch ex As Exception

                End Try

                ' Fills the closing verification page the same way as the first one.
                ' Deductor-column names are filled only for cstm_respname and town, and
                ' cstm_respname1 and cstm_designation print the responsible name and designation.
                ' printdate gets today's short date, and every other name prints Town.
                For Each objNod1 As RtfTreeNode In objMainTree1.RootNode.SelectNodes("bkmkstart")
                    Try
                        Dim _bkmk1 As ArrayList = GetBkmkName(objNod1)
                        If _bkmk1(0).ToString = "" Or _bkmk1(1) Is Nothing Then
                            Continue For
                        End If
                        If DS.Tables(2).Columns.Contains(_bkmk1(0)) Then
                            If _bkmk1(0).ToString.ToLower = "cstm_respname" Then
                                SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                            ElseIf _bkmk1(0).ToString.ToLower = "town" Then
                                SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                            End If
                        ElseIf _bkmk1(0).ToString.ToLower = "cstm_respname" Then
                            SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf _bkmk1(0).ToString.ToLower = "cstm_respname1" Then
                            SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespName")))
                        ElseIf _bkmk1(0).ToString.ToLower = "cstm_designation" Then
                            SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("RespDesignation")))
                        ElseIf _bkmk1(0).ToString.ToLower = "town" Then
                            SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        ElseIf _bkmk1(0).ToString.ToLower = "printdate" Then
                            SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(FormatDateTime(Today, DateFormat.ShortDate)))
                        Else
                            SetbkmkValue(DirectCast(_bkmk1(1), RtfTreeNode), NullCheckString(DS.Tables(2).Rows(0).Item("Town")))
                        End If
                    Catch ex As Exception

                    End Try
                Next
                ' Appends the closing page. FormatRtf and RemoveNilbkmk then run on the whole
                ' assembled tree, after every part is appended and before it is saved.
                AppendSchedule(objReportTree, objMainTree1)
                AddPageBreak(objReportTree)

                FormatRtf(objReportTree)
                RemoveNilbkmk(objReportTree)

                Try
                    ' Creates TDS_Report if it is missing. A failure here is swallowed, and the
                    ' save below then fails and shows its message.
                    If (Directory.Exists(Application.StartupPath & "\TDS_Report") = False) Then
                        Try
                            Directory.CreateDirectory(Application.StartupPath & "\TDS_Report")

                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        ' Save changes to an RTF file
                        objReportTree.SaveRtf(Application.StartupPath & "\TDS_Report\Report_of_Return_27Q.rtf")
                        ' Every run writes the same file name, replacing the last report, and
                        ' Process.Start opens it. Any failure to save or open the file shows the
                        ' message asking the user to close the open report.
                        Process.Start((Application.StartupPath & "\TDS_Report\Report_of_Return_27Q.rtf"))
                    Catch ex As Exception
                        MessageBox.Show("Please Close Print Report First Then Print The Form....")
                    End Try
                Catch ex As Exception
                    ' Errors that the inner blocks do not catch are logged through CreateLog
                    ' rather than shown.
                    CreateLog(ex, "Mdl_ReportViewer", "Report_27New_RTF")
                End Try
            Catch ex As Exception
                ' Any other error after the templates are loaded ends the build with a message box
                ' showing the exception text. Such errors arise before the save, so no report file
                ' is written.
                MsgBox("Error ! Generating Report." & ex.Message, MsgBoxStyle.Critical, "WEB-e-TDS")
            End Try

        End If
    End Sub
End Module
