' Shows a company picker that fills a list view either from a web service (when webapp.ini sits
' next to the executable) or from the local mstCompany table, then opens the chosen company's
' details in Frm_ExcelUtility. Load picks the database name from the multiuser check, reads the
' data path from a file at the system drive root, and then calls sfilllist. A company can be
' opened in four ways: the checked row via the select button, a double-click, Enter on the focused
' row, or Enter in the PAN/TAN boxes. The last uses the CompanyID and CompanyDisplayname that
' findPanTan remembers. A separate button builds the deductor from an income tax portal login
' instead, using the TAN set through SetOption.
Imports nrtftree_library
Imports unvell.ReoGrid
Imports unvell.ReoGrid.DataFormat
Imports System.IO
Imports Controllar
Imports System.Data.OleDb
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Commands
Imports DevExpress.Utils.Menu
Imports System.Xml

Public Class Frm_LoginCombo
    Dim strSql As String = ""

    ''' <summary>
    ''' Read only by the fCheckActFor functions; sfilllist and OpenClick declare their own local DS,
    ''' which shadows this field.
    ''' </summary>
    Dim DS As DataSet
    ''' <summary>
    ''' Set in Load from the first line of TdsPath.txt or TdsPath.ini and passed to every GetDataSet
    ''' call; it stays Nothing if neither file exists.
    ''' </summary>
    Dim TdsFilePath As String

    ''' <summary>
    ''' Both fields are written by findPanTan for the last row that matched and are read when Enter
    ''' is pressed in txtPAN or txtTAN. They are not cleared when nothing matches, so Enter then
    ''' opens the previous match.
    ''' </summary>
    Dim CompanyDisplayname As String
    Dim CompanyID As String

    Dim StartYr = String.Empty
    Dim EndYr = String.Empty
    Dim StartDt = String.Empty
    Dim EndDt = String.Empty
    Dim TdscompID As Double
    Dim displayname As String = ""
    Dim CompID As Integer
    Dim AskForImport As Boolean
    Public sheetDeductor1 As Worksheet
    Dim ExistID As Boolean
    Dim p As Integer
    ''' <summary>
    ''' Must be set through SetOption before BtnImportfromITPortal is clicked, because that handler
    ''' trims it with no Nothing check.
    ''' </summary>
    Dim TAN As String
    ''' <summary>
    ''' Tell findPanTan whether to search the PAN column (3) or the TAN column (4); the PAN and TAN
    ''' handlers set exactly one of them.
    ''' </summary>
    Dim isPan As Boolean = False
    Dim isTan As Boolean = False

    ''' <summary>
    ''' Overwritten each time webapp.ini is read, in sfilllist and in OpenClick, so they always hold
    ''' the values from the latest read.
    ''' </summary>
    Dim str_Url As String = ""
    Dim username As String = ""
    Dim password As String = ""

    ''' <summary>
    ''' Any exception from applying the theme is swallowed, leaving the form with its default look.
    ''' </summary>
    Sub SendOption()
        Try
            WebControlCS.Theme.ApplyTheme(Me, MyTheme)
        Catch ex As Exception

        End Try
    End Sub

    Sub SetOption(ByVal sTAN As String)
        TAN = sTAN
    End Sub

    Friend Sub start(MN As String)

    End Sub

    ''' <summary>
    ''' Load sets KeyPreview, so Escape closes the form even while a child control has focus.
    ''' </summary>
    Private Sub Frm_LoginCombo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' The order matters: Glb_TDSType chooses DatabaseComp_Main and TdsFilePath is read before
    ''' sfilllist, because every query in the fill needs both. MULTIUSER uses the bare name and the
    ''' single-user case uses the .mdb file name.
    ''' </summary>
    Private Sub Frm_Login_Combo(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True

        Glb_TDSType = MultiuserRegCheck(SearchOSDrivePath())
        If Glb_TDSType = "MULTIUSER" Then
            DatabaseComp_Main = "TDSMain"
        Else
            DatabaseComp_Main = "TDSMain.mdb"
        End If
        ' Takes the root of the system directory and keeps three characters, e.g. "C:\", so the
        ' file name can be appended directly.
        Dim DefaultDrive As String = Strings.Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3)
        ' The .txt file wins over the .ini file when both exist, and only its first line is used
        ' as the path.
        If File.Exists(DefaultDrive + "TdsPath.txt") Then
            SR = New StreamReader(DefaultDrive + "TdsPath.txt")
            TdsFilePath = SR.ReadLine
            SR.Close()
            SR.Dispose()
        ElseIf File.Exists(DefaultDrive + "TdsPath.ini") Then
            SR = New StreamReader(DefaultDrive + "TdsPath.ini")
            TdsFilePath = SR.ReadLine
            SR.Close()
            SR.Dispose()
        End If

        sfilllist()

      End Sub

    ''' <summary>
    ''' Lets BackgroundWorker1 marshal FillData onto the UI thread, because sfilllist touches the
    ''' list view.
    ''' </summary>
    Private Delegate Sub dFillData()
    Private Sub FillData()
        sfilllist()
    End Sub

    ''' <summary>
    ''' Returns the inner XML of the first MYSQL element in Config\MySqlPathDrive.xml under the
    ''' application folder. On any error it shows the message and falls through, so the result is
    ''' Nothing.
    ''' </summary>
    Public Function Getcombodrivename() As String
        On Error GoTo L0
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(My.Application.Info.DirectoryPath & "\Config\MySqlPathDrive.xml")

        Return doc.GetElementsByTagName("MYSQL")(0).InnerXml.ToString
L0:
        MsgBox(Err.Description)
    End Function

    ''' <summary>
    ''' Returns True only when GetDataSet yields a bankdata table with rows for the marker bank name
    ''' and ExecuteNonQuery then reports success for the same statement. Any runtime error jumps to
    ''' L0 and returns False.
    ''' </summary>
    Private Function fCheckActFor1819() As Boolean
        On Error GoTo L0

        Dim cnt As Integer
        Dim isActive As Boolean = False

        strSql = "select count(*) from bankdata where bankname= 'ServerActive2425'"

        DS = GetDataSet(strSql, DatabaseComp_Main, TdsFilePath)

        cnt = DS.Tables("bankdata").Rows.Count
        ' Runs the same select again through ExecuteNonQuery; the shared issuceed flag decides
        ' whether the row count is trusted.
        issuceed = ExecuteNonQuery(strSql, DatabaseComp_Main, TdsFilePath)
        If issuceed = True Then
            If cnt > 0 Then
                isActive = True
            End If
        End If

        Return isActive
