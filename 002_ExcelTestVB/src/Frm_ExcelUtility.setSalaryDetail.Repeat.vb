' Builds one delimited salary-detail text line for each row of DT_SalaryDetails and writes the
' whole batch to sw_txt. After each row's line, set16Details_DT and setDeductionDetailsNew_DT add
' their own lines for the same row. The running line number iLineCount goes into those helpers and
' is read back from salaryiLineCount, so numbering stays continuous across all three kinds of
' line. The SD fields are form-level state that is reassigned for every row. AccYear decides which
' columns are filled and which are left as empty delimited fields.
#Region " Imports "
Imports System.Text
Imports System.Data.SqlClient
Imports unvell.ReoGrid
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports Newtonsoft.Json
Imports BrasatiaPostActivity
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Data.Common
Imports Controllar
Imports BrasatiaDownload.Ext
Imports DevExpress.Office.Utils
Imports System.Net.NetworkInformation
Imports WatiN.Core
Imports System.Data.OleDb
#End Region
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region " Function "
    ''' <summary>
    ''' iLineCount is the line number for the first salary line. BH3 and savewhere are only passed
    ''' on to the two helper methods. AccYear is compared against 2012, 2013 and 2015 to choose the
    ''' field layout.
    ''' </summary>
    Private Function setSalaryDetail(iLineCount As Double, BH3 As String, savewhere As String, AccYear As Double) As String
        ' s is the one-based serial of the current row. It is used for the progress text, for the
        ' SD4 field and for the error message.
        Dim s As Double
        Dim SBSALDET3 As New System.Text.StringBuilder
        Dim fso3 As New Scripting.FileSystemObject

        Dim EmpPANName As String
        Dim EmpPAN As String
        EmpPAN = ""
        Try
            ' Every row produces exactly one salary line, so an empty table writes nothing to
            ' sw_txt.
            For Each row4 As DataRow In DT_SalaryDetails.Rows
                s = s + 1
                ' The first five fields are the line number, the constant "SD", the constant "1",
                ' the serial s and the constant "A". Each piece carries its own trailing
                ' delimiter, so pieces can simply be concatenated.
                SD1 = iLineCount & AddDelimiter()
                StartWaiting("Salary Details Record No :" & s)
                SD2 = "SD" & AddDelimiter()
                SD3 = "1" & AddDelimiter()
                SD4 = s & AddDelimiter()
                SD5 = "A" & AddDelimiter()
                SD6 = AddDelimiter() & ""
                SD7 = "" & row4.Item("EmpPAN") & AddDelimiter()
                ' The PANRef field is filled only when EmpPAN, trimmed and upper-cased, is one of
                ' three placeholder values. For example, " panapplied " matches.
                If UCase(Trim(row4.Item("EmpPAN"))) = "PANNOTAVBL" Or UCase(Trim(row4.Item("EmpPAN"))) = "PANAPPLIED" Or UCase(Trim(row4.Item("EmpPAN"))) = "PANINVALID" Then  '@@@@@@@@@@@@@@@@THIS EXISTING IN CHALAN DETAIL BLANK WRONG CORRECTED TDS SHORT DEDUCTION  @@@@@@@@@@@@@@@@@@@@@@@
                    ' Val returns 0 for a non-numeric or empty reference. Such a reference leaves
                    ' SD8 as an empty field even when the PAN is a placeholder.
                    If Val(Trim(row4.Item("PANRef"))) > 0 Then
                        SD8 = AddZero(UCase(Trim(row4.Item("PANRef"))) & "", 10) & AddDelimiter()
                    Else
                        SD8 = AddDelimiter() & ""
                    End If
                Else
                    SD8 = AddDelimiter() & ""
                End If
                ' These copies are kept outside the field strings so that the Catch block can name
                ' the employee. They still hold the previous row's values if a row fails before
                ' reaching this point.
                EmpPANName = "" & row4.Item("EmpName")
                EmpPAN = "" & row4.Item("EmpPAN")
                SD9 = "" & row4.Item("EmpName") & AddDelimiter()
                SD10 = row4.Item("EmpCategory") & AddDelimiter()
                ' The "ddMMyyyy" pattern has no separators, so 5 March 2014 becomes 05032014.
                SD11 = xplace(xplace(xplace(CDate(Trim(row4.Item("EmpFrom"))).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter()
                SD12 = xplace(xplace(xplace(CDate(Trim(row4.Item("EmpTo"))).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter()
                ' FormatNumber gives two decimals, a leading zero, a minus sign rather than
                ' parentheses, and no digit grouping: 350000 becomes "350000.00" and 0.5 becomes
                ' "0.50". Unlike the later amounts, TotalSalary is not passed through Val, so an
                ' empty or non-numeric value throws and ends in the Catch block.
                SD13 = FormatNumber("" & row4.Item("TotalSalary"), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD14 = "" & AddDelimiter()
                ' Counts how many of the three clause-16 deductions are positive, giving a result
                ' from 0 to 3. For example, a standard deduction of 50000, 16iii of 2500 and 16ii
                ' of 0 gives 2.
                Dim iDeduction16cnt As Integer = 0
                If Val("" & row4.Item("Deduction16ii")) > 0 Then
                    iDeduction16cnt += 1
                End If
                If Val("" & row4.Item("Deduction16iii")) > 0 Then
                    iDeduction16cnt += 1
                End If
                If Val("" & row4.Item("Deduction16ia_stddeduction")) > 0 Then
                    iDeduction16cnt += 1
                End If
                SD15 = iDeduction16cnt & AddDelimiter()    'clause 16 count 
                ' Every amount below goes through Val first, so a blank or non-numeric cell is
                ' written as "0.00" instead of failing.
                SD16 = FormatNumber(Val(row4.Item("Total16Deduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD17 = FormatNumber(Val(row4.Item("TaxableSalary")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD18 = FormatNumber("" & Val(row4.Item("OtherIncome")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD19 = FormatNumber("" & Val(row4.Item("GrossTotalIncome")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD20 = AddDelimiter() & ""
                SD21 = getNoChapterVIA(row4) & AddDelimiter()
                SD22 = FormatNumber("" & Val(row4.Item("TotalDeduction")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD23 = FormatNumber("" & Val(row4.Item("TotalTax")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD24 = FormatNumber("" & Val(row4.Item("IncomeTax")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD25 = FormatNumber("" & Val(row4.Item("Surcharge")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD26 = FormatNumber("" & Val(row4.Item("Cess")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD27 = FormatNumber("" & Val(row4.Item("Reliefus89")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                SD28 = FormatNumber("" & Val(row4.Item("NetIncomeTax")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ' For years after 2012 this field comes from TotalAmountofTDS. For earlier years
                ' it comes from TotalTaxDeposited, which the later layout reuses below as SD36.
                If AccYear > 2012 Then
                    SD29 = FormatNumber("" & Val(row4.Item("TotalAmountofTDS")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                Else
                    SD29 = FormatNumber("" & Val(row4.Item("TotalTaxDeposited")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                End If
                SD30 = FormatNumber("" & Val(row4.Item("Shortfall")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                ' Years after 2012 use the extended layout. Fields 31 to 33 stay empty, and the
                ' taxable and reported amounts start at SD34.
                If AccYear > 2012 Then
                    SD31 = "" & AddDelimiter()
                    SD32 = "" & AddDelimiter()
                    SD33 = "" & AddDelimiter()
                    SD34 = FormatNumber("" & Val(row4.Item("TaxableAmount")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD35 = FormatNumber("" & Val(row4.Item("ReportedTaxableAmount")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD36 = FormatNumber("" & Val(row4.Item("TotalTaxDeposited")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD37 = FormatNumber("" & Val(row4.Item("ReportedAmountofTDS")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    SD38 = "" & row4.Item("TaxDeductedatHigherRate") & AddDelimiter()
                    ' Rent, lender and trustee-contribution details are read from the row only for
                    ' years after 2015. Otherwise the fields are written empty and SD59 defaults
                    ' to "N".
                    If AccYear > 2015 Then
                        SD39 = row4.Item("Whether_RentPayment_Exceeds_1Lakh") & AddDelimiter()
                        ' A trimmed "N" forces a landlord count of 0. Any other value, including
                        ' blank, writes Val of PANCount_Landlord, which is 0 for an empty cell.
                        If Trim(row4.Item("Whether_RentPayment_Exceeds_1Lakh")) = "N" Then
                            SD40 = "0" & AddDelimiter()
                        Else
                            SD40 = "" & Val(row4.Item("PANCount_Landlord")) & AddDelimiter() ' (Rent Paid to More than One Landlord) AND (Whether_RentPayment_Exceeds_1Lakh Yes)
                        End If
                        ' Up to four landlord PAN and name pairs are copied exactly as stored.
                        ' Unused pairs come out as empty fields.
                        SD41 = "" & row4.Item("PAN_Landlord1") & AddDelimiter()
                        SD42 = "" & row4.Item("Name_Landlord1") & AddDelimiter()
                        SD43 = "" & row4.Item("PAN_Landlord2") & AddDelimiter()
                        SD44 = "" & row4.Item("Name_Landlord2") & AddDelimiter()
                        SD45 = "" & row4.Item("PAN_Landlord3") & AddDelimiter()
                        SD46 = "" & row4.Item("Name_Landlord3") & AddDelimiter()
                        SD47 = "" & row4.Item("PAN_Landlord4") & AddDelimiter()
                        SD48 = "" & row4.Item("Name_Landlord4") & AddDelimiter()
                        SD49 = "" & row4.Item("Whether_Interestpaid_to_Lender") & AddDelimiter()
                        ' The lender count follows the same rule as the landlord count: "N" gives
                        ' 0, otherwise Val of PANCount_Lender.
                        If Trim(row4.Item("Whether_Interestpaid_to_Lender")) = "N" Then
                            SD50 = "0" & AddDelimiter()
                        Else
                            SD50 = "" & Val(row4.Item("PANCount_Lender")) & AddDelimiter()
                        End If
                        SD51 = "" & row4.Item("PAN_Lender1") & AddDelimiter()
                        SD52 = "" & row4.Item("Name_Lender1") & AddDelimiter()
                        SD53 = "" & row4.Item("PAN_Lender2") & AddDelimiter()
                        SD54 = "" & row4.Item("Name_Lender2") & AddDelimiter()
                        SD55 = "" & row4.Item("PAN_Lender3") & AddDelimiter()
                        SD56 = "" & row4.Item("Name_Lender3") & AddDelimiter()
                        SD57 = "" & row4.Item("PAN_Lender4") & AddDelimiter()
                        SD58 = "" & row4.Item("Name_Lender4") & AddDelimiter()
                        SD59 = row4.Item("Whether_contributions_paid_by_trustees") & AddDelimiter()
                    Else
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

                        SD59 = "N" & AddDelimiter()
                    End If
                    If AccYear >= 2013 Then
                        SD60 = "N" & AddDelimiter()
                    Else
                        SD60 = AddDelimiter() & ""
                    End If
                    If AccYear >= 2013 Then
                        ' SD59 already holds the trustee flag plus a delimiter, so only its first
                        ' character is tested, without regard to case. Because SD59 is "N" for
                        ' years up to 2015, the superannuation fields can be filled only for later
                        ' years whose row flag starts with Y.
                        If UCase(Strings.Left(SD59, 1)) = "Y" Then
                            SD60 = "" & row4.Item("Name_superannuationfund") & AddDelimiter()
                            ' The contribution period dates use the same ddMMyyyy conversion as
                            ' the employment dates. An unparsable date makes CDate throw, which
                            ' ends the whole batch in the Catch block.
                            SD61 = "" & xplace(xplace(xplace(CDate(Trim(row4.Item("Datefrom_Contributions"))).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter()
                            SD62 = "" & xplace(xplace(xplace(CDate(Trim(row4.Item("Dateto_Contributions"))).ToString("ddMMyyyy"), "/", ""), "\", ""), "-", "") & AddDelimiter()
                            SD63 = FormatNumber("" & Val(row4.Item("AmountPaid_Contributions")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            ' The rate keeps four decimals, so 10 becomes "10.0000". The other
                            ' superannuation amounts keep two.
                            SD64 = FormatNumber("" & Val(row4.Item("RateofDeduction")), 4, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            SD65 = FormatNumber("" & Val(row4.Item("Taxdeducted_superannuationfund")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            SD66 = FormatNumber("" & Val(row4.Item("GrossTotalIncome_superannuationfund")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            SD67 = "" & ""
                        Else
                            SD60 = AddDelimiter() & ""
                            SD61 = AddDelimiter() & ""
                            SD62 = AddDelimiter() & ""
                            SD63 = AddDelimiter() & ""
                            SD64 = AddDelimiter() & ""
                            SD65 = AddDelimiter() & ""
                            SD66 = AddDelimiter() & ""
                        End If
                    Else
                        SD60 = AddDelimiter() & ""
                        SD61 = AddDelimiter() & ""
                        SD62 = AddDelimiter() & ""
                        SD63 = AddDelimiter() & ""
                        SD64 = AddDelimiter() & ""
                        SD65 = AddDelimiter() & ""
                        SD66 = AddDelimiter() & ""
                        SD67 = "" & ""
                    End If
                    ' Fields 67 to 79 and the eight dt values are always empty. They keep the
                    ' line's field count fixed whichever branch filled the earlier fields.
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
                    ' The dt values are locals of this branch. The pre-2013 branch declares its
                    ' own set with the same names.
                    Dim dt15 = AddDelimiter() & ""
                    Dim dt16 = AddDelimiter() & ""
                    Dim dt17 = AddDelimiter() & ""
                    Dim dt18 = AddDelimiter() & ""
                    Dim dt19 = AddDelimiter() & ""
                    Dim dt20 = AddDelimiter() & ""
                    Dim dt21 = AddDelimiter() & ""
                    Dim dt22 = AddDelimiter() & ""
                    ' The fields are joined in order, xplace is applied with vbTab and vbCr, and a
                    ' newline is added, so each salary record occupies exactly one line.
                    SBSALDET3.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27 & SD28 & SD29 & SD30 & SD31 & SD32 & SD33 & SD34 & SD35 & SD36 & SD37 & SD38 & SD39 & SD40 & SD41 & SD42 & SD43 & SD44 & SD45 & SD46 & SD47 & SD48 & SD49 & SD50 & SD51 & SD52 & SD53 & SD54 & SD55 & SD56 & SD57 & SD58 & SD59 & SD60 & SD61 & SD62 & SD63 & SD64 & SD65 & SD66 & SD67 & SD68 & SD69 & SD70 & SD71 & SD72 & SD73 & SD74 & SD75 & SD76 & SD77 & SD78 & SD79 & dt15 & dt16 & dt17 & dt18 & dt19 & dt20 & dt21 & dt22, vbTab, ""), vbCr, "") & Environment.NewLine)
                    ' SD4 still contains its trailing delimiter when it is handed to the helpers.
                    ' After each helper call, iLineCount is reloaded from salaryiLineCount. That
                    ' is how lines added by set16Details_DT are counted before
                    ' setDeductionDetailsNew_DT numbers its own lines.
                    SBSALDET3.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, row4))
                    iLineCount = salaryiLineCount
                    SBSALDET3.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, row4))
                    iLineCount = salaryiLineCount
                Else
                    ' The layout for years up to 2012 leaves fields 31 to 79 empty apart from
                    ' SD60. Only the basic income and tax fields above carry data.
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
                    Dim dt15 = AddDelimiter() & ""
                    Dim dt16 = AddDelimiter() & ""
                    Dim dt17 = AddDelimiter() & ""
                    Dim dt18 = AddDelimiter() & ""
                    Dim dt19 = AddDelimiter() & ""
                    Dim dt20 = AddDelimiter() & ""
                    Dim dt21 = AddDelimiter() & ""
                    Dim dt22 = AddDelimiter() & ""
                    ' The same concatenation as in the later-year branch is used, so both layouts
                    ' produce lines with the same field order.
                    SBSALDET3.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27 & SD28 & SD29 & SD30 & SD31 & SD32 & SD33 & SD34 & SD35 & SD36 & SD37 & SD38 & SD39 & SD40 & SD41 & SD42 & SD43 & SD44 & SD45 & SD46 & SD47 & SD48 & SD49 & SD50 & SD51 & SD52 & SD53 & SD54 & SD55 & SD56 & SD57 & SD58 & SD59 & SD60 & SD61 & SD62 & SD63 & SD64 & SD65 & SD66 & SD67 & SD68 & SD69 & SD70 & SD71 & SD72 & SD73 & SD74 & SD75 & SD76 & SD77 & SD78 & SD79 & dt15 & dt16 & dt17 & dt18 & dt19 & dt20 & dt21 & dt22, vbTab, ""), vbCr, "") & Environment.NewLine)

                    ' The helper lines follow the salary line in the same order and with the same
                    ' counter handoff as in the later-year branch.
                    SBSALDET3.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, row4))
                    iLineCount = salaryiLineCount
                    SBSALDET3.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, row4))
                    iLineCount = salaryiLineCount
                End If
                ' The number is advanced after the helpers have resynced the counter. The next
                ' row's salary line therefore follows the last helper line written for this row.
                iLineCount = iLineCount + 1
            Next
            ' Everything is written only once the loop has finished. A failure on any row means
            ' none of this call's lines reach sw_txt.
            sw_txt.Write(SBSALDET3)
            ' Once the builder has been cleared, the function returns an empty string on success.
            ' The generated text is delivered only through sw_txt.
            SBSALDET3.Clear()
            setSalaryDetail = SBSALDET3.ToString
        Catch ex As Exception
            ' Closes the progress display opened by StartWaiting before the message box is shown.
            FinishWaiting()
            ' The message reports the serial of the failing row with the employee name and PAN
            ' held at that moment. On this path the function result is never assigned.
            MsgBox("Error in SalaryDetails - Row No:" & s & "- Employee name: " & EmpPANName & " , PAN No : " & EmpPAN & "  , Error Type : " & ex.Message)
            CreateLog(ex, Name, "setSalaryDetail")
        End Try
    End Function
#End Region
End Class
