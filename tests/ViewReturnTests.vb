Imports System.Reflection
Imports ExcelTestVB

' View Return: the workbook is verified, and its deductor, challans and deductees are written into
' the return report, an RTF under TDS_Report that is then handed to the system's program for .rtf.
<Settled>
Public Class ViewReturnTests
    ' Clicks View Return as the menu does and returns the report's text. Mono opens no document
    ' with the system's program, so the program then says it could not open the report: that
    ' message, and any other, is answered.
    Private Shared Function ViewReturn(main As Frm_ExcelUtility, report As String) As String
        ' The templates ship next to the program; in a test the running program is the test host.
        Dim built As String = AppDomain.CurrentDomain.BaseDirectory
        For Each template As String In Directory.GetFiles(built, "*.rtf").Concat(Directory.GetFiles(Path.Combine(built, "Reports"), "*.rtf", SearchOption.AllDirectories))
            Dim target As String = Path.Combine(Application.StartupPath, template.Substring(built.Length).TrimStart("/"c))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(template, target, True)
        Next
        Dim output As String = Path.Combine(Application.StartupPath, "TDS_Report", report)
        File.Delete(output)
        Using answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox)).ToList()
                                            box.Close()
                                        Next
                                    End Sub
            answer.Start()
            GetType(Frm_ExcelUtility).GetMethod("ViewReturnMenu_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, {main, EventArgs.Empty})
        End Using
        Return File.ReadAllText(output)
    End Function

    ' The deductor's name and TAN, each challan's BSR code and number, and each deductee's PAN
    ' and name, as the sheets hold them.
    Private Shared Sub AssertHoldsTheWorkbook(rtf As String, deductees As Integer)
        Assert.Contains(MdlMain.sheetDeductor.Cells(2, 1).DisplayText, rtf)
        Assert.Contains(MdlMain.sheetDeductor.Cells(0, 1).DisplayText, rtf)
        Assert.Contains(MdlMain.sheetChallan.Cells(3, 10).DisplayText, rtf)
        Assert.Contains(MdlMain.sheetChallan.Cells(3, 13).DisplayText, rtf)
        For r As Integer = 2 To deductees + 1
            Assert.Contains(MdlMain.sheet.Cells(r, 2).DisplayText, rtf)
            Assert.Contains(MdlMain.sheet.Cells(r, 4).DisplayText, rtf)
        Next
    End Sub

    ' No deductee gives a reason for non-deduction, so none is kept for the certificate check.
    <Fact>
    Public Sub The26QReportHoldsTheDeductorChallanAndDeductees()
        MdlMain.CertificateReason = ""
        Dim rtf As String = ViewReturn(MainProgramTests.Open("Regular26Q.xlsm", "26Q"), "Report_26Q_Return.rtf")
        AssertHoldsTheWorkbook(rtf, 2)
        Assert.Equal("", MdlMain.CertificateReason)
    End Sub

    <Fact>
    Public Sub The27QReportHoldsTheDeductorChallanAndDeductees()
        Dim rtf As String = ViewReturn(MainProgramTests.Open("Regular27Q.xlsm", "27Q"), "Report_of_Return_27Q.rtf")
        AssertHoldsTheWorkbook(rtf, 1)
    End Sub

    ' A small payment whose tax at its rate rounds to nothing (50 at 1%), on which a TDS of 1 was
    ' deducted and deposited, stays with its challan in the report.
    <Fact>
    Public Sub ASmallPaymentWithTaxDeductedStaysWithItsChallan()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        For Each c As Integer In {10, 13, 15}
            MdlMain.sheet.Cells(2, c).SetValue(999)
            MdlMain.sheet.Cells(3, c).SetValue(1)
        Next
        MdlMain.sheet.Cells(3, 5).SetValue(50)
        AssertHoldsTheWorkbook(ViewReturn(main, "Report_26Q_Return.rtf"), 2)
    End Sub

    ' Above 6000 deductees the 26Q report is written challan by challan into numbered pages under
    ' TDS_Report\Report_26Q_Return (0 the main page and the challans, then one per challan, then
    ' the verification) and merged. Here the sample's challan and first deductee are repeated:
    ' seven challans paying 860 deductees each.
    <Fact>
    Public Sub AHeavy26QReportIsWrittenInPagesAndMerged()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim challans = MdlMain.sheetChallan, deductees = MdlMain.sheet
        For k As Integer = 1 To 7
            For c As Integer = 0 To 16
                challans.Cells(2 + k, c).Value = challans.Cells(3, c).Value
            Next
            challans.Cells(2 + k, 0).SetValue(k)
            challans.Cells(2 + k, 2).SetValue(430000)
            challans.Cells(2 + k, 8).SetValue(430000)
            challans.Cells(2 + k, 13).SetValue(12344 + k)
            For d As Integer = 0 To 859
                Dim r As Integer = 2 + (k - 1) * 860 + d
                For c As Integer = 0 To 20
                    deductees.Cells(r, c).Value = deductees.Cells(2, c).Value
                Next
                deductees.Cells(r, 17).SetValue(12344 + k)
                deductees.Cells(r, 18).SetValue(k)
            Next
        Next
        Dim rtf As String = ViewReturn(main, "Report_26Q_Return.rtf")
        Dim pages As String = Path.Combine(Application.StartupPath, "TDS_Report", "Report_26Q_Return")
        Assert.Equal(Enumerable.Range(0, 9).Select(Function(n) n & ".rtf"), Directory.GetFiles(pages).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) Val(f)))
        AssertHoldsTheWorkbook(rtf, 1)
        Assert.Equal(6020, Text.RegularExpressions.Regex.Matches(rtf, deductees.Cells(2, 2).DisplayText).Count)
        For k As Integer = 1 To 7
            Assert.Contains(CStr(12344 + k), rtf)
        Next
    End Sub
End Class
