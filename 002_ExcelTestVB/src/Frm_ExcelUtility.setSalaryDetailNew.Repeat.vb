' Builds the salary-detail lines of a delimited text output from the rows of DT_SalaryDetails and
' writes them to sw_txt. setSalaryDetailNew turns each row into one "SD" line whose set of fields
' depends on AccYear. It then appends the child lines that set16Details_DT and
' setDeductionDetailsNew_DT build from the same row; setDeductionDetails_DT is also called for the
' short layout. Line numbering passes through iLineCount and the shared salaryiLineCount field,
' and the final count is left in salaryiLineCount for whatever writes next. Progress appears
' through StartWaiting, and errors are shown in a message box and passed to CreateLog instead of
' being raised.
Imports unvell.ReoGrid
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports DevExpress.Spreadsheet.Formats.Xlsx.Charts.Partials
Imports System.Runtime.CompilerServices
Imports DevExpress.DataAccess.DataFederation
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports WebControlCS
imports System.Net.Http


Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text

Imports DevExpress.Spreadsheet
Imports DevExpress.RichEdit.Model
Imports DevExpress.Office.Utils

Imports System.Net.WebRequestMethods
Imports File = System.IO.File

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iLineCount is the line number given to the first SD line, and BH3 and savewhere are passed
    ''' unchanged to the child-line helpers. All output for all rows collects in xO and goes to
    ''' sw_txt in one call after the loop, so if any row throws, nothing from this call reaches the
    ''' writer. On success the function returns an empty string. When an exception is caught,
    ''' execution falls out of the Try and the function returns Nothing.
    ''' </summary>
    Private Function setSalaryDetailNew(ByVal iLineCount As Double, ByVal BH3 As String, ByVal savewhere As String, ByVal AccYear As Double) As String
        ' Holds every SD line and every child line for all rows, in output order.
        Dim xO As New System.Text.StringBuilder
        Dim alterString, writeContentstr As String, counter As Double = 0
        Dim bcc_file As Scripting.TextStream
        Dim ErrEmpName, detErrMsg As String, ErrEmpPan As String = ""
        Dim sc As Scripting.FileSystemObject
        sc = New Scripting.FileSystemObject
        Try
            ' Each row yields one SD line made of the fields SD1 onward, each closed by
            ' AddDelimiter(), followed by the row's child lines.
            For Each dr As DataRow In DT_SalaryDetails.Rows

                ' counter is the 1-based serial of the row and feeds the progress text, SD4 and
                ' the error message.
                counter = counter + 1
                StartWaiting("Salary Details Record No :" & counter)
                ' SD1 is the running line number within the output. SD4 is the row serial, so the
                ' third row gives "3" followed by the delimiter.
                SD1 = CStr(iLineCount) + AddDelimiter()
                SD2 = "SD" + AddDelimiter()
                SD3 = "1" + AddDelimiter()
                SD4 = CStr(counter) + AddDelimiter()
                SD5 = "A" + AddDelimiter()
                SD6 = AddDelimiter()
                If iLineCount = 2273 Then
                    SD6 = AddDelimiter()
                End If
                ' SD7 is the PAN, upper-cased and passed through SpaceReplace.
                SD7 = SpaceReplace(dr("EmpPAN").ToUpper) + AddDelimiter()
                ' A reference number can appear in SD8 only for these three placeholder PAN
                ' values. Any other PAN leaves SD8 empty.
                If UCase(Trim(dr("EmpPAN"))) = "PANNOTAVBL" Or UCase(Trim(dr("EmpPAN"))) = "PANAPPLIED" _
                        Or UCase(Trim(dr("EmpPAN"))) = "PANINVALID" Then

                    ' Val reads only the leading number in the text, so a blank or non-numeric
                    ' reference gives 0 and leaves SD8 empty. A positive reference is passed
                    ' through AddZero with the argument 10.
                    If Val(Trim(dr("PANRef"))) > 0 Then
                        SD8 = AddZero(UCase(Trim(dr("PANRef"))) + "", 10) + AddDelimiter()
                    Else
                        SD8 = AddDelimiter()
                    End If

                Else
                    SD8 = AddDelimiter()
                End If
                ' These are captured before the date and amount conversions, so if one of those
                ' fails, the error message names this employee.
                ErrEmpName = dr("EmpName")
                ErrEmpPan = dr("EmpPAN")
                SD9 = SpaceReplace(dr("EmpName")) + AddDelimiter()
                SD10 = dr("EmpCategory") & AddDelimiter()
                ' Visual Basic's implicit string-to-DateTime conversion turns the trimmed text
                ' into a date. Text that cannot be read as a date throws, and the catch block
                ' reports the row.
                Dim xDate As DateTime = Trim(dr("EmpFrom"))
                Dim DTime As String
                ' The ddMMyyyy pattern gives eight digits, so 1 April 2023 becomes 01042023. The
                ' xplace calls then remove any slash, backslash or hyphen.
                DTime = xDate.ToString("ddMMyyyy")
                SD11 = xplace(xplace(xplace(DTime, "/", ""), "\", ""), "-", "") & AddDelimiter()
                xDate = Trim(dr("EmpTo"))
                DTime = xDate.ToString("ddMMyyyy")
                SD12 = xplace(xplace(xplace(DTime, "/", ""), "\", ""), "-", "") & AddDelimiter()
                ' FormatNumber here gives two decimals, a leading zero below one, no parentheses
                ' for negatives and no digit grouping. So 123456.5 becomes 123456.50 and 0.5
                ' becomes 0.50.
                SD13 = FormatNumber("" & dr("TotalSalary"), 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD14 = AddDelimiter()

                ' Counts how many of the three deduction columns hold a positive amount. Val of a
                ' blank cell is 0, so the values 2400, blank and 50000 give a count of 2.
                Dim noNameofPayments As Integer = 0

                If (Val("" & dr("Deduction16ii")) > 0) Then
                    noNameofPayments = noNameofPayments + 1
                End If
                If (Val("" & dr("Deduction16iii")) > 0) Then
                    noNameofPayments = noNameofPayments + 1
                End If
                If (Val("" & dr("Deduction16ia_stddeduction")) > 0) Then
                    noNameofPayments = noNameofPayments + 1
                End If

                SD15 = CStr(noNameofPayments) + AddDelimiter()
                ' From here on, amounts pass through Val before formatting. A cell whose text does
                ' not start with a number is therefore written as 0.00 instead of raising.
                SD16 = FormatNumber(Val(dr("Total16Deduction")), 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD17 = FormatNumber(Val(dr("IncomeChargeableAmount")), 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD18 = FormatNumber(CStr(Val(dr("OtherIncomeandLossfromProperty"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD19 = FormatNumber(CStr(Val(dr("GrossTotalIncome"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD20 = AddDelimiter()
                ' SD21 is the count that getNoChapterVIA works out from the whole row.
                SD21 = CStr(getNoChapterVIA(dr)) + AddDelimiter()
                SD22 = FormatNumber(CStr(Val(dr("TotalDeduction_chapterVIA"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD23 = FormatNumber(CStr(Val(dr("TotalTaxableIncome"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD24 = FormatNumber(CStr(Val(dr("IncomeTax"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD25 = FormatNumber(CStr(Val(dr("Surcharge"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD26 = FormatNumber(CStr(Val(dr("Cess"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD27 = FormatNumber(CStr(Val(dr("Reliefus89"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                SD28 = FormatNumber(CStr(Val(dr("NetIncomeTax"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()

                ' When AccYear is above 2012, SD29 is read from TotalTaxDeducted_WholeYear. For
                ' earlier years it comes from TotalTaxDeposited.
                If AccYear > 2012 Then
                    SD29 = FormatNumber(CStr(Val(dr("TotalTaxDeducted_WholeYear"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                Else
                    SD29 = FormatNumber(CStr(Val(dr("TotalTaxDeposited"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                End If

                SD30 = FormatNumber(CStr(Val(dr("Shortfall"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                ' When AccYear is above 2012, the long SD layout is built and followed by the
                ' set16Details_DT and setDeductionDetailsNew_DT lines. The Else branch writes the
                ' short layout, which ends at SD67, and also calls setDeductionDetails_DT.
                If AccYear > 2012 Then
                    ' SD31 is the sum of the three deductible columns, so 150000, 0 and 50000 give
                    ' 200000.00. SD34 sums the three gross salary parts in the same way.
                    SD31 = FormatNumber(CStr(Val(Val(dr("Deductible80C")) + Val(dr("Deductible80CCC")) + Val(dr("Deductible80CCD_1")))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD32 = AddDelimiter()
                    SD33 = AddDelimiter()
                    SD34 = FormatNumber(CStr(Val(Val(dr("GrossSalary_undersection_171")) + Val(dr("Valueofperquisites_Us_172")) + Val(dr("Profitsinlieuofsalary_US_173_asForm12BA")))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD35 = FormatNumber(CStr(Val(dr("ReportedTaxableAmount"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD36 = FormatNumber(CStr(Val(dr("TotalTaxDeducted"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD37 = FormatNumber(CStr(Val(dr("ReportedAmountofTDS"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    ' Written as the cell text, not formatted as an amount.
                    SD38 = "" & dr("TaxDeductedatHigherRate") & AddDelimiter()
                    ' The rent, lender and trustee fields SD39 to SD59 are filled only when
                    ' AccYear is above 2015. For earlier years in this branch they stay empty and
                    ' SD59 is fixed at N.
                    If AccYear > 2015 Then
                        SD39 = dr("Whether_RentPayment_Exceeds_1Lakh") & AddDelimiter()
                        ' A rent answer of exactly N after trimming forces the landlord count SD40
                        ' to 0, whatever PANCount_Landlord holds. Any other answer writes the
                        ' numeric count, and the four landlord PAN and name pairs are written in
                        ' every case.
                        If Trim(dr("Whether_RentPayment_Exceeds_1Lakh")) = "N" Then
                            SD40 = "0" + AddDelimiter()
                        Else
                            SD40 = CStr(Val(dr("PANCount_Landlord"))) + AddDelimiter()
                        End If

                        SD41 = SpaceReplace(dr("PAN_Landlord1").ToUpper) + AddDelimiter()
                        SD42 = SpaceReplace(dr("Name_Landlord1").ToUpper) + AddDelimiter()
                        SD43 = SpaceReplace(dr("PAN_Landlord2").ToUpper) + AddDelimiter()
                        SD44 = SpaceReplace(dr("Name_Landlord2").ToUpper) + AddDelimiter()
                        SD45 = SpaceReplace(dr("PAN_Landlord3").ToUpper) + AddDelimiter()
                        SD46 = SpaceReplace(dr("Name_Landlord3").ToUpper) + AddDelimiter()
                        SD47 = SpaceReplace(dr("PAN_Landlord4").ToUpper) + AddDelimiter()
                        SD48 = SpaceReplace(dr("Name_Landlord4").ToUpper) + AddDelimiter()
                        SD49 = "" & dr("Whether_Interestpaid_to_Lender") & AddDelimiter()
                        ' Applies the same rule as the landlord count to the lender count SD50.
                        ' The four lender PAN and name pairs are still written whatever the
                        ' answer.
                        If Trim(dr("Whether_Interestpaid_to_Lender")) = "N" Then
                            SD50 = "0" + AddDelimiter()
                        Else
                            SD50 = CStr(Val(dr("PANCount_Lender"))) + AddDelimiter()
                        End If
                        SD51 = SpaceReplace(dr("PAN_Lender1").ToUpper) + AddDelimiter()
                        SD52 = SpaceReplace(dr("Name_Lender1").ToUpper) + AddDelimiter()
                        SD53 = SpaceReplace(dr("PAN_Lender2").ToUpper) + AddDelimiter()
                        SD54 = SpaceReplace(dr("Name_Lender2").ToUpper) + AddDelimiter()
                        SD55 = SpaceReplace(dr("PAN_Lender3").ToUpper) + AddDelimiter()
                        SD56 = SpaceReplace(dr("Name_Lender3").ToUpper) + AddDelimiter()
                        SD57 = SpaceReplace(dr("PAN_Lender4").ToUpper) + AddDelimiter()
                        SD58 = SpaceReplace(dr("Name_Lender4").ToUpper) + AddDelimiter()
                        SD59 = dr("Whether_contributions_paid_by_trustees") & AddDelimiter()
                    Else
                        SD39 = AddDelimiter()
                        SD40 = AddDelimiter()
                        SD41 = AddDelimiter()
                        SD42 = AddDelimiter()
                        SD43 = AddDelimiter()
                        SD44 = AddDelimiter()
                        SD45 = AddDelimiter()
                        SD46 = AddDelimiter()
                        SD47 = AddDelimiter()
                        SD48 = AddDelimiter()
                        SD49 = AddDelimiter()
                        SD50 = AddDelimiter()
                        SD51 = AddDelimiter()
                        SD52 = AddDelimiter()
                        SD53 = AddDelimiter()
                        SD54 = AddDelimiter()
                        SD55 = AddDelimiter()
                        SD56 = AddDelimiter()
                        SD57 = AddDelimiter()
                        SD58 = AddDelimiter()
                        SD59 = "N" + AddDelimiter()
                    End If
                    If AccYear >= 2013 Then
                        ' SD60 to SD66 are filled only when SD59 starts with Y in either case.
                        ' SD59 holds either the trustee answer from the row or the fixed N.
                        ' Otherwise the seven fields are empty.
                        If UCase(Strings.Left(SD59, 1)) = "Y" Then
                            SD60 = "" & dr("Name_superannuationfund") & AddDelimiter()
                            DTime = ""
                            ' The contribution period dates use the same conversion and
                            ' eight-digit format as SD11 and SD12. An unreadable date throws into
                            ' the catch block.
                            Dim xDate1 As DateTime = Trim(dr("Datefrom_Contributions"))
                            DTime = xDate1.ToString("ddMMyyyy")
                            SD61 = xplace(xplace(xplace(DTime, "/", ""), "\", ""), "-", "") & AddDelimiter()
                            xDate1 = Trim(dr("Dateto_Contributions"))
                            DTime = xDate1.ToString("ddMMyyyy")
                            SD62 = xplace(xplace(xplace(DTime, "/", ""), "\", ""), "-", "") & AddDelimiter()
                            SD63 = FormatNumber(CStr(Val(dr("AmountPaid_Contributions"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                            ' The rate keeps four decimals, so 1.5 becomes 1.5000.
                            SD64 = FormatNumber(CStr(Val(dr("RateofDeduction"))) + "" & "", 4, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                            SD65 = FormatNumber(CStr(Val(dr("Taxdeducted_superannuationfund"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                            SD66 = FormatNumber(CStr(Val(dr("GrossTotalIncome_superannuationfund"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                            SD67 = ""
                        Else
                            SD60 = AddDelimiter()
                            SD61 = AddDelimiter()
                            SD62 = AddDelimiter()
                            SD63 = AddDelimiter()
                            SD64 = AddDelimiter()
                            SD65 = AddDelimiter()
                            SD66 = AddDelimiter()
                        End If
                    Else

                        SD60 = AddDelimiter()
                        SD61 = AddDelimiter()
                        SD62 = AddDelimiter()
                        SD63 = AddDelimiter()
                        SD64 = AddDelimiter()
                        SD65 = AddDelimiter()
                        SD66 = AddDelimiter()
                        SD67 = ""
                    End If

                    ' SD67 to SD69 write separately the three gross salary parts that SD34 summed.
                    SD67 = FormatNumber(CStr(Val(dr("GrossSalary_undersection_171"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD68 = FormatNumber(CStr(Val(dr("Valueofperquisites_Us_172"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD69 = FormatNumber(CStr(Val(dr("Profitsinlieuofsalary_US_173_asForm12BA"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()

                    ' The travel concession amount is left empty when the answer is No or N from
                    ' 2023 on, or Yes or Y in 2020 to 2022. Otherwise it is written. For example,
                    ' Y in 2021 gives an empty field, while Y in 2024 and N in 2021 both write the
                    ' amount.
                    If (dr("Whether_Opting_Taxtion").Trim.ToUpper = "NO" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "N") And AccYear >= 2023 Then
                        SD70 = AddDelimiter()

                    ElseIf (dr("Whether_Opting_Taxtion").Trim.ToUpper = "YES" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "Y") And AccYear >= 2020 And AccYear <= 2022 Then
                        SD70 = AddDelimiter()
                    Else


                        SD70 = FormatNumber(CStr(Val(dr("TravelConcession_us_105"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    End If

                    SD71 = FormatNumber(CStr(Val(dr("Deathcumretirementgratuity_us_1010"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD72 = FormatNumber(CStr(Val(dr("CommutedPension_us_1010A"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD73 = FormatNumber(CStr(Val(dr("Leavesalaryencashment_us_1010AA"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()


                    ' Applies the same regime-and-year rule as SD70 to the house rent allowance
                    ' amount.
                    If (dr("Whether_Opting_Taxtion").Trim.ToUpper = "NO" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "N") And AccYear >= 2023 Then
                        SD74 = AddDelimiter()
                    ElseIf (dr("Whether_Opting_Taxtion").Trim.ToUpper = "YES" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "Y") And AccYear >= 2020 And AccYear <= 2022 Then
                        SD74 = AddDelimiter()
                    Else
                        SD74 = FormatNumber(CStr(Val(dr("HouseRentallowance_us_1013A"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    End If


                    SD75 = FormatNumber(CStr(Val(dr("OtherExemption_us_10"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD76 = FormatNumber(CStr(Val(dr("TotalExemption_us_10"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD77 = FormatNumber(CStr(Val(dr("Income_from_othersources"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD78 = FormatNumber(CStr(Val(dr("Rebateus87A"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                    SD79 = ""

                    ' SD79 records the regime answer. No or N gives N and Yes or Y gives Y, both
                    ' from 2020 on, while any other answer or an earlier year leaves the field
                    ' empty. For example, " y " in 2021 is trimmed and upper-cased to Y.
                    If (dr("Whether_Opting_Taxtion").Trim.ToUpper = "NO" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "N") And AccYear >= 2023 Then
                        SD79 = "N" + AddDelimiter()
                    ElseIf (dr("Whether_Opting_Taxtion").Trim.ToUpper = "YES" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "Y") And AccYear >= 2020 Then
                        SD79 = "Y" + AddDelimiter()
                    ElseIf (dr("Whether_Opting_Taxtion").Trim.ToUpper = "NO" Or dr("Whether_Opting_Taxtion").Trim.ToUpper = "N") And AccYear >= 2020 Then
                        SD79 = "N" + AddDelimiter()
                    Else
                        SD79 = AddDelimiter()
                    End If
                    ' rg takes the slot right after SD79 in the long record. SD81 to SD87 are
                    ' locals used only by that layout.
                    Dim rg, SD81, SD82, SD83, SD84, SD85, SD86, SD87 As String
                    If AccYear >= 2010 Then

                        ' OtherSplAllow is written from 2023 and ReportedOtherTDS from 2024, and
                        ' before those years each field is an empty delimiter. SD82 to SD87 are
                        ' empty in every year.
                        If AccYear >= 2023 Then

                            rg = FormatNumber(CStr(Val(dr("OtherSplAllow"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                        Else
                            rg = AddDelimiter()
                        End If
                        If AccYear >= 2024 Then
                            SD81 = FormatNumber(CStr(Val(dr("ReportedOtherTDS"))) + "" & "", 2, TriState.True, TriState.False, TriState.False) + AddDelimiter()
                        Else
                            SD81 = AddDelimiter()
                        End If
                        SD82 = AddDelimiter()
                        SD83 = AddDelimiter()
                        SD84 = AddDelimiter()
                        SD85 = AddDelimiter()
                        SD86 = AddDelimiter()
                        SD87 = AddDelimiter()
                        ' Tabs and carriage returns are stripped from the joined record so a value
                        ' containing them cannot split or shift the line. Environment.NewLine then
                        ' ends the record.
                        xO.Append(xplace(xplace(SD1 + SD2 + SD3 + SD4 + SD5 + SD6 + SD7 + SD8 + SD9 + SD10 + SD11 + SD12 + SD13 + SD14 + SD15 + SD16 + SD17 + SD18 + SD19 + SD20 + SD21 + SD22 + SD23 + SD24 + SD25 + SD26 + SD27 + SD28 + SD29 + SD30 + SD31 + SD32 + SD33 + SD34 + SD35 + SD36 + SD37 + SD38 + SD39 + SD40 + SD41 + SD42 + SD43 + SD44 + SD45 + SD46 + SD47 + SD48 + SD49 + SD50 + SD51 + SD52 + SD53 + SD54 + SD55 + SD56 + SD57 + SD58 + SD59 + SD60 + SD61 + SD62 + SD63 + SD64 + SD65 + SD66 + SD67 + SD68 + SD69 + SD70 + SD71 + SD72 + SD73 + SD74 + SD75 + SD76 + SD77 + SD78 + SD79 + rg + SD81 + SD82 + SD83 + SD84 + SD85 + SD86 + SD87, _
                        vbTab, ""), vbCr, "") & System.Environment.NewLine)
                    Else

                        xO.Append(xplace(xplace(SD1 + SD2 + SD3 + SD4 + SD5 + SD6 + SD7 + SD8 + SD9 + SD10 + SD11 + SD12 + SD13 + SD14 + SD15 + SD16 + SD17 + SD18 + SD19 + SD20 + SD21 + SD22 + SD23 + SD24 + SD25 + SD26 + SD27 + SD28 + SD29 + SD30 + SD31 + SD32 + SD33 + SD34 + SD35 + SD36 + SD37 + SD38 + SD39 + SD40 + SD41 + SD42 + SD43 + SD44 + SD45 + SD46 + SD47 + SD48 + SD49 + SD50 + SD51 + SD52 + SD53 + SD54 + SD55 + SD56 + SD57 + SD58 + SD59 + SD60 + SD61 + SD62 + SD63 + SD64 + SD65 + SD66 + SD67 + SD68 + SD69 + SD70 + SD71 + SD72 + SD73 + SD74 + SD75 + SD76 + SD77 + SD78 + SD79, _
                                     vbTab, ""), vbCr, "") & System.Environment.NewLine)

                    End If

                    ' The child lines are built from the same row using SD4 (the serial plus its
                    ' delimiter) and the current iLineCount. They are appended directly after
                    ' their SD line.
                    xO.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, dr))



                    ' Numbering continues from the shared salaryiLineCount field, not from
                    ' anything the call returns. It is read again after each helper, so the next
                    ' helper and the next row start from it.
                    iLineCount = salaryiLineCount
                    xO.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, dr))
                    iLineCount = salaryiLineCount
                Else
                    ' Short layout for years up to 2012: SD31 to SD66 are empty fields and SD67 is
                    ' an empty string, so the record ends with SD66's delimiter.
                    SD31 = AddDelimiter()
                    SD32 = AddDelimiter()
                    SD33 = AddDelimiter()
                    SD34 = AddDelimiter()
                    SD35 = AddDelimiter()
                    SD36 = AddDelimiter()
                    SD37 = AddDelimiter()
                    SD38 = AddDelimiter()
                    SD39 = AddDelimiter()
                    SD40 = AddDelimiter()
                    SD41 = AddDelimiter()
                    SD42 = AddDelimiter()
                    SD43 = AddDelimiter()
                    SD44 = AddDelimiter()
                    SD45 = AddDelimiter()
                    SD46 = AddDelimiter()
                    SD47 = AddDelimiter()
                    SD48 = AddDelimiter()
                    SD49 = AddDelimiter()
                    SD50 = AddDelimiter()
                    SD51 = AddDelimiter()
                    SD52 = AddDelimiter()
                    SD53 = AddDelimiter()
                    SD54 = AddDelimiter()
                    SD55 = AddDelimiter()
                    SD56 = AddDelimiter()
                    SD57 = AddDelimiter()
                    SD58 = AddDelimiter()
                    SD59 = AddDelimiter()
                    If AccYear > 2013 Then
                        SD60 = "N" + AddDelimiter()
                    Else

                        SD60 = AddDelimiter()
                    End If
                    SD61 = AddDelimiter()
                    SD62 = AddDelimiter()
                    SD63 = AddDelimiter()
                    SD64 = AddDelimiter()
                    SD65 = AddDelimiter()
                    SD66 = AddDelimiter()
                    SD67 = ""
                    xO.Append(xplace(xplace(SD1 + SD2 + SD3 + SD4 + SD5 + SD6 + SD7 + SD8 + SD9 + SD10 + SD11 + SD12 + SD13 + SD14 + SD15 + SD16 + SD17 + SD18 + SD19 + SD20 + SD21 + SD22 + SD23 + SD24 + SD25 + SD26 + SD27 + SD28 + SD29 + SD30 + SD31 + SD32 + SD33 + SD34 + SD35 + SD36 + SD37 + SD38 + SD39 + SD40 + SD41 + SD42 + SD43 + SD44 + SD45 + SD46 + SD47 + SD48 + SD49 + SD50 + SD51 + SD52 + SD53 + SD54 + SD55 + SD56 + SD57 + SD58 + SD59 + SD60 + SD61 + SD62 + SD63 + SD64 + SD65 + SD66 + SD67, _
                                vbTab, ""), vbCr, "") & System.Environment.NewLine)
                    xO.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, dr))
                    iLineCount = salaryiLineCount
                    ' In this layout the value setDeductionDetails_DT returns becomes iLineCount,
                    ' and setDeductionDetailsNew_DT starts from that value.
                    iLineCount = setDeductionDetails_DT(iLineCount, BH3, SD4, savewhere, dr)
                    xO.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, dr))
                    iLineCount = salaryiLineCount

                End If


                ' Steps past the last number used, so the next row's SD line gets the following
                ' number in SD1. If salaryiLineCount is 10 after the helpers, the next SD line is
                ' numbered 11.
                iLineCount = iLineCount + 1
            Next
            ' Stores the final count so the next section of output continues numbering after the
            ' last line written here.
            salaryiLineCount = iLineCount


            ' Every row's text is written in this single call after the loop has finished.
            sw_txt.Write(xO)


            ' Clearing before ToString makes the return value an empty string. The text has
            ' already gone to sw_txt.
            xO.Clear()
            Return xO.ToString
        Catch ex As Exception
            ' Closes the progress display opened by StartWaiting before the message box is shown.
            ' The exception is then logged with the form and method name and is not rethrown.
            FinishWaiting()
            MsgBox("Error in SalaryDetailsNew - Row No:" + CStr(counter + 2) + "- Employee name: " + ErrEmpName + " , PAN No : " + ErrEmpPan + "  , Error Type : " + ex.Message)
            CreateLog(ex, Me.Name, "setSalaryDetailNew")
        End Try

    End Function

End Class
