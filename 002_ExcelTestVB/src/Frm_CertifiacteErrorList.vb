''' <summary>
''' Lists the deductee entries that do not match their lower-deduction certificates
''' (FillArray), or the challans booked beyond their unconsumed balance (setOption
''' "EXCESS_DEPOSIT"). Proceed sets SkipToProceed, which the generation reads afterwards.
''' </summary>
Public Class Frm_CertifiacteErrorList
    Public Sub FillArray(ByVal list As ArrayList)
        lblTitle.Text = "The following entries do not match the certificates downloaded from TRACES."
        FillList({"Name", "PAN", "Section", "Date", "Amount", "Rate", "Certificate No.", "Error"}, list)
    End Sub

    ''' <summary>
    ''' Any mode other than "EXCESS_DEPOSIT" leaves the title and the list as they were.
    ''' </summary>
    Public Sub setOption(ByVal mode As String, ByVal list As ArrayList)
        If mode = "EXCESS_DEPOSIT" Then
            lblTitle.Text = "The following challans are booked beyond their unconsumed balance."
            FillList({"Challan No.", "Challan Date", "Challan Amount", "Unconsumed Amount", "Booked Amount", "Excess Amount", "Quarter"}, list)
        End If
    End Sub

    ''' <summary>
    ''' Columns and items are cleared first, so each call replaces what the previous call showed;
    ''' every column is 110 pixels wide.
    ''' </summary>
    Private Sub FillList(ByVal columns() As String, ByVal list As ArrayList)
        lvError.Columns.Clear()
        lvError.Items.Clear()
        For Each column As String In columns
            lvError.Columns.Add(column, 110)
        Next
        ' Each entry must be an Array: element 0 becomes the item text and the later elements fill
        ' the next columns in order. An entry of another type throws InvalidCastException.
        For Each values As Array In list
            Dim item As New ListViewItem(Convert.ToString(values.GetValue(0)))
            For i As Integer = 1 To values.Length - 1
                item.SubItems.Add(Convert.ToString(values.GetValue(i)))
            Next
            lvError.Items.Add(item)
        Next
    End Sub

    Private Sub Frm_CertifiacteErrorList_Load(sender As Object, e As EventArgs) Handles Me.Load
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)
        ' Reset on load, so closing by the window's close box leaves SkipToProceed False, as
        ' Cancel does.
        SkipToProceed = False
    End Sub

    Private Sub btnProceed_Click(sender As Object, e As EventArgs) Handles btnProceed.Click
        SkipToProceed = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        SkipToProceed = False
        Me.Close()
    End Sub
End Class
