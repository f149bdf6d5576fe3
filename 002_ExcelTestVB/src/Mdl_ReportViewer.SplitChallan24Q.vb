' Builds a 24Q schedule annexure as RTF from challan and deductee data, splitting the deductee
' rows into parts of 1000 so each part is filled and saved as its own file before all parts are
' merged. SplitChallan24Q first sums the deductee amounts for the serial number and reads challan
' totals from the first row of DS12. For each part it then copies the Schedule Annexure template,
' expands its rows, and walks every bookmark, setting its text from those totals, from challan row
' JKL of DS, or from the DS12 row matching the bookmark's occurrence. Each filled part is
' appended, paged and saved as DeductePart_n.rtf, and Merge2 joins the parts into
' Report_24_Viewreturn.rtf, whose path is returned.
Imports Controllar
Imports System.Data.OleDb
Imports System.IO
Imports BrasatiaPostActivity
Imports RegistrationCommn
Imports Net.Sgoliver.NRtfTree.Core
Imports Net.Sgoliver.NRtfTree.Util
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.Model
Imports System.Data.SqlClient

Partial Module Mdl_ReportViewer

    ''' <summary>
    ''' Returns the merged report path, or an empty string when any step outside the per-bookmark
    ''' handlers throws. The value ct is printed as-is into the cstm_count bookmark, and
    ''' DeductorStatus chooses the section code.
    ''' </summary>
    Public Function SplitChallan24Q(ByVal DS_Data As DataSet, ByVal DS12 As DataSet, ByVal srno As String, ByVal ct As Integer, ByVal JKL As Integer, ByRef PQR As Integer, ByVal strProgressMsg As String, ByVal DeductorStatus As String) As String
        Dim strPath As Object = ""
        Dim filecount As Integer = 0
        ' Counts cstm_dedcode bookmarks across all parts, not per part, so each one reads the next
        ' matching deductee row of DS for this serial number.
        Dim H As Integer = 0
        Try
            Dim obj_DS As New DataSet

            ' The query has no GROUP BY, so it yields one aggregate row; when no deductee has this
            ' serial number the sums come back as NULL, which the loop below turns into 0.
            obj_DS = obj_CTRL_GetDataSet.GetDataSet("SELECT sum(AmountofPayment) as totalAmt,sum(TDS) as TDS,sum(Surcharge) as Surcharge, sum(EducationCess) as ECess,sum(TDS + Surcharge + EducationCess) as total_TDSDeducted   from Report26Deductee where Report26Deductee.serialno=" & srno & "", Global_FYear, "Report26Deductee", DatabaseComp)
            Dim AmountofPayment As Double
            Dim TotalTAX As Double
            Dim TDS As Double
            Dim Surcharge As Double
            Dim ECess As Double
            Dim ChallanInterest As Double
            Dim ChallanOthers As Double
            Dim LateFee As Double

            For Each dr33 As DataRow In obj_DS.Tables(0).Rows
                If IsDBNull(dr33("totalAmt")) Then
                    AmountofPayment = 0
                Else
                    AmountofPayment = dr33("totalAmt")

                End If
                If IsDBNull(dr33("TDS")) Then
                    TDS = 0
                Else
                    TDS = dr33("TDS")

                End If
                If IsDBNull(dr33("Surcharge")) Then
                    Surcharge = 0
                Else
                    Surcharge = dr33("Surcharge")

                End If
                If IsDBNull(dr33("ECess")) Then
                    ECess = 0
                Else
                    ECess = dr33("ECess")

                End If
            Next
            ' Only the first challan row of DS12 is read because of the Exit For; if DS12 has no
            ' rows these Doubles keep their default of 0.
            For Each dr33 As DataRow In DS12.Tables(0).Rows
                If IsDBNull(dr33("ChallanInterest")) Then
                    ChallanInterest = 0
                Else
                    ChallanInterest = dr33("ChallanInterest")

                End If

                If IsDBNull(dr33("ChallanOthers")) Then
                    ChallanOthers = 0
                Else
                    ChallanOthers = dr33("ChallanOthers")

                End If
                If IsDBNull(dr33("latefee")) Then
                    LateFee = 0
                Else
                    LateFee = dr33("latefee")

                End If
                If IsDBNull(dr33("TotalTAX")) Then
                    TotalTAX = 0
                Else
                    TotalTAX = dr33("TotalTAX")

                End If
                Exit For
            Next

            ' Pages through DS12 in slices of 1000 rows. For example, 2500 rows give Skip(0),
            ' Skip(1000) and Skip(2000) with 1000, 1000 and 500 rows, then Skip(3000) returns an
            ' empty array and ends the loop, leaving three tables.
            Dim rowsPerFile = 1000
            Dim fileNo = 0
            Dim DT() As DataRow = Nothing
            Dim DsSplitAttachment As New DataSet
            Do
                DT = DS12.Tables(0).AsEnumerable().Skip(fileNo).Take(rowsPerFile).ToArray()
                If DT.Length > 0 Then
                    Dim dtStuffsFile As DataTable
                    dtStuffsFile = DT.CopyToDataTable()
                    DsSplitAttachment.Tables.Add(dtStuffsFile)

                End If

                ' fileNo is a row offset, not a file number, so it advances by the slice size and
                ' the loop stops on the first empty slice.
                fileNo = fileNo + rowsPerFile
            Loop While DT.Length > 0
            ' Declared outside the part loop, so deductee numbering continues from one part to the
            ' next instead of restarting at 1.
            Dim challaincount As Integer = 0
            Dim number As Integer
            Dim treeMain As New RtfTree
            Dim treeFinal As RtfTree = Nothing
            For number = 0 To DsSplitAttachment.Tables.Count - 1
                ' A fresh tree per part keeps each part's bookmarks and row expansion separate
                ' from the previous part.
                treeMain = New RtfTree
                Dim strTempFilePath As String = ""
                Dim strSection As String = ""
                Dim strFinalTDSAMT As Double = 0.0
                Dim hshKeyCounter As New Hashtable
                Try
                    ' The template is copied to a working file before loading, so the file under
                    ' Reports is never modified; any failure here is swallowed and the part
                    ' continues with an empty tree.
                    If (System.IO.Directory.Exists(Application.StartupPath + "\RTFReporting") = False) Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath + "\RTFReporting")
                    End If
                    strTempFilePath = Application.StartupPath + "\RTFReporting\Schedule Annexure.rtf"
                    System.IO.File.Copy(Application.StartupPath + "\Reports\24Q\Schedule Annexure.rtf", strTempFilePath, True)
                    treeMain.LoadRtfFile(strTempFilePath)
                Catch ex As Exception

                End Try

                CreateLog("Start AddRows() DS12.Tables(0).Rows.Count = " & DsSplitAttachment.Tables(number).Rows.Count, "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                ' Row expansion runs before the bookmark scan so that the scan sees the tree in
                ' the state this call leaves it.
                AddRowsWithProgress("1", treeMain, DsSplitAttachment.Tables(number).Rows.Count - 1, strProgressMsg)

                CreateLog("Finish AddRows()", "mdl_ReportViewer", "Report_26_RTF_New_Heavy")

                ' Each bookmark start node is handled in its own Try, so a bookmark whose lookup
                ' fails keeps its template text and the scan moves to the next one.
                For Each bkmkStartNode As RtfTreeNode In treeMain.RootNode.SelectNodes("bkmkstart")
                    Try
                        Dim arrBkmk As ArrayList

                        arrBkmk = GetBkmkName(bkmkStartNode)

                        ' Bookmarks with an empty name or no associated node cannot be filled and
                        ' are skipped.
                        If arrBkmk(0).ToString = "" Or arrBkmk(1) Is Nothing Then
                            Continue For
                        End If
                        Dim RowCount = -1
                        ' Counts how many times each bookmark name has been seen in this part. The
                        ' first occurrence gets index 0 and each repeat the next index, so the nth
                        ' bookmark of a name reads row n of this part. The table is recreated per
                        ' part, so the index restarts at 0 in every part; the part's offset in DS12
                        ' is added below.
                        If Not hshKeyCounter(arrBkmk(0)) Is Nothing Then
                            RowCount = hshKeyCounter(arrBkmk(0))
                            hshKeyCounter(arrBkmk(0)) = RowCount + 1
                            RowCount = hshKeyCounter(arrBkmk(0))
                            Dim CountofRow As Integer = DS12.Tables("Report26Deductee").Rows.Count
                        Else
                            hshKeyCounter.Add(arrBkmk(0), 0)
                            RowCount = hshKeyCounter(arrBkmk(0))
                        End If
                        ' Converts the per-part occurrence index into an absolute DS12 row index.
                        ' For example, the third occurrence of a name in the second part (number
                        ' 1) gives 2 + 1 * 1000 = 1002.
                        RowCount = RowCount + number * rowsPerFile
                        ' Serial number shown in the deductee code bookmark; with 1000 rows in the
                        ' first part, the second part starts at 1001.
                        If arrBkmk(0).ToString.ToLower = "deducteecode" Then
                            challaincount += 1
                            SetbkmkValue(arrBkmk(1), NullCheckString(challaincount))
                        End If
                        ' Once more serial numbers have been issued than DS12 has deductee rows,
                        ' the rest of this part's bookmarks are left unfilled.
                        If challaincount > DS12.Tables("Report26Deductee").Rows.Count Then Exit For
                        If arrBkmk.Item(0).ToString.ToLower = "cstm_bsrcode".ToLower Then
                            ' The cstm_ challan fields come from row JKL of DS.Tables(1), so every
                            ' part shows the same challan header values.
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS.Tables(1).Rows(JKL)("BSRCode").ToString))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_date".ToLower Then
                            SetbkmkValue(arrBkmk(1), DS.Tables(1).Rows(JKL)("dateoftaxdeposited"))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_challan".ToLower Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS.Tables(1).Rows(JKL)("transferchallanno").ToString))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_AmountasChallan".ToLower Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS.Tables(1).Rows(JKL)("TotalTax").ToString))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaldeposit".ToLower Then
                            Dim tatoalamount As Double
                            tatoalamount = 0


                            ' Adds TDS, surcharge and education cess over every DS deductee row
                            ' for this serial number; Val of a blank or non-numeric field gives 0.
                            For Each dr As DataRow In DS.Tables("Report26Deductee").Select("serialno=" & srno)
                                tatoalamount = tatoalamount + Val("" & dr("TDS")) + Val("" & dr("Surcharge")) + Val("" & dr("EducationCess"))
                            Next
                            SetbkmkValue(arrBkmk(1), tatoalamount)
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_challaninterest".ToLower Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS.Tables(1).Rows(JKL)("Interest").ToString))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "transferchallanno" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS12.Tables("Report26Deductee").Rows(RowCount)("transferchallanno").ToString))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "quarterdate" Then
                            ' The stored value is parsed with CDate and printed in the current
                            ' culture's short date format; an unparseable value throws and leaves
                            ' the bookmark unchanged.
                            SetbkmkValue(arrBkmk(1), NullCheckString(FormatDateTime(CDate(DS12.Tables("Report26Deductee").Rows(RowCount)("QuarterDate").ToString), DateFormat.ShortDate)))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "xdepositedchallan" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(FormatDateTime(CDate(DS12.Tables("Report26Deductee").Rows(RowCount)("DateOfDeposite").ToString), DateFormat.ShortDate)))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_amountchallan" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS12.Tables("Report26Deductee").Rows(RowCount)("TotalTAX").ToString))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaltax" Then
                            ' Per-row total of TDS, surcharge and cess for the deductee at
                            ' RowCount, with missing fields counted as 0.
                            SetbkmkValue(arrBkmk(1), Val("" & DS12.Tables("Report26Deductee").Rows(RowCount)("TDS")) + Val("" & DS12.Tables("Report26Deductee").Rows(RowCount)("Surcharge")) + Val("" & DS12.Tables("Report26Deductee").Rows(RowCount)("EducationCess")))

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaltax1" Then
                            SetbkmkValue(arrBkmk(1), Val("" & DS12.Tables("Report26Deductee").Rows(RowCount)("TDS")) + Val("" & DS12.Tables("Report26Deductee").Rows(RowCount)("Surcharge")) + Val("" & DS12.Tables("Report26Deductee").Rows(RowCount)("EducationCess")))


                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_count".ToLower Then
                            SetbkmkValue(arrBkmk(1), CType(ct, String))

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_surcharge".ToLower Then
                            SetbkmkValue(arrBkmk(1), CType(Surcharge, String))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "challaninterest" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(ChallanInterest))

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_strcompname" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(strOrgnaisation))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_strtan" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(Global_TANNo))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_rtotal0" Then

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_rtotal" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(" "))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "addrow1" Then

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_sectioncode" Then
                            ' Status "A" or "S" prints section 92A; every other status, including
                            ' an empty one, prints 92B.
                            If DeductorStatus = "A" Or DeductorStatus = "S" Then
                                strSection = "92A"
                            Else
                                strSection = "92B"
                            End If
                            SetbkmkValue(arrBkmk(1), NullCheckString(strSection))

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaltax" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(strFinalTDSAMT))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_amountofpayment" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(AmountofPayment))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_tds" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(TDS))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_educationcess" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(ECess))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaltaxa" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(TDS + Surcharge + ECess))

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaltaxb" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(TDS + Surcharge + ECess))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_dedcode".ToLower Then
                            ' Takes the Hth DS deductee row for this serial number; the code is
                            ' printed only for the PANNOTAVBL, PANAPPLIED or PANINVALID
                            ' placeholders and left blank for any other PAN.
                            Dim dr As DataRow = DS.Tables("Report26Deductee").Select("serialno=" & srno)(H)
                            If dr("PAN").ToString.ToUpper = "PANNOTAVBL".ToUpper Or dr("PAN").ToString.ToUpper = "PANAPPLIED".ToUpper Or dr("PAN").ToString.ToUpper = "PANINVALID".ToUpper Then
                                SetbkmkValue(arrBkmk(1), dr("DeducteeCode"))
                            Else
                                SetbkmkValue(arrBkmk(1), "")
                            End If
                            H = H + 1

                        ElseIf arrBkmk.Item(0).ToString.ToLower = "cstm_totaltax1" Then
                            SetbkmkValue(arrBkmk(1), NullCheckString(strFinalTDSAMT))
                        ElseIf arrBkmk.Item(0).ToString.ToLower = "insert1".ToLower Then
                        Else
                            ' Any other bookmark name is treated as a column name of
                            ' DS12.Tables(0) and filled from row RowCount; a name with no such
                            ' column throws and is skipped by the handler.
                            SetbkmkValue(arrBkmk(1), NullCheckString(DS12.Tables(0).Rows(RowCount).Item(arrBkmk(0))))
                        End If
                    Catch ex As Exception

                    End Try
                Next

                ' The filled part is appended to treeFinal with a page break after it before being
                ' saved as its own file.
                AppendSchedule(treeFinal, treeMain)
                AddPageBreak(treeFinal)

                filecount = filecount + 1
                CreateLog("Save  filecount = " & filecount, "mdl_ReportViewer", "SplitChallan")

                ' Parts are numbered from 1 by filecount, which is what the file list below
                ' rebuilds.
                treeFinal.SaveRtf(Application.StartupPath + "\TDS_Report\24Q\Report24Q_Return\DeductePart_" & filecount & ".rtf")


                treeMain = Nothing
                treeFinal = Nothing
                ' Both trees are released and a collection forced after each part so that only one
                ' part's RTF tree is held at a time.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Next

            ' Any earlier merged report is deleted before the new one is written to the same path.
            strPath = Application.StartupPath + "\TDS_Report\24Q\Report24Q_Return\Report_24_Viewreturn.rtf"

            If File.Exists(strPath) Then
                File.Delete(strPath)
            End If
            ' Rebuilds the path of every part saved above, DeductePart_1 to DeductePart_filecount.
            Dim files = Enumerable.Range(1, filecount).Select(Function(i) Application.StartupPath + "\TDS_Report\24Q\Report24Q_Return\DeductePart_" & i & ".rtf").ToArray()

            ' Parts are merged in order of last write time rather than by number; since they are
            ' saved one after another this follows the save order.
            Merge2(files.OrderBy(Function(d) New FileInfo(d).LastWriteTime).ToArray(), strPath)
        Catch ex As Exception
            ' The error is only logged and an empty path is returned, so callers must treat an
            ' empty string as failure.
            CreateLog("Exception = " & ex.Message, "Mdl_ReportViewer", "SplitChallan24Q")
            strPath = ""
        End Try

        Return strPath
    End Function

End Module
