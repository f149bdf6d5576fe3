Imports System.Reflection
Imports ExcelTestVB

' The return text file, written behind the licence check as a try would: the workbook is
' verified, then GetTextdata writes the file that Generatefile would have saved.
<Settled>
Public Class GenerateTests
    Friend Shared Function Generate(form As String, Optional keep As Boolean = False) As String()
        Dim main = MainProgramTests.Open("Regular" & form & ".xlsm", form)
        main.VerifyData_Brasatia_ETDS()
        Assert.True(main.LVErrorList.Items.Count = 0, String.Join(vbLf, main.LVErrorList.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(4).Text & " " & i.SubItems(5).Text)))
        GetType(Frm_ExcelUtility).GetMethod("getDeductorType", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, Nothing)
        MdlMain.strRecYesNo = "No"
        MdlMain.savewhere = Path.Combine(Path.GetTempPath(), "eTDS" & form & "-" & Guid.NewGuid().ToString("N") & ".txt")
        Try
            main.GetTextdata()
            Return File.ReadAllLines(MdlMain.savewhere)
        Finally
            If Not keep Then File.Delete(MdlMain.savewhere)
        End Try
    End Function

    ' Header, batch, challan and deductee records: their counts and totals match the sheets, and
    ' the challan sheet's headings stay as they were.
    <Theory>
    <InlineData("24Q", 2, 7)>
    <InlineData("26Q", 2, 10)>
    <InlineData("27Q", 1, 10)>
    <InlineData("27EQ", 1, 11)>
    Public Sub TheFileHoldsTheSheetsChallansAndDeductees(form As String, deductees As Integer, taxColumn As Integer)
        Dim records = Generate(form).Select(Function(l) l.Split("^"c)).ToList()
        Dim challanTotal As Double = Val(MdlMain.sheetChallan.Cells(3, 8).DisplayText)
        Dim deducteeTax As Double = Enumerable.Range(2, deductees).Sum(Function(r) Val(MdlMain.sheet.Cells(r, taxColumn).DisplayText))
        Assert.Equal({"FH", "BH", "CD"}, records.Take(3).Select(Function(f) f(1)))
        Assert.Equal(records.Count, CInt(records.Last()(0)))
        Dim batch = records(1)
        Assert.Equal(form, batch(4))
        Assert.Equal("1", batch(3))
        Assert.Equal(challanTotal, Val(batch(Array.IndexOf(batch, "N", 40) + 1)))
        Dim challan = records(2)
        Assert.True(deductees = CInt(challan(4)), String.Join(vbLf, records.Select(Function(f) String.Join("^", f))))
        Assert.Equal(challanTotal, Val(challan(21)))
        Dim deducteeRecords = records.Where(Function(f) f(1) = "DD").ToList()
        Assert.Equal(deductees, deducteeRecords.Count)
        Assert.Equal(deducteeTax, deducteeRecords.Sum(Function(f) Val(f(13))))
        Assert.Equal("Rs.", MdlMain.sheetChallan.Cells(2, 8).DisplayText)
        If form = "24Q" Then Assert.Equal("0", MdlMain.sheetChallan.Cells(3, 9).DisplayText) ' its cash challan's blank cheque/DD number
    End Sub

    ' Validate text file: the FVU utility (java and its jar, found through cmd's "where java" on
    ' PATH) turns a readable return file into the .fvu, and Timer2 is set to offer the upload.
    <Fact>
    Public Sub ValidatingTheGeneratedFileWritesTheFvu()
        Dim hostPrograms As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "bin", "host"))
        Environment.SetEnvironmentVariable("PATH", hostPrograms & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Generate("26Q", keep:=True)
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Try
            GetType(Frm_ExcelUtility).GetMethod("ValidateTextFileToolStripMenuItem_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, {Nothing, EventArgs.Empty})
            Assert.True(File.Exists(Path.ChangeExtension(MdlMain.savewhere, ".fvu")))
            Assert.False(File.Exists(Path.ChangeExtension(MdlMain.savewhere, ".err")))
            Assert.True(main.Timer2.Enabled)
        Finally
            For Each ext In {".txt", ".fvu", ".err"}
                File.Delete(Path.ChangeExtension(MdlMain.savewhere, ext))
            Next
            main.Dispose() ' with its armed Timer2, which would offer the upload in a later test
        End Try
    End Sub
End Class
