' Fills and edits RTF report templates held as NRtfTree trees, and starts report generation by
' report name. The tree helpers replace bookmark placeholders with text or checkbox groups, blank
' out bookmark names, clone a marked block of rows, and swap page-break groups in at "Endd"
' markers. They also merge or append one template tree into another. Small formatters produce
' lowercase Roman numerals and spaced or padded strings. Module-level fields hold state shared
' across the partial module, including the checkbox and page-break templates the tree helpers
' read. Several helpers swallow exceptions, so a missing marker can leave a tree unchanged or only
' partly changed without any error.
Imports System.IO.File
Imports System.Web
Imports System.Windows.Forms.Application
Imports System.Web.UI
Imports DevExpress.XtraRichEdit
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports ExcelTestVB.MPack
Imports Net.Sgoliver.NRtfTree.Core
Imports Net.Sgoliver.NRtfTree.Converter
Imports System.Windows.Forms
Imports Controllar

Partial Module Mdl_ReportViewer
    Public dtCompNotes As DataTable
    Private ReportSalaryDetail194P As New DataTable
    Public mdl_Qtr, mdl_Qtr27, Mdl_OtherTCS, Pan_Status, TDS_TCS_Challan As String
    Public rpt_27A As Report27A
    Public PrintReciept As Boolean
    Private dtTDSIssueDate16A As Date
    Private Empcount As Integer
    Public intLineNo, intPageNo As Integer
    Public strOrgnaisation As String = ""
    Public MinistryName As String = ""
    Public strResEmail As String = ""
    Public strDeductorEmail As String = ""
    Public strAinNo As String = ""
    Public MobileNo As String = ""
    Public Glb_ConType As String = ""
    Public Glb_Generating_OutputMsg As String = ""
    Public Computation_12BB As Boolean = False
    Public IsNewRegimeTaxpayable As Boolean = False
    Public ChallanNoCount As Integer = 0
    Private ones(99) As String

    Private AmtPaid, AmtDeducted As Double

    Private DrivePath As String
    Private PartyAddress, DedAddress As String
    Public FCsqlQuery As String
    Public FromDate, ToDate As Date

    Public bCustomNum As Boolean
    Public intStartsFrom As Integer
    Public strExtraInfo As String
    Public Form16FirstPage As Boolean

    Public bCustomPlace As Boolean
    Public strCertPlace As String
    Public bPrintDate As Boolean

    Public datefrom, dateto As Date
    Public PanLetterHeader As String
    Public PanLetterDate As String
    Public PartyReply As String
    Public strPartpage, EmpWithname As String


    Public ReportType As Boolean
    Private strSQL, strSQL1 As String
    Public dtUpto As Date
    Public Mon As Short
    Public PartyEmp As String
    Public CITJurisdiction, CITAddress, CITCity, CITPinCode As String
    Public dtSet As DataSet
    Public rfrncnm, rfrncdate, cmbverif As String
    Private DS As DataSet
    Public DS2 As New DataSet
    Public DS_Party As New DataSet
    Public Sql As String = ""
    Public Flag As Boolean = False
    Public Flag1 As Boolean = False
    Private dirpathfirstindex As String = ""
    Public SeprateFileMessage As Boolean = False
    Public seprateFile As Boolean = False
    Public filecountwithoutsplit As Integer = 0
    Public filecountaftersplit As Boolean = False
    Public sval As String
    Public mdl_Quarter As String
    Public DS_EmployeeCode As DataSet
    Public AyearFromDateFromChallan As Date
    Public AYearToDateFromChallan As Date
    Public partid, EmpSrno As String
    Public SecDescrp, EmpTaxSec As String
    Private ReportName As String
    Public strMonYear As String
    Public DateVerif As String
    Public RefNoVerif As String
    Private DSCha, dsMain1 As DataSet
    Dim Blank_Challan As String = ""

    Dim obj_CTRL_GetDataSet As CTRL_GetDataSet
    Private obj_CTRL_General As CTRL_General
    Public multi12BB As String

    ''' <summary>
    ''' SetCheck reads these checkbox templates, and AddPageBreak and RemovePageBreak read the
    ''' page-break template, so they must be loaded first. If one is Nothing, the insert fails
    ''' silently, but SetCheck still removes the placeholder node.
    ''' </summary>
    Private objCheck As RtfTree
    Private objUnCheck As RtfTree
    Private objPgBrk As RtfTree
    Private IntCalcArr() As MdlMain.InterestCalc
    Private DteOfDeduction, DteAmountPaid As String, AmountPaid As Integer
    Private rateAmount As String
    Private totalIntrest As Double
    Private monthDelay As Double
    ''' <summary>
    ''' Returns a two-item list: the lowercased bookmark name text found after colNd, then the first
    ''' Text sibling of colNd's parent (or Nothing).
    ''' </summary>
    Private Function GetBkmkName(colNd As RtfTreeNode) As ArrayList

        Dim strLst As New ArrayList
        Try

            Dim nd As RtfTreeNode = colNd
            Dim bkmkstr As String

            ' Skips nodes whose text is blank until a non-blank one follows. If the chain runs
            ' out, NextNode fails and the Catch fallback is returned instead.
            While (1 = 1)
                bkmkstr = nd.NextNode().Text.Trim().ToLower()
                If (bkmkstr <> "") Then
                    Exit While
                End If
                nd = nd.NextNode()
            End While
            strLst.Add(bkmkstr)

            Dim paragrp As RtfTreeNode
            paragrp = colNd.ParentNode.SelectSibling(RtfNodeType.Text)
            strLst.Add(paragrp)

            Return strLst

        Catch ex As Exception
            ' On failure the caller still gets two items, an empty name and Nothing, so it can
            ' index the list without checking its size.
            strLst.Add("")
            strLst.Add(Nothing)
            Return strLst
        End Try


    End Function
    ''' <summary>
    ''' Replaces the placeholder node with the group that holds the first "chk" or "unchk" keyword
    ''' in the matching template, inserting it at the placeholder's own index so document order is
    ''' kept.
    ''' </summary>
    Private Sub SetCheck(cnd As RtfTreeNode, Check As Boolean)
        If Check Then
            Try
                cnd.ParentNode.InsertChild(cnd.Index, objCheck.RootNode.SelectNodes("chk")(0).ParentNode.ParentNode)

            Catch ex As Exception

            End Try
            ' The removal sits in its own Try, so the placeholder is removed even when the
            ' template lookup or insert failed.
            Try
                cnd.ParentNode.RemoveChild(cnd)
            Catch ex As Exception

            End Try
        Else
            Try
                cnd.ParentNode.InsertChild(cnd.Index, objUnCheck.RootNode.SelectNodes("unchk")(0).ParentNode.ParentNode)

            Catch ex As Exception

            End Try
            Try
                cnd.ParentNode.RemoveChild(cnd)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Replaces a bookmark placeholder node with a plain text node carrying valu, at the same
    ''' position.
    ''' </summary>
    Private Sub SetbkmkValue(cnd As RtfTreeNode, valu As String)
        Try
            ' A blank or whitespace-only value becomes a single space, so a text node is still put
            ' in the slot. A Nothing value throws here, and the node is then only removed.
            If valu.Trim() = "" Then
                valu = " "
            End If

            cnd.ParentNode.InsertChild(cnd.Index, New RtfTreeNode(RtfNodeType.Text, valu, False, 0))

        Catch ex As Exception

        End Try
        ' Runs even if the insert failed, so the placeholder never stays in the output.
        Try
            cnd.ParentNode.RemoveChild(cnd)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Blanks the bookmark name text that follows a bkmkstart or bkmkend node, replacing it with a
    ''' single space so the name does not print.
    ''' </summary>
    Private Sub RemoveNilbkmk(ByVal cnd As RtfTreeNode)
        Try
            Dim nd As RtfTreeNode
            Dim ndnm As RtfTreeNode
            nd = cnd
            Dim str As String
            ' A parent group with no text has no name to blank, so it is left alone.
            If cnd.ParentNode.Text.Trim() = "" Then
                Exit Sub
            End If
            While 1 = 1
                str = nd.NextNode.Text.Trim.ToLower()
                If (str <> "") Then
                    Exit While
                End If
                nd = nd.NextNode()
            End While
            ' The loop stops at the node just before the first non-blank text, so this is the name
            ' node itself.
            ndnm = nd.NextNode()
            ndnm.ParentNode.InsertChild(ndnm.Index, New RtfTreeNode(RtfNodeType.Text, " ", False, 0))
            ndnm.ParentNode.RemoveChild(ndnm)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs the single-node overload on every bkmkstart, then every bkmkend, in the whole tree.
    ''' </summary>
    Private Sub RemoveNilbkmk(ByRef _Main As RtfTree)
        Try
            For Each bkmkstart As RtfTreeNode In _Main.RootNode.SelectNodes("bkmkstart")
                RemoveNilbkmk(bkmkstart)
            Next
            For Each bkmkstart As RtfTreeNode In _Main.RootNode.SelectNodes("bkmkend")
                RemoveNilbkmk(bkmkstart)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Duplicates the block of sibling groups from the "AddRow"+bkmk marker up to, but not
    ''' including, the "Insert"+bkmk marker, cnt times. The copies go between the block and the
    ''' Insert marker. A cnt of 0 adds nothing.
    ''' </summary>
    Private Sub AddRows(ByVal bkmk As String, obj As RtfTree, cnt As Integer)
        If cnt < 0 Then
            Exit Sub
        End If

        Try

            If obj.RootNode.SelectNodes("AddRow" & bkmk.ToString()).Count > 0 Then
                Dim strastidx As Integer
                Dim stpidx As Integer
                Dim ndstr As RtfTreeNode


                ' Both markers are located by their grandparent groups, which must share the
                ' parent ndstr for the index range to be valid. A missing Insert marker throws and
                ' is logged.
                strastidx = obj.RootNode.SelectNodes("AddRow" & bkmk.ToString())(0).ParentNode.ParentNode.Index
                stpidx = obj.RootNode.SelectNodes("Insert" & bkmk.ToString())(0).ParentNode.ParentNode.Index
                ndstr = obj.RootNode.SelectNodes("AddRow" & bkmk.ToString())(0).ParentNode.ParentNode.ParentNode

                ' Example: with the block at indices 2 to 4 and Insert at 5, each pass clones 2, 3
                ' and 4 into 5, 6 and 7. Earlier copies shift down and the original block never
                ' moves, so every pass copies the untouched template rows.
                For ii As Integer = 0 To cnt - 1
                    For iii As Integer = strastidx To stpidx - 1
                        Dim b As RtfTreeNode = ndstr.ChildNodes.Item(iii).CloneNode()
                        ndstr.ChildNodes.Insert(stpidx + iii - strastidx, b)
                    Next
                Next


            End If
        Catch ex As Exception
            MdlMain.CreateLog(Err.ToString(), "AddRows", "Error :" & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same cloning as AddRows, plus a percentage progress message after each copied block.
    ''' </summary>
    Private Sub AddRowsWithProgress(ByVal bkmk As String, obj As RtfTree, cnt As Integer, strProgressMsg As String)
        If cnt < 0 Then
            Exit Sub
        End If

        Try

            If obj.RootNode.SelectNodes("AddRow" & bkmk.ToString()).Count > 0 Then
                Dim strastidx As Integer
                Dim stpidx As Integer
                Dim ndstr As RtfTreeNode


                strastidx = obj.RootNode.SelectNodes("AddRow" & bkmk.ToString())(0).ParentNode.ParentNode.Index
                stpidx = obj.RootNode.SelectNodes("Insert" & bkmk.ToString())(0).ParentNode.ParentNode.Index
                ndstr = obj.RootNode.SelectNodes("AddRow" & bkmk.ToString())(0).ParentNode.ParentNode.ParentNode

                Dim cntR As Double = 0
                For ii As Integer = 0 To cnt - 1
                    For iii As Integer = strastidx To stpidx - 1
                        Dim b As RtfTreeNode = ndstr.ChildNodes.Item(iii).CloneNode()
                        ndstr.ChildNodes.Insert(stpidx + iii - strastidx, b)
                    Next
                    cntR = cntR + 1
                    ' Example: with cnt = 3, the message shows 33%, 67% and 100%. DoEvents lets
                    ' the window repaint during long copies.
                    MdlMain.StartWaiting(strProgressMsg & " " & CStr(Math.Round(cntR / cnt * 100)) & "%")
                    System.Windows.Forms.Application.DoEvents()
                Next


            End If
        Catch ex As Exception
            MdlMain.CreateLog(Err.ToString(), "AddRows", "Err.ToString()or :" & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the group holding the second-to-last "Endd" marker in ParentTree with the
    ''' template's page-break group.
    ''' </summary>
    Private Sub AddPageBreak(ByRef ParentTree As RtfTree)
        Try
            For Each ndPgBrk As RtfTreeNode In objPgBrk.RootNode.SelectNodes("PgBreak")(0).ParentNode.ParentNode.SelectNodes(RtfNodeType.Text)

                ' Every text node in the page-break template, except the "PgBreak" marker itself
                ' (compared case-insensitively), is replaced by a space, so only the break is
                ' carried over.
                If ndPgBrk.Text.ToLower.Trim <> "PgBreak".ToLower Then
                    ndPgBrk.ParentNode.InsertChild(ndPgBrk.Index, New RtfTreeNode(RtfNodeType.Text, " ", False, 0))

                    ndPgBrk.ParentNode.RemoveChild(ndPgBrk)
                End If
            Next

            Dim strPgBrk As RtfNodeCollection = ParentTree.RootNode.SelectNodes("Endd")
            If strPgBrk.Count > 0 Then


                Dim ind As Integer
                ' Uses the second-to-last marker. With only one "Endd", the index becomes -1, the
                ' call throws, and the tree is left unchanged.
                ind = strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.Index

                strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.ParentNode.InsertChild(ind,
                            objPgBrk.RootNode.SelectNodes("PgBreak")(0).ParentNode.ParentNode())


                strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.ParentNode.RemoveChild(
                    strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode()
                            )




            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Performs the same template cleanup as AddPageBreak, then removes the group holding the
    ''' second-to-last "Endd" marker without inserting anything.
    ''' </summary>
    Private Sub RemovePageBreak(ByRef ParentTree As RtfTree)
        Try
            For Each ndPgBrk As RtfTreeNode In objPgBrk.RootNode.SelectNodes("PgBreak")(0).ParentNode.ParentNode.SelectNodes(RtfNodeType.Text)

                If ndPgBrk.Text.ToLower.Trim <> "PgBreak".ToLower Then
                    ndPgBrk.ParentNode.InsertChild(ndPgBrk.Index, New RtfTreeNode(RtfNodeType.Text, " ", False, 0))

                    ndPgBrk.ParentNode.RemoveChild(ndPgBrk)
                End If
            Next

            Dim strPgBrk As RtfNodeCollection = ParentTree.RootNode.SelectNodes("Endd")
            If strPgBrk.Count > 0 Then


                Dim ind As Integer
                ind = strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.Index

                strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.ParentNode.RemoveChild(
                    strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode()
                            )
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Splices a clone of ChildTree's first root child into ParentTree in place of the group
    ''' holding the second-to-last "Endd" marker. If the inserted content carries its own "Endd"
    ''' markers, a later merge targets those.
    ''' </summary>
    Private Sub MergeSchedule(ByRef ParentTree As RtfTree, ChildTree As RtfTree)
        Try
            ' Because ParentTree is ByRef, the first call makes the caller's variable point to
            ' ChildTree itself, so later merges edit that same tree.
            If ParentTree Is Nothing Then
                ParentTree = ChildTree
            Else

                Dim strPgBrk As RtfNodeCollection = ParentTree.RootNode.SelectNodes("Endd")
                If strPgBrk.Count > 0 Then


                    Dim ind As Integer
                    ind = strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.Index

                    strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.ParentNode.InsertChild(ind,
                                ChildTree.RootNode.ChildNodes.Item(0).CloneNode())


                    strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode.ParentNode.RemoveChild(
                        strPgBrk((strPgBrk.Count - 2)).ParentNode.ParentNode()
                                )

                End If
            End If
        Catch ex As Exception
            MdlMain.CreateLog(Err.ToString(), "MergeSchedule", "Error :" & ex.Message.ToString)


        End Try
    End Sub
    ''' <summary>
    ''' Adds a clone of ChildTree's first root child as the last child of ParentTree's first root
    ''' child, at the end of the document rather than at a marker. A Nothing ParentTree takes
    ''' ChildTree by reference, as in MergeSchedule.
    ''' </summary>
    Private Sub AppendSchedule(ByRef ParentTree As RtfTree, ChildTree As RtfTree)
        Try
            If ParentTree Is Nothing Then
                ParentTree = ChildTree
            Else
                ParentTree.RootNode.ChildNodes.Item(0).ChildNodes.Add(
                            ChildTree.RootNode.ChildNodes.Item(0).CloneNode())


            End If
        Catch ex As Exception
            MdlMain.CreateLog(Err.ToString(), "AppendSchedule", "Error :" & ex.Message.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Joins each character with " | ", so "ABC" gives "A | B | C". An empty string returns "".
    ''' </summary>
    Private Function AddSpaces(valu As String)
        Dim str = ""
        Dim intcntr = 0
        For Each ab As Char In valu
            If (intcntr = 0) Then
                str = ab.ToString()
            Else
                str = str & " | " & ab.ToString
            End If
            intcntr = intcntr + 1
        Next
        Return str

    End Function
    ''' <summary>
    ''' Builds a lowercase Roman numeral, with units, tens and hundreds taken from the letter pairs
    ''' (i,v,x), (x,l,c) and (c,d,m). Example: 1994 gives "iv", then "xc", then "cm", leaving 1 for
    ''' a single leading "m", so the result is "mcmxciv". Zero returns "0", and negatives get a "-"
    ''' prefix on the absolute value.
    ''' </summary>
    Private Function FormatRoman(ByVal n As Integer) As String
        If n = 0 Then
            FormatRoman = "0"
        Else

            ' Validate and update parameters. '
            Dim sDigits As String, sNum As String
            Dim lDig As Integer
            Dim lNum As Integer = Math.Abs(n)

            ' Roman number digits data. '
            sDigits = "ivxlcdm"

            ' Make room for digits. '
            sNum = ""

            ' Loop through each digit, starting from the right. '
            For lDig = 1 To 5 Step 2

                ' Extract digit. '
                Dim ab = lNum Mod 10
                lNum = lNum \ 10

                ' Format digit. '
                Select Case ab
                    ' PadLeft to ab plus the current length prepends ab copies of the one-letter
                    ' digit. Cases 5 to 8 put the five-letter in front of ab-5 of them.
                    Case 0 To 3
                        sNum = sNum.PadLeft(ab + Len(sNum), Mid(sDigits, lDig, 1))
                    Case 4
                        sNum = Mid(sDigits, lDig, 2) & sNum
                    Case 5 To 8
                        sNum = Mid(sDigits, lDig + 1, 1) & sNum.PadLeft(ab - 5 + Len(sNum), Mid(sDigits, lDig, 1))
                    Case 9
                        sNum = Mid(sDigits, lDig, 1) & Mid(sDigits, lDig + 2, 1) & sNum
                End Select
            Next

            ' Add Thousands. '
            sNum = sNum.PadLeft(lNum + Len(sNum), "m"c)

            ' Format numbers. '
            If n < 0 Then sNum = "-" & sNum
            ' Any thousands left over become that many "m" letters, so 5000 gives "mmmmm".
            FormatRoman = sNum
        End If
    End Function
    ''' <summary>
    ''' Left-pads str with 19 - 2×length spaces, then prefixes "-" if it is not blank. Example:
    ''' "ABC" gets 14 spaces and then a dash. Strings of 10 or more characters get no padding. An
    ''' empty string returns 19 spaces with no dash.
    ''' </summary>
    Private Function ValWithSpace(ByVal str As String) As String
        Dim strlen As Integer = str.Length
        For l As Integer = 0 To 17 - (strlen + strlen - 1)
            str = " " & str
        Next
        If str.Trim() <> "" Then
            str = "-" & str
        End If
        Return str
    End Function


    ''' <summary>
    ''' Stores the chosen quarter in qurt, which Show passes to each report builder, so it should
    ''' run before Show.
    ''' </summary>
    Public Sub start(Optional ByVal Quarter As String = "")
        qurt = Quarter

    End Sub
    ''' <summary>
    ''' Chooses the report builder by comparing the module-level Report name case-insensitively. A
    ''' name that matches none of the four does nothing.
    ''' </summary>
    Public Sub Show()
        Try


            If UCase(Report) = UCase("Report24New") Then
                DS = New DataSet
                obj_CTRL_GetDataSet = New CTRL_GetDataSet

                Report_24New_RTF(Report, Receipt_No, isrevised, qurt)

            ElseIf UCase(Report) = UCase("Report26New") Then
                ' More than 6000 deductee rows switches to the split builder for the same report.
                If MdlMain.DT_DeducteeDetails.Rows.Count > 6000 Then
                    Report_26_RTF_New_Heavy_Split(Report, Receipt_No, isrevised, qurt)
                Else
                    Report_26_RTF_New(Report, Receipt_No, isrevised, qurt)
                End If

            ElseIf UCase(Report) = UCase("Report27New") Then
                Report_27New_RTF(Report, Receipt_No, isrevised, qurt)
            ElseIf UCase(Report) = UCase("ReportTCS") Then
                Report_28_RTF(Report, Receipt_No, isrevised, qurt)

            End If


        Catch ex As Exception
            ' The waiting indicator is cleared before the error text is shown, so it does not stay
            ' on screen after a failure.
            MdlMain.FinishWaiting()
            MessageBox.Show(ex.Message.ToString)
        End Try

    End Sub

End Module
