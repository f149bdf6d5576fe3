Imports System.Diagnostics
Imports ExcelTestVB

' The program keeps its state in module globals, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The start of the main program: on a workbook with a form type, and without arguments.
<Settled>
Public Class MainProgramTests
    Friend Shared Function Sample(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function

    ' Opens a sample as the start does, in a process that has not yet generated a file (the
    ' deductor type is only set by a generation).
    Friend Shared Function Open(file As String, form As String) As Frm_ExcelUtility
        mdlData.DeductorType = ""
        Dim main As New Frm_ExcelUtility()
        main.SendOption(Sample(file), form)
        Return main
    End Function

    <Theory>
    <InlineData("Regular26Q.xlsm", "26Q", "Deductor Details", "Deductee Details")>
    <InlineData("Regular27EQ.xlsm", "27EQ", "Collector Details", "Collectee Details")>
    Public Sub OpensTheWorkbookForItsFormType(file As String, form As String, deductorSheet As String, deducteeSheet As String)
        Dim main As New Frm_ExcelUtility()
        main.SendOption(Sample(file), form)
        Assert.Equal(Sample(file), MdlMain.FileName)
        Assert.Equal(form, MdlMain.FormName)
        Assert.Equal("2025", MdlMain.AccYear)
        Assert.Equal("Q1", MdlMain.nQuarter)
        Assert.Equal(deductorSheet, MdlMain.sheetDeductor.Name)
        Assert.Equal("Challan Details", MdlMain.sheetChallan.Name)
        Assert.Equal(deducteeSheet, MdlMain.sheet.Name)
        Assert.Equal("SAMPLE TRADERS PRIVATE LIMITED", main.lblAssessName.Text)
        Assert.Equal("2025-26", main.lblFinYear.Text)
        Assert.Equal(form, main.Label6.Text)
    End Sub

    ' Without arguments the program shows only the About box, a large window that stays open.
    <Fact>
    Public Sub StartsWithTheAboutBoxWithoutArguments()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExcelTestVB.exe")
        Dim start As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False}
        Using program As Process = Process.Start(start)
            Try
                Dim aboutShown As Boolean = False
                For attempt As Integer = 1 To 30
                    Threading.Thread.Sleep(1000)
                    aboutShown = VisibleWindowHeights().Any(Function(h) h >= 600)
                    If aboutShown OrElse program.HasExited Then Exit For
                Next
                Assert.False(program.HasExited)
                Assert.True(aboutShown)
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    Private Shared Function VisibleWindowHeights() As List(Of Integer)
        Dim heights As New List(Of Integer)
        For Each id As String In Run("xdotool", "search --onlyvisible --name .*").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim geometry As String = Run("xdotool", "getwindowgeometry " & id)
            Dim size = Text.RegularExpressions.Regex.Match(geometry, "Geometry: (\d+)x(\d+)")
            If size.Success Then heights.Add(CInt(size.Groups(2).Value))
        Next
        Return heights
    End Function

    Private Shared Function Run(file As String, arguments As String) As String
        Dim info As New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function
End Class