L0:
        Return isActive
    End Function

    ''' <summary>
    ''' Same check as fCheckActFor1819, using a different bankname marker.
    ''' </summary>
    Private Function fCheckActFor1718() As Boolean
        On Error GoTo L0

        Dim cnt As Integer
        Dim isActive As Boolean = False

        strSql = "select count(*) from bankdata where bankname= 'ServerActive1718'"

        DS = GetDataSet(strSql, DatabaseComp_Main, TdsFilePath)

        cnt = DS.Tables("bankdata").Rows.Count
        issuceed = ExecuteNonQuery(strSql, DatabaseComp_Main, TdsFilePath)
        If issuceed = True Then
            If cnt > 0 Then
                isActive = True
            End If
        End If

        Return isActive
L0:
        Return isActive
    End Function

    ''' <summary>
    ''' Same check as fCheckActFor1819, using a different bankname marker.
    ''' </summary>
    Private Function fCheckActFor1617() As Boolean
        On Error GoTo L0

        Dim cnt As Integer
        Dim isActive As Boolean = False

        strSql = "select count(*) from bankdata where bankname= 'ServerActive1617'"

        DS = GetDataSet(strSql, DatabaseComp_Main, TdsFilePath)

        cnt = DS.Tables("bankdata").Rows.Count
        issuceed = ExecuteNonQuery(strSql, DatabaseComp_Main, TdsFilePath)
        If issuceed = True Then
            If cnt > 0 Then
                isActive = True
            End If
        End If

        Return isActive
