Partial Module Mdl_ReportViewer

    ''' <summary>
    ''' Takes one deductee row out of its table. Report_26_RTF_New passes every row of
    ''' DT_DeducteeDetails whose Rate is 0, so those deductees are left out of the annexures and
    ''' of the deductee copy the report works on. The row is removed outright rather than marked
    ''' deleted, so code that later walks DT_DeducteeDetails.Rows never meets a deleted row.
    ''' </summary>
    Private Sub DeleteRows_DeducteeDetails(ByVal row As DataRow)
        row.Table.Rows.Remove(row)
    End Sub

End Module
