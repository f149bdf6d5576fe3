''' <summary>
''' Shows the lower-deduction certificates downloaded from TRACES.
''' </summary>
Public Class FrmCertification
    Public Sub filldata(ByVal dt As DataTable, ByVal filter As String)
        Dim view As New DataView(dt)
        ' RowFilter takes a DataView filter expression; an empty string keeps every row of dt.
        view.RowFilter = filter
        dgvCertificate.DataSource = view
        ' view.Count is the number of rows left after filtering, not the size of dt.
        lblCount.Text = "Certificates : " & view.Count
    End Sub

    Private Sub FrmCertification_Load(sender As Object, e As EventArgs) Handles Me.Load
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
