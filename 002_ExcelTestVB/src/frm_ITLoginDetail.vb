''' <summary>
''' Asks for the income-tax portal user id and password; the callers read txtUserid and txtpass
''' after ShowDialog returns OK.
''' </summary>
Public Class frm_ITLoginDetail
    Private Sub frm_ITLoginDetail_Load(sender As Object, e As EventArgs) Handles Me.Load
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtUserid.Text.Trim = "" OrElse txtpass.Text = "" Then
            MessageBox.Show("Please enter user id and password.", "Web-e-Tds", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
