Imports ExcelTestVB.mdlData
Imports BrasatiaPostActivity
Imports System.IO
Imports System.IO.Compression
Imports DevExpress.Spreadsheet

Module FVU_Upload
    ''' <summary>
    ''' Packs one .fvu file into a .zip of the same base name beside it and returns that zip's path;
    ''' any failure, or a zip that is not there afterwards, yields an empty string. For example, a
    ''' file at C:\out\R.fvu gives C:\out\R.zip.
    ''' </summary>
    Public Function ZipFVU(ByVal FVUpath As String) As String
        Dim strZipPath As String = ""
        Try
            Dim info As New FileInfo(FVUpath)
            ' The .fvu is packed from a folder of its own, so a "temp" folder of the user's is left alone.
            Dim tempDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

            Dim FileNameWithoutExp As String = Path.GetFileNameWithoutExtension(FVUpath)

            ' An older zip of the same name is deleted first, since ZipFile.CreateFromDirectory
            ' throws when the destination archive already exists.
            If System.IO.File.Exists(info.Directory.FullName & "\" & FileNameWithoutExp & ".zip") Then
                System.IO.File.Delete(info.Directory.FullName & "\" & FileNameWithoutExp & ".zip")
            End If

            ' The copy keeps the base name with an .fvu extension, so the archive holds exactly
            ' one entry named like the source, such as R.fvu.
            My.Computer.FileSystem.CopyFile(FVUpath, tempDir & "\" & FileNameWithoutExp & ".fvu")

            ' With includeBaseDirectory set to False, the .fvu sits at the archive root rather
            ' than under the random folder's name.
            ZipFile.CreateFromDirectory(tempDir, info.Directory.FullName & "\" & FileNameWithoutExp & ".zip", CompressionLevel.Fastest, False)

            ' The temporary folder is removed only after the archive is written, because
            ' CreateFromDirectory reads its contents.
            If System.IO.Directory.Exists(tempDir) Then
                System.IO.Directory.Delete(tempDir, True)
            End If
            ' The returned path is set only if the zip is really on disk, so callers can test the
            ' result with File.Exists.
            If System.IO.File.Exists(info.Directory.FullName & "\" & FileNameWithoutExp & ".zip") Then
                strZipPath = info.Directory.FullName & "\" & FileNameWithoutExp & ".zip"
            End If
        Catch ex As Exception

        End Try
        Return strZipPath
    End Function

    ''' <summary>
    ''' Asks whether to upload, zips the .fvu that sits next to the given text file, and gathers the
    ''' form details from the user before calling UploadFVUFile. Any exception is swallowed, so
    ''' nothing reaches the caller.
    ''' </summary>
    Public Sub UploadFinal(ByVal strTextFilePath As String)
        Try
            If MsgBox("Do you want to upload FVU file to portal? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                Dim FVUPath As String
                ' The .fvu is looked for beside the text file under the same name, for example
                ' R.txt maps to R.fvu.
                FVUPath = strTextFilePath.Replace(".txt", ".fvu")

                If System.IO.File.Exists(FVUPath) Then

                    FVUPath = ZipFVU(FVUPath)

                    ' An empty result from ZipFVU means zipping failed, so the user may pick an
                    ' .fvu by hand; if that dialog is cancelled, FVUPath stays empty.
                    If System.IO.File.Exists(FVUPath) = False Then
                        Dim opFile As New OpenFileDialog
                        opFile.Filter = "FVU Files |*.fvu"
                        opFile.FileName = ""
                        If opFile.ShowDialog() = DialogResult.OK Then
                            FVUPath = ZipFVU(opFile.FileName)
                        End If
                    End If

                    ' The zip path is shown on the form, while the form type, quarter, version,
                    ' filing type and both RRR numbers are read back from its controls after OK.
                    Dim objFrm As New FrmFVU_Uplaod
                    objFrm.txtZipFile.Text = FVUPath
                    Global.ExcelTestVB.MdlMain.CreateLog("Step 1", "Before UploadFVUFile", "FVU Zip Path :" & FVUPath)
                    If objFrm.ShowDialog() = DialogResult.OK Then
                        ' This second check stops an upload when the user cancelled the manual
                        ' pick and FVUPath is still empty.
                        If System.IO.File.Exists(FVUPath) Then
                            UploadFVUFile(FVUPath, objFrm.cmbForm.Text, objFrm.cmbQtr.Text, objFrm.txtFVUVersion.Text, objFrm.cmbFiling.Text, objFrm.txtOrgRRRNo.Text, objFrm.txtPrevRRRno.Text)
                        End If
                    End If

                Else
                    MessageBox.Show("FVU file not found.", "Web-e-TDS")
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Get Company ID
    ''' </summary>
    ''' <param name="TdsFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCompanyID(ByVal TdsFilePath As String) As Integer
        Dim ds As New DataSet
        Dim identity As Integer = 0
        Try
            ' The next company ID is one more than the largest stored ID, so a MAX of 7 gives 8;
            ' when no table or no row comes back, the ID is 1.
            ds = mdlData.GetDataSet("Select MAX(ID) from mstcompany", mdlData.DatabaseComp_Main, TdsFilePath)
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' Val turns any text that is not numeric into 0, so the result is then 1.
                    identity = Val(NullCheckString(ds.Tables(0).Rows(0).Item(0))) + 1
                Else
                    identity = 1
                End If
            Else
                identity = 1
            End If
            Return identity
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes so that a value can stand inside a SQL string literal
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EscapeSql(ByVal value As String) As String
        ' Nothing is passed back unchanged, so the caller's concatenation decides how a missing
        ' value appears.
        If value Is Nothing Then
            Return value
        End If
        ' Each quote is doubled, so O'Neil becomes O''Neil and stays one literal inside the quoted
        ' SQL text.
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Fill Company data on company table
    ''' </summary>
    ''' <param name="Itdpwd"></param>
    ''' <param name="TdsFilePath"></param>
    ''' <remarks></remarks>
    Public Sub FillCompany(ByVal Itdpwd As String, ByVal TdsFilePath As String)
        Try
            ' Adds a row to mstCompany for the current TAN from the deductor sheet and the global
            ' company values, storing the portal password given.
            Global.ExcelTestVB.MdlMain.workbook = obj_FrmMain.SpreadsheetControl1.Document
            workbook.BeginUpdate()
            Dim query As String = ""
            Dim Ds As New DataSet
            Dim Block1 As String
            Dim AParea2 As String
            Dim Build1 As String
            Dim Floor3 As String
            Dim Room4 As String
            Dim Premises5 As String
            Dim Block6 As String
            Dim Street7 As String

            ' Deductor info
            Dim intColumn As Integer = 1
            ' Deductor details are read by fixed row from column 1 of the deductor sheet, using
            ' the text as displayed; only the responsible person's PAN comes from column 2 of row
            ' 16.
            Dim DeductorNM As String = sheetDeductor.Cells(1, intColumn).DisplayText.ToString
            Dim branchdiv As String = sheetDeductor.Cells(2, intColumn).DisplayText.ToString
            Dim Block As String = sheetDeductor.Cells(4, intColumn).DisplayText.ToString
            Dim Trade As String = sheetDeductor.Cells(5, intColumn).DisplayText.ToString
            Dim Bno As String = sheetDeductor.Cells(6, intColumn).DisplayText.ToString
            Dim post As String = sheetDeductor.Cells(7, intColumn).DisplayText.ToString
            Dim State As String = sheetDeductor.Cells(8, intColumn).DisplayText.ToString
            Dim dizi As String = sheetDeductor.Cells(15, intColumn).DisplayText.ToString
            Dim RespName As String = sheetDeductor.Cells(16, intColumn).DisplayText.ToString
            Dim ResPan As String = sheetDeductor.Cells(16, 2).DisplayText.ToString
            ' GetCompanyID supplies both the numeric id and the OrgCode text, so the two always
            ' match in the new row.
            Dim AvailableId As Integer = GetCompanyID(TdsFilePath)

            ' AccYear is text, so an empty value is replaced by a default year before Val uses it
            ' below.
            If AccYear.Length = 0 Then
                AccYear = 2024
            End If


            Dim strPwdfld As String
            ' The password column name is written in brackets only when the TDS type is not
            ' MULTIUSER.
            If Glb_TDSType = "MULTIUSER" Then
                strPwdfld = "Password"
            Else
                strPwdfld = "[Password]"
            End If

            query = ""
            query = "INSERT INTO mstCompany (id,OrgCode,OrgName,DisplayName,Block1,Build2,PostOffice3,SubDivi4,Town,OrgType,AYearFrom,AYearTo,PANNo,TANNo,chkOrgAddChange,RespName,UserName," & strPwdfld & ",FinancialYear,IsCompDel,ResPan,ITDPassword)"
            query = query & "VALUES(" & AvailableId & ",'" & AvailableId.ToString & "','" & EscapeSql(Global_CompanyName.Trim.ToUpper) & "','" & EscapeSql(Global_CompanyName.Trim.ToUpper) & "','" & EscapeSql(Block.Trim.ToUpper.Replace(",", "")) & "','" & EscapeSql(Trade) & "','" & EscapeSql(Bno) & "','" & EscapeSql(post.Trim.ToUpper) & "','" & EscapeSql(State.Trim.ToUpper) & "',"
            ' The accounting year runs from 1 April of AccYear to 31 March of the next year, both
            ' made with DateSerial and formatted by StrDateFormtQuery.
            query = query & "'" & EscapeSql(dizi) & "'," & StrDateFormtQuery(DateSerial(Val(AccYear), 4, 1)) & "," & StrDateFormtQuery(DateSerial(Val(AccYear) + 1, 3, 31)) & ",'" & EscapeSql(DeductorNM.Trim.ToUpper) & "','" & EscapeSql(Global_TANNo.Trim.ToUpper) & "','N','" & EscapeSql(RespName) & "',"
            ' The new company gets the fixed user name admin with an empty login password,
            ' FinancialYear equal to AccYear, and IsCompDel 0.
            query = query & "'admin',''," & Val(AccYear) & ",0,'" & EscapeSql(ResPan.Trim.ToUpper) & "','" & EscapeSql(Itdpwd) & "')"

            ' Any failure in reading or inserting is only logged under FillCompany, and the method
            ' returns normally.
            ExecuteNonQuery(query, mdlData.DatabaseComp_Main, TdsFilePath)

            workbook.EndUpdate()

        Catch ex As Exception
            CreateLog(ex.Message, "FVU_Upload", "FillCompany")
        End Try

    End Sub

    ''' <summary>
    ''' Upload FVU file
    ''' </summary>
    ''' <param name="FVU_FilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UploadFVUFile(ByVal FVU_FilePath As String, ByVal FormType As String, ByVal Quarter As String, ByVal FVU_Version As String, ByVal FilingType As String, ByVal OrgRRRNo As String, ByVal PreRRRNo As String)
        Try
            Dim dtlogin As New DataSet
            Dim TAN As String = ""
            Dim ITDPwd As String = ""
            ' Logs in to the income tax portal for Global_TANNo, stops if a matching regular
            ' return is already accepted, validates and uploads the zip, then runs the
            ' e-verification the user picks.
            Dim TdsFilePath As String = SearchOSDrivePath()
            Try
                Global.ExcelTestVB.MdlMain.CreateLog("Step 2", "UploadFVUFile", "FVU Zip Path :" & FVU_FilePath)
' Execution returns to this label after a failed sign-in once the user has entered a new password,
' so the stored credentials are read again.
Create:
                ' Three cases follow: a row with an empty password prompts and saves one, a row
                ' with a password uses it, and no row prompts and creates the company through
                ' FillCompany.
                dtlogin = mdlData.GetDataSet("Select ITDPassword,TANNo from mstcompany where TANNo ='" & EscapeSql(Global_TANNo) & "'", mdlData.DatabaseComp_Main, TdsFilePath)
                If dtlogin.Tables(0).Rows.Count > 0 Then
                    If Len(dtlogin.Tables(0).Rows(0).Item(0).ToString.Trim) = 0 Then
                        MsgBox("Please Enter ITD Login Password", MsgBoxStyle.Information)

                        Dim dl As New frm_ITLoginDetail
                        dl.txtUserid.Text = Global_TANNo
                        If dl.ShowDialog() = DialogResult.OK Then
                            TAN = Global_TANNo
                            ITDPwd = dl.txtpass.Text
                            ' This update passes the password and TAN as parameters @p0 and @p1,
                            ' unlike the concatenated update further down.
                            mdlData.ExecuteNonQuery("update mstcompany set ITDPassword=@p0 where TANNo=@p1", mdlData.DatabaseComp_Main, TdsFilePath, ITDPwd, Global_TANNo)
                        End If
                    Else
                        TAN = Global_TANNo
                        ITDPwd = (dtlogin.Tables(0).Rows(0).Item("ITDPassword") & "").ToString

                    End If
                Else
                    Dim dl As New frm_ITLoginDetail
                    dl.txtUserid.Text = Global_TANNo
                    If dl.ShowDialog() = DialogResult.OK Then
                        TAN = mdlData.Global_TANNo
                        ITDPwd = dl.txtpass.Text
                        FillCompany(ITDPwd, TdsFilePath)
                    End If
                End If

                objPostActivity_IncomTax = New PostActivity("BrasaTiaUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")

                Global.ExcelTestVB.MdlMain.CreateLog("Step 3", "UploadFVUFile", "User:" & TAN)

                Dim status As String = ""
                ' The PARAMS array carries inputs and receives outputs, since status is read back
                ' from PARAMS(4) when sign-in fails.
                Dim PARAMS() As Object = {TAN, ITDPwd, "", "", status}

                Dim IsLogin As Boolean = objPostActivity_IncomTax.CallMethod("SignIn", PARAMS)
                If IsLogin Then

                    Dim dsFilingList As New DataSet, formname As String = ""
                    ' Only these four form types are mapped; any other value leaves formname empty
                    ' for the filing-list call.
                    If FormType = "26Q" Then
                        formname = "F26Q"
                    ElseIf FormType = "27Q" Then
                        formname = "F27Q"
                    ElseIf FormType = "27EQ" Then
                        formname = "F27EQ"
                    ElseIf FormType = "24Q" Then
                        formname = "F24Q"
                    End If

                    Global.ExcelTestVB.MdlMain.CreateLog("Step 4", "UploadFVUFile", "User:" & TAN)


                    PARAMS = {TAN, formname, dsFilingList, status}
                    Dim IsData As Boolean = objPostActivity_IncomTax.CallMethod("GetTDSFilingList", PARAMS)

                    Global.ExcelTestVB.MdlMain.CreateLog("Step 5", "UploadFVUFile", "IsData:" & IsData)

                    If IsData Then
                        ' Index 2 of this PARAMS array returns the filing list as a DataSet.
                        dsFilingList = PARAMS(2)
                        If Not dsFilingList Is Nothing Then
                            If dsFilingList.Tables.Count > 0 Then
                                For k As Integer = 0 To dsFilingList.Tables(0).Rows.Count - 1
                                    ' A return counts as already filed only if every field
                                    ' matches: same year as Global_FYear, same form, same quarter,
                                    ' filing type regular and form status a. Correction filings
                                    ' therefore never stop here.
                                    If (dsFilingList.Tables(0).Rows(k)("refYear") = Global_FYear.ToString) AndAlso (dsFilingList.Tables(0).Rows(k)("formTypeCd").ToString.ToLower = formname.ToLower) AndAlso (dsFilingList.Tables(0).Rows(k)("financialQrtr").ToString.ToLower = Quarter.ToLower) AndAlso (dsFilingList.Tables(0).Rows(k)("filingTypeCd").ToString.ToLower = "regular") AndAlso (dsFilingList.Tables(0).Rows(k)("formStatus").ToString.ToLower = "a") Then
                                        MessageBox.Show("Already Uploaded. Ack No : " & dsFilingList.Tables(0).Rows(k)("ackNum") & " On " & dsFilingList.Tables(0).Rows(k)("ackDt") & ".")
                                        Exit Function
                                    End If
                                Next
                            End If
                        End If

                    End If

                    Dim dsData As New DataSet
                    ' The year sent is Global_FYear plus one as text, for example 2024 becomes
                    ' 2025; index 9 receives the result DataSet and index 10 the status.
                    PARAMS = {TAN, FVU_FilePath, "FTDS", "P", (Global_FYear + 1).ToString, "G", FormType, FVU_Version, Quarter, dsData, status, FilingType, OrgRRRNo, PreRRRNo}

                    Global.ExcelTestVB.MdlMain.CreateLog("Step 6", "UploadFVUFile", "Status:" & status)


                    Dim IsUpload As Boolean = objPostActivity_IncomTax.CallMethod("ValidateFVU", PARAMS)

                    Global.ExcelTestVB.MdlMain.CreateLog("Step 7", "UploadFVUFile", "Status:" & IsUpload)

                    If IsUpload Then
                        ' Only the first row's ackId is used, and it drives both e-verify routes
                        ' below.
                        dsData = PARAMS(9)

                        Dim ackID As String = dsData.Tables(0).Rows(0)("ackId").ToString

                        Dim frm As New frm_EVerifyOption
                        frm.ShowDialog()
                        Dim everify As String = ""
                        everify = frm.Everifyoption

                        Global.ExcelTestVB.MdlMain.CreateLog("Step 8", "UploadFVUFile", "everify:" & everify)


                        ' The option from frm_EVerifyOption decides the route: dsc opens DSC
                        ' signing for the ack ID, aadhar uploads through OTP, close does nothing,
                        ' and any other value is only logged.
                        If everify = "dsc" Then
                            Dim dsc As New frm_RegisterDSC
                            dsc.DSCId = ackID
                            Global.ExcelTestVB.MdlMain.CreateLog("Step 9", "UploadFVUFile", "arnno:" & ackID)
                            dsc.DSCSign = True
                            dsc.ShowDialog()
                        ElseIf everify = "aadhar" Then
                            Dim json As New DataSet
                            ' This array puts status at index 5, which is why the error text is
                            ' read from PARAMS(5) below.
                            PARAMS = {TAN, ackID, (Global_FYear + 1).ToString, formname, json, status}
                            IsUpload = objPostActivity_IncomTax.CallMethod("UploadJsonOTP", PARAMS)

                            Global.ExcelTestVB.MdlMain.CreateLog("Step 10", "UploadFVUFile", "status:" & IsUpload)


                            If IsUpload Then
                                MessageBox.Show("Uploaded successfully.", "Web-e-TDS Excel")
                            Else
                                Dim Errorstr As String = PARAMS(5)
                                If Errorstr.Length > 0 Then
                                    MessageBox.Show("Error : " & Errorstr.ToString, "Web-e-TDS Excel")
                                Else
                                    MessageBox.Show("Unable to upload.", "Web-e-TDS Excel")
                                End If
                            End If

                        ElseIf everify = "close" Then

                        Else
                            ' An option that matches none of the known values leads to no upload
                            ' action here.
                            Global.ExcelTestVB.MdlMain.CreateLog("Step 11", "UploadFVUFile", "Status:" & status)
                        End If
                    Else
                        ' On a failed validation, the portal's status message sits at index 10 of
                        ' the ValidateFVU array.
                        Dim errorstr As String = PARAMS(10).ToString
                        MessageBox.Show("Unable to upload, Error : " & errorstr)

                    End If

                Else
                    ' PARAMS still holds the SignIn array here, so index 4 is that call's status.
                    Dim errorstr As String = PARAMS(4).ToString
                    MessageBox.Show("Unable to Login department, Error : " & errorstr)

                    Dim dl As New frm_ITLoginDetail
                    dl.txtUserid.Text = mdlData.Global_TANNo
                    If dl.ShowDialog() = DialogResult.OK Then
                        TAN = mdlData.Global_TANNo
                        ITDPwd = dl.txtpass.Text
                        ' The new password overwrites the stored one for this TAN before the
                        ' retry.
                        mdlData.ExecuteNonQuery("update mstcompany set ITDPassword= '" & EscapeSql(ITDPwd) & "' where TANNo ='" & EscapeSql(Global_TANNo) & "'", mdlData.DatabaseComp_Main, TdsFilePath)
                        ' Sign-in is retried for as long as the user keeps confirming new
                        ' passwords; cancelling the dialog ends the loop.
                        GoTo Create
                    End If

                End If
            Catch ex As Exception
                CreateLog("Exception = " & ex.Message, "FVU_Upload", "btnReceiptNo_Click")
            End Try

        Catch ex As Exception

        End Try
    End Function

End Module
