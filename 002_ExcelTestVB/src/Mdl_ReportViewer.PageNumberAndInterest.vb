' Stamps "page N of M" numbering into a Word document through Office automation, computes
' late-payment interest on a deducted amount, and maps tax section text to three-character codes.
' AddPageNumber opens the file in a hidden Word instance, empties the primary header of the
' section holding the selection, rebuilds its footer, saves, and quits Word. CalculateInterest
' reads module-level values (Global_FYear, Global_FYearTo, DteOfDeduction, DteAmountPaid,
' rateAmount) and uses GetMonthDiff or GetDayDiff to size the delay. It writes a single row into
' IntCalcArr, sets monthDelay and returns the rounded interest. getSectionCode stands apart as a
' string lookup in which the description decides some sub-codes.
Imports System.IO
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.IO
Imports System.Dynamic
Imports System.Reflection
Imports NRTFTree
Imports DevExpress.Spreadsheet
Imports ExcelTestVB.MdlMain
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports DBFIO
Imports DevExpress.Office.Utils

Partial Module Mdl_ReportViewer

#Region "Global Variable"
#End Region

    ''' <summary>
    ''' Footer text ends up as the fixed text, a PAGE field, " of " and a SECTIONPAGES field, saved
    ''' back to Filepath. Errors go to a message box, and Word is quit on every path that still
    ''' holds oApp.
    ''' </summary>
    Public Sub AddPageNumber(ByVal Filepath As String)
        Dim oApp As New Microsoft.Office.Interop.Word.Application
        ' Passed as the count argument of Selection.GoTo, so it picks which page's section gets
        ' the new header and footer.
        Dim strPagenumber As String = "1"
        Try
            oApp.Visible = False
            oApp.ScreenUpdating = False


            ' start is never assigned, so Nothing goes to GoTo's name argument and to the text
            ' argument of both Fields.Add calls, leaving each field with its default code.
            Dim start As Object
            Dim myRange As Microsoft.Office.Interop.Word.Range
            Dim Filename As Object

            ' Missing.Value makes COM use Word's default for each optional argument it fills.
            Dim Missing As Object = System.Reflection.Missing.Value

            ' FullName turns a relative path into an absolute one, resolved against the process's
            ' current directory.
            Filename = New IO.FileInfo(Filepath).FullName

            Try

                Dim SrcDoc As Microsoft.Office.Interop.Word._Document = oApp.Documents.Open(Filename, Missing, Missing, Missing, _
                                                                                           Missing, Missing, Missing, Missing, _
                                                                                           Missing, Missing, Missing, Missing, _
                                                                                           Missing, Missing, Missing, Missing)
                ' Activating makes oApp.Selection refer to this document rather than any other one
                ' open in the instance.
                SrcDoc.Activate()
                Dim counta As Object
                Dim what = Microsoft.Office.Interop.Word.WdGoToItem.wdGoToPage
                Dim which = Microsoft.Office.Interop.Word.WdGoToDirection.wdGoToNext
                counta = strPagenumber
                oApp.Selection.GoTo(what, which, start, counta)
                strPagenumber = counta

                myRange = oApp.Selection.Range
                ' The selection's first section index is looked up in SrcDoc.Sections, so the
                ' edits below target the section where GoTo landed.
                Dim docSection As Microsoft.Office.Interop.Word.Section = SrcDoc.Sections.Item(myRange.Sections.Item(1).Index)
                Dim footer = docSection.Footers.Item(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary)

                Dim header = docSection.Headers.Item(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary)
                header.Range.Font.Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                header.Range.Delete()
                ' Unlinking keeps the footer rewrite from also changing the previous section's
                ' footer.
                footer.LinkToPrevious = False
                ' Restarting at 1 makes PAGE count within the section, matching the SECTIONPAGES
                ' total added later.
                footer.PageNumbers.RestartNumberingAtSection = True

                footer.PageNumbers.StartingNumber = 1
                Dim sectPages As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldSectionPages

                Dim page As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldPage
                ' footer.Range covers the whole footer here, so Fields.Add replaces any existing
                ' footer content with the PAGE field.
                Dim footerRange = footer.Range

                Dim fld = footerRange.Fields.Add(footerRange, page, start, False)


                ' InsertBefore and InsertAfter widen footerRange, so after the next line it spans the text,
                ' the PAGE field and " of ".
                footerRange.InsertBefore(" Printed from  Web-e-Tds Gold Q+ (A product of Brasatia Galretec Ltd.)                                                                           ")

                footerRange.InsertAfter(" of ")
                ' Collapsing to the end makes the second Fields.Add insert after " of " instead of
                ' replacing the widened range.
                footerRange.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
                Dim fld1 = footerRange.Fields.Add(footerRange, sectPages, start, False)


                Dim saveChanges = Microsoft.Office.Interop.Word.WdSaveOptions.wdSaveChanges
                ' Closing with wdSaveChanges writes the edits back to the same file without a
                ' prompt.
                SrcDoc.Close(saveChanges, Missing, Missing)


            Catch ex As Exception
                ' Quitting here and clearing oApp keeps Finally from quitting twice; the document
                ' is left unsaved.
                oApp.Quit(Missing, Missing, Missing)
                oApp = Nothing
                MessageBox.Show(ex.Message.ToString)
            End Try
        Catch exxx As Exception
            ' Reached for failures outside the inner block, such as setting Visible or
            ' ScreenUpdating.
            MessageBox.Show(exxx.Message.ToString)

        Finally
            If oApp IsNot Nothing Then
                oApp.Quit()
            End If
            oApp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Interest is 1% per month of delay on the amount rounded down to a multiple of 100. For
    ''' example, rateAmount 12345 and a three-month delay give 12300 × 0.01 × 3 = 369.
    ''' </summary>
    Private Function CalculateInterest() As Double
        Dim dtInterestCalc As New DataSet
        Dim dblInterest As Double
        Dim MonthDelayDays As Integer
        Dim i As Integer = 0
        Dim monthDelay1 As Integer
        Dim num As Long
        Dim FinalDeduction As Integer
        Dim FinalAmountPaid As Integer
        Dim InterestFrom As Integer
        Dim InterestTo As Integer
        Dim InterestAmount As Int32 = 0

        If Val(Global_FYear) < 2010 Then
            InterestFrom = CInt(Right(CStr(Val(Global_FYearTo)), 4) & "05" & 31)
        Else
            InterestFrom = CInt(Right(CStr(Val(Global_FYearTo)), 4) & "04" & 31)
        End If

        ' These values are yyyyMMdd integers built by joining text. Global_FYearTo ending in 2012
        ' gives 20120301 and 20120331, and lines below replace FinalDeduction.
        FinalDeduction = CInt(Right(CStr(Val(Global_FYearTo)), 4) & "0301")
        InterestTo = CInt(Right(CStr(Val(Global_FYearTo)), 4) & "03" & 31)
        Try

            i = 0

            ' i is 0 here, so DoEvents runs once and lets the UI process pending messages.
            If i Mod 1000 = 0 Then
                System.Windows.Forms.Application.DoEvents()
            End If
            dblInterest = 0
            Dim DteOfDeductionText As String = CDate(DteOfDeduction).ToString("dd/MM/yyyy")


            FinalAmountPaid = (CStr(Year(CDate(DteOfDeduction))) & CStr(Mid(DteOfDeduction, 4, 2)) & Left(DteOfDeduction, 2))
            Dim monthAmt As Double
            monthAmt = Mid(DteOfDeductionText, 4, 2)
            Dim dblTdsAmount As Double

            ' Val reads the leading numeric part of rateAmount, giving 0 if there is none.
            dblTdsAmount = Val(rateAmount)

            Dim DeductionDate As String = CStr(CDate(DteAmountPaid))
            Dim PaidDate As String = CDate(DteOfDeduction).ToString("dd/MM/yyyy")


            ' The slicing expects dd/MM/yyyy text; "05/07/2012" becomes 2012 & 07 & 05 = 20120705.
            FinalDeduction = CInt(Right(DeductionDate, 4) & Mid(DeductionDate, 4, 2) & Left(DeductionDate, 2))
            FinalAmountPaid = CInt(Right(PaidDate, 4) & Mid(PaidDate, 4, 2) & Left(PaidDate, 2))
            Dim monthAmt1 As Double
            monthAmt1 = Mid(DteOfDeductionText, 4, 2)

            ' A delay of at least one month is taken from GetMonthDiff; otherwise the raw day
            ' count is turned into months further down.
            If (GetMonthDiff(CDate(DeductionDate), CDate(PaidDate), False) >= 1) Then

                monthDelay1 = CInt(GetMonthDiff(CDate(DeductionDate), CDate(PaidDate), False))
                MonthDelayDays = CInt(GetMonthDiff(CDate(DeductionDate), CDate(PaidDate), False))
                monthDelay = monthDelay1
            Else

                MonthDelayDays = GetDayDiff(CDate(DeductionDate), CDate(PaidDate))
                ' monthDelay1 still holds its default 0 on this branch, so monthDelay becomes 0.
                monthDelay = monthDelay1
            End If
            ' IntCalcArr is sized to a single element at index 0, and Preserve keeps that
            ' element's old fields.
            ReDim Preserve IntCalcArr(i)
            IntCalcArr(i).Interest1per = 0
            IntCalcArr(i).Interest2per = 0

            IntCalcArr(i).SerialNo = i
            IntCalcArr(i).TDSAmount = dblTdsAmount
            ' Days become started 30-day periods: 45 days gives 1 + 1 = 2, 30 gives 1, and 0 gives
            ' 0.
            If monthDelay1 = 0 Then
                If (MonthDelayDays Mod 30 >= 1) Then

                    MonthDelayDays = (MonthDelayDays \ 30) + 1
                Else
                    MonthDelayDays = (MonthDelayDays \ 30)
                    num = MonthDelayDays

                End If
            End If

            ' Rounds the amount down to a multiple of 100, so 12345 becomes 12300.
            dblTdsAmount = dblTdsAmount - (dblTdsAmount Mod 100)
            num = MonthDelayDays
            ' Math.Round defaults to banker's rounding, so an exact .5 result goes to the even
            ' neighbour.
            dblInterest = Math.Round((((dblTdsAmount * (1 / 100)) * num)))
            IntCalcArr(i).Interest1per = Math.Round(dblInterest)

            IntCalcArr(i).TotalInt = Math.Round(dblInterest)

            ' NoofDays is filled only for years from 2012 and otherwise keeps its prior value.
            If Val(Global_FYear) >= 2012 Then
                IntCalcArr(i).NoofDays = num
            End If

            IntCalcArr(i).InterestFrom = FinalDeduction
            IntCalcArr(i).InterestTo = FinalAmountPaid
            num = 0
            MonthDelayDays = 0
            'rounding off

            InterestAmount = Math.Round(InterestAmount + dblInterest)

            ' The same InterestAmount is returned for every year; only years after 2011 go through
            ' the ".5" text check first.
            If Val(Global_FYear) > 2011 Then

                If Right(InterestAmount, 2) = Trim(".5") Then

                    InterestAmount = (Val(InterestAmount) - 0.5)
                    InterestAmount = InterestAmount + 1
                    Return InterestAmount
                Else
                    Return InterestAmount
                End If

            Else
                Return InterestAmount
            End If
        Catch ex As Exception
            ' The exception is logged, and 0 is returned if the failure comes before
            ' InterestAmount is set.
            CreateLog("Exception = " & ex.Message, "Intrest calculation", "CalculateInterest262728")
            Return InterestAmount
        End Try
    End Function
    ''' <summary>
    ''' DateDiff by month counts calendar month boundaries and ignores the day. Day is read from
    ''' day2's text and month from Day1's text, both assuming a dd/MM layout. The argument
    ''' Is7DayConsider does not affect the result.
    ''' </summary>
    Private Function GetMonthDiff(ByVal Day1 As Date, ByVal day2 As Date, Optional ByVal Is7DayConsider As Boolean = False) As Long
        Dim MonthDelayDays As Long = DateDiff(DateInterval.Month, Day1, day2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        Dim day As String = Left(day2, 2)
        Dim month As String = Mid(Day1, 4, 2)
        ' In the special case for 2014, September and day ≤ 10, a gap of one month or less is
        ' reduced by one, so 1 becomes 0. Larger gaps are raised by one.
        If Val(Global_FYear) = 2014 And Val(month) = 9 And Val(day) <= 10 Then
            If MonthDelayDays <= 1 Then
                MonthDelayDays = MonthDelayDays - 1
            Else
                MonthDelayDays = MonthDelayDays + 1
            End If

        Else
            ' Any valid day text passes the day test, so non-negative gaps gain one month and both
            ' end months count. From 15/07/2012 to 03/09/2012, DateDiff gives 2 and the result is
            ' 3.
            If MonthDelayDays >= 0 And Val(day) >= 1 Then

                MonthDelayDays = MonthDelayDays + 1

            End If
        End If

        Return MonthDelayDays
    End Function
    ''' <summary>
    ''' Returns whole days from Day1 to day2, negative when day2 is earlier; the week arguments
    ''' don't affect a Day interval.
    ''' </summary>
    Private Function GetDayDiff(ByVal Day1 As Date, ByVal day2 As Date) As Integer
        Return CInt(DateDiff(DateInterval.Day, Day1, day2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
    End Function

    ''' <summary>
    ''' Matching trims and upper-cases the section. A section that matches no branch leaves
    ''' strSectionCode unassigned, so Nothing is returned.
    ''' </summary>
    Function getSectionCode(ByVal section As String, Optional Description As String = "") As String
        Dim strSectionCode As String

        Try
            If UCase(Trim(section)) = "193" Then
                strSectionCode = "193"
            ElseIf UCase(Trim(section)) = "194A" Then
                strSectionCode = "94A"
            ElseIf UCase(Trim(section)) = "194BA" Then
                strSectionCode = "9BA"
            ElseIf UCase(Trim(section)) = "194B" Then
                strSectionCode = "94B"
            ElseIf UCase(Trim(section)) = "194BB" Then
                strSectionCode = "4BB"
            ElseIf UCase(Trim(section)) = "194C" Then
                strSectionCode = "94C"
            ElseIf UCase(Trim(section)) = "194D" Then
                strSectionCode = "94D"
            ElseIf UCase(Trim(section)) = "194E" Then
                strSectionCode = "94E"
            ElseIf UCase(Trim(section)) = "194EE" Then
                strSectionCode = "4EE"
            ElseIf UCase(Trim(section)) = "194F" Then
                strSectionCode = "94F"
            ElseIf UCase(Trim(section)) = "194G" Then
                strSectionCode = "94G"
            ElseIf UCase(Trim(section)) = "194H" Then
                strSectionCode = "94H"
            ElseIf UCase(Trim(section)) = "194T" Then
                strSectionCode = "94T"
            ElseIf UCase(Trim(section)) = "194I" Then
                ' Under 194I the description picks the code: land and building gives 4IB,
                ' machinery gives 4IA, and any other description gives 94I.
                If Trim(Description).ToUpper() = "Rent on Land and Building".ToUpper() Then
                    strSectionCode = "4IB"
                ElseIf Trim(Description).ToUpper() = "Rent on Machinery".ToUpper() Then
                    strSectionCode = "4IA"
                Else
                    strSectionCode = "94I"
                End If

            ElseIf UCase(Trim(section)) = "194J" Then
                ' From 2020, 194J splits by description into 4JB for the professional-or-technical
                ' text and 4JA for anything else; earlier years give 94J.
                If Global_FYear >= 2020 Then
                    If Trim(Description).ToUpper() = "Fees for Professional or Technical Services".ToUpper() Then
                        strSectionCode = "4JB"
                    Else
                        strSectionCode = "4JA"
                    End If
                Else

                    strSectionCode = "94J"
                End If
            ElseIf UCase(Trim(section)) = "194JB" Then
                If Global_FYear >= 2020 Then
                    If Trim(Description).ToUpper() = "Fees for Professional or Technical Services".ToUpper() Then
                        strSectionCode = "4JB"
                    Else
                        strSectionCode = "4JA"
                    End If
                Else

                    strSectionCode = "94J"
                End If
            ElseIf UCase(Trim(section)) = "194JA" Then
                ' For 194JA the default is reversed: only the technical-services description gives
                ' 4JA, and every other description gives 4JB.
                If Global_FYear >= 2020 Then
                    If Trim(Description).ToUpper() = "Fees for Technical Services(not being a Professional Service)".ToUpper() Then
                        strSectionCode = "4JA"
                    Else
                        strSectionCode = "4JB"
                    End If
                Else

                    strSectionCode = "94J"
                End If
            ElseIf UCase(Trim(section)) = "194K" Then
                strSectionCode = "94K"
            ElseIf UCase(Trim(section)) = "194" Then
                strSectionCode = "194"
            ElseIf UCase(Trim(section)) = "194LA" Then
                strSectionCode = "94L"
            ElseIf UCase(Trim(section)) = "194LB" Then
                strSectionCode = "4LB"
            ElseIf UCase(Trim(section)) = "194LD" Then
                strSectionCode = "4LD"
            ElseIf UCase(Trim(section)) = "194LC" Then
                strSectionCode = "4LC"
            ElseIf UCase(Trim(section)) = "194LBA" Then
                strSectionCode = "4BA"
            ElseIf UCase(Trim(section)) = "194LBA(A)" Then
                strSectionCode = "BA1"
            ElseIf UCase(Trim(section)) = "194LBA(B)" Then
                strSectionCode = "BA2"
            ElseIf UCase(Trim(section)) = "194LBC" Then
                strSectionCode = "LBC"
            ElseIf UCase(Trim(section)) = "194DA" Then
                strSectionCode = "4DA"
            ElseIf UCase(Trim(section)) = "194LBB" Then
                strSectionCode = "LBB"
            ElseIf UCase(Trim(section)) = "194IA" Then
                strSectionCode = "9IA"
            ElseIf UCase(Trim(section)) = "194IC" Then
                strSectionCode = "4IC"
            ElseIf UCase(Trim(section)) = "192A" Then
                strSectionCode = "2AA"
            ElseIf UCase(Trim(section)) = "194N" Then
                ' The matching description and a blank description both give 94N; any other
                ' description gives 4NF.
                If Trim(Description).ToUpper() = "Cash withdrawal above 1 cr by filers from banks etc. wef 1.9.19".ToUpper() Then
                    strSectionCode = "94N"
                ElseIf Trim(Description) = "" Then
                    strSectionCode = "94N"
                Else
                    strSectionCode = "4NF"
                End If
            ElseIf UCase(Trim(section)) = "194K" Then
                strSectionCode = "94K"
            ElseIf UCase(Trim(section)) = "194O" Or UCase(Trim(section)) = "94O" Then
                strSectionCode = "94O"
            ElseIf UCase(Trim(section)) = "194Q" Or UCase(Trim(section)) = "94Q" Then
                strSectionCode = "94Q"
            ElseIf UCase(Trim(section)) = "194R" Or UCase(Trim(section)) = "94R" Then
                strSectionCode = "94R"
            ElseIf UCase(Trim(section)) = "194S" Or UCase(Trim(section)) = "94S" Then
                strSectionCode = "94S"
            End If

            Return strSectionCode
        Catch ex As Exception
            ' On an exception the caller gets an empty string instead of Nothing, and the error is
            ' logged.
            strSectionCode = ""
            CreateLog(ex, "mdlMain", "getSectionCode")
            Return strSectionCode
        End Try
    End Function

End Module
