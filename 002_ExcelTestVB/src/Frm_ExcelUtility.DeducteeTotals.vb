' Checks challan totals against the spreadsheet, counts deductees per challan, and fetches the
' department's challan list online. checkTotalDeductedAmount and getDeducteeRecord read the
' DevExpress workbook through the shared sheetChallan and sheet fields. GetTotalDedNoWithNilRecord
' adds the nil-record count held in the shared AutoChallan array to a deductee count.
' getchallanlist first finds the login password, either from a web service or from the local
' mstcompany table, and asks for it when it is absent. It saves what the user enters, signs in
' through a PostActivity object, and returns the downloaded challan DataSet, going back to sign in
' again after each failed login.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports System.IO
Imports unvell.ReoGrid
Imports unvell.ReoGrid.CellTypes


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Flags challan row r when the value in column c exceeds the row's reference amount: column 7
    ''' for form 24Q and column 8 for every other form. Val turns non-numeric text into 0, so with c
    ''' holding 1500 and the reference 1200 the cell turns red and an error is listed, while a
    ''' non-numeric column c is never flagged. The row is reported as r + 1 because cell indexes
    ''' here start at zero. Any exception is swallowed and nothing is flagged.
    ''' </summary>
    Private Sub checkTotalDeductedAmount(r As Double, c As Double)
        Try
            If FormName = "24Q" Then
                If Val(sheetChallan.Cells(r, c).Value.ToString) > Val(sheetChallan.Cells(r, 7).Value.ToString) Then
                    sheetChallan.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).Value.ToString, "Invalid Total Tax DEPOSITED as per Deductee .", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
                End If
            Else
                If Val(sheetChallan.Cells(r, c).Value.ToString) > Val(sheetChallan.Cells(r, 8).Value.ToString) Then
                    sheetChallan.Cells(r, c).FillColor = Color.Red
                    AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).Value.ToString, "Invalid Total Tax DEPOSITED as per Deductee .", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts deductee rows whose column 18 equals the given challan serial, stopping early at a
    ''' blank or "End of Data" in column 1. The match is textual against ChallanSerialNo.ToString,
    ''' so serial 2 matches a cell reading "2" but not "2.0" or "02". It also leaves the shared
    ''' sheet field pointing to the Deductee Details worksheet.
    ''' </summary>
    Function getDeducteeRecord(ChallanSerialNo As Double) As Double
        ' Runtime errors resume at the next statement instead of propagating, so callers never get
        ' an exception from this count.
        On Error Resume Next
        Dim workbook As IWorkbook
        Dim NumberOfDeductee As Double
        workbook = SpreadsheetControl1.Document
        sheet = workbook.Worksheets("Deductee Details")
        Dim dr_data As Range
        dr_data = sheet.GetDataRange()
        Dim rowCnt As Integer
        ' With the last used row at index 50, rows 3 through 48 are scanned.
        rowCnt = dr_data.BottomRowIndex - 2
        Dim r As Double
        For r = 3 To rowCnt

            If UCase(Trim(sheet.Cells(r, 1).Value.ToString)) = "" Or UCase(Trim(sheet.Cells(r, 1).Value.ToString)) = UCase("End of Data") Then
                Exit For
            End If
            If UCase(Trim(sheet.Cells(r, 18).Value.ToString)) = ChallanSerialNo.ToString Then
                NumberOfDeductee = NumberOfDeductee + 1
            End If
        Next
        getDeducteeRecord = NumberOfDeductee
    End Function

    ''' <summary>
    ''' Adds the deductee count of the first AutoChallan entry whose SerialNo is "0" to NoofDed.
    ''' With NoofDed 5 and that entry holding 3 the result is 8; with no such entry the input comes
    ''' back unchanged.
    ''' </summary>
    Private Function GetTotalDedNoWithNilRecord(NoofDed As Double) As Double
        Dim _ReturnDeductee As Double
        _ReturnDeductee = NoofDed
        For r = 0 To UBound(AutoChallan)

            If AutoChallan(r).SerialNo = "0" Then
                _ReturnDeductee = NoofDed + AutoChallan(r).NoOfDeductee
                Exit For
            Else
                _ReturnDeductee = NoofDed
            End If
        Next
        GetTotalDedNoWithNilRecord = _ReturnDeductee
    End Function
    ''' <summary>
    ''' Returns the challan list for Global_TANNo and AccYear from the department site. It returns
    ''' Nothing when the user cancels a login prompt, webapp.ini has fewer than three lines, or the
    ''' download fails. After an exception it returns the DataSet created here, still empty.
    ''' </summary>
    Public Function getchallanlist(ByVal TdsFilePath As String) As System.Data.DataSet

        Dim dscheckimport As DataSet = New DataSet
        Dim itdusername As String = ""
        Dim itdpassword As String = ""
        Dim ds As DataSet = New DataSet
        Try


' Target of the retry after a failed sign-in, so credentials are read again and the stored
' password is looked up again on each pass.
GetData:
            ' When webapp.ini exists, its first three lines are the service URL, user name and
            ' password. If webencrypt.ini also exists they are used as read; otherwise each is
            ' passed through EncryptionHelper.Decrypt. Without webapp.ini the password comes from
            ' the local mstcompany table instead.
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                Dim ArrayData As String() = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                If ArrayData.Length >= 3 Then
                    Dim str_Url As String
                    Dim username As String
                    Dim password As String
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = ArrayData(0)
                        username = ArrayData(1)
                        password = ArrayData(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(ArrayData(0))
                        username = EncryptionHelper.Decrypt(ArrayData(1))
                        password = EncryptionHelper.Decrypt(ArrayData(2))
                    End If

                    CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")
                    Dim objdata As System.Threading.Tasks.Task(Of DataTable)
                    objdata = mdlregistrationcheck.GetCompanyListIncomeTax(str_Url, username, password, Global_TAN)
                    dscheckimport.Tables.Clear()
                    ' Reading Result blocks until the service call finishes, so the form waits
                    ' here.
                    dscheckimport.Tables.Add(objdata.Result)

                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Function
                End If
            Else

                ' Doubling single quotes keeps a quote in the TAN inside the SQL string literal.
                ' ITDPassword is selected first because the empty-password check below reads the
                ' first column.
                dscheckimport = mdlData.GetDataSet("Select ITDPassword,TANNo from mstcompany where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
            End If
check:
            ' No row, or a row whose first column is empty, leads to the login prompt; only a row
            ' with a password skips it.
            If dscheckimport.Tables.Count > 0 AndAlso dscheckimport.Tables(0).Rows.Count > 0 Then
                If Len(dscheckimport.Tables(0).Rows(0).Item(0).ToString.Trim) = 0 Then
                    FinishWaiting()
                    MsgBox("Please Enter ITD Login Password", MsgBoxStyle.Information)

                    Dim frm As New frm_ITLoginDetail

                    frm.txtUserid.Text = Global_TANNo

                    If frm.ShowDialog() = DialogResult.OK Then
                        itdusername = Global_TANNo
                        itdpassword = frm.txtpass.Text
                        ' The entered password is saved where it was looked up. It goes through
                        ' UpdateITDPassword to the web service when webapp.ini exists, and into
                        ' mstcompany otherwise.
                        If File.Exists(Application.StartupPath + "\webapp.ini") Then
                            Dim ArrayData As String() = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                            If ArrayData.Length >= 3 Then
                                If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                    str_Url = ArrayData(0)
                                    username = ArrayData(1)
                                    password = ArrayData(2)
                                Else
                                    str_Url = EncryptionHelper.Decrypt(ArrayData(0))
                                    username = EncryptionHelper.Decrypt(ArrayData(1))
                                    password = EncryptionHelper.Decrypt(ArrayData(2))
                                End If
                            Else
                                MessageBox.Show("webapp.ini does not have enough values.")
                                Exit Function
                            End If
                            Dim updatestatus As Task(Of Integer?)
                            updatestatus = UpdateITDPassword(str_Url, username, password, Global_TANNo, itdpassword)
                            If updatestatus.Result.HasValue Then
                                Dim updstatus = updatestatus.Result.Value
                            End If
                        Else
                            issuceed = ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(itdpassword, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
                        End If
                    Else
                        Exit Function
                    End If
                Else
                    ' Reads the table by the name mstcompany and the columns by the names TANNo
                    ' and ITDPassword, so the table from the web service path must carry those
                    ' names too.
                    itdusername = dscheckimport.Tables("mstcompany").Rows(0).Item("TANNo") & ""
                    itdpassword = dscheckimport.Tables("mstcompany").Rows(0).Item("ITDPassword") & ""

                End If
            Else
                ' Same prompt-and-save sequence as above, for the case where no row came back at
                ' all.
                MsgBox("Please Enter ITD Login Password", MsgBoxStyle.Information)

                Dim frm As New frm_ITLoginDetail

                frm.txtUserid.Text = Global_TANNo

                If frm.ShowDialog() = DialogResult.OK Then

                    itdusername = Global_TANNo
                    itdpassword = frm.txtpass.Text
                    If File.Exists(Application.StartupPath + "\webapp.ini") Then
                        Dim ArrayData As String() = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                        If ArrayData.Length >= 3 Then
                            If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                str_Url = ArrayData(0)
                                username = ArrayData(1)
                                password = ArrayData(2)
                            Else
                                str_Url = EncryptionHelper.Decrypt(ArrayData(0))
                                username = EncryptionHelper.Decrypt(ArrayData(1))
                                password = EncryptionHelper.Decrypt(ArrayData(2))
                            End If
                        Else
                            MessageBox.Show("webapp.ini does not have enough values.")
                            Exit Function
                        End If
                        Dim updatestatus As Task(Of Integer?)
                        updatestatus = UpdateITDPassword(str_Url, username, password, Global_TANNo, itdpassword)
                        If updatestatus.Result.HasValue Then
                            Dim updstatus = updatestatus.Result.Value
                        End If
                    Else
                        issuceed = ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(itdpassword, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
                    End If
                Else
                    Exit Function
                End If
            End If
            ' DoEvents lets the wait message paint before the blocking sign-in and download calls.
            StartWaiting("Please wait record importing..")
            Application.DoEvents()
            objPostActivity_IncomTax = New WebtelPostActivity.PostActivity("WebTelUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")

            Dim Result As String = ""
            Dim res As String = ""
            ' Outputs are read back from this array after each call: for SignIn the error text is
            ' taken from index 4.
            Dim param As Object() = {itdusername, itdpassword, "", "", Result}

            If objPostActivity_IncomTax.CallMethod("SignIn", param) Then
                ' The array is rebuilt for the download, so the indexes change: the DataSet comes
                ' back in index 2 and an error message in index 3.
                param = {itdusername, AccYear.ToString, ds, Result}
                If objPostActivity_IncomTax.CallMethod("GetChallan_Download_Json", param) Then
                    ds = param(2)
                Else
                    Result = param(3).ToString
                    FinishWaiting()
                    MessageBox.Show("Unable to get Challan List, Error : " & Result.ToString)
                    Exit Function
                End If
            Else
                res = param(4).ToString
                FinishWaiting()
                MessageBox.Show("Unable to Login department, Error : " & res.ToString)

                ' After a failed sign-in the prompt reopens with the last password filled in. On
                ' OK the new password is saved and control jumps back to GetData, so this repeats
                ' until sign-in succeeds or the user cancels.
                Dim frm As New frm_ITLoginDetail

                frm.txtUserid.Text = Global_TANNo
                frm.txtpass.Text = itdpassword

                If frm.ShowDialog() = DialogResult.OK Then

                    itdusername = Global_TANNo
                    itdpassword = frm.txtpass.Text
                    If File.Exists(Application.StartupPath + "\webapp.ini") Then
                        Dim ArrayData As String() = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                        If ArrayData.Length >= 3 Then
                            If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                str_Url = ArrayData(0)
                                username = ArrayData(1)
                                password = ArrayData(2)
                            Else
                                str_Url = EncryptionHelper.Decrypt(ArrayData(0))
                                username = EncryptionHelper.Decrypt(ArrayData(1))
                                password = EncryptionHelper.Decrypt(ArrayData(2))
                            End If
                        Else
                            MessageBox.Show("webapp.ini does not have enough values.")
                            Exit Function
                        End If
                        Dim updatestatus As Task(Of Integer?)
                        updatestatus = UpdateITDPassword(str_Url, username, password, Global_TANNo, itdpassword)
                        If updatestatus.Result.HasValue Then
                            Dim updstatus = updatestatus.Result.Value
                        End If
                    Else
                        issuceed = ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(itdpassword, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
                    End If
                    GoTo GetData
                Else
                    Exit Function

                End If

            End If

            Return ds

        Catch ex As Exception
            ' Any exception closes the wait message and is only logged; the caller receives the
            ' empty DataSet.
            FinishWaiting()
            CreateLog("Exception = " + ex.Message, Me.Name, "btnReceiptNo_Click")
        End Try
        Return ds

    End Function

End Class
