Imports ExcelTestVB.mdlData
Imports ExcelTestVB.MdlMain
Imports System.Data.OleDb
Imports DevExpress.Spreadsheet
Imports WebtelPostActivity
Imports System.IO

''' <summary>
''' Dialog that holds the receipt number of an earlier filed statement for the current deductor
''' sheet. It reads and writes fixed cells of sheetDeductor and can fetch the number from the income
''' tax portal through PostActivity. It sets the shared frmReceiptclose flag True on Proceed and
''' False on Close.
''' </summary>
Public Class FrmReceiptno
    ''' <summary>
    ''' Scratch DataSet recreated by loadData, BtnProceed_Click and btnReceiptNo_Click. In
    ''' btnReceiptNo_Click it holds the company row, from the web service or from mstcompany, and
    ''' its first table supplies the TAN and the stored portal password.
    ''' </summary>
    Dim DS As DataSet
    Dim Receiptserialno As Double
    Dim PrintReciept As Boolean

    Dim strReceiptform As String
    Dim strReceiptQTR As String
    ''' <summary>
    ''' Receipt number captured at load and by loadData. BtnProceed_Click uses it to put the text
    ''' box back when the user declines the 'No' confirmation.
    ''' </summary>
    Dim ReceiptNo As String

    ''' <summary>
    ''' "Yes" or "No", written to the deductor sheet in the cell just before the receipt number.
    ''' </summary>
    Dim strOptYN As String
    ''' <summary>
    ''' Web service address and credentials. They are read again from webapp.ini on every portal
    ''' lookup and passed to GetCompanyListIncomeTax and UpdateITDPassword.
    ''' </summary>
    Private str_Url As String = ""
    Private username As String = ""
    Private password As String = ""

    Private Sub FrmReceiptno_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes without touching frmReceiptclose, so the flag keeps whatever value it had
        ' before.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub FrmReceiptno_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        OptResNo.Checked = True
        OptcompanyNo.Checked = True


        ' getquarter and GetReciptNo compare this value lowercased against "q1".."q4", so any
        ' letter case works.
        strReceiptQTR = nQuarter

        ' loadData fills the text boxes from the sheet before ReceiptNo is captured below.
        loadData()
        Me.BackColor = ColorTranslator.FromOle(RGB(252, 229, 185))

        OptYes.Checked = True
        OptNo.Checked = False


        ' The short code chooses the confirmation text and cell pair in BtnProceed_Click, and it
        ' is sent to the portal as the form type. Any FormName other than the three listed is
        ' treated as 27EQ.
        If FormName = "24Q" Then
            strReceiptform = "24"
        ElseIf FormName = "26Q" Then
            strReceiptform = "26"
        ElseIf FormName = "27Q" Then
            strReceiptform = "27"
        Else
            strReceiptform = "27EQ"
        End If

        ' This snapshot is taken after loadData, so it holds the sheet's stored receipt. It is the
        ' value restored if the user backs out of 'No'.
        ReceiptNo = Me.txtReceipt.Text

        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of findStr in WhatStr, starting at position 1 with count -1, and
    ''' matches without regard to case. The result comes back typed as Object holding a String.
    ''' </summary>
    Public Function xplace(ByRef WhatStr As String, ByRef findStr As String, ByRef repStr As String) As Object
        ' In this function, you should store a string to the  WhatStr in order for replacementing then return its modifies result where findStr which is string lookfor for  which is replaced with another(repStr) 
        xplace = Replace(WhatStr, findStr, repStr, 1, -1, CompareMethod.Text)
    End Function

    ''' <summary>
    ''' Removes every hyphen, trims, then left-pads with zeros up to num characters. For example,
    ''' "12-3" with num 6 becomes "123" and then "000123". A value already num or more characters
    ''' long comes back only stripped and trimmed, never cut.
    ''' </summary>
    Public Function PreAddZero(ByVal str As String, ByVal num As Integer) As String
        ''num = ,2,8, ....

        Dim i As Integer
        Dim addzero As String = ""
        Dim x As String = "-"
        str = Trim(xplace(str, x, ""))
        If Len(str) < num Then
            For i = 1 To num - Len(str)
                addzero = addzero & "0"
            Next
            PreAddZero = addzero & str
        Else
            PreAddZero = str
        End If
    End Function

    Private Sub GetBranchDivision()

        Dim DSWeb As New DataSet

    End Sub

    ''' <summary>
    ''' Maps step i (1 to 4) back from quarter Qtr. Step 1 gives the quarter before, step 2 two
    ''' before, step 3 three before and step 4 the same quarter, wrapping from 1 to 4. For example,
    ''' for "q2" steps 1 to 4 give "1", "4", "3", "2". Any other i or Qtr gives "".
    ''' </summary>
    Private Function getquarter(ByVal i As Integer, ByVal Qtr As String) As String
        Dim q As String = ""

        If i = 1 Then

            If Qtr.ToLower() = "q1" Then
                q = "4"
            ElseIf Qtr.ToLower() = "q2" Then
                q = "1"
            ElseIf Qtr.ToLower() = "q3" Then
                q = "2"
            ElseIf Qtr.ToLower() = "q4" Then
                q = "3"
            End If

        End If

        If i = 2 Then

            If Qtr.ToLower() = "q1" Then
                q = "3"
            ElseIf Qtr.ToLower() = "q2" Then
                q = "4"
            ElseIf Qtr.ToLower() = "q3" Then
                q = "1"
            ElseIf Qtr.ToLower() = "q4" Then
                q = "2"
            End If

        End If

        If i = 3 Then

            If Qtr.ToLower() = "q1" Then
                q = "2"
            ElseIf Qtr.ToLower() = "q2" Then
                q = "3"
            ElseIf Qtr.ToLower() = "q3" Then
                q = "4"
            ElseIf Qtr.ToLower() = "q4" Then
                q = "1"
            End If

        End If

        If i = 4 Then

            If Qtr.ToLower() = "q1" Then
                q = "1"
            ElseIf Qtr.ToLower() = "q2" Then
                q = "2"
            ElseIf Qtr.ToLower() = "q3" Then
                q = "3"
            ElseIf Qtr.ToLower() = "q4" Then
                q = "4"
            End If

        End If

        Return q
    End Function

    Private Sub OptNo_Click(sender As Object, e As EventArgs) Handles OptNo.Click
        ' Choosing No clears and locks the receipt box, so BtnProceed_Click then writes an empty
        ' receipt to the sheet.
        If OptNo.Checked = True Then
            txtReceipt.Text = ""
            txtReceipt.Enabled = False
            PrintReciept = False
        End If
    End Sub
    ''' <summary>
    ''' Pulls the stored receipt number and branch/division from the deductor sheet into the text
    ''' boxes. The receipt cell is row index 50 for 24Q and 48 otherwise, the same cells
    ''' BtnProceed_Click writes, so both places must change together.
    ''' </summary>
    Private Sub loadData()
        Dim value As String = ""
        Dim valuecomp As String = ""
        Dim ValueRes As String = ""

        DS = New DataSet

        If FormName = "24Q" Then
            ' The text box is replaced only when the cell shows something, so an empty cell leaves
            ' any typed value in place. DevExpress Cells(row, column) indexes are zero-based.
            If sheetDeductor.Cells(50, 1).DisplayText.ToString <> "" Then
                txtReceipt.Text = ReplaceSplChr(sheetDeductor.Cells(50, 1).DisplayText.Trim)
            End If
        Else
            If sheetDeductor.Cells(48, 1).DisplayText.ToString <> "" Then
                txtReceipt.Text = ReplaceSplChr(sheetDeductor.Cells(48, 1).DisplayText.Trim)
            End If
        End If

        If sheetDeductor.Cells(3, 1).DisplayText.ToString <> "" Then
            txtBranchDivision.Text = sheetDeductor.Cells(3, 1).DisplayText
        End If

        DS = New DataSet


        ' Refreshes the snapshot used to restore the box if the user later declines 'No'.
        ReceiptNo = Me.txtReceipt.Text

        If DS.Tables.Count <> 0 Then
            If DS.Tables(0).Rows.Count > 0 Then
                If value = "Y" Then
                    OptcompanyYes.Checked = True
                Else
                    OptcompanyNo.Checked = True
                End If
                If ValueRes = "Y" Then
                    OptResYes.Checked = True
                Else
                    OptResNo.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the entry, writes the Yes/No flag and receipt number to the deductor sheet, and
    ''' closes the form. Choosing No needs an extra confirmation, and declining it reverts both form
    ''' and sheet to Yes with the earlier receipt.
    ''' </summary>
    Private Sub BtnProceed_Click(sender As System.Object, e As System.EventArgs) Handles BtnProceed.Click
        DS = New DataSet
        strReceiptQTR = nQuarter
        Try

            ' The flag is set before validation, so it is already True even when a check below
            ' stops the proceed and the form stays open.
            frmReceiptclose = True

            ' Only Yes with an empty box is stopped here; a non-empty Yes entry still has to pass
            ' the length check below.
            If OptYes.Checked = True And txtReceipt.Text = "" Then
                MsgBox("Please fill Receipt No", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' A receipt of exactly 15 characters is required unless No is selected. With No, the
            ' empty text passes.
            If Len(Me.txtReceipt.Text) <> 15 And OptNo.Checked = False Then
                MsgBox("Please enter 15 digits Receipt No.", MsgBoxStyle.Information)
                Exit Sub
            End If

            DS = New DataSet

            obj_FrmExcelUtility = Frm_ExcelUtility

            If OptYes.Checked = True Then
                strOptYN = "Yes"
            Else
                strOptYN = "No"
            End If

            ' These are the same cell pairs loadData reads: indexes 49/50 for 24Q and 47/48 for
            ' the other forms, flag first, then receipt.
            If FormName = "24Q" Then
                sheetDeductor.Cells(49, 1).SetValue(strOptYN)
                sheetDeductor.Cells(50, 1).SetValue(txtReceipt.Text)
            Else
                sheetDeductor.Cells(47, 1).SetValue(strOptYN)
                sheetDeductor.Cells(48, 1).SetValue(txtReceipt.Text)
            End If

            ' With No, the text box was already emptied by OptNo_Click, so the receipt cell was
            ' just written blank. The four branches below differ only by form name and cell
            ' indexes.
            If OptNo.Checked = True Then
                txtReceipt.Text = ""

                If strReceiptform = "24" Then
                    ' DefaultButton2 makes No the default answer. Yes stores "NO" in the flag cell
                    ' and closes. No puts back Yes and the ReceiptNo snapshot in both the form and
                    ' the sheet, and keeps the form open.
                    If MsgBox("Option You have selected is 'No'. kindly confirm that there is No statement filed for 24Q earlier." & vbNewLine & " If found, the statement will be rejected at TIN central system. Do you want to proceed ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                        ReceiptNo = ""
                        sheetDeductor.Cells(49, 1).Value = "NO"
                        Me.Close()
                        Exit Sub
                    Else
                        OptYes.Checked = True
                        txtReceipt.Text = ReceiptNo
                        sheetDeductor.Cells(50, 1).Value = txtReceipt.Text
                        sheetDeductor.Cells(49, 1).SetValue("Yes")
                        Exit Sub
                    End If
                ElseIf strReceiptform = "26" Then
                    If MsgBox("Option You have selected is 'No'. kindly confirm that there is No statement filed for 26Q earlier." & vbNewLine & " If found, the statement will be rejected at TIN central system. Do you want to proceed ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                        ReceiptNo = ""
                        sheetDeductor.Cells(47, 1).Value = "NO"
                        Me.Close()
                        Exit Sub
                    Else
                        OptYes.Checked = True
                        txtReceipt.Text = ReceiptNo
                        sheetDeductor.Cells(48, 1).Value = txtReceipt.Text
                        sheetDeductor.Cells(47, 1).SetValue("Yes")
                        Exit Sub
                    End If
                ElseIf strReceiptform = "27" Then
                    If MsgBox("Option You have selected is 'No'. kindly confirm that there is No statement filed for 27Q earlier." & vbNewLine & " If found, the statement will be rejected at TIN central system. Do you want to proceed ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                        ReceiptNo = ""
                        sheetDeductor.Cells(47, 1).Value = "NO"
                        Me.Close()
                        Exit Sub
                    Else
                        OptYes.Checked = True
                        txtReceipt.Text = ReceiptNo
                        sheetDeductor.Cells(48, 1).Value = txtReceipt.Text
                        sheetDeductor.Cells(47, 1).SetValue("Yes")
                        Exit Sub
                    End If
                Else
                    If MsgBox("Option You have selected is 'No'. kindly confirm that there is No statement filed for 27EQ earlier." & vbNewLine & " If found, the statement will be rejected at TIN central system. Do you want to proceed ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                        ReceiptNo = ""
                        sheetDeductor.Cells(47, 1).Value = "NO"
                        Me.Close()
                        Exit Sub
                    Else
                        OptYes.Checked = True
                        txtReceipt.Text = ReceiptNo
                        sheetDeductor.Cells(48, 1).Value = txtReceipt.Text
                        sheetDeductor.Cells(47, 1).SetValue("Yes")
                        Exit Sub
                    End If
                End If
            Else
                ' Re-reads the just-written receipt cell so that txtReceipt and ReceiptNo match
                ' the sheet before closing.
                loadData()
                Me.Close()
            End If
        Catch ex As Exception
            ' Errors are only logged; the form stays open with whatever cells were written before
            ' the failure.
            CreateLog(ex, Me.Name, "BtnProceed_Click - Excel Dotnet")

        End Try

    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        ' Tells the caller the dialog was dismissed without proceeding.
        frmReceiptclose = False

        Me.Close()
    End Sub

    ''' <summary>
    ''' Looks up the receipt number from the income tax portal. It gets the stored portal password
    ''' for Global_TANNo, asks for it when missing, saves it back, signs in through PostActivity and
    ''' passes the statement list to GetReciptNo. On sign-in failure it asks for a new password,
    ''' saves it and jumps back to GETTOKEN, repeating until sign-in succeeds or the user cancels.
    ''' </summary>
    Private Sub btnReceiptNo_Click(sender As Object, e As EventArgs) Handles btnReceiptNo.Click
        DS = New DataSet
        Dim Tanno As String = ""
        Dim passwordIT As String = ""
        Dim daCompany As OleDbDataAdapter


        ' Drive path handed to GetDataSet and ExecuteNonQuery for the local company database.
        Dim path As String = SearchOSDrivePath()
        strReceiptQTR = nQuarter
        Try
' Retry target after a failed sign-in; the company row is fetched again on each pass.
GETTOKEN:
            ' Income tax department portal start
            If File.Exists(Application.StartupPath & "\webapp.ini") Then
                ' webapp.ini needs at least three lines: address, user name and password. If
                ' webencrypt.ini also exists, the lines are used as written; otherwise each one is
                ' passed through EncryptionHelper.Decrypt. The same block repeats at each place
                ' the web service is called.
                Dim lines As String() = IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                If lines.Length >= 3 Then
                    If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                        str_Url = lines(0)
                        username = lines(1)
                        password = lines(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(lines(0))
                        username = EncryptionHelper.Decrypt(lines(1))
                        password = EncryptionHelper.Decrypt(lines(2))
                    End If
                    CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")
                    ' .Result waits for the asynchronous call to finish before the table is added.
                    Dim dt_ITData As DataTable = GetCompanyListIncomeTax(str_Url, username, password, Global_TANNo).Result
                    DS.Tables.Add(dt_ITData)
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Return
                End If
            Else
                ' Without webapp.ini, the company row comes from the local mstcompany table.
                ' Single quotes in the TAN are doubled so the SQL string literal stays intact.
                ' Column 0 of this query is ITDPassword.
                DS = GetDataSet("Select ITDPassword,TANNo from mstcompany where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, path)
            End If
            ' Income tax department portal end
            If DS.Tables(0).Rows.Count > 0 Then
                ' An empty first column means no stored portal password, so the user is asked for
                ' one and it is saved before signing in.
                If Len(DS.Tables(0).Rows(0).Item(0).ToString.Trim) = 0 Then
                    MsgBox("Please Enter ITD Login Password", MsgBoxStyle.Information)

                    Dim frmsetpass As New frm_ITLoginDetail
                    frmsetpass.txtUserid.Text = Global_TAN
GETNEWPASS:
                    ' The dialog's password becomes passwordIT. It is saved through
                    ' UpdateITDPassword when webapp.ini exists, or into mstcompany otherwise.
                    If frmsetpass.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Tanno = Global_TAN
                        passwordIT = frmsetpass.txtpass.Text

                        ' Income tax department portal start
                        If File.Exists(Application.StartupPath & "\webapp.ini") Then
                            Dim lines As String() = IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                            If lines.Length >= 3 Then
                                If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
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
                            Dim idvalue As Integer? = UpdateITDPassword(str_Url, username, password, Global_TANNo, passwordIT).Result
                            Dim myInt As Integer = If(idvalue.HasValue, idvalue.Value, 0)
                        Else
                            ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(passwordIT, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, path)
                        End If

                        ' Income tax department portal end
                    End If
                Else
                    ' Appending "" turns a DBNull column into an empty string. The stored password
                    ' is then written back again through the same save path below.
                    Tanno = DS.Tables(0).Rows(0).Item("TANNo") & ""
                    passwordIT = DS.Tables(0).Rows(0).Item("ITDPassword") & ""

                    ' Income tax department portal start
                    If File.Exists(Application.StartupPath & "\webapp.ini") Then
                        Dim lines As String() = IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                        If lines.Length >= 3 Then
                            If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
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
                        Dim idvalue As Integer? = UpdateITDPassword(str_Url, username, password, Global_TANNo, passwordIT).Result
                        Dim myInt As Integer = If(idvalue.HasValue, idvalue.Value, 0)
                    Else
                        ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(passwordIT, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, path)
                    End If

                    ' Income tax department portal end
                End If
            Else
                ' When there is no company row at all, the password is asked for in the same way
                ' as when it is blank.
                Dim frmsetpass As New frm_ITLoginDetail
                frmsetpass.txtUserid.Text = Global_TAN
                If frmsetpass.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Tanno = Global_TAN
                    passwordIT = frmsetpass.txtpass.Text

                    ' Income tax department portal start
                    If File.Exists(Application.StartupPath & "\webapp.ini") Then
                        Dim lines As String() = IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                        If lines.Length >= 3 Then
                            If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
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
                        Dim idvalue As Integer? = UpdateITDPassword(str_Url, username, password, Global_TANNo, passwordIT).Result
                        Dim myInt As Integer = If(idvalue.HasValue, idvalue.Value, 0)
                    Else
                        ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(passwordIT, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, path)
                    End If
                    ' Income tax department portal end
                End If
            End If

            If strReceiptform = "28" Then
                strReceiptform = "27E"
            End If

            ' Late-bound portal client. CallMethod takes an argument array, and output values are
            ' read back from that array after each call.
            objPostActivity_IncomTax = New PostActivity("WebTelUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")

            Dim strerrormsg As String = ""
            ' SignIn arguments are the TAN, the password, two empty strings, and an error message
            ' slot that is read back from params(4) when sign-in fails.
            Dim params(4) As Object
            params(0) = Tanno
            params(1) = passwordIT
            params(2) = ""
            params(3) = ""
            params(4) = strerrormsg

            Dim blnflag As Boolean = objPostActivity_IncomTax.CallMethod("SignIn", params)

            If blnflag Then
                ' This local DataSet shadows the field. The result of getITR_ViewDataset is read
                ' from params(2) and its error text from params(3).
                Dim DS As New DataSet
                Dim bln As Boolean
                params = New Object() {Tanno, strReceiptform, DS, strerrormsg}

                bln = objPostActivity_IncomTax.CallMethod("getITR_ViewDataset", params)

                ' A failed view call stops without retrying; only a failed sign-in loops.
                If bln Then
                    DS = params(2)
                    ' GetReciptNo searches the returned statements starting from the quarter
                    ' before strReceiptQTR.
                    txtReceipt.Text = GetReciptNo(strReceiptQTR, DS)
                    Exit Sub
                Else
                    Dim errormsg As String = params(3).ToString()
                    MessageBox.Show("Unable to get Token No, Error : " & errormsg.ToString())
                    Exit Sub
                End If

            Else
                ' After a failed sign-in, the user id shown is Global_TANNo, and the re-entered
                ' password is saved before the retry.
                Dim errormsg As String = params(4).ToString()
                MessageBox.Show("Unable to Login department, Error : " & errormsg.ToString())
                Dim frmgetpass As New frm_ITLoginDetail
                frmgetpass.txtUserid.Text = Global_TANNo
                If frmgetpass.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Tanno = Global_TANNo
                    passwordIT = frmgetpass.txtpass.Text


                    ' Income tax department portal start
                    If File.Exists(Application.StartupPath & "\webapp.ini") Then
                        Dim lines As String() = IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                        If lines.Length >= 3 Then
                            If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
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
                        Dim idvalue As Integer? = UpdateITDPassword(str_Url, username, password, Global_TANNo, passwordIT).Result
                        Dim myInt As Integer = If(idvalue.HasValue, idvalue.Value, 0)
                    Else
                        ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(passwordIT, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, path)
                    End If
                    ' Income tax department portal end
                Else
                    ' Cancelling the password dialog ends the retry loop.
                    Exit Sub
                End If

            End If

            ' This line is reached only after a new password was entered and saved. Any exception,
            ' including one from the portal calls, ends the loop with a logged error and a
            ' message.
            GoTo GETTOKEN
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, Me.Name, "btnReceiptNo_Click")
            MsgBox("Unable to get Receipt No, Error : " & ex.Message, MsgBoxStyle.Information)
        End Try


    End Sub

    ''' <summary>
    ''' Walks back from quarter Qtr through getquarter steps 1 to 4 and returns the first usable
    ''' RRRNO from DS.Tables(0), matched on the FYear and Qtr text columns. Errors are logged and
    ''' shown, and whatever was found so far ("" if nothing) is returned.
    ''' </summary>
    Public Function GetReciptNo(ByVal Qtr As String, ByVal DS As DataSet) As String
        Dim strreturn As String = ""
        Dim intFYear As Integer

        Try
            Dim i As Integer = 1
            While i <= 4
                Dim FYear As String = ""
                Dim qrt As String = ""

                qrt = getquarter(i, Qtr)

                ' The year steps back by one once the walk passes quarter 1. With Global_FYear = Y
                ' and Qtr "q3", step 1 looks for Q2 of Y, step 2 Q1 of Y, step 3 Q4 of Y-1 and
                ' step 4 Q3 of Y-1. For "q1", every step uses Y-1.
                If Qtr.ToLower() = "q1" Then


                    intFYear = Global_FYear - 1
                    FYear = intFYear.ToString()
                ElseIf Qtr.ToLower() = "q2" Then
                    If i >= 2 Then
                        intFYear = Global_FYear - 1
                        FYear = intFYear.ToString()
                    Else
                        FYear = Global_FYear.ToString()
                    End If
                ElseIf Qtr.ToLower() = "q3" Then
                    If i >= 3 Then
                        intFYear = Global_FYear - 1
                        FYear = intFYear.ToString()
                    Else
                        FYear = Global_FYear.ToString()
                    End If
                ElseIf Qtr.ToLower() = "q4" Then
                    If i >= 4 Then
                        intFYear = Global_FYear - 1
                        FYear = intFYear.ToString()
                    Else
                        FYear = Global_FYear.ToString()
                    End If
                End If


                Dim DRR As DataRow()
                DRR = DS.Tables(0).Select("FYear='" & FYear & "' and Qtr='" & "Q" & qrt & "'")


                If DRR.Length > 0 Then
                    ' Rows whose RRRNO reads "Not applicable" (any case, trimmed) are skipped. If
                    ' all matching rows are like that, the walk moves on to the next step.
                    For Each row As DataRow In DRR
                        If row("RRRNO").ToString.Trim.ToLower <> "Not applicable".ToLower Then
                            strreturn = row("RRRNO").ToString
                            Exit While
                        End If
                    Next

                Else
                    ' When the stepped quarter has no rows, the current quarter string itself is
                    ' tried, with Global_FYear for q1 and the step's year otherwise. Its first row
                    ' gives RRRNO, or AckNo when RRRNO is "Not applicable", and either result ends
                    ' the walk.
                    If Qtr.ToLower() = "q1" Then
                        FYear = Global_FYear.ToString()
                    End If

                    Dim DRRTwo As DataRow()
                    DRRTwo = DS.Tables(0).Select("FYear='" & FYear & "' and Qtr='" & Qtr.Trim() & "'")
                    If DRRTwo.Length > 0 Then
                        If DRRTwo(0).Item("RRRNO").ToString.Trim.ToLower <> "Not applicable".ToLower Then
                            strreturn = DRRTwo(0).Item("RRRNO").ToString
                            Exit While
                        ElseIf DRRTwo(0).Item("RRRNO").ToString.Trim.ToLower = "Not applicable".ToLower Then
                            strreturn = DRRTwo(0).Item("AckNo").ToString
                            Exit While
                        End If
                    End If
                End If
                i = i + 1
            End While
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, Me.Name, "GetReciptNo")
            MsgBox("Unable to read Receipt No, Error : " & ex.Message, MsgBoxStyle.Information)
        End Try

        Return strreturn
    End Function

    ''' <summary>
    ''' Re-enables the box for typing but does not restore earlier text. PrintReciept only records
    ''' the choice.
    ''' </summary>
    Private Sub OptYes_Click(sender As Object, e As EventArgs) Handles OptYes.Click
        PrintReciept = True
        txtReceipt.Enabled = True
        txtReceipt.Focus()
    End Sub

    Private Sub FrmReceiptno_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' Brings the dialog to the front of the window order each time it is activated.
        Me.BringToFront()
    End Sub
End Class
