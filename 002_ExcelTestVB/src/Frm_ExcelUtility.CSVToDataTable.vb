Option Explicit On
Imports System.Console
Imports System.IO
Imports System.Linq
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions
Imports DevExpress.Utils
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports System.Data.OleDb
Imports unvell.ReoGrid
Imports DevExpress.XtraSpreadsheet.Model
Imports System.Runtime.InteropServices

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a new table with one row per line of the file at path. The first field of every line
    ''' fills the Integer primary key SerialNo, so a header line whose first field is not a whole
    ''' number stops the load at its first row. When a line cannot be mapped, the catch logs the
    ''' exception and returns the rows already added, so a caller can receive a partial table
    ''' instead of an exception.
    ''' </summary>
    Private Function CSVToDataTable(path As String) As DataTable

        ' Declared outside the first Try so the second Try and its catch can still reach the
        ' table. The column names created here must match the names written by the mapping below,
        ' because the DataRow name indexer throws for an unknown column.
        Dim L_dt_CSV As DataTable
        Try
            L_dt_CSV = Nothing
            L_dt_CSV = New DataTable
            L_dt_CSV.Columns.Add("SerialNo", GetType(Integer))
            L_dt_CSV.Columns.Add("QuarterDate", GetType(String))
            L_dt_CSV.Columns.Add("section", GetType(String))
            L_dt_CSV.Columns.Add("SectionCode", GetType(String))
            L_dt_CSV.Columns.Add("SectionNewITAct", GetType(String))
            L_dt_CSV.Columns.Add("CodeNewITAct", GetType(String))
            L_dt_CSV.Columns.Add("Paidbybookentry", GetType(String))
            L_dt_CSV.Columns.Add("PAN", GetType(String))
            L_dt_CSV.Columns.Add("Status", GetType(String))
            L_dt_CSV.Columns.Add("DeducteeCode", GetType(String))
            L_dt_CSV.Columns.Add("PermanentAccountNumber", GetType(String))
            L_dt_CSV.Columns.Add("PanRefNo", GetType(String))
            L_dt_CSV.Columns.Add("LstPartyEmpPANRefNo", GetType(String))
            L_dt_CSV.Columns.Add("NameOfDeductee", GetType(String))
            L_dt_CSV.Columns.Add("DeducteeName", GetType(String))
            ' Amount and tax columns are Decimal; the Double values parsed below are converted by
            ' the row when assigned.
            L_dt_CSV.Columns.Add("AmountofPaymentCredit", GetType(Decimal))
            L_dt_CSV.Columns.Add("AmountofPayment", GetType(Decimal))
            L_dt_CSV.Columns.Add("TotalValueofPurchases", GetType(Decimal))
            L_dt_CSV.Columns.Add("DateOnWhichAmountPaid", GetType(String))
            L_dt_CSV.Columns.Add("DateofPayment", GetType(String))
            L_dt_CSV.Columns.Add("SecRate", GetType(String))
            L_dt_CSV.Columns.Add("paidByCashCheque", GetType(String))
            L_dt_CSV.Columns.Add("RateAtWhichTaxDeducted", GetType(String))
            L_dt_CSV.Columns.Add("Rate", GetType(Decimal))
            L_dt_CSV.Columns.Add("GrossingUpIndicator", GetType(String))
            L_dt_CSV.Columns.Add("TDS", GetType(Decimal))
            L_dt_CSV.Columns.Add("Surcharge", GetType(Decimal))
            L_dt_CSV.Columns.Add("EducationCess", GetType(Decimal))
            L_dt_CSV.Columns.Add("Interest", GetType(Decimal))
            L_dt_CSV.Columns.Add("Others", GetType(Decimal))
            L_dt_CSV.Columns.Add("TotalAmountOfTaxDeducted", GetType(Decimal))
            L_dt_CSV.Columns.Add("TDSDeducted", GetType(Decimal))
            L_dt_CSV.Columns.Add("SurchargeDeducted", GetType(Decimal))
            L_dt_CSV.Columns.Add("CessDeducted", GetType(Decimal))
            L_dt_CSV.Columns.Add("BSRCode", GetType(String))
            L_dt_CSV.Columns.Add("DateOnWhicheTaxDeducted", GetType(String))
            L_dt_CSV.Columns.Add("DateofDeduction", GetType(String))
            L_dt_CSV.Columns.Add("DateofDepositOfTax", GetType(String))
            L_dt_CSV.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            L_dt_CSV.Columns.Add("BankBranchCode", GetType(String))
            L_dt_CSV.Columns.Add("ChallanNoGivenByBank", GetType(String))
            L_dt_CSV.Columns.Add("ChallanSerialNo", GetType(Decimal))
            L_dt_CSV.Columns.Add("ReasonForNonDeduction", GetType(String))
            L_dt_CSV.Columns.Add("Reason", GetType(String))
            L_dt_CSV.Columns.Add("NonLowerDeduction", GetType(String))
            L_dt_CSV.Columns.Add("TotalTDS", GetType(Decimal))
            L_dt_CSV.Columns.Add("SrNo", GetType(String))
            L_dt_CSV.Columns.Add("AmountCash_Withdrawal", GetType(Decimal))
            L_dt_CSV.Columns.Add("AmountCash_Withdrawal_20Lac", GetType(Decimal))
            L_dt_CSV.Columns.Add("AmountCash_Withdrawal_1Crore", GetType(Decimal))
            L_dt_CSV.Columns.Add("CertificateNo", GetType(String))
            L_dt_CSV.Columns.Add("TmpDeletedChallanNo", GetType(String))
            L_dt_CSV.Columns.Add("TDSCODE", GetType(String))
            L_dt_CSV.Columns.Add("Remittancecode", GetType(String))
            L_dt_CSV.Columns.Add("AckNoForm15CA", GetType(String))
            L_dt_CSV.Columns.Add("CountryCode", GetType(String))
            L_dt_CSV.Columns.Add("FlatNo", GetType(String))
            L_dt_CSV.Columns.Add("NameOfPremises", GetType(String))
            L_dt_CSV.Columns.Add("RoadStreetLane", GetType(String))
            L_dt_CSV.Columns.Add("AreaLocality", GetType(String))
            L_dt_CSV.Columns.Add("TownDistrictCity", GetType(String))
            L_dt_CSV.Columns.Add("State", GetType(String))
            L_dt_CSV.Columns.Add("pin", GetType(Integer))
            L_dt_CSV.Columns.Add("EmailId", GetType(String))
            L_dt_CSV.Columns.Add("ContactNo", GetType(String))
            L_dt_CSV.Columns.Add("TIN_UID", GetType(String))
            L_dt_CSV.Columns.Add("whetherTDSDeducted", GetType(String))
            L_dt_CSV.Columns.Add("ChallanNumberforFG", GetType(String))
            L_dt_CSV.Columns.Add("DateofPaymentforFG", GetType(String))
            L_dt_CSV.Columns.Add("CollecteeNonResident", GetType(String))
            L_dt_CSV.Columns.Add("Permanent_Establishment_India", GetType(String))
            L_dt_CSV.Columns.Add("Address", GetType(String))
            L_dt_CSV.Columns.Add("TAXATION_115BAC", GetType(String))
            L_dt_CSV.Columns.Add("Form121", GetType(String))
            ' SerialNo is the primary key, so a repeated first field breaks the key. While
            ' BeginLoadData is in effect, that check waits until EndLoadData.
            L_dt_CSV.PrimaryKey = {L_dt_CSV.Columns("SerialNo")}

        Catch ex As Exception

        End Try
        Dim row_Count As Integer = 0
        Dim L_StringSplitLineData As String()
        Dim Line As String

        Dim Ln As Integer

        ' Total line count from the first pass, used only in the progress message and to size the
        ' progress interval.
        Dim Rowcount As Integer = 0
        Try
            ' The first pass reads the whole file only to count its lines, so the progress message
            ' can show a total. The file is read again below and must not change between the two
            ' passes.
            Using sr As New StreamReader(path)
                Do While Not sr.ReadLine Is Nothing
                    Rowcount = Rowcount + 1
                Loop
            End Using

            ' BeginLoadData suspends notifications, index maintenance and constraints while rows
            ' are added, and the EndLoadData after the loop restores them.
            L_dt_CSV.BeginLoadData()
            ' The progress interval is about a twentieth of the file: 1000 lines gives 50, so the
            ' message refreshes at rows 0, 50 and so on up to 950. A file under 20 lines gives 0
            ' from integer division, which Math.Max raises to 1, so the Mod below never divides by
            ' zero and every row reports.
            Ln = Math.Max(1, Rowcount \ 20)
            ' File.ReadLines streams one line at a time, so the mapping pass does not hold the
            ' whole file in memory.
            For Each Line In System.IO.File.ReadLines(path)
                If row_Count Mod Ln = 0 Then
                    StartWaiting("Generating Data file - Total Deductee Row Is:" & Rowcount & " Current Row Is:" & row_Count)
                End If
                ' This is a plain split on every comma, so a quoted field that contains a comma
                ' becomes two fields and shifts every later index. Empty fields are kept, so
                ' "a,,b" gives three fields.
                L_StringSplitLineData = Line.Split(","c)
                Dim Newrow As DataRow
                Newrow = L_dt_CSV.NewRow
                ' For an AccYear of 2026 or later, fields 4 and 5 carry the section and code under
                ' the new act. Most later fields then sit two places further right than in the
                ' else-branch layout: PAN is at 8 instead of 6 and amounts start at 13 instead of
                ' 11. This layout also keeps separate fields for values the else branch copies
                ' into two columns.
                If Val(AccYear) >= 2026 Then
                    Newrow("SerialNo") = L_StringSplitLineData(0)
                    Newrow("section") = L_StringSplitLineData(1)
                    Newrow("SectionCode") = L_StringSplitLineData(2)

                    If AccYear >= 2026 Then
                        Newrow("SectionNewITAct") = L_StringSplitLineData(4)
                        Newrow("CodeNewITAct") = L_StringSplitLineData(5)

                    End If
                    ' In this layout SrNo comes from field 3, while SerialNo takes field 0.
                    Newrow("SrNo") = L_StringSplitLineData(3)
                    Newrow("DeducteeCode") = L_StringSplitLineData(6)

                    Newrow("Status") = L_StringSplitLineData(7)
                    Newrow("PAN") = L_StringSplitLineData(8)
                    Newrow("PermanentAccountNumber") = L_StringSplitLineData(9)

                    Newrow("PanRefNo") = L_StringSplitLineData(10)
                    Newrow("NameOfDeductee") = L_StringSplitLineData(11)
                    Newrow("DeducteeName") = L_StringSplitLineData(12)

                    Dim L_Val As Double
                    ' TryParse uses the current culture and turns a blank or non-numeric field
                    ' into 0, so an empty amount never throws. For example, "" gives 0, and
                    ' "1500.50" gives 1500.5 under a culture with a period decimal separator.
                    Newrow("AmountofPayment") = If(Double.TryParse(L_StringSplitLineData(13), L_Val), L_Val, 0)
                    Newrow("AmountofPaymentCredit") = If(Double.TryParse(L_StringSplitLineData(14), L_Val), L_Val, 0)
                    Newrow("DateofPayment") = L_StringSplitLineData(15)
                    Newrow("DateOnWhichAmountPaid") = L_StringSplitLineData(16)
                    Newrow("paidByCashCheque") = L_StringSplitLineData(17)
                    Newrow("Paidbybookentry") = L_StringSplitLineData(18)
                    ' RateAtWhichTaxDeducted is a String column but is filled from the parsed
                    ' number, so it stores the number's text: "10.00" is stored as "10".
                    Newrow("Rate") = If(Double.TryParse(L_StringSplitLineData(19), L_Val), L_Val, 0)
                    Newrow("RateAtWhichTaxDeducted") = If(Double.TryParse(L_StringSplitLineData(20), L_Val), L_Val, 0)
                    Newrow("GrossingUpIndicator") = L_StringSplitLineData(21)
                    Newrow("TDS") = If(Double.TryParse(L_StringSplitLineData(22), L_Val), L_Val, 0)
                    Newrow("Surcharge") = If(Double.TryParse(L_StringSplitLineData(23), L_Val), L_Val, 0)
                    Newrow("EducationCess") = If(Double.TryParse(L_StringSplitLineData(24), L_Val), L_Val, 0)

                    Newrow("TotalAmountOfTaxDeducted") = If(Double.TryParse(L_StringSplitLineData(25), L_Val), L_Val, 0)
                    Newrow("TDSDeducted") = If(Double.TryParse(L_StringSplitLineData(26), L_Val), L_Val, 0)
                    Newrow("SurchargeDeducted") = If(Double.TryParse(L_StringSplitLineData(27), L_Val), L_Val, 0)
                    Newrow("CessDeducted") = If(Double.TryParse(L_StringSplitLineData(28), L_Val), L_Val, 0)
                    ' Form121 is read from field 43 when the line has it; a shorter line stores an
                    ' empty string.
                    Newrow("Form121") = If(L_StringSplitLineData.Length > 43, L_StringSplitLineData(43), "")

                    If L_StringSplitLineData(29).Trim <> "" Then
                        Newrow("DateofDeduction") = L_StringSplitLineData(29)
                        Newrow("DateOnWhicheTaxDeducted") = L_StringSplitLineData(30)
                        Newrow("DateofDepositOfTax") = L_StringSplitLineData(31)
                    Else
                        Newrow("DateOnWhicheTaxDeducted") = ""
                        Newrow("DateofDepositOfTax") = ""
                    End If

                    Newrow("DateOnWhicheTaxDeducted") = L_StringSplitLineData(30)
                    Newrow("DateofDepositOfTax") = L_StringSplitLineData(31)

                    Newrow("TotalTaxDeposited") = If(Double.TryParse(L_StringSplitLineData(32), L_Val), L_Val, 0)
                    Newrow("BankBranchCode") = L_StringSplitLineData(33)
                    Newrow("BSRCode") = L_StringSplitLineData(34)
                    ' The bank's challan number is kept as text, while ChallanSerialNo is parsed
                    ' to a number and becomes 0 when blank.
                    Newrow("ChallanNoGivenByBank") = L_StringSplitLineData(35)
                    Newrow("ChallanSerialNo") = If(Double.TryParse(L_StringSplitLineData(36), L_Val), L_Val, 0)
                    If L_StringSplitLineData.Length > 40 Then
                        Newrow("ReasonForNonDeduction") = L_StringSplitLineData(37)
                        Newrow("Reason") = L_StringSplitLineData(38)
                        Newrow("NonLowerDeduction") = L_StringSplitLineData(39)
                        ' The certificate number comes from the first of fields 39 and 40 whose
                        ' trimmed text is longer than one character. For example, 39 = "N" and 40
                        ' = "ABC123" stores ABC123, and when both are blank an empty string is
                        ' stored.
                        If L_StringSplitLineData(39).Trim.Length > 1 Then
                            Newrow("CertificateNo") = L_StringSplitLineData(39)
                        ElseIf L_StringSplitLineData(40).Trim.Length > 1 Then
                            Newrow("CertificateNo") = L_StringSplitLineData(40)
                        Else
                            Newrow("CertificateNo") = ""
                        End If
                        If L_StringSplitLineData.Length > 43 Then
                            ' The three cash withdrawal amounts use the same TryParse fallback to
                            ' 0.
                            Newrow("AmountCash_Withdrawal") = If(Double.TryParse(L_StringSplitLineData(41), L_Val), L_Val, 0)
                            Newrow("AmountCash_Withdrawal_20Lac") = If(Double.TryParse(L_StringSplitLineData(42), L_Val), L_Val, 0)
                            Newrow("AmountCash_Withdrawal_1Crore") = If(Double.TryParse(L_StringSplitLineData(43), L_Val), L_Val, 0)
                        Else
                            Newrow("AmountCash_Withdrawal") = 0
                            Newrow("AmountCash_Withdrawal_20Lac") = 0
                            Newrow("AmountCash_Withdrawal_1Crore") = 0
                        End If
                    Else
                        ' These defaults keep the reason, certificate and withdrawal columns free
                        ' of DBNull for lines that do not carry those fields.
                        Newrow("ReasonForNonDeduction") = ""
                        Newrow("Reason") = ""
                        Newrow("NonLowerDeduction") = ""
                        Newrow("CertificateNo") = ""
                        Newrow("AmountCash_Withdrawal") = 0
                        Newrow("AmountCash_Withdrawal_20Lac") = 0
                        Newrow("AmountCash_Withdrawal_1Crore") = 0
                    End If
                Else
                    ' In this layout several columns take the same field: SerialNo and SrNo both
                    ' take field 0, section and SectionCode field 1, DeducteeCode and Status field
                    ' 4, both PAN columns field 6, and both name columns field 9.
                    Newrow("SerialNo") = L_StringSplitLineData(0)
                    Newrow("section") = L_StringSplitLineData(1)
                    Newrow("SectionCode") = L_StringSplitLineData(1)
                    Newrow("SrNo") = L_StringSplitLineData(0)

                    Newrow("DeducteeCode") = L_StringSplitLineData(4)

                    Newrow("Status") = L_StringSplitLineData(4)
                    Newrow("PAN") = L_StringSplitLineData(6)
                    Newrow("PermanentAccountNumber") = L_StringSplitLineData(6)

                    Newrow("PanRefNo") = L_StringSplitLineData(8)
                    Newrow("NameOfDeductee") = L_StringSplitLineData(9)
                    Newrow("DeducteeName") = L_StringSplitLineData(9)

                    Dim L_Val As Double
                    Newrow("AmountofPayment") = If(Double.TryParse(L_StringSplitLineData(11), L_Val), L_Val, 0)
                    Newrow("AmountofPaymentCredit") = If(Double.TryParse(L_StringSplitLineData(12), L_Val), L_Val, 0)
                    Newrow("DateofPayment") = L_StringSplitLineData(13)
                    Newrow("DateOnWhichAmountPaid") = L_StringSplitLineData(14)
                    Newrow("paidByCashCheque") = L_StringSplitLineData(15)
                    Newrow("Paidbybookentry") = L_StringSplitLineData(16)
                    Newrow("Rate") = If(Double.TryParse(L_StringSplitLineData(17), L_Val), L_Val, 0)
                    Newrow("RateAtWhichTaxDeducted") = If(Double.TryParse(L_StringSplitLineData(18), L_Val), L_Val, 0)
                    Newrow("GrossingUpIndicator") = L_StringSplitLineData(19)
                    Newrow("TDS") = If(Double.TryParse(L_StringSplitLineData(20), L_Val), L_Val, 0)
                    Newrow("Surcharge") = If(Double.TryParse(L_StringSplitLineData(21), L_Val), L_Val, 0)
                    Newrow("EducationCess") = If(Double.TryParse(L_StringSplitLineData(22), L_Val), L_Val, 0)

                    Newrow("TotalAmountOfTaxDeducted") = If(Double.TryParse(L_StringSplitLineData(23), L_Val), L_Val, 0)
                    Newrow("TDSDeducted") = If(Double.TryParse(L_StringSplitLineData(24), L_Val), L_Val, 0)
                    Newrow("SurchargeDeducted") = If(Double.TryParse(L_StringSplitLineData(25), L_Val), L_Val, 0)
                    Newrow("CessDeducted") = If(Double.TryParse(L_StringSplitLineData(26), L_Val), L_Val, 0)

                    ' The single date at field 27 fills the deduction date, the tax-deducted date
                    ' and the deposit date.
                    If L_StringSplitLineData(27).Trim <> "" Then
                        Newrow("DateofDeduction") = L_StringSplitLineData(27)
                        Newrow("DateOnWhicheTaxDeducted") = L_StringSplitLineData(27)
                        Newrow("DateofDepositOfTax") = L_StringSplitLineData(27)
                    Else
                        Newrow("DateOnWhicheTaxDeducted") = ""
                        Newrow("DateofDepositOfTax") = ""
                    End If

                    Newrow("DateOnWhicheTaxDeducted") = L_StringSplitLineData(27)
                    Newrow("DateofDepositOfTax") = L_StringSplitLineData(27)

                    Newrow("TotalTaxDeposited") = If(Double.TryParse(L_StringSplitLineData(30), L_Val), L_Val, 0)
                    Newrow("BankBranchCode") = L_StringSplitLineData(31)
                    Newrow("BSRCode") = L_StringSplitLineData(32)
                    Newrow("ChallanNoGivenByBank") = L_StringSplitLineData(33)
                    Newrow("ChallanSerialNo") = If(Double.TryParse(L_StringSplitLineData(34), L_Val), L_Val, 0)
                    ' Lines with more than 35 fields carry the reason at 35, the lower-deduction
                    ' value at 36 and certificate candidates at 37 and 38, each when present. Lines
                    ' with more than 41 fields also carry the three cash withdrawal amounts at 39 to 41.
                    If L_StringSplitLineData.Length > 35 Then
                        Newrow("ReasonForNonDeduction") = L_StringSplitLineData(35)
                        Newrow("Reason") = If(L_StringSplitLineData.Length > 36, L_StringSplitLineData(36), "")
                        Newrow("NonLowerDeduction") = If(L_StringSplitLineData.Length > 36, L_StringSplitLineData(36), "")
                        ' This uses the same certificate rule as the other layout, shifted two
                        ' places left: the first of fields 37 and 38 whose trimmed text is longer
                        ' than one character.
                        If L_StringSplitLineData.Length > 37 AndAlso L_StringSplitLineData(37).Trim.Length > 1 Then
                            Newrow("CertificateNo") = L_StringSplitLineData(37)
                        ElseIf L_StringSplitLineData.Length > 38 AndAlso L_StringSplitLineData(38).Trim.Length > 1 Then
                            Newrow("CertificateNo") = L_StringSplitLineData(38)
                        Else
                            Newrow("CertificateNo") = ""
                        End If
                        If L_StringSplitLineData.Length > 41 Then
                            Newrow("AmountCash_Withdrawal") = If(Double.TryParse(L_StringSplitLineData(39), L_Val), L_Val, 0)
                            Newrow("AmountCash_Withdrawal_20Lac") = If(Double.TryParse(L_StringSplitLineData(40), L_Val), L_Val, 0)
                            Newrow("AmountCash_Withdrawal_1Crore") = If(Double.TryParse(L_StringSplitLineData(41), L_Val), L_Val, 0)
                        Else
                            Newrow("AmountCash_Withdrawal") = 0
                            Newrow("AmountCash_Withdrawal_20Lac") = 0
                            Newrow("AmountCash_Withdrawal_1Crore") = 0
                        End If
                    Else
                        Newrow("ReasonForNonDeduction") = ""
                        Newrow("Reason") = ""
                        Newrow("NonLowerDeduction") = ""
                        Newrow("CertificateNo") = ""
                        Newrow("AmountCash_Withdrawal") = 0
                        Newrow("AmountCash_Withdrawal_20Lac") = 0
                        Newrow("AmountCash_Withdrawal_1Crore") = 0
                    End If
                End If

                ' row_Count counts the lines mapped so far and only drives the progress message.
                ' Because it is incremented before the add, it equals the number of lines read.
                row_Count = row_Count + 1
                L_dt_CSV.Rows.Add(Newrow)
            Next
            ' EndLoadData rebuilds the indexes and re-enables constraints, including the SerialNo
            ' primary key that was suspended during the load.
            L_dt_CSV.EndLoadData()
            ' The logged count lets the number of rows loaded be compared with the line count from
            ' the first pass.
            CreateLog("Step 1", "CSVToDataTable", "DT.Count-" & L_dt_CSV.Rows.Count)
            ' AcceptChanges marks every row Unchanged, so later change tracking starts from the
            ' loaded state. It is skipped only when no row was loaded.
            If L_dt_CSV.Rows.Count > 0 Then
                L_dt_CSV.EndLoadData()
                L_dt_CSV.AcceptChanges()
            End If

            Return L_dt_CSV
        Catch ex As Exception
            ' L_dt_CSV is Nothing here only if the first Try failed before the table was assigned.
            ' Otherwise the rows added before the failing line are committed the same way as on
            ' success and returned.
            If L_dt_CSV IsNot Nothing AndAlso L_dt_CSV.Rows.Count > 1 Then
                L_dt_CSV.EndLoadData()
                L_dt_CSV.AcceptChanges()
            End If
            CreateLog(ex, Me.Name, "CSVToDataTable")
            Return L_dt_CSV
        End Try


    End Function
    ''' <summary>
    ''' Maps the same fields as the else-branch layout of CSVToDataTable, using Val instead of
    ''' TryParse. It appends into the shared DT_DeducteeDetails table, which must already have the
    ''' named columns, so rows from earlier calls stay in place. The caller gets that same table
    ''' back.
    ''' </summary>
    Private Function CSVToDataTable_old(path As String) As DataTable

        Try
            Dim LMaxFinalRecords As Double
            Dim row_Count As Integer
            Dim L_StringSplitLineData As String()
            ' The whole file is read into memory here only to count lines for the progress total.
            LMaxFinalRecords = File.ReadAllLines(path).Length

            Using sr As StreamReader = New StreamReader(path)
            'Continue to read until you exit of the text
            row_Count = 0

            While Not sr.EndOfStream
                ' The progress message is refreshed on every line, not at an interval.
                StartWaiting("Generating Data file - Total Deductee Row Is:" & LMaxFinalRecords & " Current Row Is:" & row_Count)
                ' The Visual Basic Split with a limit of -1 returns every field, empty ones
                ' included, and gives no special treatment to quotes.
                L_StringSplitLineData = Split(sr.ReadLine, ",", -1, CompareMethod.Text)
                Dim Newrow As DataRow
                Newrow = DT_DeducteeDetails.NewRow
                Newrow("SerialNo") = L_StringSplitLineData(0).ToString
                Newrow("section") = L_StringSplitLineData(1).ToString
                Newrow("SectionCode") = L_StringSplitLineData(1).ToString

                Newrow("SrNo") = L_StringSplitLineData(0).ToString
                Newrow("DeducteeCode") = L_StringSplitLineData(4).ToString

                Newrow("Status") = L_StringSplitLineData(4).ToString
                Newrow("PAN") = L_StringSplitLineData(6).ToString
                Newrow("PermanentAccountNumber") = L_StringSplitLineData(6).ToString

                Newrow("PanRefNo") = L_StringSplitLineData(8).ToString
                Newrow("NameOfDeductee") = L_StringSplitLineData(9).ToString
                Newrow("DeducteeName") = L_StringSplitLineData(9).ToString

                ' Val reads only the leading numeric part and always treats a period as the
                ' decimal separator, whatever the culture. "1500.50" gives 1500.5, "12abc" gives
                ' 12, and a blank gives 0.
                Newrow("AmountofPayment") = Val(L_StringSplitLineData(11).ToString)
                Newrow("AmountofPaymentCredit") = Val(L_StringSplitLineData(12).ToString)
                Newrow("DateofPayment") = L_StringSplitLineData(13).ToString
                Newrow("DateOnWhichAmountPaid") = L_StringSplitLineData(14).ToString
                Newrow("paidByCashCheque") = L_StringSplitLineData(15).ToString
                Newrow("Paidbybookentry") = L_StringSplitLineData(16).ToString
                Newrow("Rate") = Val(L_StringSplitLineData(17).ToString)
                Newrow("RateAtWhichTaxDeducted") = Val(L_StringSplitLineData(18).ToString)
                Newrow("GrossingUpIndicator") = L_StringSplitLineData(19).ToString
                Newrow("TDS") = Val(L_StringSplitLineData(20).ToString)
                Newrow("Surcharge") = Val(L_StringSplitLineData(21).ToString)
                Newrow("EducationCess") = Val(L_StringSplitLineData(22).ToString)

                Newrow("TotalAmountOfTaxDeducted") = Val(L_StringSplitLineData(23).ToString)
                Newrow("TDSDeducted") = Val(L_StringSplitLineData(24).ToString)
                Newrow("SurchargeDeducted") = Val(L_StringSplitLineData(25).ToString)
                Newrow("CessDeducted") = Val(L_StringSplitLineData(26).ToString)

                If L_StringSplitLineData(27).ToString.Trim <> "" Then
                    Newrow("DateofDeduction") = L_StringSplitLineData(27).ToString
                    Newrow("DateOnWhicheTaxDeducted") = L_StringSplitLineData(27).ToString
                    Newrow("DateofDepositOfTax") = L_StringSplitLineData(27).ToString
                Else
                    Newrow("DateOnWhicheTaxDeducted") = ""
                    Newrow("DateofDepositOfTax") = ""
                End If

                Newrow("DateOnWhicheTaxDeducted") = L_StringSplitLineData(27).ToString
                Newrow("DateofDepositOfTax") = L_StringSplitLineData(27).ToString

                Newrow("TotalTaxDeposited") = Val(L_StringSplitLineData(30).ToString)
                Newrow("BankBranchCode") = L_StringSplitLineData(31).ToString
                Newrow("BSRCode") = L_StringSplitLineData(32).ToString
                Newrow("ChallanNoGivenByBank") = L_StringSplitLineData(33).ToString
                ' The challan serial number goes through Val, so a blank field stores 0.
                Newrow("ChallanSerialNo") = Val(L_StringSplitLineData(34).ToString() & "")
                Dim str1 As String = ""
                Dim str2 As String = ""
                Dim str3 As String = ""
                If L_StringSplitLineData.Length > 35 AndAlso L_StringSplitLineData(35).ToString <> "" Then
                    str1 = L_StringSplitLineData(35).ToString
                End If
                If L_StringSplitLineData.Length > 37 AndAlso L_StringSplitLineData(37).ToString <> "" Then
                    str2 = L_StringSplitLineData(37).ToString
                End If
                If L_StringSplitLineData.Length > 38 AndAlso L_StringSplitLineData(38).ToString <> "" Then
                    str3 = L_StringSplitLineData(38).ToString
                End If
                ' As in the else branch of CSVToDataTable, the reason and certificate fields are
                ' read above 35 fields, each when present; the withdrawal amounts are read above 41
                ' fields.
                If L_StringSplitLineData.Length > 35 Then
                    Newrow("ReasonForNonDeduction") = L_StringSplitLineData(35).ToString
                    Newrow("Reason") = If(L_StringSplitLineData.Length > 36, L_StringSplitLineData(36).ToString, "")
                    Newrow("NonLowerDeduction") = If(L_StringSplitLineData.Length > 36, L_StringSplitLineData(36).ToString, "")

                    ' The certificate number comes from the first of fields 37 and 38 whose
                    ' trimmed text is longer than one character; otherwise an empty string is
                    ' stored.
                    If L_StringSplitLineData.Length > 37 AndAlso L_StringSplitLineData(37).ToString.Trim.Length > 1 Then
                        Newrow("CertificateNo") = L_StringSplitLineData(37).ToString
                    ElseIf L_StringSplitLineData.Length > 38 AndAlso L_StringSplitLineData(38).ToString.Trim.Length > 1 Then
                        Newrow("CertificateNo") = L_StringSplitLineData(38).ToString
                    Else
                        Newrow("CertificateNo") = ""
                    End If
                    If L_StringSplitLineData.Length > 41 Then
                        Newrow("AmountCash_Withdrawal") = Val(L_StringSplitLineData(39).ToString)
                        Newrow("AmountCash_Withdrawal_20Lac") = Val(L_StringSplitLineData(40).ToString)
                        Newrow("AmountCash_Withdrawal_1Crore") = Val(L_StringSplitLineData(41).ToString)
                    Else
                        Newrow("AmountCash_Withdrawal") = 0
                        Newrow("AmountCash_Withdrawal_20Lac") = 0
                        Newrow("AmountCash_Withdrawal_1Crore") = 0
                    End If
                Else
                    Newrow("ReasonForNonDeduction") = ""
                    Newrow("Reason") = ""
                    Newrow("NonLowerDeduction") = ""
                    Newrow("CertificateNo") = ""
                    Newrow("AmountCash_Withdrawal") = 0
                    Newrow("AmountCash_Withdrawal_20Lac") = 0
                    Newrow("AmountCash_Withdrawal_1Crore") = 0
                End If
                row_Count = row_Count + 1
                DT_DeducteeDetails.Rows.Add(Newrow)
            End While
            End Using
            ' The logged count covers the whole shared table, including any rows left from earlier
            ' calls.
            CreateLog("Step 1", "CSVToDataTable", "DT_DeducteeDetails.Count-" & DT_DeducteeDetails.Rows.Count)
            ' AcceptChanges commits every row in the shared table, including rows added before
            ' this call, not just the lines read here.
            If DT_DeducteeDetails.Rows.Count > 1 Then
                DT_DeducteeDetails.AcceptChanges()
            End If
            Return DT_DeducteeDetails
        Catch ex As Exception
            ' The rows appended before the failing line stay in the shared table and are committed
            ' and returned like a full load.
            CreateLog(ex, Me.Name, "CSVToDataTable")
            If DT_DeducteeDetails.Rows.Count > 1 Then
                DT_DeducteeDetails.AcceptChanges()
            End If
            Return DT_DeducteeDetails
        End Try
    End Function
    ''' <summary>
    ''' Scans the Challan Details sheet from top to bottom and returns the text in column A of the
    ''' first row whose bank challan number equals BankChallanNo. It returns an empty string when no
    ''' row matches. If an exception is raised, the catch logs it and the function returns an empty
    ''' string as well.
    ''' </summary>
    Private Function GetChallanSrNo(BankChallanNo As Double) As String
        Dim ChallanSrNo As String = ""
        Try
            ' The shared sheetChallan field is reassigned here, so after this call it refers to
            ' the challan sheet.
            sheetChallan = workbook.Worksheets("Challan Details")
            ' BottomRowIndex is zero-based and is raised by one for the loop bound. For example, a
            ' last used row at index 40 gives 41, so the loop runs over indexes 2 to 41.
            Dim MaxFinalRecords_challan As Integer = sheetChallan.GetDataRange.BottomRowIndex + 1
            ' For form 24Q the bank challan number is read from column index 12 (M); for every
            ' other form it is read from index 13 (N).
            If FormName = "24Q" Then
                ' Row indexes start at 2, so the first two rows of the sheet are never compared.
                For iDT As Integer = 2 To MaxFinalRecords_challan
                    ' Val converts the cell text and the comparison is exact Double equality.
                    ' "00012345" matches 12345, and a non-numeric cell gives 0, which matches a
                    ' BankChallanNo of 0.
                    If (Val(sheetChallan.Cells(iDT, 12).Value.ToString) = BankChallanNo) Then
                        ChallanSrNo = sheetChallan.Cells(iDT, 0).Value.ToString
                        ' The first matching row wins, so a repeated challan number further down
                        ' the sheet is ignored.
                        Exit For
                    End If
                Next
            Else
                For iDT As Integer = 2 To MaxFinalRecords_challan
                    If (Val(sheetChallan.Cells(iDT, 13).Value.ToString) = BankChallanNo) Then
                        ChallanSrNo = sheetChallan.Cells(iDT, 0).Value.ToString
                        Exit For
                    End If
                Next

            End If


            Return ChallanSrNo
        Catch ex As Exception
            CreateLog(ex, Me.Name, "GetChallanSrNo")
            Return ChallanSrNo
        End Try
    End Function
End Class
