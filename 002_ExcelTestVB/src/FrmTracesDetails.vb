Imports System.IO
Imports System.Windows.Forms
Imports WebControlCS
Public Class FrmTracesDetails

    ''' <summary>
    ''' Set in the Load handler from SearchOSDrivePath and passed to every local database call, so
    ''' it must be filled before gettaninfo runs.
    ''' </summary>
    Dim TdsFilePath As String
    ''' <summary>
    ''' These hold the URL, user name and password read from webapp.ini by the update button, and
    ''' they stay on the form between clicks.
    ''' </summary>
    Dim str_Url As String = "", username As String = "", password As String = ""
    ''' <summary>
    ''' If webapp.ini exists, the update goes through the web calls. Otherwise the local
    ''' TANRegistration table is updated or inserted. Either way the form then closes, except when
    ''' the ini file has too few lines.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim ds As New DataSet
        Dim CheckIniFileExist As Boolean = False
        If File.Exists(Application.StartupPath & "\webapp.ini") Then
            CheckIniFileExist = True
            Dim iniFile As String() = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
            ' The first three lines are taken as URL, user name and password in that order, and
            ' any further lines are ignored. With fewer lines the method shows a message and
            ' leaves the form open.
            If iniFile.Length >= 3 Then
                ' When webencrypt.ini is present, the three lines are used as written. When it is
                ' absent, each line is passed through EncryptionHelper.Decrypt first.
                If File.Exists(Application.StartupPath & "\webencrypt.ini") Then

                    str_Url = iniFile(0)
                    username = iniFile(1)
                    password = iniFile(2)
                Else
                    str_Url = EncryptionHelper.Decrypt(iniFile(0))
                    username = EncryptionHelper.Decrypt(iniFile(1))
                    password = EncryptionHelper.Decrypt(iniFile(2))
                End If

            Else
                MessageBox.Show("webapp.ini does not have enough values.")
                Exit Sub
            End If

        End If

        If CheckIniFileExist = True Then
            CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")

            Dim dt As DataTable

            ' Reading .Result blocks the UI thread until the web call finishes.
            dt = GetTANRegistrationList(str_Url, username, password, Global_TAN).Result
            ds.Tables.Add(dt)

            Dim IsRegChecked As Boolean = False

            ' Any returned row counts as an existing registration, and that flag is passed to
            ' UpdateTANRegistration.
            If ds.Tables(0).Rows.Count > 0 Then


                IsRegChecked = True

            Else

                IsRegChecked = False

            End If

            If UpdateTANRegistration(str_Url, username, password, Global_TANNo, txtUserID.Text, txtPassword.Text, txtTan.Text, IsRegChecked).Result Then
                MessageBox.Show("Updated Successful.")
            Else
                MessageBox.Show("Not Updated Successful.")
            End If

        Else

            ' The local lookup is keyed on Global_TANNo. If a row matches it is updated, and since
            ' the update also rewrites tanregno, the TAN typed in the text box becomes the new
            ' key. If no row matches, a new row is inserted.
            ds = GetDataSet("select strUserName,strPassword,tanregno from TANRegistration where tanregno ='" & SqlText(Global_TANNo) & "'", DatabaseComp_Main, TdsFilePath)

            If ds.Tables(0).Rows.Count > 0 Then

                ExecuteNonQuery("update TANRegistration set strUserName='" & SqlText(txtUserID.Text) & "',strPassword='" & SqlText(txtPassword.Text) & "',tanregno='" & SqlText(txtTan.Text) & "' where tanregno='" & SqlText(Global_TANNo) & "'", DatabaseComp_Main, TdsFilePath)

                MessageBox.Show("Updated Successful.")

            Else
                ExecuteNonQuery("insert into TANRegistration (strUserName,strPassword,tanregno) values ('" & SqlText(txtUserID.Text) & "','" & SqlText(txtPassword.Text) & "','" & SqlText(txtTan.Text) & "')", DatabaseComp_Main, TdsFilePath)

                MessageBox.Show("Updated Successful.")
            End If

        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value fits inside a quoted SQL literal, so O'Neil becomes
    ''' O''Neil. A Nothing value becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' The default button is No. Yes sets SkipToProceed to True and No sets it to False, and
        ' the form closes in both cases.
        If MessageBox.Show("Do you want to skip validate certificate ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            Me.Close()
            SkipToProceed = True
        Else
            Me.Close()
            SkipToProceed = False
        End If
    End Sub

    ''' <summary>
    ''' Ticking the box shows the password text, and unticking it masks the text with asterisks
    ''' again.
    ''' </summary>
    Private Sub checkBox1_CheckedChanged(sender As Object, e As EventArgs) Handles checkBox1.CheckedChanged
        If checkBox1.Checked = True Then
            txtPassword.PasswordChar = ""
        Else
            txtPassword.PasswordChar = "*"
        End If
    End Sub
    ''' <summary>
    ''' The order matters because gettaninfo needs TdsFilePath. Afterwards txtTan is always reset to
    ''' Global_TANNo, whatever was stored.
    ''' </summary>
    Private Sub FrmTracesDetails_Load(sender As Object, e As EventArgs) Handles Me.Load
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)           'Background and foreground color of this form as per theme
        TdsFilePath = SearchOSDrivePath()
        gettaninfo()
        txtTan.Text = Global_TANNo
    End Sub
    ''' <summary>
    ''' Fills the three text boxes from the first matching row. If no row matches, they are left
    ''' unchanged. A blank stored TAN falls back to Global_TANNo when that is non-empty.
    ''' </summary>
    Private Sub gettaninfo()
        Dim ds As New DataSet
        ds = GetDataSet("select strUserName,strPassword,tanregno from TANRegistration where tanregno ='" & SqlText(Global_TANNo) & "'", DatabaseComp_Main, TdsFilePath)
        If ds.Tables(0).Rows.Count > 0 Then
            txtUserID.Text = ds.Tables(0).Rows(0)("strUserName").ToString().Trim()
            txtPassword.Text = ds.Tables(0).Rows(0)("strPassword").ToString().Trim()
            txtTan.Text = ds.Tables(0).Rows(0)("tanregno").ToString().Trim()
            If txtTan.Text.Trim() = "" Then
                If Global_TANNo.Length > 0 Then
                    txtTan.Text = Global_TANNo
                End If
            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub
End Class
