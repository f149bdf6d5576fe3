''' <summary>
''' Collects form, filing, quarter and FVU version, closing with OK only when all four hold text,
''' and locks preset quarter and form choices on load.
''' </summary>
Public Class FrmFVU_Uplaod
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Checks only that each text is non-empty, not that it matches a list item; otherwise the
        ' dialog stays open.
        If cmbForm.Text.Length > 0 _
            AndAlso txtFVUVersion.Text.Length > 0 _
            AndAlso cmbFiling.Text.Length > 0 _
            AndAlso cmbQtr.Text.Length > 0 Then

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("Please select options properly.", "Web-e-TDS")
        End If
    End Sub

    Private Sub FrmFVU_Uplaod_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbForm.SelectedIndex = 0
        cmbFiling.SelectedIndex = 0
        cmbQtr.SelectedIndex = 0

        If nQuarter.Length > 0 Then
            cmbQtr.Text = nQuarter
            cmbQtr.Enabled = False
        End If

        If FormName.Length > 0 Then
            ' A preset of "28" is shown as "27EQ"; any other preset is shown as given.
            If FormName = "28" Then
                cmbForm.Text = "27EQ"
                cmbForm.Enabled = False

            Else
                cmbForm.Text = FormName
                cmbForm.Enabled = False
            End If
        End If

        txtFVUVersion.Text = GetFVUVersion()
    End Sub
End Class
