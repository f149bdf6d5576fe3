''' <summary>
''' Collects a host name, user name and password and keeps them in webapp.ini in the application's
''' startup folder as three lines in that order. Save checks that all three fields are filled in and
''' then rewrites the file only if it already exists, so it never creates the file. On load, when
''' WebLogin_core is set, the fields are refilled from that file. Both the save and load paths
''' encrypt or decrypt each line through EncryptionHelper unless webencrypt.ini is present, which
''' marks the lines as plain text.
''' </summary>
Public Class Frm_WebCore
    Private Sub Btn_save_Click(sender As Object, e As EventArgs) Handles Btn_save.Click
        If Txt_hostname.Text.Trim.Length = 0 Then
            MessageBox.Show("Host Name required.", "Web-e-TDS")
            Exit Sub
        ElseIf Txt_username.Text.Trim.Length = 0 Then
            MessageBox.Show("User Name required.", "Web-e-TDS")
            Exit Sub
        ElseIf Txt_password.Text.Trim.Length = 0 Then
            MessageBox.Show("Password required.", "Web-e-TDS")
            Exit Sub
        End If
        ' The caller sees OK once the checks pass, even if the write below throws.
        DialogResult = DialogResult.OK
        Try
            Dim strIniFile As String = Application.StartupPath & "\webapp.ini"
            If IO.File.Exists(strIniFile) Then
                Dim fInfo As IO.FileInfo
                fInfo = New IO.FileInfo(strIniFile)
                If fInfo.Length >= 0 Then
                    ' The readers of webapp.ini take its lines as plain text only when webencrypt.ini
                    ' exists, and decrypt them otherwise, so the lines are written the same way.
                    Dim plainText As Boolean = IO.File.Exists(Application.StartupPath & "\webencrypt.ini")
                    ' False overwrites the file, so it holds exactly these three lines, in the
                    ' order that Load reads them as indexes 0, 1 and 2.
                    Using sWriter As New IO.StreamWriter(strIniFile, False)
                        For Each value As String In {Txt_hostname.Text.Trim, Txt_username.Text.Trim, Txt_password.Text.Trim}
                            sWriter.WriteLine(If(plainText, value, EncryptionHelper.Encrypt(value)))
                        Next
                    End Using
                End If
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            CreateLog(ex, Me.Name, "Btn_save_Click")
        End Try
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Frm_WebCore_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If WebLogin_core Then
            If IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                Dim strwString() As String = IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                ' At least three lines are needed; a shorter file leaves the fields empty, and any
                ' lines past the third are ignored.
                If strwString.Length > 2 Then
                    If Not IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                        strwString = {EncryptionHelper.Decrypt(strwString(0)), EncryptionHelper.Decrypt(strwString(1)), EncryptionHelper.Decrypt(strwString(2))}
                    End If
                    Txt_hostname.Text = If(strwString.Length > 0, strwString(0), "")
                    Txt_username.Text = If(strwString.Length > 0, strwString(1), "")
                    Txt_password.Text = If(strwString.Length > 0, strwString(2), "")
                End If
            End If
        End If
    End Sub

    Private Sub Chk_Password_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Password.CheckedChanged
        If Chk_Password.Checked = True Then
            ' ChrW(0) shows the typed characters, and "*" masks them again.
            Txt_password.PasswordChar = ChrW(0)
        Else
            Txt_password.PasswordChar = "*"
        End If
    End Sub
End Class
