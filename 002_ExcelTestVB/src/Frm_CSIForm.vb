''' <summary>
''' From AY 2024 the CSI file is downloaded on the income-tax portal with a mobile OTP. This
''' form takes the file the user downloaded there and puts it where the validation looks for
''' it (TDSCSIFile folder, TDSCSI.csi).
''' </summary>
Public Class Frm_CSIForm
    Private Sub Frm_CSIForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dialog As New OpenFileDialog
            dialog.Filter = "CSI File (*.csi)|*.csi|All Files (*.*)|*.*"
            If dialog.ShowDialog() = DialogResult.OK Then txtPath.Text = dialog.FileName
        End Using
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If Not System.IO.File.Exists(txtPath.Text) Then
            MessageBox.Show("Please select the CSI file downloaded from the Income Tax portal.", "Web-e-Tds", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        System.IO.File.Copy(txtPath.Text, TDSCSIFile & "\TDSCSI.csi", True)
        IsManualCSIFile = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        IsManualCSIFile = False
        Me.Close()
    End Sub
End Class
