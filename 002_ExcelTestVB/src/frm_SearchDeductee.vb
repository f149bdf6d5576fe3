''' <summary>
''' Lets the user choose a deductee name, filled from Frm_ExcelUtility when the form loads, and
''' hands a search back to that form.
''' </summary>
Public Class frm_SearchDeductee
    Private Sub FillDeductee()
        cboDeductee.Items.Clear()
    End Sub
    Private Sub Search_Deductee_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            cboDeductee.Items.Clear()
            StartWaiting("Please Wait ..............")
            cboDeductee.Items.AddRange(Frm_ExcelUtility.FillCombo("DeducteeName").Items.Cast(Of String)().ToArray)
            ' An empty list makes this line throw, and the catch then closes the wait display and
            ' shows the message.
            cboDeductee.SelectedIndex = 0
            FinishWaiting()
        Catch ex As Exception
            FinishWaiting()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        ' Only the first four characters of the chosen text are sent, or fewer when the text is
        ' shorter, together with the "PARTY NAME" key.
        Frm_ExcelUtility.SearchDeducteebyFilter(cboDeductee.Text.Substring(0, Math.Min(4, cboDeductee.Text.Length)), "PARTY NAME")
    End Sub
End Class
