' Shows a progress form and joins RTF report files, and also holds lookups used while building
' TDS/TCS reports. Four merge routines take a list of RTF paths. Two append documents through the
' DevExpress rich-edit server, one joins NRtfTree trees and normalises fonts, and one concatenates
' raw bytes. FormatRtf, parsenodes and ParseFontNode work as a chain: the walk finds the font
' table, collects its name nodes, and then replaces each one with Times New Roman. The merges
' report progress through StartWaiting and log failures through CreateLog instead of throwing.
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.IO
Imports DevExpress.Spreadsheet
Imports Net.Sgoliver.NRtfTree.Core

Partial Module Mdl_ReportViewer

    ''' <summary>
    ''' Reuses the module-level wait form while it is still alive, only updating its message and
    ''' redrawing it. A form that was never created, or has been disposed, is replaced by a new one
    ''' that is started and shown.
    ''' </summary>
    Public Sub StartWaitingU(strMess As String)

        If obj_Frm_Wait Is Nothing Then
            obj_Frm_Wait = New frm_wait
            obj_Frm_Wait.StartWaiting(strMess)
            obj_Frm_Wait.Show("")
        Else
            If obj_Frm_Wait.IsDisposed Then
                obj_Frm_Wait = New frm_wait
                obj_Frm_Wait.StartWaiting(strMess)
                obj_Frm_Wait.Show("")
            Else
                obj_Frm_Wait.StartWaiting(strMess)
                obj_Frm_Wait.Refresh()
                obj_Frm_Wait.CustomView()
            End If
        End If
    End Sub

  


    ''' <summary>
    ''' Merges the inputs in batches of up to six consecutive files, saves each batch to its own RTF
    ''' and returns the saved paths joined with commas, each followed by a comma. With one file or
    ''' none it returns an empty string. After an exception it logs and returns Nothing, because the
    ''' result is never assigned on that path.
    ''' </summary>
    Public Function Merge1(ByRef filesToMerge As String(), ByRef outputFilename As String) As String
        Try
            Dim OutputFiles As String = ""
            Dim filecount As Integer = 0
            Dim mergecount As Integer = 0
            If filesToMerge.Count > 1 Then

                For fileIndex As Integer = 0 To filesToMerge.Count - 1 Step 1
                    Dim serverDoc As DevExpress.XtraRichEdit.RichEditDocumentServer = New DevExpress.XtraRichEdit.RichEditDocumentServer()

                    Dim output As String = outputFilename
                    Dim Endfor As Integer = 0

                    ' A batch ends five files after its start, or at the last file when fewer than
                    ' five remain after the start. Example with 10 files: the first pass covers
                    ' 0–5 and the second covers 6–9. With 7 files the passes cover 0–5 and then
                    ' only 6.
                    If filesToMerge.Count - (1 + fileIndex) < 5 Then
                        Endfor = filesToMerge.Count - 1


                    Else
                        Endfor = fileIndex + 5

                    End If

                    For OneFile As Integer = fileIndex To Endfor Step 1



                        serverDoc.Document.AppendDocumentContent(filesToMerge(OneFile))
                        StartWaiting("Start report merging... " & OneFile + 1 & " out of " & filesToMerge.Count)

                        ' Only the first Replace in a batch can change the name, because the
                        ' replacement text no longer contains "Return.rtf". Example:
                        ' ...\Return.rtf with ChallanNoCount 2 and batch 0–5 becomes
                        ' ...\Return_Challan2_0-5.rtf.
                        output = output.Replace("Return.rtf", "Return_Challan" & ChallanNoCount & "_" & fileIndex & "-" & Endfor & ".rtf")

                    Next
                    ' Setting the loop variable to the batch end makes Next step to the first file
                    ' of the following batch, so no file is appended twice.
                    fileIndex = Endfor
                    serverDoc.SaveDocument(output, DevExpress.XtraRichEdit.DocumentFormat.Rtf)
                    OutputFiles = OutputFiles & output & ","
                    mergecount = mergecount + 1
                    ' Only the first batch of the first challan is copied into the
                    ' Report_26Q_Return folder. The copy is named 1.rtf when filecountwithoutsplit
                    ' is zero; otherwise it takes the incremented module counter, which also sets
                    ' filecountaftersplit. File.Copy without the overwrite flag throws if the
                    ' target exists, which lands in the Catch.
                    If mergecount = 1 And ChallanNoCount = 1 Then
                        If filecountwithoutsplit = 0 Then
                            filecount = filecount + 1
                            File.Copy(output, Application.StartupPath & "\TDS_Report\Report_26Q_Return\" & filecount & ".rtf")
                        Else

                            filecountwithoutsplit = filecountwithoutsplit + 1
                            File.Copy(output, Application.StartupPath & "\TDS_Report\Report_26Q_Return\" & filecountwithoutsplit & ".rtf")
                            filecountaftersplit = True
                        End If
                    End If
                    ' Each batch gets its own document server, and it is disposed here so the next
                    ' batch starts empty.
                    serverDoc.Dispose()
                    serverDoc = Nothing

                Next
            End If
            Merge1 = OutputFiles

        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdl_ReportViwer", "Merge1")


        End Try

    End Function

    ''' <summary>
    ''' Builds one NRtfTree by appending each loaded file to rtftemp through AppendSchedule. After
    ''' every append it removes nil bookmarks and resets fonts on the combined tree, and it saves
    ''' once at the end. Returns True on success, or False after logging an exception; the output is
    ''' written only when every file has been processed.
    ''' </summary>
    Public Function Merge2(ByVal filesToMerge As String(), ByVal outputFilename As String) As Boolean
        Try
            Dim rtftemp As RtfTree

            For file As Integer = 0 To filesToMerge.Length - 1 Step 1
                Dim rtf As New RtfTree()
                rtf.LoadRtfFile(filesToMerge(file))

                AppendSchedule(rtftemp, rtf)
                RemoveNilbkmk(rtftemp)
                FormatRtf(rtftemp)
                StartWaiting("Start report merging... " & file + 1 & " out of " & filesToMerge.Length)
                rtf = Nothing
                ' Lets the UI process pending messages so the progress text repaints between
                ' files.
                Application.DoEvents()

            Next
            rtftemp.SaveRtf(outputFilename)
            rtftemp = Nothing
            Merge2 = True
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdl_ReportViwer", "Merge2")
            Merge2 = False

        End Try

    End Function

    ''' <summary>
    ''' Appends all files into one document server and rewrites the output after each append, so the
    ''' file on disk holds the files merged so far. Errors are logged, not rethrown.
    ''' </summary>
    Public Sub Merge(filesToMerge As String(), outputFilename As String)
        Dim serverDoc As DevExpress.XtraRichEdit.RichEditDocumentServer = Nothing
        Try

            serverDoc = New DevExpress.XtraRichEdit.RichEditDocumentServer()

            For file As Integer = 0 To filesToMerge.Length - 1 Step 1

                serverDoc.Document.AppendDocumentContent(filesToMerge(file))
                serverDoc.SaveDocument(outputFilename, DevExpress.XtraRichEdit.DocumentFormat.Rtf)
                StartWaiting("Start report merging... " & file + 1 & " out of " & filesToMerge.Length)
                Application.DoEvents()

            Next
            ' Setting the variable to Nothing after disposing keeps the Finally block from
            ' disposing it again, so Finally only acts on the exception path.
            serverDoc.Dispose()
            serverDoc = Nothing
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdl_ReportViwer", "Merge")


        Finally
            If serverDoc IsNot Nothing Then serverDoc.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Writes the input files' bytes one after another into the output, with no RTF-level
    ''' processing. FileMode.Create truncates an existing output first. An input that cannot be
    ''' opened raises an exception, which is logged under the name Merge; the output keeps whatever
    ''' was copied before it.
    ''' </summary>
    Public Sub Merge3(filesToMerge As String(), outputFilename As String)
        Try
            Using outfile = New FileStream(outputFilename, FileMode.Create)
                For Each file As String In filesToMerge
                    Using InputFileStream = New FileStream(file, FileMode.Open, FileAccess.Read)

                        Dim buffer As Byte() = New Byte(4095) {}
                        Dim bytes As Integer

                        Do
                            ' Read returns 0 only at end of stream, which ends the loop. A short
                            ' read writes just the bytes received.
                            bytes = InputFileStream.Read(buffer, 0, 4096)
                            If bytes > 0 Then
                                outfile.Write(buffer, 0, bytes)
                            End If
                        Loop While bytes > 0
                    End Using
                Next
            End Using
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdl_ReportViwer", "Merge")


        End Try

    End Sub

    ''' <summary>
    ''' Returns a status code as a string. For the three PAN placeholders the code comes from sts.
    ''' Otherwise it comes from the fourth character of the trimmed PAN combined with PartyStatus.
    ''' PartyStatus is ByVal, so the value set below stays local.
    ''' </summary>
    Private Function CheckPartyStatus(PAN As String, sts As Integer, ByVal PartyStatus As String) As String
        Dim returnValue As String = ""

        If PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID" Then

            ' sts values 0 to 9 map to codes 2,1,3,4,5,6,7,8,9,10, and any other sts leaves the
            ' empty string. The integers are converted implicitly into the String result.
            If sts = 0 Then
                returnValue = 2 'Code for company in TDS Traces
            End If
            If sts = 1 Then
                returnValue = 1 'Code for Deductor in Traces
            End If
            If sts = 2 Then
                returnValue = 3 'Code for HUF in TDS Traces
            End If
            If sts = 3 Then
                returnValue = 4 'Code for AOP Except in TDS Traces
            End If
            If sts = 4 Then
                returnValue = 5 'Code for AOP Consisting in TDS Traces
            End If
            If sts = 5 Then
                returnValue = 6 'Code for Co operative Societies in TDS Traces
            End If
            If sts = 6 Then
                returnValue = 7 'Code for Firm in TDS Traces
            End If
            If sts = 7 Then
                returnValue = 8 'Code for Body of Individual in TDS Traces
            End If
            If sts = 8 Then
                returnValue = 9 'Code for Central or State Govt. in TDS Traces
            End If
            If sts = 9 Then
                returnValue = 10 'Code for Others in Traces
            End If

        Else

            ' A recognised fourth character overwrites the caller's status with a fixed upper-case
            ' name; for any other character the caller's value is kept. Example: fourth character
            ' C gives COMPANY, which the branch below maps to 1.
            If Mid(Trim(PAN), 4, 1) = "P" Then
                PartyStatus = UCase("Individual")
            ElseIf Mid(Trim(PAN), 4, 1) = "H" Then
                PartyStatus = UCase("HUF")
            ElseIf Mid(Trim(PAN), 4, 1) = "A" Then
                PartyStatus = UCase("Aop Consisting").Trim
            ElseIf Mid(Trim(PAN), 4, 1) = "J" Then
                PartyStatus = UCase("Co Operative").Trim
            ElseIf Mid(Trim(PAN), 4, 1) = "C" Then
                PartyStatus = UCase("Company")
            ElseIf Mid(Trim(PAN), 4, 1) = "F" Then
                PartyStatus = UCase("Firm")
            ElseIf Mid(Trim(PAN), 4, 1) = "B" Then
                PartyStatus = UCase("BOI")
            Else

            End If

            ' Reached only when the fourth character is none of P, H, A, J, C, F or B and the
            ' caller passed a blank status. The outcome here is 10 for L, G or T, and 5 for any
            ' other character.
            If PartyStatus.Trim = "" Then
                If Mid(Trim(PAN), 4, 1) = "P" Then

                    returnValue = "2" 'code for Individual in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "H" Then

                    returnValue = "3" 'code for HUF in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "A" Then

                    returnValue = "4" 'code for AOP Except in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "L" Then

                    returnValue = "10" 'code for Others in TDS traces

                ElseIf Mid(Trim(PAN), 4, 1) = "C" Then

                    returnValue = "1" 'code for Company in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "F" Then

                    returnValue = "7" 'code for Firm in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "B" Then

                    returnValue = "8" 'code for BOI in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "J" Then

                    returnValue = "9" 'code for CS in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "G" Or Mid(Trim(PAN), 4, 1) = "T" Then
                    returnValue = "10" 'code for Others in TDS traces
                ElseIf PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID" Then
                    returnValue = "10"

                Else
                    returnValue = "5" 'code for Deductor in TDS traces

                End If


            Else
                ' Example: fourth character A sets AOP CONSISTING, which fails the AOP Except test
                ' and yields 5. J sets CO OPERATIVE, which matches the co-operative test and
                ' yields 6, not 9. A status that matches no test falls through to 10.
                If Mid(Trim(PAN), 4, 1) = "P" And PartyStatus = UCase("Individual") Then

                    returnValue = "2" 'code for Individual in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "H" And PartyStatus = UCase("HUF") Then

                    returnValue = "3" 'code for HUF in TDS traces

                ElseIf Mid(Trim(PAN), 4, 1) = "A" And PartyStatus.Trim = UCase("AOP Except").Trim Then

                    returnValue = "4" 'code for AOP except in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "A" And PartyStatus.Trim = UCase("Aop Consisting").Trim Then

                    returnValue = "5" 'code for AOP Consisting in TDS traces

                ElseIf (Mid(Trim(PAN), 4, 1) = "C" Or Mid(Trim(PAN), 4, 1) = "H" Or Mid(Trim(PAN), 4, 1) = "A" Or Mid(Trim(PAN), 4, 1) = "B" Or Mid(Trim(PAN), 4, 1) = "F" Or Mid(Trim(PAN), 4, 1) = "J") And PartyStatus.Trim = UCase("Co Operative").Trim Then

                    returnValue = "6" 'code for Co Operative in TDS traces

                ElseIf Mid(Trim(PAN), 4, 1) = "C" And PartyStatus = UCase("Company") Then
                    returnValue = "1" 'code for Company in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "F" And PartyStatus = UCase("Firm") Then

                    returnValue = "7" 'code for Firm in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "B" And PartyStatus = UCase("BOI") Then

                    returnValue = "8" 'code for BOI in TDS traces
                ElseIf Mid(Trim(PAN), 4, 1) = "J" And PartyStatus = UCase("AJP") Then

                    returnValue = "9" 'code for CS in TDS traces

                ElseIf (Mid(Trim(PAN), 4, 1) = "G" Or Mid(Trim(PAN), 4, 1) = "T" Or Mid(Trim(PAN), 4, 1) = "L") And (PartyStatus = UCase("Others") Or PartyStatus = UCase("Other") Or PartyStatus = "") Then
                    returnValue = "10" 'code for Others in TDS traces
                ElseIf PAN = "PANNOTAVBL" Or PAN = "PANAPPLIED" Or PAN = "PANINVALID" Then
                    returnValue = "10"
                Else
                    returnValue = "10"
                End If

            End If


        End If

        CheckPartyStatus = returnValue

    End Function

    Public Sub Report_28_RTF(Report As String, Receipt_No As String, isrevised As String, qurt As String)

    End Sub

    ''' <summary>
    ''' Replaces every collected font-name text node with a Times New Roman text node, keeping a
    ''' trailing semicolon when the old name had one; for example, "Arial;" becomes "Times New
    ''' Roman;". Nodes are gathered first and changed afterwards, so no child collection is modified
    ''' during the walk. An exception is swallowed, and the nodes replaced up to that point stay
    ''' replaced.
    ''' </summary>
    Public Sub FormatRtf(ByVal rtf As RtfTree)
        Try
            Dim arr As New ArrayList()
            parsenodes(rtf.RootNode, arr)
            For Each nd As RtfTreeNode In arr

                Dim newNode As New RtfTreeNode(RtfNodeType.Text, If(nd.NodeKey IsNot Nothing AndAlso nd.NodeKey.EndsWith(";"), "Times New Roman;", "Times New Roman"), False, 0)

                ' Inserting at the old node's index before removing it keeps the new name in the
                ' same position among its siblings.
                nd.ParentNode.InsertChild(nd.Index, newNode)
                nd.ParentNode.RemoveChild(nd)
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Walks the whole tree depth-first. On meeting the fonttbl keyword, it hands the keyword's
    ''' parent group, the font table, to ParseFontNode. A failure on one child is ignored and the
    ''' walk continues.
    ''' </summary>
    Public Sub parsenodes(ByVal nd As RtfTreeNode, ByRef ar As ArrayList)
        If nd.HasChildNodes Then
            For Each cl As RtfTreeNode In nd.ChildNodes
                Try
                    If cl.NodeType = RtfNodeType.Keyword AndAlso cl.NodeKey = "fonttbl" Then


                        ParseFontNode(cl.ParentNode, ar)
                    End If
                Catch ex As Exception

                End Try

                parsenodes(cl, ar)
            Next
        End If


    End Sub
    ''' <summary>
    ''' Recurses into every child, so names inside nested groups of a font entry are collected too.
    ''' The ArrayList holds the nodes themselves, for FormatRtf to replace.
    ''' </summary>
    Public Sub ParseFontNode(ByVal nd As RtfTreeNode, ByRef ar As ArrayList)
        Try
            If nd.HasChildNodes Then
                For Each cl As RtfTreeNode In nd.ChildNodes


                    ' Numeric text nodes are skipped, so only font-name text is collected. A
                    ' lone ";" (an entry's terminator after a {\*\falt} group) is kept as it is.
                    If cl.NodeType = RtfNodeType.Text AndAlso Not IsNumeric(cl.NodeKey) AndAlso cl.NodeKey.Trim() <> ";" Then
                        ar.Add(cl)

                    End If
                    ParseFontNode(cl, ar)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Matches the trimmed description case-insensitively against fixed texts and returns the TCS
    ''' code; both timber forest-lease descriptions give 6CB. An unmatched description leaves
    ''' strCode unassigned, so the function returns Nothing.
    ''' </summary>
    Public Function GetTCSCodeBySectionUnder(srtSectionDesc As String) As String
        Dim strCode As String

        If UCase(Trim(srtSectionDesc)) = UCase("Alcoholic liquor for human consumption") Then
            strCode = "6CA"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Timber obtained under a forest lease") OrElse UCase(Trim(srtSectionDesc)) = UCase("Timber or any other forest produce (not being tendu leaves) obtained under a forest lease") Then
            strCode = "6CB"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Timber obtained under any mode other than forest lease") Then
            strCode = "6CC"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Any other forest produce not being timber or tendu leaves") Then
            strCode = "6CD"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Alcoholic liquor for human consumption") Then
            strCode = "6CD"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Scrap") Then
            strCode = "6CE"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Parking Lot") Then
            strCode = "6CF"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Toll Plaza") Then
            strCode = "6CG"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Mining and Quarrying") Then
            strCode = "6CH"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Tendu leaves") Then
            strCode = "6CI"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Purchase of Coal,Lignite or Iron Ore") Then
            strCode = "6CJ"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Purchase of Bullion or Jewellery") Then
            strCode = "6CK"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Sale of Motor vehicle of more than Rs. 10 lacs(even if no cash payment)") Then
            strCode = "6CL"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Sale of other goods for which cash received exceeds 2 lacs") Then
            strCode = "6CM"
        ElseIf UCase(Trim(srtSectionDesc)) = UCase("Services (TDS not deducted) for which cash received exceeds 2 lacs") Then
            strCode = "6CN"
        End If
        GetTCSCodeBySectionUnder = strCode

    End Function
    ''' <summary>
    ''' Returns the first row whose column equals rowvalue, skipping DBNull values. When none
    ''' matches it returns a fresh row from NewRow, which has the table's columns but is not added
    ''' to the table. Callers therefore get blank fields instead of Nothing.
    ''' </summary>
    Public Function RowReturn(table As DataTable, colname As String, rowvalue As String) As DataRow
        For Each dr As DataRow In table.Rows
            If Not IsDBNull(dr.Item(colname)) AndAlso dr.Item(colname) = rowvalue Then
                Return dr
            End If
        Next
        Return table.NewRow()
    End Function

End Module
