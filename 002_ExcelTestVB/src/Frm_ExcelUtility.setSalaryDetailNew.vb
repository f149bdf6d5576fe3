Imports System.Text

Partial Public Class Frm_ExcelUtility
	Inherits Form

	''' <summary>
	''' Builds one delimited salary-detail record for each row of DT_SalaryDetails, with the set of
	''' fields chosen by AccYear, and follows each record with sub-record text from set16Details_DT
	''' and the deduction writers. The whole batch is written to sw_txt only after the loop, so a
	''' failure on any row means nothing from this call reaches the file. iLineCount numbers every
	''' output line and is passed between this method and the sub-record writers through the shared
	''' salaryiLineCount field, which is left holding the next free line number. The SD fields are
	''' shared, so each row overwrites the previous row's values. The text is delivered only through
	''' sw_txt; the returned string is empty because the builder is cleared before it is read, and
	''' it is Nothing after an error.
	''' </summary>
	Private Function setSalaryDetailNew(iLineCount As Double, BH3 As String, savewhere As String, AccYear As Double) As String

		Dim strSd As String = Nothing
		Dim j, iRowCount As Double, strDD As String = Nothing, strDD1 As String : iRowCount = 0
		Dim strd As StringBuilder = New StringBuilder()
		Dim Fso As New Scripting.FileSystemObject()

		Dim EmpNm As String
		Dim EmpPAN As String

		Dim EmpJoinDt_Str As String = ""
		Dim EmpJoinDt_Dt As Date

		Dim ITR1_Ref3c2_BD3_str As String = ""
		Dim ITR1_Ref3c2_BD3_Dt As Date

		Dim ITR1_Ref3c2_BE4_str As String = ""
		Dim ITR1_Ref3c2_BE4_Dt As Date


		Try

			' Each row is one employee. iRowCount gives the record serial, starting at 1.
			For Each R As DataRow In DT_SalaryDetails.Rows
				iRowCount = iRowCount + 1

				' Shows the running record number while the file is built.
				StartWaiting("Salary Details Record No :" & iRowCount)

				' The first five fields are the file line number, the literal type "SD", the
				' literal "1", the employee serial and the literal "A". Every field carries its
				' own trailing delimiter, so the fields are joined later by plain concatenation.
				SD1 = CStr(iLineCount) & AddDelimiter()
				SD2 = "SD" & AddDelimiter()
				SD3 = "1" & AddDelimiter()
				SD4 = CStr(iRowCount) & AddDelimiter()
				SD5 = "A" & AddDelimiter()

				SD6 = (AddDelimiter()) & ""


				' ToUpper is late-bound on the row value, and the upper-cased PAN then passes
				' through SpaceReplace.
				SD7 = SpaceReplace(CStr(R("EmpPAN").ToUpper())) & AddDelimiter()

				If UCase(Trim(CStr(R("EmpPAN")))) = "PANNOTAVBL" Or UCase(Trim(CStr(R("EmpPAN")))) = "PANAPPLIED" Or UCase(Trim(CStr(R("EmpPAN")))) = "PANINVALID" Then

					If Val(Trim(CStr(R("PANRef")))) > 0 Then
						SD8 = AddZero(UCase(Trim(CStr(R("PANRef")))) & "", 10) & AddDelimiter()
					Else
						SD8 = (AddDelimiter()) & ""
					End If
				Else
					SD8 = (AddDelimiter()) & ""
				End If

				EmpNm = CStr(R("EmpName"))
				EmpPAN = CStr(R("EmpPAN"))

				SD9 = SpaceReplace(CStr(R("EmpName"))) & AddDelimiter()

				' AddDelimiter is appended before the CStr conversion, so the category value goes
				' into the record as it stands.
				SD10 = CStr(R("EmpCategory") & AddDelimiter())

				' The trimmed column value is implicitly converted to Date. Text that cannot be
				' parsed throws, and the Catch block then reports this row.
				EmpJoinDt_Dt = Trim(R("EmpFrom"))
				EmpJoinDt_Str = (EmpJoinDt_Dt.ToString("ddMMyyyy"))
				' ddMMyyyy has no separators, so a date of 5 April 2023 becomes "05042023". The
				' xplace calls are also given "/", "\" and "-" with an empty replacement.
				SD11 = xplace(xplace(xplace(EmpJoinDt_Str, "/", ""), "\", ""), "-", "") & AddDelimiter()

				' EmpJoinDt_Dt and EmpJoinDt_Str are reused for the end date and, further down,
				' for the contribution dates.
				EmpJoinDt_Dt = Trim(R("EmpTo"))
				EmpJoinDt_Str = (EmpJoinDt_Dt.ToString("ddMMyyyy"))
				SD12 = xplace(xplace(xplace(EmpJoinDt_Str, "/", ""), "\", ""), "-", "") & AddDelimiter()

				' FormatNumber with 2 decimals, a leading zero, no parentheses and no grouping
				' turns 1234.5 into "1234.50" and 0.5 into "0.50".
				SD13 = FormatNumber(Val("" & R("TotalSalary")), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD14 = (AddDelimiter()) & ""


				Dim iCountOF16 As Integer
				iCountOF16 = 0

				' Counts how many of the three deduction columns are positive, giving 0 to 3. For
				' example, 2400, 0 and 50000 give "2". Val reads only the leading numeric part, so
				' "1,234" counts as 1.
				If Val("" & R("Deduction16ii")) > 0 Then
					iCountOF16 = iCountOF16 + 1
				End If

				If Val("" & R("Deduction16iii")) > 0 Then
					iCountOF16 = iCountOF16 + 1
				End If
				If Val("" & R("Deduction16ia_stddeduction")) > 0 Then
					iCountOF16 = iCountOF16 + 1
				End If

				SD15 = CStr(iCountOF16) & AddDelimiter()

				SD16 = FormatNumber(Val(R("Total16Deduction")), 2, TriState.True, TriState.False, TriState.False) & "" & AddDelimiter()

				SD17 = FormatNumber(Val(R("IncomeChargeableAmount")), 2, TriState.True, TriState.False, TriState.False) & "" & AddDelimiter()
				SD18 = FormatNumber(Val(R("OtherIncomeandLossfromProperty")) & "", 2, TriState.True, TriState.False, TriState.False) & "" & AddDelimiter()
				SD19 = FormatNumber(Val(R("GrossTotalIncome")) & "", 2, TriState.True, TriState.False, TriState.False) & "" & AddDelimiter()
				SD20 = AddDelimiter() & ""
				SD21 = (getNoChapterVIA(R)) & AddDelimiter()

				SD22 = FormatNumber(Val(R("TotalDeduction_chapterVIA")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD23 = FormatNumber(Val(R("TotalTaxableIncome")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD24 = FormatNumber(Val(R("IncomeTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD25 = FormatNumber(Val(R("Surcharge")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD26 = FormatNumber(Val(R("Cess")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD27 = FormatNumber(Val(R("Reliefus89")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				SD28 = FormatNumber(Val(R("NetIncomeTax")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

				' From AccYear 2013 this field holds the whole-year tax deducted; for 2012 and
				' earlier it holds the total deposited.
				If AccYear > 2012 Then
					SD29 = FormatNumber(Val(R("TotalTaxDeducted_WholeYear")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				Else
					SD29 = FormatNumber(Val(R("TotalTaxDeposited")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
				End If

				SD30 = FormatNumber(Val(R("Shortfall")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

				' Only later years get the extended fields SD31 onward and the "New" deduction
				' sub-records. Years up to 2012 take the Else branch further down.
				If AccYear > 2012 Then
					' Sum of the three deductible columns. For example, 150000 + 0 + 50000 is
					' written as "200000.00".
					SD31 = FormatNumber((Val(R("Deductible80C")) + Val(R("Deductible80CCC")) + Val(R("Deductible80CCD_1"))) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

					SD32 = AddDelimiter() & ""
					SD33 = AddDelimiter() & ""

					' Sum of the three salary components, which are also written separately as
					' SD67 to SD69.
					SD34 = FormatNumber((Val(R("GrossSalary_undersection_171")) + Val(R("Valueofperquisites_Us_172")) + Val(R("Profitsinlieuofsalary_US_173_asForm12BA"))) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

					SD35 = FormatNumber(Val(R("ReportedTaxableAmount")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD36 = FormatNumber(Val(R("TotalTaxDeducted")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD37 = FormatNumber(Val(R("ReportedAmountofTDS")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD38 = CStr("" & R("TaxDeductedatHigherRate") & AddDelimiter())

					' Landlord, lender and contribution-flag fields are filled only when AccYear
					' is above 2015. Otherwise they are blank, with SD59 fixed to "N".
					If AccYear > 2015 Then

						SD39 = CStr(R("Whether_RentPayment_Exceeds_1Lakh") & AddDelimiter())
						' The count is forced to "0" only when the trimmed flag equals "N". Any
						' other flag value writes Val of the landlord count column.
						If Trim(CStr(R("Whether_RentPayment_Exceeds_1Lakh"))) = "N" Then
							SD40 = "0" & AddDelimiter()
						Else
							SD40 = CStr(Val(R("PANCount_Landlord"))) & AddDelimiter()
						End If

						SD41 = SpaceReplace(CStr(R("PAN_Landlord1").ToUpper())) & AddDelimiter()
						SD42 = SpaceReplace(CStr(R("Name_Landlord1").ToUpper())) & AddDelimiter()

						SD43 = SpaceReplace(CStr(R("PAN_Landlord2").ToUpper())) & AddDelimiter()
						SD44 = SpaceReplace(CStr(R("Name_Landlord2").ToUpper())) & AddDelimiter()

						SD45 = SpaceReplace(CStr(R("PAN_Landlord3").ToUpper())) & AddDelimiter()
						SD46 = SpaceReplace(CStr(R("Name_Landlord3").ToUpper())) & AddDelimiter()

						SD47 = SpaceReplace(CStr(R("PAN_Landlord4").ToUpper())) & AddDelimiter()
						SD48 = SpaceReplace(CStr(R("Name_Landlord4").ToUpper())) & AddDelimiter()


						SD49 = CStr("" & R("Whether_Interestpaid_to_Lender") & AddDelimiter())
						' Same rule as the landlord count: a trimmed "N" gives "0", and anything
						' else gives Val of the lender count.
						If Trim(CStr(R("Whether_Interestpaid_to_Lender"))) = "N" Then
							SD50 = "0" & AddDelimiter()
						Else
							SD50 = CStr(Val(R("PANCount_Lender"))) & AddDelimiter()
						End If

						SD51 = SpaceReplace(CStr(R("PAN_Lender1").ToUpper())) & AddDelimiter()
						SD52 = SpaceReplace(CStr(R("Name_Lender1").ToUpper())) & AddDelimiter()

						SD53 = SpaceReplace(CStr(R("PAN_Lender2").ToUpper())) & AddDelimiter()
						SD54 = SpaceReplace(CStr(R("Name_Lender2").ToUpper())) & AddDelimiter()

						SD55 = SpaceReplace(CStr(R("PAN_Lender3").ToUpper())) & AddDelimiter()
						SD56 = SpaceReplace(CStr(R("Name_Lender3").ToUpper())) & AddDelimiter()

						SD57 = SpaceReplace(CStr(R("PAN_Lender4").ToUpper())) & AddDelimiter()
						SD58 = SpaceReplace(CStr(R("Name_Lender4").ToUpper())) & AddDelimiter()

						SD59 = CStr(R("Whether_contributions_paid_by_trustees") & AddDelimiter())
					Else

						SD39 = (AddDelimiter()) & ""
						SD40 = (AddDelimiter()) & ""
						SD41 = (AddDelimiter()) & ""
						SD42 = (AddDelimiter()) & ""
						SD43 = (AddDelimiter()) & ""
						SD44 = (AddDelimiter()) & ""
						SD45 = (AddDelimiter()) & ""
						SD46 = (AddDelimiter()) & ""
						SD47 = (AddDelimiter()) & ""
						SD48 = (AddDelimiter()) & ""
						SD49 = (AddDelimiter()) & ""
						SD50 = (AddDelimiter()) & ""
						SD51 = (AddDelimiter()) & ""
						SD52 = (AddDelimiter()) & ""
						SD53 = (AddDelimiter()) & ""
						SD54 = (AddDelimiter()) & ""
						SD55 = (AddDelimiter()) & ""
						SD56 = (AddDelimiter()) & ""
						SD57 = (AddDelimiter()) & ""
						SD58 = (AddDelimiter()) & ""
						SD59 = "N" & AddDelimiter()
					End If


					If AccYear >= 2013 Then
						' Only the first character of SD59, upper-cased, is tested, so "Y" or
						' "yes" fills the fund fields. A blank or "N" leaves them empty.
						If UCase(Strings.Left(SD59, 1)) = "Y" Then


							SD60 = CStr("" & R("Name_superannuationfund") & AddDelimiter())

							EmpJoinDt_Str = ""

							' Contribution start and end dates go through the same Date conversion
							' and ddMMyyyy formatting as the employment dates.
							EmpJoinDt_Dt = Trim(R("Datefrom_Contributions"))
							EmpJoinDt_Str = (EmpJoinDt_Dt.ToString("ddMMyyyy"))

							SD61 = xplace(xplace(xplace(EmpJoinDt_Str, "/", ""), "\", ""), "-", "") & AddDelimiter()

							EmpJoinDt_Dt = Trim(R("Dateto_Contributions"))
							EmpJoinDt_Str = (EmpJoinDt_Dt.ToString("ddMMyyyy"))

							SD62 = xplace(xplace(xplace(EmpJoinDt_Str, "/", ""), "\", ""), "-", "") & AddDelimiter()

							SD63 = FormatNumber(Val(R("AmountPaid_Contributions")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

							' The rate uses four decimals, so 10 is written as "10.0000".
							SD64 = FormatNumber(Val(R("RateofDeduction")) & "", 4, TriState.True, TriState.False, TriState.False) & AddDelimiter()
							SD65 = FormatNumber(Val(R("Taxdeducted_superannuationfund")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

							SD66 = FormatNumber(Val(R("GrossTotalIncome_superannuationfund")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
							SD67 = ""

						Else
							SD60 = (AddDelimiter()) & ""
							SD61 = (AddDelimiter()) & ""
							SD62 = (AddDelimiter()) & ""
							SD63 = (AddDelimiter()) & ""
							SD64 = (AddDelimiter()) & ""
							SD65 = (AddDelimiter()) & ""
							SD66 = (AddDelimiter()) & ""
						End If
					Else
						SD60 = (AddDelimiter()) & ""
						SD61 = (AddDelimiter()) & ""
						SD62 = (AddDelimiter()) & ""
						SD63 = (AddDelimiter()) & ""
						SD64 = (AddDelimiter()) & ""
						SD65 = (AddDelimiter()) & ""
						SD66 = (AddDelimiter()) & ""

						SD67 = ""

					End If

					' Whatever the branches above left in SD67, it is always replaced here by the
					' salary component.
					SD67 = FormatNumber(Val(R("GrossSalary_undersection_171")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD68 = FormatNumber(Val(R("Valueofperquisites_Us_172")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD69 = FormatNumber(Val(R("Profitsinlieuofsalary_US_173_asForm12BA")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

					' The tax-regime answer "Y"/"YES" or "N"/"NO" (trimmed, upper-cased) decides
					' whether this amount is blanked. "N" from 2023 on blanks it, "Y" in 2020 to
					' 2022 blanks it, and every other case writes the amount. For example, 2021
					' with "N" writes it, and 2024 with "Y" writes it.
					If (R("Whether_Opting_Taxtion").Trim().ToUpper() = "NO" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "N") And AccYear >= 2023 Then
						SD70 = (AddDelimiter()) & ""
					ElseIf ((R("Whether_Opting_Taxtion").Trim().ToUpper() = "YES" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "Y") And AccYear >= 2020) And AccYear <= 2022 Then
						SD70 = (AddDelimiter()) & ""
					Else
						SD70 = FormatNumber(Val(R("TravelConcession_us_105")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					End If


					SD71 = FormatNumber(Val(R("Deathcumretirementgratuity_us_1010")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD72 = FormatNumber(Val(R("CommutedPension_us_1010A")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD73 = FormatNumber(Val(R("Leavesalaryencashment_us_1010AA")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

					' Uses the same regime and year test as SD70, applied to the house-rent
					' allowance amount.
					If (R("Whether_Opting_Taxtion").Trim().ToUpper() = "NO" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "N") And AccYear >= 2023 Then
						SD74 = (AddDelimiter()) & ""
					ElseIf ((R("Whether_Opting_Taxtion").Trim().ToUpper() = "YES" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "Y") And AccYear >= 2020) And AccYear <= 2022 Then
						SD74 = (AddDelimiter()) & ""
					Else
						SD74 = FormatNumber(Val(R("HouseRentallowance_us_1013A")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					End If
					SD75 = FormatNumber(Val(R("OtherExemption_us_10")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD76 = FormatNumber(Val(R("TotalExemption_us_10")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
					SD77 = FormatNumber(Val(R("Income_from_othersources")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

					SD78 = FormatNumber(Val(R("Rebateus87A")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

					SD79 = ""

					' The regime flag is written as "N" for a no answer from 2020 on and as "Y"
					' for a yes answer from 2020 on. It is left blank before 2020 or for any other
					' answer. The first branch repeats the third for 2023 and later.
					If (R("Whether_Opting_Taxtion").Trim().ToUpper() = "NO" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "N") And AccYear >= 2023 Then
						SD79 = ("N") & AddDelimiter()
					ElseIf ((R("Whether_Opting_Taxtion").Trim().ToUpper() = "YES" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "Y") And AccYear >= 2020) Then
						SD79 = ("Y") & AddDelimiter()
					ElseIf ((R("Whether_Opting_Taxtion").Trim().ToUpper() = "NO" Or R("Whether_Opting_Taxtion").Trim().ToUpper() = "N") And AccYear >= 2020) Then
						SD79 = ("N") & AddDelimiter()
					Else
						SD79 = (AddDelimiter()) & ""
					End If


					Dim OS1, OS2, OS3, OS4, OS5, OS6, OS7, OS8 As String

					' OS1 carries an amount from 2023 and OS2 from 2024. OS3 to OS8 are always
					' empty, so the record always ends with eight trailing fields after SD79.
					If AccYear >= 2010 Then
						If AccYear >= 2023 Then
							OS1 = FormatNumber(Val(R("OtherSplAllow")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
						Else
							OS1 = (AddDelimiter()) & ""
						End If


						If AccYear >= 2024 Then
							OS2 = FormatNumber(Val(R("ReportedOtherTDS")) & "", 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
						Else
							OS2 = (AddDelimiter()) & ""
						End If

						OS3 = (AddDelimiter()) & ""
						OS4 = (AddDelimiter()) & ""
						OS5 = (AddDelimiter()) & ""
						OS6 = (AddDelimiter()) & ""
						OS7 = (AddDelimiter()) & ""
						OS8 = (AddDelimiter()) & ""

						' The assembled 87-field record passes through xplace with vbTab and vbCr
						' and an empty replacement, and is then closed with Environment.NewLine.
						strd.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27 & SD28 & SD29 & SD30 & SD31 & SD32 & SD33 & SD34 & SD35 & SD36 & SD37 & SD38 & SD39 & SD40 & SD41 & SD42 & SD43 & SD44 & SD45 & SD46 & SD47 & SD48 & SD49 & SD50 & SD51 & SD52 & SD53 & SD54 & SD55 & SD56 & SD57 & SD58 & SD59 & SD60 & SD61 & SD62 & SD63 & SD64 & SD65 & SD66 & SD67 & SD68 & SD69 & SD70 & SD71 & SD72 & SD73 & SD74 & SD75 & SD76 & SD77 & SD78 & SD79 & OS1 & OS2 & OS3 & OS4 & OS5 & OS6 & OS7 & OS8, vbTab, ""), vbCr, "") & Environment.NewLine)
					Else
						strd.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27 & SD28 & SD29 & SD30 & SD31 & SD32 & SD33 & SD34 & SD35 & SD36 & SD37 & SD38 & SD39 & SD40 & SD41 & SD42 & SD43 & SD44 & SD45 & SD46 & SD47 & SD48 & SD49 & SD50 & SD51 & SD52 & SD53 & SD54 & SD55 & SD56 & SD57 & SD58 & SD59 & SD60 & SD61 & SD62 & SD63 & SD64 & SD65 & SD66 & SD67 & SD68 & SD69 & SD70 & SD71 & SD72 & SD73 & SD74 & SD75 & SD76 & SD77 & SD78 & SD79, vbTab, ""), vbCr, "") & Environment.NewLine)
					End If

					' The sub-record writers get the current line number and SD4, which is the
					' serial with its delimiter. iLineCount is read back from salaryiLineCount
					' after each call, so the deduction lines are numbered after the 16 lines.
					strd.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, R))
					iLineCount = salaryiLineCount

					strd.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, R))
					iLineCount = salaryiLineCount
				Else

					' For years up to 2012, every extended field is blank except SD60. The record
					' stops at SD67, which is empty, so it has fewer fields than the later-year
					' record.
					SD31 = (AddDelimiter()) & ""
					SD32 = (AddDelimiter()) & ""
					SD33 = (AddDelimiter()) & ""
					SD34 = (AddDelimiter()) & ""
					SD35 = (AddDelimiter()) & ""
					SD36 = (AddDelimiter()) & ""
					SD37 = (AddDelimiter()) & ""
					SD38 = (AddDelimiter()) & ""

					SD39 = (AddDelimiter()) & ""
					SD40 = (AddDelimiter()) & ""
					SD41 = (AddDelimiter()) & ""
					SD42 = (AddDelimiter()) & ""
					SD43 = (AddDelimiter()) & ""
					SD44 = (AddDelimiter()) & ""
					SD45 = (AddDelimiter()) & ""
					SD46 = (AddDelimiter()) & ""
					SD47 = (AddDelimiter()) & ""
					SD48 = (AddDelimiter()) & ""
					SD49 = (AddDelimiter()) & ""
					SD50 = (AddDelimiter()) & ""
					SD51 = (AddDelimiter()) & ""
					SD52 = (AddDelimiter()) & ""
					SD53 = (AddDelimiter()) & ""
					SD54 = (AddDelimiter()) & ""
					SD55 = (AddDelimiter()) & ""
					SD56 = (AddDelimiter()) & ""
					SD57 = (AddDelimiter()) & ""
					SD58 = (AddDelimiter()) & ""
					SD59 = (AddDelimiter()) & ""


					' SD60 is "N" only when AccYear is above 2013, which this branch never reaches
					' once AccYear has failed the test above 2012. In practice it is blank.
					If AccYear > 2013 Then
						SD60 = "N" & AddDelimiter()
					Else
						SD60 = (AddDelimiter()) & ""
					End If

					SD61 = (AddDelimiter()) & ""
					SD62 = (AddDelimiter()) & ""
					SD63 = (AddDelimiter()) & ""
					SD64 = (AddDelimiter()) & ""
					SD65 = (AddDelimiter()) & ""
					SD66 = (AddDelimiter()) & ""

					SD67 = ""
					strd.Append(xplace(xplace(SD1 & SD2 & SD3 & SD4 & SD5 & SD6 & SD7 & SD8 & SD9 & SD10 & SD11 & SD12 & SD13 & SD14 & SD15 & SD16 & SD17 & SD18 & SD19 & SD20 & SD21 & SD22 & SD23 & SD24 & SD25 & SD26 & SD27 & SD28 & SD29 & SD30 & SD31 & SD32 & SD33 & SD34 & SD35 & SD36 & SD37 & SD38 & SD39 & SD40 & SD41 & SD42 & SD43 & SD44 & SD45 & SD46 & SD47 & SD48 & SD49 & SD50 & SD51 & SD52 & SD53 & SD54 & SD55 & SD56 & SD57 & SD58 & SD59 & SD60 & SD61 & SD62 & SD63 & SD64 & SD65 & SD66 & SD67, vbTab, ""), vbCr, "") & Environment.NewLine)

					strd.Append(set16Details_DT(iLineCount, BH3, SD4, savewhere, R))
					iLineCount = salaryiLineCount

					' This branch first writes the older deduction details, taking the new line
					' number from their return value. It then calls the "New" writer as well and
					' reloads the counter from salaryiLineCount.
					iLineCount = setDeductionDetails_DT(iLineCount, BH3, SD4, savewhere, R)
					strd.Append(setDeductionDetailsNew_DT(iLineCount, BH3, SD4, savewhere, R))
					iLineCount = salaryiLineCount

				End If

				' Reserves the next line number for the following employee's SD1, after all of
				' this employee's sub-records.
				iLineCount = iLineCount + 1

			Next
			' Stores the next free line number for whatever writes after this method.
			salaryiLineCount = iLineCount
			sw_txt.Write(strd)
			' The builder is emptied after the write, so the value returned on the next line is an
			' empty string.
			strd.Clear()
			setSalaryDetailNew = strd.ToString()

		Catch ex As Exception
			FinishWaiting()
			' The reported row is iRowCount + 2, so a failure on the third employee shows row 5.
			' If the failure happens before the name is read, the message shows the previous row's
			' name, or blank on the first row.
			MsgBox("Error in SalaryDetailsNew - Row No:" & (iRowCount + 2) & "- Employee name: " & EmpNm & " , PAN No : " & EmpPAN & "  , Error Type : " & ex.Message)
			CreateLog(ex, Me.Name, "setSalaryDetailNew")
		End Try

	End Function

End Class
