Imports System.Reflection
Imports ExcelTestVB

' Verify data: every check the program holds for the form type runs over the sheets; failing
' cells turn red and are listed; VerifySuccessfully is set only when nothing failed.
<Settled>
Public Class VerifyTests
    Private Shared Function Verify(file As String, form As String) As Frm_ExcelUtility
        Dim main = MainProgramTests.Open(file, form)
        main.VerifyData_Brasatia_ETDS()
        Return main
    End Function

    Private Shared Function Errors(main As Frm_ExcelUtility) As List(Of String)
        Return main.LVErrorList.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" | ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList()
    End Function

    Private Shared Function Verified(main As Frm_ExcelUtility) As Boolean
        Return CBool(GetType(Frm_ExcelUtility).GetField("VerifySuccessfully", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main))
    End Function

    <Theory>
    <InlineData("24Q")>
    <InlineData("26Q")>
    <InlineData("27Q")>
    <InlineData("27EQ")>
    Public Sub ACleanReturnVerifies(form As String)
        Dim main = Verify("Regular" & form & ".xlsm", form)
        Assert.True(Errors(main).Count = 0, String.Join(vbLf, Errors(main)))
        Assert.True(Verified(main))
    End Sub

    ' The samples carry a bad TAN (MUMA1234, listed as written in the deductor sheet) and a bad
    ' PAN; the 26Q one also a deduction date before the quarter and an empty deductee name.
    <Theory>
    <InlineData("24Q", 3)>
    <InlineData("26Q", 2)>
    <InlineData("27Q", 2)>
    <InlineData("27EQ", 2)>
    Public Sub MistakesAreListedAndPaintedRed(form As String, panColumn As Integer)
        Dim main = Verify("Errors" & form & ".xlsm", form)
        Dim found = Errors(main)
        Assert.True(found.Any(Function(e) e.Contains("| 1 | MUMA1234 | Invalid TAN")), String.Join(vbLf, found))
        Assert.True(found.Any(Function(e) e.Contains("Invalid PAN")), String.Join(vbLf, found))
        Assert.Equal(Drawing.Color.Red.ToArgb(), MdlMain.sheet.Cells(2, panColumn).FillColor.ToArgb())
        If form = "26Q" Then
            Assert.Contains("4 | Invalid Date On which tax deducted", String.Join(vbLf, found.Select(Function(e) e.Split("|"c)(2).Trim & " | " & e.Split("|"c)(4).Trim)))
            Assert.Contains(found, Function(e) e.Contains("Invalid Deductee Name"))
        End If
        Assert.False(Verified(main))
    End Sub

    ' A run that meets a bad cell lists it and goes on: a 27EQ collection date after today, a 27Q
    ' section that applies from a date on a row without its payment date.
    <Fact>
    Public Sub AFutureCollectionDateIsListed()
        Dim main = MainProgramTests.Open("Regular27EQ.xlsm", "27EQ")
        MdlMain.sheet.Cells(2, 15).Value = "15/06/2099"
        main.VerifyData_Brasatia_ETDS()
        Assert.Contains(Errors(main), Function(e) e.Contains("| Invalid Date On which tax deducted | P3"))
        Assert.False(Verified(main))
    End Sub

    <Fact>
    Public Sub ASectionWithoutItsPaymentDateIsListed()
        Dim main = MainProgramTests.Open("Regular27Q.xlsm", "27Q")
        MdlMain.sheet.Cells(2, 0).Value = "194T"
        MdlMain.sheet.Cells(2, 6).Value = ""
        Using dialogs As New Dialogs()
            main.VerifyData_Brasatia_ETDS()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Contains(Errors(main), Function(e) e.Contains("Applicable w.e.f - 01/04/2025 Onward"))
    End Sub

    ' A second 27Q deductee without a deduction date (nor the year-end flag) is checked like the first.
    <Fact>
    Public Sub ADeducteeWithoutDeductionDateDoesNotEndTheCheck()
        Dim main = MainProgramTests.Open("Regular27Q.xlsm", "27Q")
        For c As Integer = 0 To 40
            MdlMain.sheet.Cells(3, c).Value = MdlMain.sheet.Cells(2, c).Value
        Next
        MdlMain.sheet.Cells(3, 7).Value = ""
        MdlMain.sheet.Cells(3, 14).Value = ""
        MdlMain.sheet.Cells(3, 24).Value = ""
        Using dialogs As New Dialogs()
            main.VerifyData_Brasatia_ETDS()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Contains(Errors(main), Function(e) e.Contains("| 4 |") AndAlso e.Contains("Invalid Country"))
    End Sub

    ' A TAN with a letter too many, and a challan amount that is text, are caught.
    <Fact>
    Public Sub AnOverlongTanAndATextAmountAreCaught()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        MdlMain.sheetDeductor.Cells(0, 1).Value = "MUMA12345BX"
        MdlMain.sheetChallan.Cells(3, 3).Value = "abc"
        main.VerifyData_Brasatia_ETDS()
        Assert.Contains(Errors(main), Function(e) e.Contains("| 1 | MUMA12345BX | Invalid TAN"))
        Assert.Equal(Drawing.Color.Red.ToArgb(), MdlMain.sheetChallan.Cells(3, 3).FillColor.ToArgb())
    End Sub

    ' A PAN must be the whole text, MANIPUR is a state, and a GSTN beside a placeholder PAN is
    ' listed.
    <Fact>
    Public Sub APanStateAndGstnAreCheckedAsTheReturnTakesThem()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        MdlMain.sheet.Cells(2, 2).Value = "ABCPS1234KX"
        MdlMain.sheetDeductor.Cells(9, 1).Value = "MANIPUR"
        MdlMain.sheetDeductor.Cells(1, 1).Value = "PANNOTAVBL"
        MdlMain.sheetDeductor.Cells(18, 2).Value = "27AAACS1234F1Z5"
        main.VerifyData_Brasatia_ETDS()
        Dim found = Errors(main)
        Assert.Contains(found, Function(e) e.Contains("| ABCPS1234KX | Invalid PAN |"))
        Assert.NotEqual(Drawing.Color.Red.ToArgb(), MdlMain.sheetDeductor.Cells(9, 1).FillColor.ToArgb())
        Assert.Contains(found, Function(e) e.Contains("| 27AAACS1234F1Z5 | Invalid GSTN."))
    End Sub

    ' A workbook without its year (AccYear as such a workbook gives it) is still checked to the
    ' deductor sheet's end, where the return's totals are written, and does not pass as verified.
    <Fact>
    Public Sub AWorkbookWithoutItsYearIsCheckedToTheEnd()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        MdlMain.sheetDeductor.Cells(29, 1).Value = ""
        MdlMain.AccYear = ""
        Using dialogs As New Dialogs()
            main.VerifyData_Brasatia_ETDS()
        End Using
        Assert.NotEqual("", MdlMain.sheetDeductor.Cells(35, 1).DisplayText)
        Assert.False(Verified(main))
    End Sub

    ' A 24Q deductee without a serial, whose place in the list is a serial another row holds, is
    ' kept beside it.
    <Fact>
    Public Sub A24QDeducteeWithoutASerialIsKept()
        Dim main = MainProgramTests.Open("Regular24Q.xlsm", "24Q")
        MdlMain.sheet.Cells(2, 0).Value = 2
        MdlMain.sheet.Cells(3, 0).Value = ""
        Using dialogs As New Dialogs()
            main.VerifyData_Brasatia_ETDS()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Equal(2, MdlMain.DT_DeducteeDetails.Rows.Count)
        Assert.True(Verified(main))
    End Sub

    ' 194G after 01/10/2024 at the higher rate of 5 (twice 2, at least 5) with reason U is valid.
    <Fact>
    Public Sub AHigherRateOfFiveFor194GIsAccepted()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        MdlMain.sheet.Cells(2, 0).Value = "194G"
        MdlMain.sheet.Cells(2, 8).Value = 5
        MdlMain.sheet.Cells(2, 19).Value = "U"
        main.VerifyData_Brasatia_ETDS()
        Assert.DoesNotContain(Errors(main), Function(e) e.Contains("Invalid Higher deduction rate"))
    End Sub
End Class