L0:
        Return isActive
    End Function

    ''' <summary>
    ''' Same check as fCheckActFor1819, using a different bankname marker.
    ''' </summary>
    Private Function fCheckActFor1516() As Boolean
        On Error GoTo L0

        Dim cnt As Integer
        Dim isActive As Boolean = False

        strSql = "select count(*) from bankdata where bankname= 'ServerActive1516'"

        DS = GetDataSet(strSql, DatabaseComp_Main, TdsFilePath)

        cnt = DS.Tables("bankdata").Rows.Count
        issuceed = ExecuteNonQuery(strSql, DatabaseComp_Main, TdsFilePath)
        If issuceed = True Then
            If cnt > 0 Then
                isActive = True
            End If
        End If

        Return isActive
L0:
        Return isActive
    End Function

    ''' <summary>
    ''' Builds the list in two passes: first the distinct display names, then one detail lookup per
    ''' name to fill the row. Errors outside the row loop are swallowed without a message, and the
    ''' list then keeps whatever it held before.
    ''' </summary>
    Private Sub sfilllist()
        Dim DS As New DataSet
        Dim Dsreport As New DataSet

        Dim i As Integer
        Dim cnt As Object
        Dim delcomp As Integer = 0
        Dim strsqlDS As String = ""
        Try
            Dim DisplayName As String
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                Dim lines() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                If lines.Length >= 3 Then ' Ensure there are at least 3 lines in the file
                    ' When webencrypt.ini exists, the three lines are used as plain text;
                    ' otherwise each line is decrypted first.
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = lines(0)
                        username = lines(1)
                        password = lines(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(lines(0))
                        username = EncryptionHelper.Decrypt(lines(1))
                        password = EncryptionHelper.Decrypt(lines(2))
                    End If
                    CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")
                    ' .Result blocks the UI thread until the web call finishes, and a failure ends
                    ' up in the outer Catch, which does nothing.
                    Dim dt As DataTable = GetCompanyList(str_Url, username, password).Result
                    DS.Tables.Add(dt)
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Return
                End If
            Else
                ' The multiuser form excludes only IsCompDel = 1. The Access form maps a null
                ' IsCompDel to 0, so companies with no flag are still listed.
                Glb_TDSType = MultiuserRegCheck(SearchOSDrivePath())
                If Glb_TDSType = "MULTIUSER" Then
                    strsqlDS = "Select Distinct DisplayName from mstCompany where IsCompDel<>1  order by DisplayName  "
                Else
                    strsqlDS = "Select Distinct DisplayName from mstCompany where iif(isnull(IsCompDel),0,IsCompDel)<>1  order by DisplayName"
                End If

                DS = GetDataSet(strsqlDS, DatabaseComp_Main, TdsFilePath)
            End If
            StartWaiting("")

            If DS.Tables.Count > 0 Then
                If DS.Tables(0).Rows.Count > 0 Then
                    ' The list is cleared only when the source returned rows, so an empty result
                    ' leaves the previous items in place.
                    LV_LoginDetail.Items.Clear()

                    Try
                        ' The web branch re-reads webapp.ini for every name and calls
                        ' GetCompanyData. The local branch runs one mstCompany query per name.
                        For i = 0 To DS.Tables(0).Rows.Count - 1

                            DisplayName = DS.Tables(0).Rows(i)("DisplayName").ToString()
                            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                                Dim lines() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                                If lines.Length >= 3 Then ' Ensure there are at least 3 lines in the file
                                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                        str_Url = lines(0)
                                        username = lines(1)
                                        password = lines(2)
                                    Else
                                        str_Url = EncryptionHelper.Decrypt(lines(0))
                                        username = EncryptionHelper.Decrypt(lines(1))
                                        password = EncryptionHelper.Decrypt(lines(2))
                                    End If
                                Else
                                    MessageBox.Show("webapp.ini does not have enough values.")
                                    Return
                                End If
                                Dim dt As DataTable = GetCompanyData(str_Url, username, password, DisplayName).Result
                                Dsreport = New DataSet()
                                Dsreport.Tables.Add(dt)
                            Else
                                If Glb_TDSType = "MULTIUSER" Then
                                    ' Doubling single quotes keeps a display name that contains an
                                    ' apostrophe inside the SQL string literal.
                                    strSql = "Select OrgName,OrgCode,OrgType,Block1,Build2,PostOffice3,SubDivi4,Town,State,Pincode,TANNo,PANNo,State from mstCompany where DisplayName='" & Replace(DS.Tables(0).Rows(i)("DisplayName").ToString(), "'", "''") & "' and IsCompDel<>1 order by DisplayName  "
                                Else
                                    strSql = "Select OrgName,OrgCode,OrgType,Block1,Build2,PostOffice3,SubDivi4,Town,State,Pincode,TANNo,PANNo,State from mstCompany where DisplayName='" & Replace(DS.Tables(0).Rows(i)("DisplayName").ToString(), "'", "''") & "' and iif(isnull(IsCompDel),0,IsCompDel)<>1 order by DisplayName  "
                                End If

                                Dsreport = GetDataSet(strSql, DatabaseComp_Main, TdsFilePath)
                            End If

                            ' Only the first detail row is used. A name with no details shows a
                            ' message box and the loop moves on to the next name.
                            If Dsreport.Tables(0).Rows.Count > 0 Then
                                Dim MyItem As ListViewItem
                                ' Column layout that other handlers index by position: 0 OrgCode,
                                ' 1 DisplayName, 2 address, 3 PAN, 4 TAN, 5 OrgType.
                                MyItem = LV_LoginDetail.Items.Add(Dsreport.Tables(0).Rows(0).Item("OrgCode"))
                                MyItem.SubItems.Add(DS.Tables(0).Rows(i)("DisplayName").ToString())
                                ' The address parts are joined with single spaces, so an empty
                                ' part leaves a double space.
                                MyItem.SubItems.Add(Dsreport.Tables(0).Rows(0).Item("Block1").ToString() & " " & Dsreport.Tables(0).Rows(0).Item("build2").ToString() & " " & Dsreport.Tables(0).Rows(0).Item("postOffice3").ToString() & " " & Dsreport.Tables(0).Rows(0).Item("subdivi4").ToString() & " " & Dsreport.Tables(0).Rows(0).Item("Town").ToString() & " " & Dsreport.Tables(0).Rows(0).Item("pincode").ToString())
                                MyItem.SubItems.Add(Dsreport.Tables(0).Rows(0).Item("PANNo").ToString())
                                MyItem.SubItems.Add(Dsreport.Tables(0).Rows(0).Item("TANNo").ToString())
                                MyItem.SubItems.Add(Dsreport.Tables(0).Rows(0).Item("OrgType").ToString())
                            Else
                                MessageBox.Show("Company Not Exist")
                            End If
                        Next
                        FinishWaiting()
                    Catch ex As Exception
                        FinishWaiting()
                    End Try
                End If
            End If
            FinishWaiting()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' End stops the whole application, not just this form.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
        Me.Dispose()
        End
    End Sub
    ''' <summary>
    ''' The web branch takes table 0 (company details) and table 1 (state codes) from GetAllData
    ''' into DS and the shared DS_statecode. The local branch looks the company up by OrgCode equal
    ''' to CompId's text form. Either way DS goes to a new Frm_ExcelUtility through SetOption, and
    ''' this form closes.
    ''' </summary>
    Public Sub OpenClick(ByVal CompId As Double, ByVal displayname As String)
        Try 
            Dim DS As DataSet = New DataSet()
            ' Clears the label on the default Frm_ExcelUtility instance before any data is loaded.
            Frm_ExcelUtility.lblAssessName.Text = ""
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                Dim lines() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                If lines.Length >= 3 Then ' Ensure there are at least 3 lines in the file
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = lines(0)
                        username = lines(1)
                        password = lines(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(lines(0))
                        username = EncryptionHelper.Decrypt(lines(1))
                        password = EncryptionHelper.Decrypt(lines(2))
                    End If
                    ' DS_statecode is replaced only on the web branch; the local branch leaves its
                    ' previous contents untouched.
                    DS_statecode = New DataSet()
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Return
                End If
                Dim dataSet As DataSet = GetAllData(str_Url, username, password, CompId.ToString()).Result

                Dim dt As DataTable = dataSet.Tables(0)
                Dim dtStateCodes As DataTable = dataSet.Tables(1)

                ' Copies are added because a DataTable can belong to only one DataSet at a time.
                DS.Tables.Add(dt.Copy)
                DS_statecode.Tables.Add(dtStateCodes.Copy)
            Else
                Dim str As String = "Select * from mstCompany where ID = " & CompId

                ' The LEFT JOIN keeps companies that have no MstCompanyExt row; their extension
                ' columns come back null.
                DS = GetDataSet("select A.OrgCode AS OrgCode,A.DisplayName AS DisplayName," & _
                                "A.Block1 AS Block1,A.Build2 AS Build2,A.PostOffice3 AS PostOffice3 ," & _
                                "A.SubDivi4 AS SubDivi4,A.Town AS Town ,A.State AS State,A.Pincode AS Pincode," & _
                                "A.Email AS Email,A.OrgType AS OrgType,A.PANNo AS PANNo,A.TANNo AS TANNo," & _
                                "A.RespName AS RespName,A.RespDesignation AS RespDesignation,A.RespAddress1 AS RespAddress1 ," & _
                                "A.RespAddress2 AS RespAddress2,A.RespAddress3 AS RespAddress3,A.RespAddress4 AS RespAddress4," & _
                                "A.RespAddress5 AS RespAddress5,A.RespState AS RespState," & _
                                "A.RespPincode AS RespPincode,A.TelePhone AS TelePhone,A.RespTelePhone AS RespTelePhone," & _
                                "A.ResPan AS ResPan,A.BsrDvision AS BsrDvision," & _
                                " B.MinistryCode AS MinistryCode,B.PAOCode AS PAOCode ,B.DDOCode AS DDOCode," & _
                                "B.PAORegiNo AS PAORegiNo,B.DDORegiNo AS DDORegiNo,B.Other1 AS Other1,B.Other2 AS Other2 ," & _
                             "B.Other3 AS Other3,B.STD AS STD,B.RespSTD AS RespSTD,B.Ainno AS Ainno FROM mstCompany A LEFT JOIN MstCompanyExt B on A.OrgCode = B.OrgCode Where A.OrgCode = '" & CompId.ToString() & "'", DatabaseComp_Main, TdsFilePath)

            End If

            ' The new form is stored in the shared Obj_Frm_ExcelUtility before this form closes;
            ' any failure is only logged.
            Obj_Frm_ExcelUtility = New Frm_ExcelUtility
            Obj_Frm_ExcelUtility.SetOption(DS)
            Me.Close()

        Catch ex As Exception
            CreateLog(ex, Me.Name, "OpenClick")
        End Try
    End Sub

    ''' <summary>
    ''' The first checked row wins. If no row is checked, OpenClick receives 0 and Nothing.
    ''' </summary>
    Private Sub btnSelectCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectCompany.Click
        Dim i As Integer
        Dim CompId As Double
        Dim Displayname As String
        For i = 0 To LV_LoginDetail.Items.Count - 1

            If LV_LoginDetail.Items(i).Checked = True Then
                ' Val reads the leading number, e.g. "12A" gives 12 and "" gives 0.
                CompId = Val(LV_LoginDetail.Items(i).SubItems(0).Text)
                Displayname = LV_LoginDetail.Items(i).SubItems(1).Text
                Exit For
            End If
        Next
        OpenClick(CompId, Displayname)
    End Sub

    Private Sub LV_LoginDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV_LoginDetail.Click
        ' Setting txtPAN and then txtTAN fires both TextChanged handlers, so findPanTan runs twice
        ' and ends in TAN mode.
        txtFindComapny.Text = LV_LoginDetail.FocusedItem.SubItems(1).Text
        txtPAN.Text = LV_LoginDetail.FocusedItem.SubItems(3).Text
        txtTAN.Text = LV_LoginDetail.FocusedItem.SubItems(4).Text
    End Sub
    ''' <summary>
    ''' Highlights names that start with the typed text, ignoring case. Nothing is ever selected, so
    ''' highlighting is the only feedback.
    ''' </summary>
    Private Sub txtFindComapny_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFindComapny.TextChanged
        Dim ctr As Integer
        Dim Find As String
        Dim nLen As Integer
        Dim objit As ListViewItem
        Find = txtFindComapny.Text.Trim
        nLen = Find.Length
        For ctr = 0 To LV_LoginDetail.Items.Count - 1
            objit = LV_LoginDetail.Items(ctr)
            Try
                ' With "ab" typed, Left("Abc Ltd", 2) is "Ab", which upper-cases to "AB" and
                ' matches. With an empty box every row matches, and the inner branch resets its
                ' style.
                If UCase(Strings.Left(Trim(LV_LoginDetail.Items(ctr).SubItems(1).Text), Len(Trim(Find)))) = UCase(Find) Then
                    If Find <> "" Then
                        LV_LoginDetail.Items(ctr).Selected = False
                        LV_LoginDetail.Items(ctr).EnsureVisible()
                        LV_LoginDetail.Items(ctr).ForeColor = Color.Blue
                        LV_LoginDetail.Items(ctr).Font = New Font(LV_LoginDetail.Font, FontStyle.Bold)
                    Else
                        LV_LoginDetail.Items(ctr).Selected = False
                        LV_LoginDetail.Items(ctr).Font = New Font(LV_LoginDetail.Font, FontStyle.Regular)
                        LV_LoginDetail.Items(ctr).ForeColor = Color.Black
                    End If
                Else
                    LV_LoginDetail.Items(ctr).Selected = False
                    LV_LoginDetail.Items(ctr).Font = New Font(LV_LoginDetail.Font, FontStyle.Regular)
                    LV_LoginDetail.Items(ctr).ForeColor = Color.Black
                End If
            Catch ex As Exception
                LV_LoginDetail.Items(ctr).Selected = False
                CreateLog(ex, Me.Name, "txtFindComapny_TextChanged")
            End Try
        Next
    End Sub

    Private Sub LV_LoginDetail_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV_LoginDetail.ColumnClick

    End Sub

    ''' <summary>
    ''' Stores the sender and event arguments in shared fields. The OrgCode text is converted to
    ''' Double when passed to OpenClick.
    ''' </summary>
    Private Sub LV_LoginDetail_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV_LoginDetail.DoubleClick
        obj_Sender = sender
        obj_Eventarg = e

        OpenClick(LV_LoginDetail.FocusedItem.SubItems(0).Text, LV_LoginDetail.FocusedItem.SubItems(1).Text)
    End Sub

    Private Sub LV_LoginDetail_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LV_LoginDetail.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenClick(LV_LoginDetail.FocusedItem.SubItems(0).Text, LV_LoginDetail.FocusedItem.SubItems(1).Text)
        End If
    End Sub

    ''' <summary>
    ''' DoWork runs on a worker thread, so Invoke normally runs FillData on the UI thread and blocks
    ''' the worker until the fill ends. BeginInvoke only queues the call.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        If InvokeRequired Then
            Invoke(New dFillData(AddressOf FillData))
        Else
            BeginInvoke(New dFillData(AddressOf FillData))
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if wired up elsewhere; it switches findPanTan to PAN
    ''' mode.
    ''' </summary>
    Private Sub btn_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        isPan = True
        isTan = False
        findPanTan()
    End Sub

    Private Sub txtPAN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPAN.TextChanged

        isPan = True
        isTan = False
        findPanTan()
    End Sub

    ''' <summary>
    ''' Uses the same prefix match as the name search on column 3 or 4. Each match overwrites
    ''' CompanyID and CompanyDisplayname, so the last match wins. With neither flag set, indexField
    ''' is 0 and Find is empty, so every row is just reset.
    ''' </summary>
    Public Sub findPanTan()
        Dim ctr As Integer
        Dim Find As String = ""
        Dim nLen As Integer
        Dim objit As ListViewItem
        Dim indexField As Integer = 0
        If isPan Then
            Find = txtPAN.Text.Trim
            indexField = 3
        ElseIf isTan Then
            Find = txtTAN.Text.Trim
            indexField = 4
        End If

        nLen = Find.Length
        For ctr = 0 To LV_LoginDetail.Items.Count - 1
            objit = LV_LoginDetail.Items(ctr)
            Try
                If UCase(Strings.Left(Trim(LV_LoginDetail.Items(ctr).SubItems(indexField).Text), Len(Trim(Find)))) = UCase(Find) Then
                    If Find <> "" Then
                        objit.Selected = False
                        objit.EnsureVisible()
                        objit.ForeColor = Color.Blue
                        objit.Font = New Font(LV_LoginDetail.Font, FontStyle.Bold)
                        CompanyDisplayname = ""
                        CompanyID = ""
                        CompanyDisplayname = LV_LoginDetail.Items(ctr).SubItems(1).Text
                        CompanyID = LV_LoginDetail.Items(ctr).SubItems(0).Text
                    Else
                        objit.Selected = False
                        objit.Font = New Font(LV_LoginDetail.Font, FontStyle.Regular)
                        objit.ForeColor = Color.Black
                    End If
                Else
                    objit.Selected = False
                    objit.Font = New Font(LV_LoginDetail.Font, FontStyle.Regular)
                    objit.ForeColor = Color.Black
                End If
            Catch ex As Exception
                LV_LoginDetail.Items(ctr).Selected = False
                CreateLog(ex, Me.Name, "findPanTan")
            End Try
        Next
    End Sub

    Private Sub txtTAN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTAN.TextChanged
        isPan = False
        isTan = True
        findPanTan()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if wired up elsewhere; it switches findPanTan to TAN
    ''' mode.
    ''' </summary>
    Private Sub btnTanSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        isPan = False
        isTan = True
        findPanTan()
    End Sub

    ''' <summary>
    ''' Opens the company remembered by the last findPanTan match. If there was none, Val("") passes
    ''' 0.
    ''' </summary>
    Private Sub txtPAN_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPAN.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenClick(Val(CompanyID), CompanyDisplayname)
        End If
    End Sub

    Private Sub txtTAN_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTAN.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenClick(Val(CompanyID), CompanyDisplayname)
        End If
    End Sub

    ''' <summary>
    ''' Checks the TAN field first, then asks for portal credentials in frm_ITLoginDetail, with the
    ''' user id prefilled from cell (0,1) of the shared sheetDeductor worksheet. The user id must
    ''' also be 10 characters.
    ''' </summary>
    Private Sub BtnImportfromITPortal_Click(sender As System.Object, e As System.EventArgs) Handles BtnImportfromITPortal.Click

        If TAN.Trim.Length <> 10 Then
            MessageBox.Show("Please enter Valid TAN.", "Web-e-TDS")
            Exit Sub
        End If
        objPostActivity_IncomTax = New WebtelPostActivity.PostActivity("WebTelUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")

        Dim strMsg As String = ""
        Dim DtData As New DataTable

        Dim UserName As String = ""
        Dim Password As String = ""
        Dim frmTanSearch As New frm_ITLoginDetail
        frmTanSearch.txtUserid.Text = sheetDeductor.Cells(0, 1).DisplayText
        If frmTanSearch.ShowDialog = DialogResult.OK Then
            UserName = frmTanSearch.txtUserid.Text
            Password = frmTanSearch.txtpass.Text
            If UserName.Trim.Length <> 10 Then
                MessageBox.Show("Please enter Valid TAN.", "Web-e-TDS")
                Exit Sub
            End If
            Dim obj As Object()
            ' The argument order is user, password, result table, message; after the call the code
            ' reads the table from element 2 and the message from element 3.
            obj = New Object() {UserName, Password, DtData, strMsg}
            If objPostActivity_IncomTax.CallMethod("GetUserDetails", obj) Then
                If obj.Length > 0 Then
                    DtData = obj(2)
                End If
                ' A successful call with zero rows does nothing, and the form stays open.
                If DtData.Rows.Count > 0 Then
                    Obj_Frm_ExcelUtility = New Frm_ExcelUtility
                    Obj_Frm_ExcelUtility.FillDeductor(DtData, Password)
                    Me.Close()
                End If
            Else
                If obj.Length > 0 Then
                    strMsg = obj(3)
                End If
                ' Falls back to a fixed message when the call returned an empty message or none.
                If strMsg.Trim.Length = 0 Then
                    strMsg = "Unable To Get details."
                End If
                MessageBox.Show(strMsg, "Web-e-TDS")
            End If
        End If
    End Sub

End Class
