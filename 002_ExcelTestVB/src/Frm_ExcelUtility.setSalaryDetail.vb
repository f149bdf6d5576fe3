Imports System.IO
Imports System.Text
Imports DevExpress.Spreadsheet.Functions
Imports DevExpress.XtraSpreadsheet
Imports RegistrationCommn.CommonLogic
Imports System.Environment

Imports unvell.ReoGrid
Imports ExtExpress

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns every row of DT_SalaryDetails into one delimited salary-detail line, follows it with
    ''' the text returned by set16Details_DT and setDeductionDetailsNew_DT for the same row, and
    ''' writes all the gathered text to sw_txt in a single call after the loop. Field values are
    ''' held in the class-level SD1 to SD79 variables, which are all reassigned for each row before
    ''' being joined, so no value carries over from one employee to the next. AccYear picks the
    ''' layout: above 2012 the extended columns are filled, and above 2015 the landlord, lender and
    ''' contribution columns are filled too; otherwise those columns stay empty but still take their
    ''' delimiters. iLineCount numbers the lines, is handed to the two child builders, and is
    ''' reloaded from salaryiLineCount after each of them. Any exception stops the loop, shows the
    ''' row number, employee and PAN, and is logged rather than rethrown.
    ''' </summary>
    Private Function setSalaryDetail(iLineCount As Double, ByVal BH3 As String, savewhere As String, ByVal AccYear As Double) As String
        Dim objReader As StreamReader
        Dim TempString As String

        Dim strQuery As StringBuilder
        Dim NRecs As Double

        strQuery = New StringBuilder()
        Dim oFSO As Scripting.FileSystemObject
        oFSO = New Scripting.FileSystemObject

        Dim CurrentEmp, CurrentPAN As String
        Dim SetAlreadyDisplayed As Integer
        Dim SDDate As String = ""
        Try
            ' DT_SalaryDetails must already be filled; an empty table skips the loop and an empty
            ' text is written to sw_txt.
            For Each drSD As DataRow In DT_SalaryDetails.Rows
                ' NRecs counts rows from 1 and serves as the serial number in SD4, the progress
                ' text and the error message, so after a failure it names the row that failed.
                NRecs = NRecs + 1
                ' The running line number opens the record; a Double such as 7 concatenates as
                ' "7", without decimals.
                SD1 = iLineCount & AddDelimiter()

                StartWaiting("Salary Details Record No :" & NRecs)
                ' The record type and the two constant columns after it are the same for every
                ' row.
                SD2 = "SD" & AddDelimiter()
                SD3 = "1" & AddDelimiter()
                SD4 = NRecs & AddDelimiter()       '' Sl No
                SD5 = "A" & AddDelimiter()              '' Frequency Of Receipt


                ' Placing the delimiter before the empty text yields the same single delimiter as
                ' the other fields.
                SD6 = AddDelimiter() & "" ''DPGRO Reference Number 


                SD7 = "" & drSD("EmpPAN") & AddDelimiter()              ''Permanent Account No Of Employee
                ' The reference number is written only when the PAN column holds one of the three
                ' placeholder words, compared after trimming and upper-casing, so " panapplied "
                ' also matches; for any other PAN this column is left empty.
                If UCase(Trim(drSD("EmpPAN"))) = "PANNOTAVBL" Or UCase(Trim(drSD("EmpPAN"))) = "PANAPPLIED" Or UCase(Trim(drSD("EmpPAN"))) = "PANINVALID" Then
                    ' Val reads leading digits only: "123AB" gives 123 and is accepted, while
                    ' "AB123" or an empty cell gives 0 and leaves the field empty.
                    If Val(Trim(drSD("PANRef"))) > 0 Then
                        ' The trimmed, upper-cased reference is passed to AddZero with a length of
                        ' 10.
                        SD8 = AddZero(UCase(Trim(drSD("PANRef"))) & "", 10) & AddDelimiter()
                    Else
                        SD8 = AddDelimiter() & ""
                    End If
                Else
                    SD8 = AddDelimiter() & ""
                End If
                ' Kept outside the record so that the Catch block can name the employee and PAN of
                ' the row that failed.
                CurrentEmp = "" & drSD("EmpName")
                CurrentPAN = "" & drSD("EmpPAN")
                SD9 = "" & drSD("EmpName") & AddDelimiter()             ''Employee Name
                SD10 = drSD("EmpCategory") & AddDelimiter()     ''Employee Category

                Dim dtStr As Date
                ' Assigning the trimmed text to a Date converts it with the current culture; an
                ' empty or unreadable cell throws here and ends the whole section through the
                ' Catch block.
                dtStr = Trim(drSD("EmpFrom"))

                ' ddMMyyyy gives a two-digit day, a two-digit month and a four-digit year with no
                ' separators, eight characters in all.
                SDDate = dtStr.ToString("ddMMyyyy")
                SD11 = xplace(xplace(xplace(SDDate, "/", ""), "\", ""), "-", "") & AddDelimiter()       ''Period From Date > ( dd/mm/yyyy )

                ' The end of the period gets the same conversion and format, and the same failure
                ' on bad input.
                dtStr = Trim(drSD("EmpTo"))
                SDDate = dtStr.ToString("ddMMyyyy")
                SD12 = xplace(xplace(xplace(SDDate, "/", ""), "\", ""), "-", "") & AddDelimiter()       ''Period To Date > ( dd/mm/yyyy )
                ' With these flags FormatNumber gives two decimals, a leading zero, a minus sign
                ' for negatives and no digit grouping; with a point as decimal separator, 123456.5
                ' becomes 123456.50 and 0.5 becomes 0.50.
                SD13 = FormatNumber(Val("" & drSD("TotalSalary")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()       ''Total Amount ( Total of any amount paid during the period )

                SD14 = AddDelimiter() & "" '                        ''Unique reference number allocated to challan (as mentioned by employer in Challan relating to deposit of tax) 

                ' Counts how many of the three section-16 amounts are positive; for example,
                ' Deduction16ii = 2400, an empty Deduction16iii and a standard deduction of 50000
                ' give 2, because Val of an empty text is 0.
                Dim iArr_NoDeductions As Integer = 0
                If Val("" & drSD("Deduction16ii")) > 0 Then
                    iArr_NoDeductions = iArr_NoDeductions + 1
                End If
                If Val("" & drSD("Deduction16iii")) > 0 Then
                    iArr_NoDeductions = iArr_NoDeductions + 1
                End If
                If Val("" & drSD("Deduction16ia_stddeduction")) > 0 Then
                    iArr_NoDeductions = iArr_NoDeductions + 1
                End If
                SD15 = iArr_NoDeductions & AddDelimiter()

                ' The total comes from its own column and is not summed from the three amounts
                ' counted above.
                SD16 = FormatNumber(Val(drSD("Total16Deduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()        ''Total amount of deduction claimed under section 16

                SD17 = FormatNumber(Val(drSD("TaxableSalary")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()      ''Amount of Salary u/s 15

                SD18 = FormatNumber(Val(drSD("OtherIncome")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()       ''Amount of Other Income

                SD19 = FormatNumber(Val(drSD("GrossTotalIncome")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()          ''Amount of Gross Total Income ( 17+18 )

                ' This column is left empty for every row.
                SD20 = AddDelimiter() & "" ''Deduction under section 80C, 80CCC and 80CCD        ''If Exceeds one Lakh Then Restricted Deduction under section 80 C, 80CCC and 80CCD whichever is less (1,50,000)
                ' The count comes from getNoChapterVIA for this row, and the matching deduction
                ' lines are appended later by setDeductionDetailsNew_DT.
                SD21 = getNoChapterVIA(drSD) & AddDelimiter()    ''Total number of other Deductions under Chapter VI-A

                SD22 = FormatNumber(Val(drSD("TotalDeduction")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()      ''Total Deduction under chapter VI-A
                SD23 = FormatNumber(Val(drSD("TotalTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()      ''Total Tax Relief
                SD24 = FormatNumber(Val(drSD("IncomeTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()     ''Income Tax (TaxOnIncome)

                SD25 = FormatNumber(Val(drSD("Surcharge")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()       ''Surcharge
                SD26 = FormatNumber(Val(drSD("Cess")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()      ''Education Cess
                SD27 = FormatNumber(Val(drSD("Reliefus89")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()        ''Relief under section 89

                SD28 = FormatNumber(Val(drSD("NetIncomeTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()   ''Net Tax Payable ( 24+25+26-27 )

                ' Above 2012 the total-tax column comes from TotalAmountofTDS; for 2012 and
                ' earlier it comes from TotalTaxDeposited, which later years also write in SD36.
                If AccYear > 2012 Then
                    SD29 = FormatNumber(Val(drSD("TotalAmountofTDS")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()         ''Total Tax Deducted
                Else
                    SD29 = FormatNumber(Val(drSD("TotalTaxDeposited")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()         ''Tax Deposited ( 32(1), 32(2) and 32(3) )
                End If

                SD30 = FormatNumber(Val(drSD("Shortfall")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()  ''Shortfall ( 28  - 29, if positive )

                ' Both branches assign every field from SD31 to SD79, each ending in one
                ' delimiter, so the record keeps the same number of columns whatever the year.
                If AccYear > 2012 Then
                    SD31 = AddDelimiter() & "" ''Total Amount of tax deposited for deductee in Form No.73 (As mentioned by the employer) 
                    SD32 = AddDelimiter() & "" ''Total Amount of tax deposited for deductee in remaning installments in sach fiscal year (under sub rule (12) OF rule 30 (balance tax )
                    SD33 = AddDelimiter() & "" ''Total Amount of tax deposited for deductee for default amount. 
                    SD34 = FormatNumber(Val(drSD("TaxableAmount")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Amount Paid during the period -Taxable amount -total tax deposited
                    SD35 = FormatNumber(Val(drSD("ReportedTaxableAmount")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Taxable amount reported during the period 
                    SD36 = FormatNumber(Val(drSD("TotalTaxDeposited")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Tax deposited 
                    SD37 = FormatNumber(Val(drSD("ReportedAmountofTDS")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() '' Tax deducted reported earlier
                    ' Written as the raw column text, with no check on its value.
                    SD38 = "" & drSD("TaxDeductedatHigherRate") & AddDelimiter()
                    ' Only above 2015 are the landlord, lender and contribution columns taken from
                    ' the row.
                    If AccYear > 2015 Then
                        ''Added received on 9-feb-15
                        ''If Rent paid is less than 1 Lakh then not Applicable to Enter Data This both Field 
                        ''Else Enter Data This both Field 
                        SD39 = drSD("Whether_RentPayment_Exceeds_1Lakh") & AddDelimiter()
                        ' The test is case-sensitive after trimming: only an upper-case "N" forces
                        ' a count of 0, and any other value, including an empty cell, uses Val of
                        ' PANCount_Landlord, which is 0 for empty or non-numeric text.
                        If Trim(drSD("Whether_RentPayment_Exceeds_1Lakh")) = "N" Then
                            SD40 = "0" & AddDelimiter()  ''Number of deductees from whom PAN is collected by the trustees / employer referred to in sub-section (3) of section 196C of the Act
                        Else
                            SD40 = Val(drSD("PANCount_Landlord")) & AddDelimiter()  ''Number of deductees from whom PAN is collected by the trustees / employer referred to in sub-section (3) of section 196C of the Act
                        End If
                        ' Up to four landlord PAN and name pairs are copied as they stand,
                        ' whatever the count above says; empty columns come out as empty fields.
                        SD41 = "" & drSD("PAN_Landlord1") & AddDelimiter()  ''PAN of the deductee
                        SD42 = "" & drSD("Name_Landlord1") & AddDelimiter() ''Name of the deductee
                        SD43 = "" & drSD("PAN_Landlord2") & AddDelimiter()  ''PAN of the deductee
                        SD44 = "" & drSD("Name_Landlord2") & AddDelimiter() ''Name of the deductee
                        SD45 = "" & drSD("PAN_Landlord3") & AddDelimiter()  ''PAN of the deductee
                        SD46 = "" & drSD("Name_Landlord3") & AddDelimiter() ''Name of the deductee
                        SD47 = "" & drSD("PAN_Landlord4") & AddDelimiter()  ''PAN of the deductee
                        SD48 = "" & drSD("Name_Landlord4") & AddDelimiter() ''Name of the deductee
                        SD49 = "" & drSD("Whether_Interestpaid_to_Lender") & AddDelimiter()    ''Part B - Details of Interest paid to lender (br.iii of sec16)
                        ' The rent flag's rule applies here too: an upper-case "N" writes 0, and
                        ' anything else takes Val of PANCount_Lender.
                        If Trim(drSD("Whether_Interestpaid_to_Lender")) = "N" Then
                            SD50 = "0" & AddDelimiter() '' Number of deductee from whom PAN is collected by the trustees / employer referred to in sub-section (4) of section 196C of the Act
                        Else
                            SD50 = Val(drSD("PANCount_Lender")) & AddDelimiter() '' Number of deductee from whom PAN is collected by the trustees / employer referred to in sub-section (4) of section 196C of the Act
                        End If
                        SD51 = "" & drSD("PAN_Lender1") & AddDelimiter() ''PAN of the deductee
                        SD52 = "" & drSD("Name_Lender1") & AddDelimiter() ''Name of the deductee
                        SD53 = "" & drSD("PAN_Lender2") & AddDelimiter() ''PAN of the deductee
                        SD54 = "" & drSD("Name_Lender2") & AddDelimiter() ''Name of the deductee
                        SD55 = "" & drSD("PAN_Lender3") & AddDelimiter() ''PAN of the deductee
                        SD56 = "" & drSD("Name_Lender3") & AddDelimiter() ''Name of the deductee
                        SD57 = "" & drSD("PAN_Lender4") & AddDelimiter() ''PAN of the deductee
                        SD58 = "" & drSD("Name_Lender4") & AddDelimiter() ''Name of the deductee

                        ' The contribution flag is copied raw, and its first letter later decides
                        ' whether the superannuation columns are filled.
                        SD59 = drSD("Whether_contributions_paid_by_trustees") & AddDelimiter() ''Part C-Details of contributions paid to PT(in cAddDelimiter()) (br.iv of sec 16)
                    Else
                        ' Above 2012 up to 2015 the landlord and lender columns are empty and the
                        ' contribution flag is fixed to "N", so the superannuation test below
                        ' never finds "Y" for those years.
                        SD39 = AddDelimiter() & ""
                        SD40 = AddDelimiter() & ""
                        SD41 = AddDelimiter() & ""
                        SD42 = AddDelimiter() & ""  ''Part B - Number of deductees from whom PAN is collected by the trustees / employer referred to in sub-section (3) of section 196C of the Act
                        SD43 = AddDelimiter() & ""
                        SD44 = AddDelimiter() & ""
                        SD45 = AddDelimiter() & ""
                        SD46 = AddDelimiter() & ""
                        SD47 = AddDelimiter() & ""
                        SD48 = AddDelimiter() & ""
                        SD49 = AddDelimiter() & ""
                        SD50 = AddDelimiter() & ""
                        SD51 = AddDelimiter() & ""
                        SD52 = AddDelimiter() & ""
                        SD53 = AddDelimiter() & ""
                        SD54 = AddDelimiter() & ""
                        SD55 = AddDelimiter() & ""
                        SD56 = AddDelimiter() & ""
                        SD57 = AddDelimiter() & ""
                        SD58 = AddDelimiter() & ""
                        SD59 = "N" & AddDelimiter()

                    End If

                    If AccYear >= 2013 Then
                        ''Part-C  Superannuation
                        SD60 = "N" & AddDelimiter() '' superannuation
                    Else
                        SD60 = AddDelimiter() & "" ''Part D - Superannuation
                    End If
                    If AccYear >= 2013 Then
                        ' SD59 already ends with a delimiter, so only its first character is
                        ' tested, upper-cased; a "y" therefore also fills the fund columns.
                        If UCase(Strings.Left(SD59, 1)) = "Y" Then
                            ' SD60 to SD66 take the fund name, the contribution period, the amount
                            ' paid, the rate, the tax and the gross income for this row.
                            SD60 = "" & drSD("Name_superannuationfund") & AddDelimiter() ''Name of Super annuation fund
                            ' The trimmed date text is converted to a Date and written as ddMMyyyy,
                            ' then passed through the same xplace calls as the employment dates.
                            SD61 = "" & xplace(xplace(xplace(CDate(Trim(drSD("Datefrom_Contributions"))).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter() ''Date from (DD/MM/YYYY)
                            SD62 = "" & xplace(xplace(xplace(CDate(Trim(drSD("Dateto_Contributions"))).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter() ''Date to (DD/MM/YYYY)
                            SD63 = FormatNumber(Val(drSD("AmountPaid_Contributions")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Amount Paid / Credited
                            ' The rate keeps four decimals, so 10 becomes 10.0000 and 7.5 becomes
                            ' 7.5000, while the other amounts keep two.
                            SD64 = FormatNumber(Val(drSD("RateofDeduction")) & "", 4, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Rate of Deduction
                            SD65 = FormatNumber(Val(drSD("Taxdeducted_superannuationfund")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Tax Deducted
                            SD66 = FormatNumber(Val(drSD("GrossTotalIncome_superannuationfund")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter() ''Gross Total Income 
                            SD67 = "" '' Deducted at Point No.1b
                        Else
                            ' Without a "Y" flag all seven superannuation columns are empty.
                            SD60 = AddDelimiter() & "" ''Part D - Superannuation
                            SD61 = AddDelimiter() & "" ''Name of Super annuation fund
                            SD62 = AddDelimiter() & "" ''Date from (DD/MM/YYYY)
                            SD63 = AddDelimiter() & "" ''Date to (DD/MM/YYYY)
                            SD64 = AddDelimiter() & "" ''Amount Paid / Credited
                            SD65 = AddDelimiter() & "" ''Rate of Deduction
                            SD66 = AddDelimiter() & "" ''Tax Deducted
                        End If
                    Else
                        SD60 = AddDelimiter() & "" ''Part D - Superannuation
                        SD61 = AddDelimiter() & "" ''Name of Super annuation fund
                        SD62 = AddDelimiter() & "" ''Date from (DD/MM/YYYY)
                        SD63 = AddDelimiter() & "" ''Date to (DD/MM/YYYY)
                        SD64 = AddDelimiter() & "" ''Amount Paid / Credited
                        SD65 = AddDelimiter() & "" ''Rate of Deduction
                        SD66 = AddDelimiter() & "" ''Tax Deducted
                        SD67 = ""
                    End If
                    ' Columns SD67 to SD79 always end up empty in this branch, whichever way the
                    ' superannuation test went.
                    SD67 = AddDelimiter() & ""
                    SD68 = AddDelimiter() & ""
                    SD69 = AddDelimiter() & ""
                    SD70 = AddDelimiter() & ""
                    SD71 = AddDelimiter() & ""
                    SD72 = AddDelimiter() & ""
                    SD73 = AddDelimiter() & ""
                    SD74 = AddDelimiter() & ""
                    SD75 = AddDelimiter() & ""
                    SD76 = AddDelimiter() & ""
                    SD77 = AddDelimiter() & ""
                    SD78 = AddDelimiter() & ""
                    SD79 = AddDelimiter() & ""
                Else
                    ' For 2012 and earlier every field after the shortfall is empty.
                    SD31 = AddDelimiter() & ""
                    SD32 = AddDelimiter() & ""
                    SD33 = AddDelimiter() & ""
                    SD34 = AddDelimiter() & ""
                    SD35 = AddDelimiter() & ""
                    SD36 = AddDelimiter() & ""
                    SD37 = AddDelimiter() & ""
                    SD38 = AddDelimiter() & ""
                    SD39 = AddDelimiter() & ""
                    SD40 = AddDelimiter() & ""
                    SD41 = AddDelimiter() & ""
                    SD42 = AddDelimiter() & ""
                    SD43 = AddDelimiter() & ""
                    SD44 = AddDelimiter() & ""
                    SD45 = AddDelimiter() & ""
                    SD46 = AddDelimiter() & ""
                    SD47 = AddDelimiter() & ""
                    SD48 = AddDelimiter() & ""
                    SD49 = AddDelimiter() & ""
                    SD50 = AddDelimiter() & ""
                    SD51 = AddDelimiter() & ""
                    SD52 = AddDelimiter() & ""
                    SD53 = AddDelimiter() & ""
                    SD54 = AddDelimiter() & ""
                    SD55 = AddDelimiter() & ""
                    SD56 = AddDelimiter() & ""
                    SD57 = AddDelimiter() & ""
                    SD58 = AddDelimiter() & ""
                    SD59 = AddDelimiter() & ""
                    If AccYear > 2013 Then
                        ' The superannuation column gets "N" here only when AccYear is above 2013,
                        ' and it is empty otherwise.
                        SD60 = "N" & AddDelimiter()
                    Else
                        SD60 = AddDelimiter() & ""
                    End If

                    SD61 = AddDelimiter() & ""
                    SD62 = AddDelimiter() & ""
                    SD63 = AddDelimiter() & ""
                    SD64 = AddDelimiter() & ""
                    SD65 = AddDelimiter() & ""
                    SD66 = AddDelimiter() & ""
                    SD67 = AddDelimiter() & ""
                    SD68 = AddDelimiter() & ""
                    SD69 = AddDelimiter() & ""
                    SD70 = AddDelimiter() & ""
                    SD71 = AddDelimiter() & ""
                    SD72 = AddDelimiter() & ""
                    SD73 = AddDelimiter() & ""
                    SD74 = AddDelimiter() & ""
                    SD75 = AddDelimiter() & ""
                    SD76 = AddDelimiter() & ""
                    SD77 = AddDelimiter() & ""
                    SD78 = AddDelimiter() & ""
                    SD79 = AddDelimiter() & ""
                End If
                ''FIELD STARTS AT 101
                Dim field101, field102, field103, field104, field105, field106, field107, field108 As String
                ' Eight more empty columns close every record after SD79, so each line ends with a
                ' delimiter.
                field101 = AddDelimiter() & ""
                field102 = AddDelimiter() & ""
                field103 = AddDelimiter() & ""
                field104 = AddDelimiter() & ""
                field105 = AddDelimiter() & ""
                field106 = AddDelimiter() & ""
                field107 = AddDelimiter() & ""
                field108 = AddDelimiter() & ""
                ''------------- Added On 22 Nov 2014.

                strQuery.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 &
                                SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27 & SD28 & SD29 & SD30 & SD31 & SD32 &
                                SD33 & SD34 & SD35 & SD36 & SD37 & SD38 & SD39 & SD40 & SD41 & SD42 & SD43 & SD44 & SD45 & SD46 & SD47 & SD48 &
                                SD49 & SD50 & SD51 & SD52 & SD53 & SD54 & SD55 & SD56 & SD57 & SD58 & SD59 & SD60 & SD61 & SD62 & SD63 & SD64 &
                                SD65 & SD66 & SD67 & SD68 & SD69 & SD70 & SD71 & SD72 & SD73 & SD74 & SD75 & SD76 & SD77 & SD78 & SD79 &
                                field101 & field102 & field103 & field104 & field105 & field106 & field107 & field108, vbTab, ""), vbCr, "") &
                                Environment.NewLine)

                ' The section-16 lines for this employee follow straight after its record; SD4,
                ' including its delimiter, and the row are passed so these lines share the same
                ' serial number.
                strQuery.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, drSD))
                ' iLineCount is reloaded from the class field salaryiLineCount after the call, so
                ' numbering continues from whatever value that field holds, not from the local
                ' value passed in.
                iLineCount = salaryiLineCount

                ' The deduction lines come after the section-16 lines and use the same serial and
                ' row.
                strQuery.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, drSD))
                iLineCount = salaryiLineCount
                ' One more step leaves room for the next employee's record line.
                iLineCount += 1
            Next
            ' All rows are written in one call after the loop, so an exception on any row leaves
            ' this section unwritten, because the Catch block does not write the gathered text.
            sw_txt.Write(strQuery)
            strQuery.Clear()

            setSalaryDetail = strQuery.ToString

        Catch ex As Exception
            ' The wait display opened by StartWaiting is closed here, and the message uses the row
            ' counter, employee and PAN captured before the failure.
            FinishWaiting()
            MsgBox("Error in SalaryDetails - Row No:" & NRecs & "- Employee name: " & CurrentEmp & " , PAN No : " & CurrentPAN & "  , Error Type : " & ex.Message)
            CreateLog(ex, Name, "setSalaryDetail")
        End Try
        ' After an exception the result was never assigned, so the String default, Nothing, is
        ' returned and the caller carries on.
        Return setSalaryDetail
    End Function

End Class
