' Builds the empty, typed DataTable schemas that the form's challan and salary data are loaded
' into, with one method per table shape: challan details, two alternative salary-detail layouts, a
' section 194P salary layout, and a compact challan view. Each method throws away whatever table
' its form-level field held, creates a new one and adds named, typed columns in a fixed order, but
' adds no rows. The two salary-detail methods both write DT_SalaryDetails, so whichever runs last
' decides the layout that later row writes must match. Each method must run before rows are added
' to its table, because DataRow values can only go into columns that already exist.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data
Imports Newtonsoft.Json
Imports System.Net.Http

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Defines the challan-level schema in DT_ChallanDetails: amounts as reported in the challan,
    ''' the same amounts summed from deductee records, and payment identifiers such as the BSR code,
    ''' cheque number and deposit date. No rows are added, and calling the method again discards any
    ''' rows already loaded.
    ''' </summary>
    Private Sub CreateChallanDetails_table()
        ' If Columns.Add throws, the Catch swallows the exception and column creation stops at
        ' that point. DT_ChallanDetails then holds the new table with only the columns added
        ' before the failure, so later lookups of a missing column name fail at the caller rather
        ' than here.
        Try
            ' The field is pointed at a brand-new table rather than cleared, so any code still
            ' holding the previous DataTable keeps its old rows and columns, while the form field
            ' starts empty.
            DT_ChallanDetails = Nothing
            DT_ChallanDetails = New DataTable

            ' Column order fixes each column's ordinal, so code that reads or fills rows by index
            ' rather than by name depends on this exact sequence. For example, SerialNo is index 0
            ' and section is index 1, and inserting a column above shifts everything below it.
            DT_ChallanDetails.Columns.Add("SerialNo", GetType(Integer))
            DT_ChallanDetails.Columns.Add("section", GetType(String))
            ' TDSInChallan and TDS are separate Decimal columns, and nothing in the schema links
            ' them. The same pattern of two columns for one quantity repeats with
            ' InterestInChallan and Interest, and with OtherAmountInChallan and Others.
            DT_ChallanDetails.Columns.Add("TDSInChallan", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("TDS", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("ChallanOthers", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("Surcharge", GetType(Decimal))
            ' EducationCess and EDUCess are two distinct columns. A row can carry different values
            ' in each, and a write to one leaves the other as DBNull.
            DT_ChallanDetails.Columns.Add("EducationCess", GetType(Decimal))
            'new addition
            DT_ChallanDetails.Columns.Add("EDUCess", GetType(Decimal))
            ' Every column here allows nulls by default, so any amount that is never assigned
            ' reads back as DBNull rather than 0. Arithmetic on these cells therefore needs a null
            ' check first.
            DT_ChallanDetails.Columns.Add("InterestInChallan", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("Interest", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("Others", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("OtherAmountInChallan", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("Latefee", GetType(Decimal))
            ' TotalTAxDepositedInChallan is stored as its own value rather than computed from the
            ' columns above it. The table defines no expression column, so the totals only agree
            ' if whoever fills the row keeps them in step.
            DT_ChallanDetails.Columns.Add("TotalTAxDepositedInChallan", GetType(Decimal))

            ' Cheque number, BSR code, deposit date and the book-entry fields are String columns,
            ' so they accept any text without parsing. A date stored here is compared as text, not
            ' as a date.
            DT_ChallanDetails.Columns.Add("Cheque_DDNo", GetType(String))
            DT_ChallanDetails.Columns.Add("BSRCode", GetType(String))
            DT_ChallanDetails.Columns.Add("DAteOnWhichTAxDeposited", GetType(String))
            DT_ChallanDetails.Columns.Add("WhetherTdsDepositedbyBookEntry", GetType(String))
            DT_ChallanDetails.Columns.Add("Bookentry", GetType(String))
            DT_ChallanDetails.Columns.Add("BankChallanNo", GetType(String))
            DT_ChallanDetails.Columns.Add("TransferVoucherNo", GetType(String))
            DT_ChallanDetails.Columns.Add("Remarks", GetType(String))
            DT_ChallanDetails.Columns.Add("Minorhead", GetType(String))
            ' NoOfDeductee is Integer while the amounts are Decimal. Assigning a value that cannot
            ' be converted to Int32, such as non-numeric text, makes the DataRow assignment throw.
            DT_ChallanDetails.Columns.Add("NoOfDeductee", GetType(Integer))
            ' The AsPerDeductee columns hold totals worked out from deductee rows, kept beside the
            ' challan figures above so the two sets can sit side by side in one row.
            DT_ChallanDetails.Columns.Add("TDSAsPerDeductee", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("SurchargeAsPerDeductee", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("EducationCessAsPerDeducteeDetails", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("InterestAmount", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("OtherAmount", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("TotalTaxDeductedasPerDeductee", GetType(Decimal))
            DT_ChallanDetails.Columns.Add("TotalTaxDepositedAsPerDeductee", GetType(Decimal))

            ' MaxDedSlNo and ExptDeducteeSrNo are Integer serial positions, and ChallanMatchingInd
            ' is a free-text indicator. None of them has a default, so each stays DBNull until it
            ' is set.
            DT_ChallanDetails.Columns.Add("MaxDedSlNo", GetType(Integer))
            DT_ChallanDetails.Columns.Add("ExptDeducteeSrNo", GetType(Integer))
            DT_ChallanDetails.Columns.Add("ChallanMatchingInd", GetType(String))
            ' typeofpayment is Integer here, while the Typeofpayment column in DT_Report26Challan
            ' is Decimal. Copying between the two tables converts the value each time.
            DT_ChallanDetails.Columns.Add("typeofpayment", GetType(Integer))
            DT_ChallanDetails.Columns.Add("TransferChallanNo", GetType(String))

            ' TotalTAX and ChallanInterest are Double, unlike the Decimal amounts above. Values
            ' moved between these and Decimal columns go through binary floating point, so a
            ' figure such as 0.1 may not come back exactly.
            DT_ChallanDetails.Columns.Add("TotalTAX", GetType(Double))
            DT_ChallanDetails.Columns.Add("BSRCodeChallan", GetType(String))
            ' DateoftaxdepositedChallan is a typed Date column, unlike the text column
            ' DAteOnWhichTAxDeposited above. Assigning text that does not parse as a date makes
            ' the row assignment throw, whereas the String column would accept it.
            DT_ChallanDetails.Columns.Add("DateoftaxdepositedChallan", GetType(Date))
            DT_ChallanDetails.Columns.Add("ChallanInterest", GetType(Double))
        Catch ex As Exception

        End Try

    End Sub

#Region "SalaryDetails Create DataTable"

    'Create DataTable CreateSalaryDetails2018_table()
    Private Sub CreateSalaryDetails2018_table()
        ' Replaces DT_SalaryDetails with the wider salary layout, which has a Deduction/Deductible
        ' column pair for each chapter VIA section. CreateSalaryDetails_table writes the same
        ' field with a different column set, so only one of the two layouts can be in use at a
        ' time.
        Try

            ' Assigning a new instance drops the reference to the table built by either salary
            ' method. A failure inside the Try still leaves this new, partly built table in the
            ' field.
            DT_SalaryDetails = Nothing
            DT_SalaryDetails = New DataTable

            ' EmpSerial and EmpRecordNo are Decimal rather than Integer, so values such as 1 and
            ' 1.0 are stored as the same number, and non-integral serials are not rejected here.
            DT_SalaryDetails.Columns.Add("EmpSerial", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("EmpRecordNo", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("EmpPAN", GetType(String))
            DT_SalaryDetails.Columns.Add("PANRef", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpName", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpCategory", GetType(String))
            ' Employment start and end dates are kept as String, so they are neither checked nor
            ' parsed when a row is filled.
            DT_SalaryDetails.Columns.Add("EmpFrom", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpTo", GetType(String))
            ' The salary components, the current-employer amounts, TotalSalary and the later
            ' totals are all separate stored columns. The schema computes nothing, so TotalSalary
            ' only equals the sum of its parts if the code filling the row makes it so.
            DT_SalaryDetails.Columns.Add("GrossSalary_undersection_171", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Valueofperquisites_Us_172", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Profitsinlieuofsalary_US_173_asForm12BA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TaxableAmount_deducted_by_currentemployer", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Totalamountofgrosssalary_received_from_current_employer", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("ReportedTaxableAmount", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalSalary", GetType(Decimal))
            ' The section 10 exemption columns end with TotalExemption_us_10, which is stored as
            ' its own value rather than summed from the columns before it.
            DT_SalaryDetails.Columns.Add("TravelConcession_us_105", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deathcumretirementgratuity_us_1010", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("CommutedPension_us_1010A", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Leavesalaryencashment_us_1010AA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("HouseRentallowance_us_1013A", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("OtherExemption_us_10", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalExemption_us_10", GetType(Decimal))
            ' The section 16 deductions come in the order 16ia, 16ii, 16iii, then the total. In
            ' CreateSalaryDetails_table, 16ia comes after 16iii instead, so the same names sit at
            ' different ordinals in the two layouts.
            DT_SalaryDetails.Columns.Add("Deduction16ia_stddeduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction16ii", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction16iii", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Total16Deduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("IncomeChargeableAmount", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("OtherIncomeandLossfromProperty", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Income_from_othersources", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("GrossTotalIncome", GetType(Decimal))
            ' Each chapter VIA section has a pair of columns: the claimed amount (DeductionX) and
            ' the allowed amount (DeductibleX). 80G and 80TTA also add a Qual column between the
            ' two, making three columns each.
            DT_SalaryDetails.Columns.Add("Deduction80C", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80C", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80CCC", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80CCC", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80CCD_1", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80CCD_1", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80CCD_IB", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80CCD_IB", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80CCD_2", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80CCD_2", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80D", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80D", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80E", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80E", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction80G", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Qual80G", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80G", GetType(Decimal))

            DT_SalaryDetails.Columns.Add("Deduction80TTA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Qual80TTA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deductible80TTA", GetType(Decimal))
            ' The remaining chapter VIA sections are grouped into one Deduction/Qual/Deductible
            ' triple rather than having a column per section.
            DT_SalaryDetails.Columns.Add("OtherDeduction_chapterVIA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("OtherQual_chapterVIA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("OtherDeductible_chapterVIA", GetType(Decimal))

            DT_SalaryDetails.Columns.Add("TotalDeduction_chapterVIA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalTaxableIncome", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("IncomeTax", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Rebateus87A", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Surcharge", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Cess", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Reliefus89", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("NetIncomeTax", GetType(Decimal))
            ' TotalTaxDeducted, ReportedAmountofTDS, TotalTaxDeducted_WholeYear and Shortfall are
            ' independent Decimal cells. Shortfall is not derived from the others by the table
            ' itself.
            DT_SalaryDetails.Columns.Add("TotalTaxDeducted", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("ReportedAmountofTDS", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalTaxDeducted_WholeYear", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Shortfall", GetType(Decimal))
            ' TaxDeductedatHigherRate is a String flag, so yes/no values are stored as text rather
            ' than as Boolean.
            DT_SalaryDetails.Columns.Add("TaxDeductedatHigherRate", GetType(String))
            ' Landlord details use a count column plus exactly four fixed PAN/Name slots. A fifth
            ' landlord has no column to go into, and slots beyond the count stay DBNull.
            DT_SalaryDetails.Columns.Add("Whether_RentPayment_Exceeds_1Lakh", GetType(String))
            DT_SalaryDetails.Columns.Add("PANCount_Landlord", GetType(Integer))

            DT_SalaryDetails.Columns.Add("PAN_Landlord1", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord1", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Landlord2", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord2", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Landlord3", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord3", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Landlord4", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord4", GetType(String))
            ' Lender details follow the same shape as the landlords: a Whether flag, a count, and
            ' four PAN/Name slot pairs.
            DT_SalaryDetails.Columns.Add("Whether_Interestpaid_to_Lender", GetType(String))

            DT_SalaryDetails.Columns.Add("PANCount_Lender", GetType(Integer))

            DT_SalaryDetails.Columns.Add("PAN_Lender1", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender1", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Lender2", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender2", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Lender3", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender3", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Lender4", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender4", GetType(String))


            ' The superannuation fund block mixes text dates with Decimal amounts and rate.
            ' RateofDeduction is stored as given, so the table does not fix whether it holds a
            ' percentage or a fraction.
            DT_SalaryDetails.Columns.Add("Whether_contributions_paid_by_trustees", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_superannuationfund", GetType(String))
            DT_SalaryDetails.Columns.Add("Datefrom_Contributions", GetType(String))
            DT_SalaryDetails.Columns.Add("Dateto_Contributions", GetType(String))
            DT_SalaryDetails.Columns.Add("AmountPaid_Contributions", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("RateofDeduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Taxdeducted_superannuationfund", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("GrossTotalIncome_superannuationfund", GetType(Decimal))
            ' Whether_Opting_Taxtion exists in this layout and in the 194P table, but not in
            ' CreateSalaryDetails_table. Code that writes it must know which salary layout is
            ' currently loaded.
            DT_SalaryDetails.Columns.Add("Whether_Opting_Taxtion", GetType(String))

            ' OtherSplAllow and ReportedOtherTDS come after the superannuation block, so they keep
            ' their ordinals only while no column is inserted above them.
            DT_SalaryDetails.Columns.Add("OtherSplAllow", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("ReportedOtherTDS", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TypeofChange", GetType(String))

        Catch ex As Exception

        End Try

    End Sub


    'Create DataTable CreateSalaryDetails_table()
    Private Sub CreateSalaryDetails_table()
        ' Replaces DT_SalaryDetails with the narrower salary layout. It has aggregate deduction
        ' columns (Ded80CCE, Ded80CCF, OtherDeduction, TotalDeduction) instead of per-section
        ' pairs, and it adds columns that split TDS between the previous and current employer.
        Try

            ' This overwrites any table built by CreateSalaryDetails2018_table, since both methods
            ' share the field. Rows loaded for one layout are lost when the other method runs.
            DT_SalaryDetails = Nothing
            DT_SalaryDetails = New DataTable

            DT_SalaryDetails.Columns.Add("EmpSerial", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("EmpRecordNo", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("EmpPAN", GetType(String))
            DT_SalaryDetails.Columns.Add("PANRef", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpName", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpCategory", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpFrom", GetType(String))
            DT_SalaryDetails.Columns.Add("EmpTo", GetType(String))
            ' Several figures appear as a computed and a reported pair, for example
            ' TaxableAmtonwhichtaxdeduct with ReportedTaxableAmtonwhichtaxdeduct, and
            ' TaxableAmount with ReportedTaxableAmount. Comparing the two values of a pair is left
            ' to the code that fills them.
            DT_SalaryDetails.Columns.Add("TaxableAmtonwhichtaxdeduct", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("ReportedTaxableAmtonwhichtaxdeduct", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TaxableAmount", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("ReportedTaxableAmount", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalSalary", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction16ii", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Deduction16iii", GetType(Decimal))
            ' Deduction16ia_stddeduction is added after 16ii and 16iii here. Code that reads this
            ' table by index must use this ordering, not the one in CreateSalaryDetails2018_table.
            DT_SalaryDetails.Columns.Add("Deduction16ia_stddeduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Total16Deduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TaxableSalary", GetType(Decimal))

            DT_SalaryDetails.Columns.Add("OtherIncome", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("GrossTotalIncome", GetType(Decimal))

            ' The perquisite and profits-in-lieu columns share their names with the other salary
            ' layout but sit much later in this one, so only lookups by name work the same way
            ' across both.
            DT_SalaryDetails.Columns.Add("Valueofperquisites_Us_172", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Profitsinlieuofsalary_US_173_asForm12BA", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Ded80CCE", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Ded80CCF", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("OtherDeduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalDeduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalTax", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("IncomeTax", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Surcharge", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Cess", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Reliefus89", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("NetIncomeTax", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalTaxDeducted", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            ' TDS is split into the amount reported by the previous employer and the current
            ' employer's total. ReportedAmountofTDS, TotalAmountofTDS and Shortfall then follow as
            ' independent stored values.
            DT_SalaryDetails.Columns.Add("ReportedAmtofTDSbyPreviousEmployer", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalAmtofTDSbyCurrentEmployer", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("ReportedAmountofTDS", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TotalAmountofTDS", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Shortfall", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("TaxDeductedatHigherRate", GetType(String))
            ' This layout has two higher-rate columns, TaxDeductedatHigherRate and
            ' Whethertaxdeducted_at_higher_rate. Both are String and are not tied to each other.
            DT_SalaryDetails.Columns.Add("Whethertaxdeducted_at_higher_rate", GetType(String))

            ' PreviousGrossTotal is only in this layout, so code reading it will not find the
            ' column while the other salary layout is loaded.
            DT_SalaryDetails.Columns.Add("PreviousGrossTotal", GetType(Decimal))

            ' The landlord and lender blocks match the other salary layout by name and type: a
            ' count plus four PAN/Name slots each.
            DT_SalaryDetails.Columns.Add("Whether_RentPayment_Exceeds_1Lakh", GetType(String))
            DT_SalaryDetails.Columns.Add("PANCount_Landlord", GetType(Integer))

            DT_SalaryDetails.Columns.Add("PAN_Landlord1", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord1", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Landlord2", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord2", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Landlord3", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord3", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Landlord4", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Landlord4", GetType(String))
            DT_SalaryDetails.Columns.Add("Whether_Interestpaid_to_Lender", GetType(String))
            DT_SalaryDetails.Columns.Add("PANCount_Lender", GetType(Integer))

            DT_SalaryDetails.Columns.Add("PAN_Lender1", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender1", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Lender2", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender2", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Lender3", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender3", GetType(String))
            DT_SalaryDetails.Columns.Add("PAN_Lender4", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_Lender4", GetType(String))

            ' The superannuation columns also match the other layout, which lets row-copy code
            ' that works by column name handle this block the same way in both.
            DT_SalaryDetails.Columns.Add("Whether_contributions_paid_by_trustees", GetType(String))
            DT_SalaryDetails.Columns.Add("Name_superannuationfund", GetType(String))
            DT_SalaryDetails.Columns.Add("Datefrom_Contributions", GetType(String))
            DT_SalaryDetails.Columns.Add("Dateto_Contributions", GetType(String))
            DT_SalaryDetails.Columns.Add("AmountPaid_Contributions", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("RateofDeduction", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("Taxdeducted_superannuationfund", GetType(Decimal))
            DT_SalaryDetails.Columns.Add("GrossTotalIncome_superannuationfund", GetType(Decimal))
            ' TypeofChange is the last column here, with no Whether_Opting_Taxtion, OtherSplAllow
            ' or ReportedOtherTDS after it, unlike the other layout.
            DT_SalaryDetails.Columns.Add("TypeofChange", GetType(String))

        Catch ex As Exception

        End Try

    End Sub

    'Create DataTable CreateSalaryDetails194P_table()
    Private Sub CreateSalaryDetails194P_table()
        ' Builds DT_SalarySection194P, a layout kept in its own field so it never replaces
        ' DT_SalaryDetails. It has no record number, employment dates, TDS split or landlord and
        ' lender slots. Instead it has a Deduction/Qual/Deductible triple for each chapter VIA
        ' section it covers.
        Try

            ' A new instance is assigned on every call, so rebuilding this table also drops any
            ' 194P rows already loaded.
            DT_SalarySection194P = Nothing
            DT_SalarySection194P = New DataTable

            DT_SalarySection194P.Columns.Add("EmpSerial", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("EmpPAN", GetType(String))
            DT_SalarySection194P.Columns.Add("PANRef", GetType(String))
            DT_SalarySection194P.Columns.Add("EmpName", GetType(String))
            DT_SalarySection194P.Columns.Add("EmpCategory", GetType(String))
            DT_SalarySection194P.Columns.Add("Whether_Opting_Taxtion", GetType(String))
            ' GrossPension takes the place of the salary component columns used by the other two
            ' salary layouts.
            DT_SalarySection194P.Columns.Add("GrossPension", GetType(Decimal))
            ' Countofsection16 and CountofDeduction80 are Decimal columns, even though a count
            ' holds whole numbers. Fractional values are therefore not rejected by the schema.
            DT_SalarySection194P.Columns.Add("Countofsection16", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction16ia_stddeduction", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("Deduction16iii", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Total16Deduction", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("TotalIncomeSalary", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Income_from_othersources", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("GrossTotalIncome", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("CountofDeduction80", GetType(Decimal))
            ' Every section here has three columns: the claimed Deduction, the Qual amount and the
            ' allowed Deductible. For example, 80C uses Deduction80C, Qual80C and Deductible80C.
            DT_SalarySection194P.Columns.Add("Deduction80C", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80C", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80C", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80CCC", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80CCC", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80CCC", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("Deduction80CCD_1", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80CCD_1", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80CCD_1", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80CCD_IB", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80CCD_IB", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80CCD_IB", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80CCD_2", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("Qual80CCD_2", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80CCD_2", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80D", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80D", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80D", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80E", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("Qual80E", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80E", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80G", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80G", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80G", GetType(Decimal))

            ' The sections from 80TTB through 80U appear only in this table, so code that handles
            ' the salary tables generically needs to allow for these extra columns.
            DT_SalarySection194P.Columns.Add("Deduction80TTB", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80TTB", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80TTB", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80DD", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80DD", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80DD", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80EE", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80EE", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80EE", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80EEA", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80EEA", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80EEA", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80GG", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80GG", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80GG", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80GGC", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80GGC", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("Deductible80GGC", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deduction80U", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Qual80U", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Deductible80U", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("OtherDeduction_chapterVIA", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("OtherQual_chapterVIA", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("OtherDeductible_chapterVIA", GetType(Decimal))
            ' Aggregate_deductible_chapterVIA is a stored cell like the others. It is not
            ' calculated from the Deductible columns above it.
            DT_SalarySection194P.Columns.Add("Aggregate_deductible_chapterVIA", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("TotalTaxableIncome", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("IncomeTax", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Rebateus87A", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Surcharge", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("Cess", GetType(Decimal))
            ' TaxPayable sits between Cess and Reliefus89, a position with no matching column in
            ' either DT_SalaryDetails layout.
            DT_SalarySection194P.Columns.Add("TaxPayable", GetType(Decimal))

            DT_SalarySection194P.Columns.Add("Reliefus89", GetType(Decimal))
            DT_SalarySection194P.Columns.Add("NetIncomeTax", GetType(Decimal))


        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "MyRegion"


    ''' <summary>
    ''' Builds DT_Report26Challan, a smaller challan table with one row per challan, covering
    ''' section, amount breakdown, payment identifiers and payment type. As in the other builders,
    ''' the field is replaced by an empty table with no rows.
    ''' </summary>
    Private Sub CreateReport26Challan_ViewReturn()
        Try

            DT_Report26Challan = Nothing
            DT_Report26Challan = New DataTable

            DT_Report26Challan.Columns.Add("SerialNo", GetType(Integer))
            ' The section is named SectionCode here but section in DT_ChallanDetails, so copying
            ' columns by name between the two tables needs an explicit mapping.
            DT_Report26Challan.Columns.Add("SectionCode", GetType(String))
            DT_Report26Challan.Columns.Add("TDS", GetType(Decimal))
            DT_Report26Challan.Columns.Add("Surcharge", GetType(Decimal))
            DT_Report26Challan.Columns.Add("EducationCess", GetType(Decimal))
            DT_Report26Challan.Columns.Add("Interest", GetType(Decimal))
            DT_Report26Challan.Columns.Add("Others", GetType(Decimal))
            ' TotalTAX is Decimal here but Double in DT_ChallanDetails. A value copied across is
            ' converted between the two types.
            DT_Report26Challan.Columns.Add("TotalTAX", GetType(Decimal))
            DT_Report26Challan.Columns.Add("Latefee", GetType(Decimal))
            DT_Report26Challan.Columns.Add("ChequeDD", GetType(String))
            DT_Report26Challan.Columns.Add("BSRCode", GetType(String))
            ' DateofDeposit is a String column, so the deposit date is shown exactly as the text
            ' it was given, with no date formatting or checking.
            DT_Report26Challan.Columns.Add("DateofDeposit", GetType(String))
            DT_Report26Challan.Columns.Add("TransferChallanNo", GetType(String))

            DT_Report26Challan.Columns.Add("Bookentry", GetType(String))
            ' Typeofpayment is Decimal here, while the matching column in DT_ChallanDetails is
            ' Integer.
            DT_Report26Challan.Columns.Add("Typeofpayment", GetType(Decimal))

        Catch ex As Exception

        End Try
    End Sub


#End Region


End Class
