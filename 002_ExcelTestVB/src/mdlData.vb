Imports System.IO
Imports System
Imports System.Runtime.InteropServices
Imports System.Xml

''' <summary>
''' Every data call creates new connection, command and adapter objects in these shared fields and
''' sets the connection back to Nothing. A reference kept by a caller therefore points to whatever
''' the latest call left. Glb_TDSType "MULTIUSER" selects MySQL; any other value selects the Jet
''' Access database.
''' </summary>
Module mdlData
    ''' <summary>
    ''' Multi-user connection field shared by GetDataSet, CheckTableExist, ExecuteNonQuery and
    ''' openConnection. Each of them assigns a new connection here, opens it, closes it and sets the
    ''' field back to Nothing. CreateDatabaseMysql and CheckTDSRegularExcelMainExist each declare a
    ''' local variable of the same name, which hides this field, so those two functions never change
    ''' it.
    ''' </summary>
    Public connmysql As MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Holds the MySQL command built by the most recent multi-user call. Each call creates a new
    ''' command, so parameters added by ExecuteNonQuery never carry over into the next statement.
    ''' </summary>
    Public commmysql As MySql.Data.MySqlClient.MySqlCommand
    ''' <summary>
    ''' Set by openConnection and by CheckTDSRegularExcelMainExist from BeginTransaction,
    ''' immediately after their connection opens. No other code in this module reads it.
    ''' </summary>
    Public transmysql As MySql.Data.MySqlClient.MySqlTransaction
    ''' <summary>
    ''' Adapter wrapped around commmysql in GetDataSet and CheckTableExist. It is replaced on each
    ''' of those calls and left in place when the call ends.
    ''' </summary>
    Public damysql As MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Single-user connection field. GetDataSet, CheckTableExist, ExecuteNonQuery, openConnection,
    ''' openConnectionSingleuser and GetTablesName assign it, close it and reset it to Nothing.
    ''' CloseConnection releases it after a failure.
    ''' </summary>
    Public connoledb As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' OleDb command rebuilt on every single-user call. Like commmysql, it starts with an empty
    ''' parameter list each time.
    ''' </summary>
    Public commoledb As System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' OleDb adapter built around commoledb by GetDataSet, CheckTableExist and GetTablesName.
    ''' </summary>
    Public DAoledb As System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Receives the Jet transaction begun by openConnection and openConnectionSingleuser right
    ''' after they open the database.
    ''' </summary>
    Public transoledb As System.Data.OleDb.OleDbTransaction
    ''' <summary>
    ''' Host name returned by GetServer. ConnectionString and CreateDatabaseMysql overwrite it on
    ''' every call. CheckTDSRegularExcelMainExist reads into its own local Server instead, so that
    ''' function leaves this field unchanged.
    ''' </summary>
    Public Server As String
    ''' <summary>
    ''' Port text returned by Getportno. It is concatenated into every MySQL connection string as it
    ''' stands. ConnectionString, CreateDatabaseMysql and CheckTDSRegularExcelMainExist all
    ''' overwrite it.
    ''' </summary>
    Public Portno As String
    Public CSIfromdate As Date
    Public CSITodate As Date
    Public TANNoForCSI As String
    ''' <summary>
    ''' GetDataSet writes this value into the log next to the path and database name before it
    ''' connects.
    ''' </summary>
    Public Global_TANNo As String
    Public TDSCSIFile As String

    Public objPostActivity_IncomTax As BrasatiaPostActivity.PostActivity
    Public objPostActivity As BrasatiaPostActivity.PostActivity
    Public DatabaseComp_Main As String
    Public DatabaseComp As String
    ''' <summary>
    ''' Last connection string built. ConnectionString sets it in both modes.
    ''' ConnectionString_Singleuser sets it even when it returns an empty string. openConnection and
    ''' openConnectionSingleuser set it once more after a successful probe.
    ''' </summary>
    Public Glb_ConStr As String
    Public obj_frmcsidate As frmcsidate

    Public iLineCount As Double

    Public ChallanArray As New ArrayList 'For Auto Challan Details
    Public Glb_IsMyISAM As Boolean = True

    Public OverbookedChallan As Boolean = False
    'For Subsequent Surrender
    Public PremUnconsumedAmt As Boolean = False

    Public IsFirstTimeCSI As String
    Public IsCSINeeded As Boolean
    Public InvalidCSIDwnldCounter As Integer
    ''' <summary>
    ''' Picks the validation utility version from Config\tds_utility.xml under the startup folder,
    ''' then forces it into the range allowed for the current AccYear. The default is 9.5.
    ''' </summary>
    Public Function GetFVUVersion() As String
        ' Kept as text, so a value read from the file is returned exactly as written, unless a
        ' year rule below replaces it.
        Dim strFVUVersion As String = "9.5"
        Try
            ' Built from Application.StartupPath rather than the current directory, so the file is
            ' found wherever the process was started from.
            Dim path As String = Application.StartupPath & "\Config\tds_utility.xml"
            Dim xdoc As New Xml.XmlDocument
            Try
                If (System.IO.File.Exists(path)) Then
                    ' The length test keeps a zero-byte file away from XmlDocument.Load, which
                    ' throws on a document with no root element. Other load errors are swallowed
                    ' by the inner Catch.
                    If New FileInfo(path).Length > 0 Then
                        xdoc.Load(path)
                    End If
                End If
            Catch ex As Exception

            End Try
            ' When the file is missing, empty or fails to load, the inner Catch leaves xdoc with
            ' no elements, so no FVU node is found and the default stays. Only the first FVU
            ' element is read.
            Dim xdList As XmlNodeList = xdoc.GetElementsByTagName("FVU")
            If xdList.Count > 0 Then
                ' InnerText is taken without trimming. Val below skips leading blanks, so " 9.8 "
                ' still compares as 9.8, and the untrimmed text is returned unless a year rule
                ' replaces it.
                strFVUVersion = xdList(0).InnerText
            End If
        Catch ex As Exception
            ' Only errors outside the inner load block reach this handler. After logging, the
            ' default stays and the year rules below still run.
            CreateLog("Exemption=" & ex.Message, "mdlMain", "GetFVUVersion")
        End Try

        ' The accounting year overrides the file. From 2026 the version is always 1.2. From 2010
        ' to 2025 the file value is kept but never below 9.5, and the comparison is numeric: a
        ' file value of 8.1 becomes 9.5, while 9.8 stays 9.8. Any other year, including an unset
        ' AccYear where Val gives 0, gets 2.191.
        If Val(AccYear) >= 2026 Then
            strFVUVersion = "1.2"
        ElseIf Val(AccYear) > 2009 Then
            ' Val always reads a period as the decimal point, whatever the culture. Example: a
            ' file value of "9,8" stops at the comma, reads as 9, and is raised to "9.5".
            If Val(strFVUVersion) < Val("9.5") Then
                strFVUVersion = "9.5"
            End If
        Else
            strFVUVersion = "2.191"
        End If
        ' The log records the version after the year rules, which may differ from the value in the
        ' file.
        CreateLog("Step 1", "ValidateFVU", "GetFVUVersion :-" & strFVUVersion)
        Return strFVUVersion
    End Function
    ''' <summary>
    ''' Matches the pre-2010 value that GetFVUVersion returns, but as a Double.
    ''' </summary>
    Public Function GetOLDFVUVersion() As Double
        Return 2.191
    End Function

    ''' <summary>
    ''' Every field is text, so amounts and dates stay in the form they were read.
    ''' </summary>
    Public Structure DeducteeInfo
        Dim section As String
        Dim deducteeCode As String
        Dim PermanentAccountNumber As String
        Dim PanRefNo As String
        Dim NameOfDeductee As String
        '15G Recheck 
        Dim AmountofPaymentCredit As String
        Dim DateOnWhichAmountPaid As String
        Dim paidByCashCheque As String
        Dim RateAtWhichTaxDeducted As String
        Dim GrossingUpIndicator As String
        Dim TDS As String
        Dim Surcharge As String
        Dim EducationCess As String
        Dim TotalAmountOfTaxDeducted As String
        Dim DateOnWhicheTaxDeducted As String
        Dim TotalTaxDeposited As String
        '16D Sync Recheck 
        Dim BankBranchCode As String
        Dim ChallanNoGivenByBank As String
        Dim ChallanSerialNo As String
        Dim ReasonForNonDeduction As String
        Dim FlatDoorNo As String
        Dim NameOfPremises As String
        Dim RoadStreetLane As String
        Dim AreaLocality As String
        Dim TownDistrictCity As String
        Dim State As String
        Dim pin As String
        Dim DateofDepositOfTax As String
        Dim DateofFurnishingTaxDeductionCertificate As String
        Dim TotalValueofPurchases As String
        Dim CertificateNo As String
        Dim TDSCODE As String
        Dim Remittancecode As String
        Dim AckNoForm15CA As String
        Dim CountryCode As String
        Dim EmailId As String
        Dim ContactNo As String
        Dim TIN_UID As String
        Dim CollecteeNonResident As String
        Dim Permanent_Establishment_India As String
    End Structure
    ''' <summary>
    ''' One employee salary record whose fields are all String, like DeducteeInfo. Amounts must be
    ''' converted before any arithmetic on them.
    ''' </summary>
    Public Structure SalaryDetail
        'FOR 12BA SYNC
        Dim EmpSerial As String
        Dim EmpPAN As String
        Dim PANRef As String
        Dim EmpName As String
        Dim EmpCategory As String
        Dim EmpFrom As String
        Dim EmpTo As String
        Dim TotalSalary As String
        Dim Deduction16ii As String
        Dim Deduction16iii As String
        Dim Deduction16ia_stddeduction As String
        Dim Total16Deduction As String
        Dim TaxableSalary As String
        Dim IncomeUnderSalary337 As String
        Dim OtherIncome As String
        Dim GrossTotalIncome As String
        Dim Ded80CCE As String
        Dim Ded80CCF As String
        Dim OtherDeduction As String
        Dim TotalDeduction As String
        Dim TotalTax As String
        Dim IncomeTax As String
        Dim Surcharge As String
        Dim Cess As String
        Dim Reliefus89 As String
        Dim NetIncomeTax As String
        Dim TotalTaxDeposited As String
        Dim Shortfall As String
        Dim TaxableAmount As String
        Dim ReportedTaxableAmount As String
        Dim IncomeChargeableAmount As String
        Dim ReportedAmountofTDS As String
        Dim TotalAmountofTDS As String
        Dim TaxDeductedatHigherRate As String
        Dim TaxableAmount_deducted_by_currentemployer As String
        Dim Whether_RentPayment_Exceeds_1Lakh As String
        Dim PANCount_Landlord As String
        Dim PAN_Landlord1 As String
        Dim Name_Landlord1 As String
        Dim PAN_Landlord2 As String
        Dim Name_Landlord2 As String
        Dim PAN_Landlord3 As String
        Dim Name_Landlord3 As String
        Dim PAN_Landlord4 As String
        Dim Name_Landlord4 As String
        Dim Whether_Interestpaid_to_Lender As String
        Dim PANCount_Lender As String
        Dim PAN_Lender1 As String
        Dim Name_Lender1 As String
        Dim PAN_Lender2 As String
        Dim Name_Lender2 As String
        Dim PAN_Lender3 As String
        Dim Name_Lender3 As String
        Dim PAN_Lender4 As String
        Dim Name_Lender4 As String
        Dim Whether_contributions_paid_by_trustees As String
        Dim Name_superannuationfund As String
        Dim Datefrom_Contributions As String
        Dim Dateto_Contributions As String
        Dim AmountPaid_Contributions As String
        Dim RateofDeduction As String
        Dim Taxdeducted_superannuationfund As String
        Dim GrossTotalIncome_superannuationfund As String
        Dim GrossSalary_undersection_171 As String
        Dim Valueofperquisites_Us_172 As String
        Dim Profitsinlieuofsalary_US_173_asForm12BA As String
        Dim Totalamountofgrosssalary_received_from_current_employer As String
        Dim TravelConcession_us_105 As String
        Dim Deathcumretirementgratuity_us_1010 As String
        Dim CommutedPension_us_1010A As String
        Dim Leavesalaryencashment_us_1010AA As String
        Dim HouseRentallowance_us_1013A As String
        Dim OtherExemption_us_10 As String
        Dim TotalExemption_us_10 As String
        Dim OtherIncomeandLossfromProperty As String
        Dim Income_from_othersources As String
        Dim Deduction80C As String
        Dim Deductible80C As String
        Dim Deduction80CCC As String
        Dim Deductible80CCC As String
        Dim Deduction80CCD_1 As String
        Dim Deductible80CCD_1 As String
        Dim Deduction80CCD_2 As String
        Dim Deductible80CCD_2 As String
        Dim Deduction80CCD_IB As String
        Dim Deductible80CCD_IB As String
        Dim Deduction80D As String
        Dim Deductible80D As String
        Dim Deduction80E As String
        Dim Deductible80E As String
        Dim Deduction80G As String
        Dim Qual80G As String
        Dim Deductible80G As String
        Dim Deduction80TTA As String
        Dim Qual80TTA As String
        Dim Deductible80TTA As String
        Dim OtherDeduction_chapterVIA As String
        Dim OtherQual_chapterVIA As String
        Dim OtherDeductible_chapterVIA As String
        Dim TotalDeduction_chapterVIA As String
        Dim TotalTaxableIncome As String
        Dim Rebateus87A As String
        Dim TotalTaxDeducted As String
        Dim TotalTaxDeducted_WholeYear As String
        Dim Whether_Opting_Taxtion As String
        'End of 12BA SYNC 
    End Structure
    ''' <summary>
    ''' One challan record kept entirely as text. It carries both the challan's own amounts and the
    ''' totals taken from its deductee rows, so comparing the two sets needs a numeric conversion
    ''' first.
    ''' </summary>
    Public Structure ChallanInfo
        Dim SerialNo As String
        Dim section As String
        Dim TDSInChallan As String
        Dim Surcharge As String
        Dim EducationCess As String
        Dim InterestInChallan As String
        Dim OtherAmountInChallan As String
        Dim TotalTAxDepositedInChallan As String
        Dim Cheque_DDNo As String
        Dim BSRCode As String
        Dim DAteOnWhichTAxDeposited As String
        Dim WhetherTdsDepositedbyBookEntry As String
        Dim BankChallanNo As String
        Dim TransferVoucherNo As String
        Dim Remarks As String
        Dim NoOfDeductee As String
        Dim TDSAsPerDeductee As String
        Dim SurchargeAsPerDeductee As String
        Dim EducationCessAsPerDeducteeDetails As String
        Dim InterestAmount As String
        Dim OtherAmount As String
        Dim TotalTaxDeductedasPerDeductee As String
        Dim TotalTaxDepositedAsPerDeductee As String
        Dim CollectionCode As String
        Dim Latefee As String 'Added on 29 jun 2018
        Dim Minorhead As String 'Added for E Filing 24Q
    End Structure
    ''' <summary>
    ''' Unlike ChallanInfo, the totals here are Double so they can be summed.
    ''' </summary>
    Public Structure AutoChallanInfo
        ''' <summary>
        ''' The serial number stays text while every total below is Double, so totals can be added
        ''' straight from converted row values.
        ''' </summary>
        Dim SerialNo As String
        ''' <summary>
        ''' Held as Double so it can be summed alongside the amounts.
        ''' </summary>
        Dim NoOfDeductee As Double
        Dim TDS As Double
        Dim Surcharge As Double
        Dim EducationCess As Double
        Dim InterestAmount As Double
        Dim OtherAmount As Double
        Dim TotalTaxDeducted As Double
        Dim TotalTaxDeposited As Double
    End Structure

    Public DeductorType As String

    Public dlDeducteeNo As Double
    ''' <summary>
    ''' Fifty-eight positional text fields, DD1 to DD58, followed by a section. Code reaches the
    ''' values only through these numbered names.
    ''' </summary>
    Public Structure dtNilChallan
        Dim DD1 As String
        Dim DD2 As String
        Dim DD3 As String
        Dim DD4 As String
        Dim DD5 As String
        Dim DD6 As String
        Dim DD7 As String
        Dim DD8 As String
        Dim DD9 As String
        Dim DD10 As String
        Dim DD11 As String
        Dim DD12 As String
        Dim DD13 As String
        Dim DD14 As String
        Dim DD15 As String
        Dim DD16 As String
        Dim DD17 As String
        Dim DD18 As String
        Dim DD19 As String
        Dim DD20 As String
        Dim DD21 As String
        Dim DD22 As String
        Dim DD23 As String
        Dim DD24 As String
        Dim DD25 As String
        Dim DD26 As String
        Dim DD27 As String
        Dim DD28 As String
        Dim DD29 As String
        Dim DD30 As String
        Dim DD31 As String
        Dim DD32 As String
        Dim DD33 As String
        Dim DD34 As String
        Dim DD35 As String
        Dim DD36 As String
        Dim DD37 As String
        Dim DD38 As String
        Dim DD39 As String
        Dim DD40 As String
        Dim DD41 As String
        Dim DD42 As String
        Dim DD43 As String
        Dim DD44 As String
        Dim DD45 As String
        Dim DD46 As String
        Dim DD47 As String
        Dim DD48 As String
        Dim DD49 As String
        Dim DD50 As String
        Dim DD51 As String
        Dim DD52 As String
        Dim DD53 As String
        Dim DD54 As String
        Dim DD55 As String
        Dim DD56 As String
        Dim DD57 As String
        Dim DD58 As String
        Dim section As String
    End Structure
    ''' <summary>
    ''' Holds one return record per element, with fields separated by "^". ReplaceBHifNillChallan
    ''' edits these in place.
    ''' </summary>
    Public completeinfo() As String
    ''' <summary>
    ''' Adds one record to the end of completeinfo. ReDim Preserve copies every existing element
    ''' into a new array on each call, so every append costs time in proportion to the records
    ''' already held.
    ''' </summary>
    Public Sub Insertintoarray(ByVal strtowrite As String)
        ' completeinfo must already be dimensioned, because UBound raises an error on an
        ' unallocated array.
        ReDim Preserve completeinfo(UBound(completeinfo) + 1)
        ' After the ReDim, UBound is the new last index. Example: an array indexed 0 to 2 becomes
        ' 0 to 3, and index 3 receives strtowrite.
        completeinfo(UBound(completeinfo)) = strtowrite
    End Sub
    ''' <summary>
    ''' Replaces one "^"-separated field in completeinfo(lineno). location is 1-based, and lineno is
    ''' a zero-based index into completeinfo.
    ''' </summary>
    Public Sub ReplaceBHifNillChallan(ByVal lineno As Double, ByVal location As Double, ByVal Value As Double)
        ' ss is typed Object, so the element assignment below is late-bound and the Double Value
        ' is stored in the String array as its text form. Example: 5 is stored as "5".
        Dim ss As Object
        Dim strwrite As String
        ' lineno and location arrive as Doubles and are converted to Integer indexes when used.
        ' lineno must be an existing index of completeinfo.
        ss = Split(completeinfo(lineno), "^")
        strwrite = ""
        ' location must lie between 1 and the number of split pieces. Otherwise the index is out
        ' of range, and with no handler in this Sub the error goes to the caller.
        ss(location - 1) = Value
        ' The last split piece is dropped, and each kept field is followed by AddDelimiter().
        ' Example: "A^B^C^" with location 2 and Value 5 keeps A, 5 and C; the empty piece after
        ' the trailing caret is not written back.
        For ai As Double = 0 To UBound(ss) - 1
            ' The separators in the rebuilt line come from AddDelimiter, not from the pieces
            ' produced by Split.
            strwrite = strwrite & ss(ai) & AddDelimiter()
        Next
        ' Only the record at lineno is rewritten; every other element of completeinfo is left as
        ' it was.
        completeinfo(lineno) = strwrite
    End Sub

    'For Geting Data from Table for First Time Data Entry in Table
    Public Function GetDataSet(ByVal sqlqry As String, ByVal DBName As String, ByVal sPath As String) As DataSet

        ' The DataSet is created before the Try, so a successful call returns it even when the
        ' query produced no rows.
        Dim ds As New DataSet
        Try
            If (Glb_TDSType = "MULTIUSER") Then

                ' An empty path is replaced before connecting, because ConnectionString reads the
                ' server and port from this folder.
                If sPath = "" Then
                    sPath = SearchOSDrivePath()
                End If
                ' The log entry is written before connecting, so a failure to open still leaves
                ' the path and database name in the log.
                CreateLog("Step 1 B", "Path : " & sPath & ", TANNo -" & Global_TANNo & ", DBName -" & DBName, "mdlData")
                ' Besides building the string, ConnectionString re-reads Server and Portno from
                ' sPath and overwrites Glb_ConStr.
                connmysql = New MySql.Data.MySqlClient.MySqlConnection(ConnectionString(DBName, sPath))
                ' Open throws when the server cannot be reached or the database name is unknown.
                ' Control then passes to the Catch below.
                connmysql.Open()
                commmysql = New MySql.Data.MySqlClient.MySqlCommand

                commmysql.Connection = connmysql
                commmysql.CommandType = CommandType.Text
                ' The query runs as given, with no parameters, so every value must already be part
                ' of the text.
                commmysql.CommandText = sqlqry

                damysql = New MySql.Data.MySqlClient.MySqlDataAdapter(commmysql)
                ' Fill adds one table per result set returned. A DataAdapter leaves a connection
                ' in the state it found it, so this connection stays open after Fill and must be
                ' closed below.
                damysql.Fill(ds)
                If connmysql.State = ConnectionState.Open Then
                    ' This Close is required because the connection was opened before Fill, and
                    ' Fill does not close a connection it did not open.
                    connmysql.Close()
                End If
                ' Clearing the field makes later calls to CloseConnection skip this connection.
                connmysql = Nothing
            Else


                ' In single-user mode ConnectionString ignores sPath and opens DBName under the
                ' startup folder.
                connoledb = New OleDb.OleDbConnection(ConnectionString(DBName, sPath))
                connoledb.Open()

                commoledb = New OleDb.OleDbCommand
                commoledb.Connection = connoledb
                commoledb.CommandType = CommandType.Text
                commoledb.CommandText = sqlqry

                DAoledb = New OleDb.OleDbDataAdapter(commoledb)
                ' Fill follows the same rule here: the connection was open beforehand, so it
                ' remains open afterwards until closed below.
                DAoledb.Fill(ds)
                If connoledb.State = ConnectionState.Open Then
                    connoledb.Close()
                End If
                connoledb = Nothing
            End If
            ' On an exception the Catch logs and falls through, so the function returns Nothing.
            ' Callers must check for Nothing before using the result.
            Return ds
        Catch ex As Exception
            ' Releases whichever connection the current mode uses, so a failed Open or Fill does
            ' not leave it open.
            CloseConnection()
            ' Logs through the CreateLog overload that takes the exception itself.
            CreateLog(ex, "mdldata", "GetDataSet")
        End Try


    End Function

    'Function checks Table exists in PGxxComp.mdb database or Not
    Public Function CheckTableExist(ByVal sqlqry As String, ByVal DBName As String, ByVal Path As String) As Boolean
        ' Follows the same open, fill and close sequence as GetDataSet, but keeps only whether the
        ' query ran without an exception.
        Dim ds As New DataSet
        Try
            If (Glb_TDSType = "MULTIUSER") Then


                ' Path goes straight to ConnectionString. Unlike GetDataSet, an empty Path is not
                ' replaced by SearchOSDrivePath, so in multi-user mode ConnectionString falls back
                ' to the Settings folder under the startup folder.
                connmysql = New MySql.Data.MySqlClient.MySqlConnection(ConnectionString(DBName, Path))
                connmysql.Open()
                commmysql = New MySql.Data.MySqlClient.MySqlCommand

                commmysql.Connection = connmysql
                commmysql.CommandType = CommandType.Text
                commmysql.CommandText = sqlqry

                damysql = New MySql.Data.MySqlClient.MySqlDataAdapter(commmysql)
                damysql.Fill(ds)
                ' True only means the query ran without an exception. The returned rows are never
                ' examined, so the query passed in must be one that fails when the table is
                ' absent.
                CheckTableExist = True
                If connmysql.State = ConnectionState.Open Then
                    connmysql.Close()
                End If
                connmysql = Nothing
            Else


                connoledb = New OleDb.OleDbConnection(ConnectionString(DBName, Path))
                connoledb.Open()

                commoledb = New OleDb.OleDbCommand
                commoledb.Connection = connoledb
                commoledb.CommandType = CommandType.Text
                commoledb.CommandText = sqlqry

                DAoledb = New OleDb.OleDbDataAdapter(commoledb)
                DAoledb.Fill(ds)
                ' In single-user mode a query against a missing Jet table throws during Fill, so
                ' this line is reached only when the table can be read.
                CheckTableExist = True
                If connoledb.State = ConnectionState.Open Then
                    connoledb.Close()
                End If
                connoledb = Nothing
            End If

        Catch ex As Exception
            ' False is also returned when the connection itself fails. It therefore does not
            ' distinguish an absent table from an unreachable database.
            CheckTableExist = False
            CloseConnection()
            CreateLog(ex, "mdldata -Excel", "GetDataSet")
        End Try


    End Function

    ' Closes the module's connection of the current mode, when one is open, and lets it go; the
    ' Catch blocks call it so that a failed statement leaves no connection open.
    Private Sub CloseConnection()
        ' The mode is read again at this moment. If Glb_TDSType changed after the connection was
        ' opened, the other mode's field is the one closed here.
        If (Glb_TDSType = "MULTIUSER") Then
            If connmysql IsNot Nothing AndAlso connmysql.State = ConnectionState.Open Then
                connmysql.Close()
            End If
            ' The field is set to Nothing whether or not it was open, so the next data call starts
            ' from a fresh object.
            connmysql = Nothing
        Else
            If connoledb IsNot Nothing AndAlso connoledb.State = ConnectionState.Open Then
                connoledb.Close()
            End If
            connoledb = Nothing
        End If
    End Sub


    'This function is for create database when we run TDS for the first time.
    Public Function CreateDatabaseMysql(ByVal TdsFilePath As String) As Boolean

        ' Sets the module-level Server and Portno as a side effect, just as ConnectionString does.
        Server = GetServer(TdsFilePath)
        ' The name of the database to create is fixed here and is not taken from the arguments.
        Dim strquery As String = "Create database TDSRegularExcelMain"
        Dim strConnection As String = ""

        ' Server and Portno are both read from TdsFilePath, the folder passed by the caller.
        Portno = Getportno(TdsFilePath) '"3306"
        ' The connection goes to tdsmain, which must already exist on the server. The new database
        ' is created from that session.
        Dim strDatabase As String = "tdsmain"
        ' The login uses the root account and the fixed password, the same pair that
        ' ConnectionString uses.
        Dim strUsername As String = "root"
        Dim strPassword As String = "<mysql-password>"
        Dim cmdsql As New MySql.Data.MySqlClient.MySqlCommand
        Dim sqlAdp As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim resinsert As Boolean
        ' This local declaration hides the module field of the same name, so this function never
        ' alters the shared connmysql.
        Dim connmysql As MySql.Data.MySqlClient.MySqlConnection = Nothing


        Try
            ' The string has the same layout as the multi-user branch of ConnectionString,
            ' including the pool size limit of 100 connections for this string.
            strConnection = "Server= " & Server & ";" & _
                 "Port=" & Portno & _
                 ";Database=" & strDatabase & _
                 ";UID=" & strUsername & _
                  ";Password=" & strPassword & _
                   ";max pool size = 100;"

            connmysql = New MySql.Data.MySqlClient.MySqlConnection(strConnection)
            ' A newly created connection is always Closed, so Open always runs here.
            If connmysql.State = ConnectionState.Closed Then
                connmysql.Open()
            End If
            cmdsql.Connection = connmysql
            cmdsql.CommandType = CommandType.Text
            cmdsql.CommandText = strquery
            ' CREATE DATABASE fails when TDSRegularExcelMain already exists. The Catch then
            ' returns False, so False does not mean the database is absent.
            resinsert = cmdsql.ExecuteNonQuery
            If connmysql.State = ConnectionState.Open Then
                connmysql.Close()
            End If
            ' True is set only after the statement ran and the connection closed without an
            ' exception.
            CreateDatabaseMysql = True
            connmysql = Nothing
        Catch ex As Exception

            CreateDatabaseMysql = False
            ' The connection is checked for Nothing first because the failure may have come from
            ' the constructor, before any connection existed.
            If connmysql IsNot Nothing AndAlso connmysql.State = ConnectionState.Open Then
                connmysql.Close()
            End If
            connmysql = Nothing

            CreateLog(ex, "mdldata", "CreateDatabaseMysql")
        End Try

    End Function

    ''' <summary>
    ''' Always reads the Jet database, whatever the mode. It returns Nothing when the connection or
    ''' schema read fails.
    ''' </summary>
    Public Function GetTablesName(ByVal DbName As String, ByVal path As String) As DataSet
        ' ds is assigned only inside the Try, so an exception before the return value is set
        ' leaves the function result as Nothing.
        Dim ds As DataSet
        Try
            ' The connection string comes from ConnectionString, so the database file is resolved
            ' the same way as for the other single-user calls.
            connoledb = New OleDb.OleDbConnection(ConnectionString(DbName, path))
            connoledb.Open()

            commoledb = New OleDb.OleDbCommand
            commoledb.Connection = connoledb
            commoledb.CommandType = CommandType.Text

            DAoledb = New OleDb.OleDbDataAdapter(commoledb)

            ds = New DataSet
            ' The restriction array is catalog, schema, table name and table type. "TABLE" keeps
            ' user tables and leaves out views and system tables.
            ds.Tables.Add(connoledb.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"}))
            ' The single table added here holds one row per user table; callers read the names
            ' from its TABLE_NAME column.
            GetTablesName = ds
            If connoledb.State = ConnectionState.Open Then
                connoledb.Close()
            End If
            connoledb = Nothing


        Catch ex As Exception

        End Try


    End Function

    Public Function CheckTDSRegularExcelMainExist(ByVal TdsFilePath As String) As Boolean
        ' This local variable hides the module-level Server, while Portno below is the module
        ' field and is overwritten.
        Dim Server As String = ""
        Dim strConnection As String = ""
        Dim strDatabase As String = "TDSRegularExcelMain"
        Dim strUsername As String = "root"
        ' The password starts empty and receives the fixed value only in the multi-user branch,
        ' the only branch that connects.
        Dim strPassword As String = ""
        Dim cmdsql As New MySql.Data.MySqlClient.MySqlCommand

        Try

            ' Without TDSTYPE.ini in the folder the main database is reported missing, and the
            ' mode globals are left untouched.
            If File.Exists(TdsFilePath & "\TDSTYPE.ini") Then
                ' Glb_SQLType is cleared every time the ini file is found, before the mode is
                ' worked out.
                Glb_SQLType = ""

                ' The mode comes from MultiuserRegCheck first; the TYPE entry of the ini file is
                ' used only when that returns nothing. Glb_TDSType stays set for all later calls.
                Glb_TDSType = MultiuserRegCheck(TdsFilePath)

                If Len(Trim(Glb_TDSType)) <= 0 Then
                    Glb_TDSType = readfromfile("TYPE", TdsFilePath) 'to check mudule type of the tds (multiuser or singleuser)
                End If

                ' The mode just stored in Glb_TDSType decides which existence test runs.
                If Glb_TDSType = "MULTIUSER" Then

                    ' Server and port are read from the same folder in which TDSTYPE.ini was
                    ' found.
                    Server = GetServer(TdsFilePath)
                    Portno = Getportno(TdsFilePath)
                    strPassword = "<mysql-password>"
                    strConnection = "Server= " & Server & ";" & _
                         "Port=" & Portno & _
                         ";Database=" & strDatabase & _
                         ";UID=" & strUsername & _
                          ";Password=" & strPassword & _
                           ";max pool size = 100;"
                    ' A local connection is used here as well, so this test does not disturb the
                    ' module's connmysql.
                    Dim connmysql As New MySql.Data.MySqlClient.MySqlConnection(strConnection)
                    If connmysql.State = ConnectionState.Closed Then
                        ' Opening the connection is the existence test. The server rejects an
                        ' unknown database name, and the Catch then returns False.
                        connmysql.Open()
                        ' The transaction begun here is kept in the module field transmysql, while
                        ' the connection it belongs to is closed just below.
                        transmysql = connmysql.BeginTransaction
                    End If
                    If connmysql.State = ConnectionState.Open Then
                        connmysql.Close()
                    End If
                    ' Reached only when Open succeeded, which in this branch is the whole
                    ' existence test.
                    CheckTDSRegularExcelMainExist = True
                    connmysql = Nothing
                Else
                    ' In single-user mode, existence is just the .mdb file being present in
                    ' TdsFilePath.
                    If File.Exists(TdsFilePath & "\TDSRegularExcelMain.mdb") = True Then
                        CheckTDSRegularExcelMainExist = True
                    Else
                        CheckTDSRegularExcelMainExist = False
                    End If
                End If
            Else
                ' The result is set before Exit Function, so a folder without TDSTYPE.ini returns
                ' False and not the default.
                CheckTDSRegularExcelMainExist = False
                Exit Function
            End If

        Catch ex As Exception
            ' This handler also catches failures in MultiuserRegCheck, readfromfile, GetServer and
            ' Getportno, and all of them are reported as a missing database.
            CheckTDSRegularExcelMainExist = False
            CreateLog(ex, "mdldata", "CheckTDSRegularExcelMainExist")
        End Try

    End Function

    'This function uses for storing connection string into varible according to sigle user and multiuser.
    Public Function ConnectionString(ByVal DBName As String, ByVal TdsFilePath As String) As String
        ' constr stays empty only if neither branch assigns it, and one branch always does.
        Dim constr As String = ""
        Dim DbConstr As String = ""
        ' The mode is read on every call, so Glb_TDSType must already be set, for example by
        ' CheckTDSRegularExcelMainExist, before the first connection string is built.
        If (Glb_TDSType = "MULTIUSER") Then
            ' With no path given, the server and port are read from the Settings folder under the
            ' startup folder. This call also overwrites the module-level Server and Portno.
            If TdsFilePath = "" Then
                ' GetDataSet substitutes SearchOSDrivePath for an empty path before calling here,
                ' so this fallback applies to callers that pass an empty path directly, such as
                ' CheckTableExist and ExecuteNonQuery.
                TdsFilePath = Application.StartupPath & "\Settings"
            End If
            CreateLog("Step  A", "TdsFilePath : " & TdsFilePath, "ConnectionString")
            ' GetServer and Getportno both read from TdsFilePath, so a path that lacks their
            ' settings affects both host and port.
            Server = GetServer(TdsFilePath)

            CreateLog("Step 2 A", "TdsFilePath : " & TdsFilePath & ",Server -" & Server, "ConnectionString")

            Portno = Getportno(TdsFilePath) '"3306"

            Dim strUsername As String = "root"
            Dim strPassword As String = "<mysql-password>"
            ' Example: Server "localhost", Portno "3306" and DBName "abc" give "Server=
            ' localhost;Port=3306;Database=abc;UID=root;Password=", then the fixed password and
            ' ";max pool size = 100;". The space after "Server=" is part of the text.
            constr = "Server= " & Server & ";" & _
                 "Port=" & Portno & _
                 ";Database=" & DBName & _
                 ";UID=" & strUsername & _
                  ";Password=" & strPassword & _
                   ";max pool size = 100;"


            ' Glb_ConStr is set here and again after the If, both times to the same string.
            Glb_ConStr = constr
        Else
            ' The single-user database always lies in the startup folder. TdsFilePath plays no
            ' part in this branch.
            DbConstr = Application.StartupPath & "\" & DBName
            ' The Jet 4.0 OLE DB provider is available only to 32-bit processes, so this branch
            ' works only when the application runs as 32-bit.
            constr = "Provider=Microsoft.Jet.OLEDB.4.0;user id=admin;Jet OLEDB:Database Password=<db-password>;" & _
                        "Data Source=" & DbConstr
        End If
        ' Every call, in either mode, leaves this connection string in Glb_ConStr for later code
        ' to read.
        Glb_ConStr = constr

        Return constr
    End Function
    Public Function ConnectionString_Singleuser(ByVal TdsFilePath As String) As String
        Dim constr As String = ""
        Dim DbConstr As String = ""

        ' In multi-user mode this returns an empty string and also clears Glb_ConStr. TdsFilePath
        ' is the full path of the .mdb file, not a folder.
        If (Glb_TDSType <> "MULTIUSER") Then
            ' Unlike ConnectionString, the path is used exactly as given, with nothing joined to
            ' the startup folder.
            DbConstr = TdsFilePath

            constr = "Provider=Microsoft.Jet.OLEDB.4.0;user id=admin;Jet OLEDB:Database Password=<db-password>;" & _
                        "Data Source=" & DbConstr
        End If

        ' Assigned even when constr is empty, which replaces any earlier value of Glb_ConStr.
        Glb_ConStr = constr

        Return constr
    End Function
    ''' <summary>
    ''' The parameter has no declared type and the result is Object: a number in multi-user mode and
    ''' a #-delimited string in single-user mode. Callers place the result straight into SQL text.
    ''' </summary>
    Public Function StrDateFormtQuery(ByVal ob) As Object
        Try
            ' A null date becomes a fixed 1 April 1900 value: a number for MySQL and a #-delimited
            ' literal for Jet.
            If IsDBNull(ob) Then
                If (Glb_TDSType = "MULTIUSER") Then
                    ' The null placeholder is returned as a number, not as text, so it goes into
                    ' MySQL SQL without quotes.
                    Return 19000401
                Else
                    Return "#01/APR/1900#"
                End If
            Else
                ' CDate converts strings using the current culture, so the same text can give
                ' different dates on machines with different settings. Unparseable input throws
                ' and the function returns Nothing.
                Dim objDate As Date = CDate(ob)
                Dim strDate As String
                If (Glb_TDSType = "MULTIUSER") Then
                    ' The multi-user form is whatever GetDateNumber returns for this date.
                    Return GetDateNumber(objDate)
                Else

                    ' The Jet literal uses the current culture's month names and date separator.
                    ' Example: 5 April 2024 gives "#05/Apr/2024#" under an English culture.
                    strDate = objDate.ToString("dd/MMM/yyyy")
                    Return "#" & strDate & "#"
                End If
            End If
        Catch ex As Exception

        End Try
        ' Reached only when CDate or formatting throws, and then the result is Nothing.
        Return StrDateFormtQuery
    End Function
    'For multi user
    Public Function openConnection(ByVal Server As String, ByVal DBName As String, ByVal Path As String) As Boolean
        ' Both branches probe by opening, beginning a transaction and closing. Any failure on the
        ' way returns False and shows a message box.
        Try
            If (Glb_TDSType = "MULTIUSER") Then
                ' The connection is opened and closed only to prove the settings work. Glb_ConStr
                ' keeps the string for later calls.
                connmysql = New MySql.Data.MySqlClient.MySqlConnection(ConnectionString(DBName, Path))
                connmysql.Open()
                transmysql = connmysql.BeginTransaction
                openConnection = True
                ' ConnectionString runs a second time here, so in multi-user mode Server and
                ' Portno are re-read from Path and logged again.
                Glb_ConStr = ConnectionString(DBName, Path)
                If connmysql.State = ConnectionState.Open Then
                    connmysql.Close()
                End If
                connmysql = Nothing
            Else
                ' The single-user probe opens the Jet database under the startup folder; Path does
                ' not change which file is opened.
                connoledb = New OleDb.OleDbConnection(ConnectionString(DBName, Path))
                connoledb.Open()
                transoledb = connoledb.BeginTransaction
                openConnection = True
                Glb_ConStr = ConnectionString(DBName, Path)
                If connoledb.State = ConnectionState.Open Then
                    connoledb.Close()
                End If
                connoledb = Nothing
            End If
        Catch ex As Exception
            openConnection = False
            ' The existence check uses the COM Scripting runtime and runs in both modes.
            Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject
            Dim csvFile As String
            ' The ini file is looked for directly in Path, the same folder from which the
            ' connection settings were read.
            csvFile = Path & "\MySqlPort.ini"

            ' The message tells apart a missing MySqlPort.ini in Path from any other connection
            ' failure.
            If Not fso.FileExists(csvFile) Then
                MsgBox("MySqlPort.ini not found, openConnection = Fail")
            Else
                MsgBox("openConnection = Fail")
            End If
            ' The log is written after the message box closes, so the entry appears only once the
            ' user has dismissed it.
            CreateLog(ex, "mdlregistrationcheck", "openConnection Fail")
        End Try

    End Function

    'For singleuser
    Public Function openConnectionSingleuser(ByVal DBName As String) As Boolean
        Try
            ' The function returns False unless the probe below completes.
            openConnectionSingleuser = False
            ' Does nothing in multi-user mode and returns False there. DBName is passed as the
            ' full path of the .mdb file.
            If (Glb_TDSType <> "MULTIUSER") Then

                ' ConnectionString_Singleuser treats DBName as the full path of the .mdb file.
                connoledb = New OleDb.OleDbConnection(ConnectionString_Singleuser(DBName))

                connoledb.Open()
                transoledb = connoledb.BeginTransaction
                openConnectionSingleuser = True
                ' The string is rebuilt and stored in Glb_ConStr for later single-user calls.
                Glb_ConStr = ConnectionString_Singleuser(DBName)
                If connoledb.State = ConnectionState.Open Then
                    connoledb.Close()
                End If
                connoledb = Nothing
            End If
        Catch ex As Exception
            openConnectionSingleuser = False
            ' A message box is shown for every failure; no other result tells a caller why it
            ' failed.
            MsgBox(" openConnectionSingleuser = Fail")
            CreateLog(ex, "mdlregistrationcheck", "openConnectionSingleuser Fail")
        End Try
    End Function
    ''' <summary>
    ''' values may be empty. The ParamArray then arrives as a zero-length array and both parameter
    ''' loops are skipped.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal sqlqry As String, ByVal dbname As String, ByVal path As String, ParamArray values() As Object) As Boolean

        Dim res As Boolean
        Try
            If (Glb_TDSType = "MULTIUSER") Then
                ' An empty path is not replaced here, so in multi-user mode ConnectionString reads
                ' the settings from the Settings folder under the startup folder.
                connmysql = New MySql.Data.MySqlClient.MySqlConnection(ConnectionString(dbname, path))

                connmysql.Open()

                commmysql = New MySql.Data.MySqlClient.MySqlCommand

                commmysql.Connection = connmysql
                commmysql.CommandType = CommandType.Text
                ' sqlqry must refer to the values through the @p0, @p1 markers in the order they
                ' were passed.
                commmysql.CommandText = sqlqry
                ' The values stand in the statement as @p0, @p1, ... in order.
                For i As Integer = 0 To values.Length - 1
                    commmysql.Parameters.AddWithValue("@p" & i, values(i))
                Next
                ' ExecuteNonQuery returns a row count, and storing it in a Boolean makes any
                ' non-zero count True. A statement that runs but changes no rows gives False, so
                ' False here does not by itself mean the statement failed.
                res = commmysql.ExecuteNonQuery
                If connmysql.State = ConnectionState.Open Then
                    connmysql.Close()
                End If
                connmysql = Nothing
            Else

                ' In single-user mode the database file comes from dbname under the startup
                ' folder; path does not affect it.
                connoledb = New OleDb.OleDbConnection(ConnectionString(dbname, path))

                connoledb.Open()

                commoledb = New OleDb.OleDbCommand
                commoledb.Connection = connoledb
                commoledb.CommandType = CommandType.Text
                commoledb.CommandText = sqlqry
                For i As Integer = 0 To values.Length - 1
                    ' OleDb binds parameters by position and ignores their names, so the markers
                    ' in sqlqry must appear in the same order as values. The @p names matter only
                    ' in the MySQL branch.
                    commoledb.Parameters.AddWithValue("@p" & i, values(i))
                Next

                ' The row count is turned into a Boolean here as well, so zero affected rows gives
                ' False.
                res = commoledb.ExecuteNonQuery
                If connoledb.State = ConnectionState.Open Then
                    connoledb.Close()
                End If
                connoledb = Nothing
            End If
            ' Returned only when no exception occurred. The row-count meaning described above
            ' applies to this value.
            Return res
        Catch ex As Exception
            ' Closes whichever connection the current mode uses before logging, so a failed
            ' statement leaves no connection open.
            CloseConnection()
            ' On an exception the function returns False, the same value as a statement that
            ' touched no rows.
            CreateLog(ex, "mdldata", "GetDataSet")
        End Try

    End Function

    Public Function ExecuteNonQueryMysql(ByVal SqlStr As String, ByVal DatabaseName As String) As Boolean
    End Function
    Public Function ExecuteNonQueryAccess(ByVal SqlStr As String, ByVal FYear As Integer, ByVal DatabaseName As String) As Boolean
        ' BlnRes starts True and becomes False only in the Catch, so the result says only whether
        ' an exception occurred.
        Dim BlnRes As Boolean = True
        Dim ConStr As String = ""

        Dim CmdSqlInsert As New OleDb.OleDbCommand
        Dim Cn As New OleDb.OleDbConnection(ConStr)
        Try
            Dim strdatabase As String = FYear.ToString() & DatabaseName.ToLower().Replace("comp", "").Replace(".mdb", "")

            If Cn.State = ConnectionState.Closed Then
                Cn.Open()
            End If
            CmdSqlInsert.Connection = Cn
            CmdSqlInsert.CommandText = SqlStr 'InsertSql
            ' The count of affected rows is discarded, so a statement that changes nothing still
            ' returns True.
            CmdSqlInsert.ExecuteNonQuery()
            If Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If
            CmdSqlInsert = Nothing
        Catch ex As Exception
            ' The connection is closed here because the failure may have occurred after Open.
            If Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If
            BlnRes = False
        End Try
        Return BlnRes
    End Function
    ''' <summary>
    ''' Returns one of the strings "True", "False" or "NOTAPPLICABLE", and callers compare against
    ''' that text. Any exception makes it return Nothing.
    ''' </summary>
    Public Function CheckSectionRemittnce(ByVal Sectioncode As Integer, ByVal NatureRemittance As String) As String
        ' If coalesces a Nothing from getRemittanceCode to an empty string, so the Trim calls
        ' below never act on Nothing.
        Dim Remittance As String = If(getRemittanceCode(NatureRemittance), "")
        Dim returnValue As String = "NoSection"
        Try

            ' The string literals are converted to Integer when the array is built, so the list is
            ' compared numerically with Sectioncode. 1047 is absent and falls to NOTAPPLICABLE.
            Dim SectionAllowed() As Integer = {"1040", "1041", "1042", "1043", "1044", "1045", "1046", "1048", "1049", "1050", "1051", "1052", "1053", "1054", "1055", "1056", "1057"}
            ' An empty code gives "False" before the section is looked at, even for sections that
            ' would otherwise be NOTAPPLICABLE.
            If Remittance.Trim = "" Then
                returnValue = "False"
                Return returnValue
            End If
            ' Contains is the LINQ extension on the Integer array, so the test compares numbers.
            ' Example: 1047 is absent and goes to the Else.
            If SectionAllowed.Contains(Sectioncode) Then
                returnValue = "False"
                ' Example: section 1052 passes only with code 71, so a nature mapping to 27 gives
                ' "False" there. Section 1057 accepts the widest set of codes.
                Select Case Sectioncode
                    ' The code is compared as trimmed text. Example: "027" does not equal "27", so
                    ' it gives "False" for sections 1040 to 1045.
                    Case 1040, 1041, 1042, 1043, 1044, 1045
                        If Remittance.Trim = "27" Then
                            returnValue = "True"
                        End If

                    ' Section 1046 accepts only codes 16 and 73; even 27 gives "False" here.
                    Case 1046
                        Select Case Remittance.Trim
                            Case "16", "73"
                                returnValue = "True"
                        End Select

                    ' These five sections share the widest list apart from 1057. Example: a code
                    ' of 66 passes for 1050 but fails for 1051.
                    Case 1048, 1049, 1050, 1055, 1056

                        Select Case Remittance.Trim
                            Case "27", "16", "73", "66", "67", "68", "69", "70"
                                returnValue = "True"
                        End Select
                    ' Sections 1051 and 1053 accept exactly three codes: 27, 16 and 73.
                    Case 1051, 1053
                        Select Case Remittance.Trim
                            Case "27", "16", "73"
                                returnValue = "True"
                        End Select
                    Case 1052
                        Select Case Remittance.Trim
                            Case "71"
                                returnValue = "True"
                        End Select
                    ' Section 1054 accepts only code 72, just as 1052 accepts only 71.
                    Case 1054
                        Select Case Remittance.Trim
                            Case "72"
                                returnValue = "True"
                        End Select
                    Case 1057 '113 IT, 15 month, 1 Dec 2023
                        ' Example: code 99 passes only for section 1057, because no other case
                        ' lists it.
                        Select Case Remittance.Trim
                            Case "27", "73", "16", "28", "66", "67", "68", "69", "70", "21", "74", "49", "75", "99"
                                returnValue = "True"
                        End Select
                End Select
            Else
                returnValue = "NOTAPPLICABLE"
            End If

            ' Reached on every path that raises no exception, returning "True", "False" or
            ' "NOTAPPLICABLE".
            Return returnValue
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Maps a nature-of-remittance text to its code. Years from 2026 use the new list and return an
    ''' empty string when nothing matches. Earlier years use the old list, and there no match leaves
    ''' the result as Nothing rather than an empty string.
    ''' </summary>
    Public Function getRemittanceCode(ByVal Nature As String) As String
        ' With On Error Resume Next, a Nothing Nature makes Nature.Trim fail and execution
        ' continues with Nature still Nothing. Trim(Nothing) then gives "", so newer years return
        ' "" and older years fall through to Nothing.
        On Error Resume Next
        'This function gives remittance code relative to name of Data Entry Section 27

        If Val(AccYear) >= 2026 Then
            ' Input is trimmed, upper-cased and a doubled slash collapsed before comparing. The
            ' match is otherwise literal, so the text must carry the wording exactly as written
            ' below, including repeated words and double spaces.
            Nature = Nature.Trim.ToUpper.Replace("//", "/")
            ' The first matching branch wins, and the later branches are not evaluated.
            If Trim(Nature) = UCase("Other income") Then
                getRemittanceCode = "99"
            ElseIf Trim(Nature) = UCase("Fees for Technical Services/ Fees for included services where the agreement is made after the 29th February, 1964 but before the 1st April, 1976") Then
                getRemittanceCode = "74"
            ElseIf Trim(Nature) = UCase("Royalty where the agreement is made after the 31st March, 1961 but before the 1st April, 1976") Then
                getRemittanceCode = "75"
            ElseIf Trim(Nature) = UCase("Royalty where the agreement is made after the 31st March, 1976") Then
                getRemittanceCode = "49"
            ElseIf Trim(Nature) = UCase("Long Term Capital Gains arising from transfer Transfer of Units reffered to in Section 208") Then
                getRemittanceCode = "71"
            ElseIf Trim(Nature) = UCase("Long-term capital gains arising from the transfer of bonds or Global Depository Receipts referred to in section 209") Then
                getRemittanceCode = "72"
            ElseIf Trim(Nature) = UCase("Long term capital gains referred to in section 197(1)") Then
                getRemittanceCode = "67"
            ElseIf Trim(Nature) = UCase("Long term capital gains referred to in section 198 exceeding one lakh twenty-five thousand rupees,") Then
                getRemittanceCode = "69"
            ElseIf Trim(Nature) = UCase("Short term capital gains referred to in section 196") Then
                getRemittanceCode = "70"
            ElseIf Trim(Nature) = UCase("Fees for Technical Services/ Fees for included services where the agreement is made after the 31st March, 1976") Then
                getRemittanceCode = "21"
            ElseIf Trim(Nature) = UCase("LTCG  other than those specifically listed under Schedule II, Sl. No. 14 and Sl. No. 17 [related to section 10(36) of IT ACT-1961]") Then
                getRemittanceCode = "68"
            ElseIf Trim(Nature) = UCase("Long term capital gains referred to in section 214 [Table: Sl. No. 2]") Then
                getRemittanceCode = "66"
            ElseIf Trim(Nature) = UCase("Dividend income referred to in the section 207(1) [Table: Sl. No.2]") Then
                getRemittanceCode = "16"
            ElseIf Trim(Nature) = UCase("Interest income") Then
                getRemittanceCode = "27"
            ElseIf Trim(Nature) = UCase("Dividend income referred to in the in the section 207(1) [Table: Sl. No.1]") Then
                getRemittanceCode = "73"
            ElseIf Trim(Nature) = UCase("Dividend income referred to in the section 207(1) [Table: Sl. No.2]") Then
                getRemittanceCode = "16"
            ElseIf Trim(Nature) = UCase("Investment income") Then
                getRemittanceCode = "28"
            ElseIf Trim(Nature) = UCase("Short term capital gains referred to in section 196") Then
                getRemittanceCode = "70"
            ElseIf Trim(Nature) = UCase("Other income") Then
                getRemittanceCode = "99"
            ElseIf Trim(Nature) = UCase("Not Applicable") Or Trim(Nature) = "" Then
                ' "Not Applicable" and blank input both give an empty code, which
                ' CheckSectionRemittnce treats as "False".
                getRemittanceCode = ""
            Else
                ' Any text not listed above returns an empty string in the newer years.
                getRemittanceCode = ""
            End If
        Else
            ' The old list compares case-insensitively after trimming. No Else follows, so an
            ' unmatched nature leaves the result as Nothing.
            If UCase(Trim(Nature)) = UCase("ADVERTISEMENT FEE") Then
                getRemittanceCode = "1"
            ElseIf UCase(Trim(Nature)) = UCase("AMC CHARGES") Then
                getRemittanceCode = "2"
            ElseIf UCase(Trim(Nature)) = UCase("ARCHITECTURAL SERVICES") Then
                getRemittanceCode = "3"
            ElseIf UCase(Trim(Nature)) = UCase("BANDWIDTH CHARGES") Then
                getRemittanceCode = "4"
            ElseIf UCase(Trim(Nature)) = UCase("BROKEREAGE CHARGES") Then
                getRemittanceCode = "5"
            ElseIf UCase(Trim(Nature)) = UCase("BUSINESS INCOME OTHER THAN THAT COVERED BY CATEGORIES ABOVE") Then
                getRemittanceCode = "6"
            ElseIf UCase(Trim(Nature)) = UCase("CARGO HANDLING SERVICES INSPECTION & LOGISTICS SERVICES") Then
                getRemittanceCode = "7"
            ElseIf UCase(Trim(Nature)) = UCase("CELLULAR ROAMING CHARGES") Then
                getRemittanceCode = "8"
            ElseIf UCase(Trim(Nature)) = UCase("CHARTER HIRE CHARGES (SHIPPING)") Then
                getRemittanceCode = "9"
            ElseIf UCase(Trim(Nature)) = UCase("CLEARING & FORWARDING CHARGES") Then
                getRemittanceCode = "10"
            ElseIf UCase(Trim(Nature)) = UCase("COMMISSION") Then
                getRemittanceCode = "11"
            ElseIf UCase(Trim(Nature)) = UCase("COMMUNICATION CHARGES") Then
                getRemittanceCode = "12"
            ElseIf UCase(Trim(Nature)) = UCase("CONSULTING SERVICES") Then
                getRemittanceCode = "13"
            ElseIf UCase(Trim(Nature)) = UCase("DESIGNING FEE") Then
                getRemittanceCode = "14"
            ElseIf UCase(Trim(Nature)) = UCase("DIRECTORS FEES") Then
                getRemittanceCode = "15"
            ElseIf UCase(Trim(Nature)) = UCase("DIVIDEND") Then
                getRemittanceCode = "16"
            ElseIf UCase(Trim(Nature)) = UCase("DRILLING") Then
                getRemittanceCode = "17"
            ElseIf UCase(Trim(Nature)) = UCase("ENGINEERING SERVICES") Then
                getRemittanceCode = "18"
            ElseIf UCase(Trim(Nature)) = UCase("EQUIPMENT RENTAL CHARGES") Then
                getRemittanceCode = "19"
            ElseIf UCase(Trim(Nature)) = UCase("FABRICATION SERVICES") Then
                getRemittanceCode = "20"
            ElseIf UCase(Trim(Nature)) = UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES") Or UCase(Trim(Nature)) = UCase("FEES FOR TECHNICAL SERVICES/FEES FOR INCLUDED SERVICES") Then
                getRemittanceCode = "21"
            ElseIf UCase(Trim(Nature)) = UCase("FREIGHT CHARGES") Then
                getRemittanceCode = "22"
            ElseIf UCase(Trim(Nature)) = UCase("INCOME FROM IMMOVEABLE PROPERTY") Then
                getRemittanceCode = "23"
            ElseIf UCase(Trim(Nature)) = UCase("INCOME FROM SHIPPING, INLAND WATERWAYS OR AIR TRANSPORT") Then
                getRemittanceCode = "24"
            ElseIf UCase(Trim(Nature)) = UCase("INSTALLATION & COMMISSIONING SERVICES") Then
                getRemittanceCode = "25"
            ElseIf UCase(Trim(Nature)) = UCase("INSURANCE COMMISSIONS") Then
                getRemittanceCode = "26"
            ElseIf UCase(Trim(Nature)) = UCase("INTEREST PAYMENT") Then
                getRemittanceCode = "27"
            ElseIf UCase(Trim(Nature)) = UCase("INVESTMENT INCOME") Then
                getRemittanceCode = "28"
            ElseIf UCase(Trim(Nature)) = UCase("LEASE PAYMENT") Then
                getRemittanceCode = "29"
            ElseIf UCase(Trim(Nature)) = UCase("LICENSING FEE") Then
                getRemittanceCode = "30"
            ElseIf UCase(Trim(Nature)) = "LONG TERM CAPITAL GAINS (Others)".ToUpper Then
                getRemittanceCode = "31"
            ElseIf UCase(Trim(Nature)) = UCase("LONG TERM CAPITAL GAINS") Then
                getRemittanceCode = "31"
            ElseIf UCase(Trim(Nature)) = UCase("MEMBERSHIP FEE") Then
                getRemittanceCode = "32"
            ElseIf UCase(Trim(Nature)) = UCase("MOBILESTATION CHARGES") Then
                getRemittanceCode = "33"
            ElseIf UCase(Trim(Nature)) = UCase("PAYMENTS FOR SOFTWARE BUNDLED WITH HARDWARE") Then
                getRemittanceCode = "34"
            ElseIf UCase(Trim(Nature)) = UCase("PAYMENTS TO PROFESSORS, TEACHERS OR RESEARCH SCHOLARS") Then
                getRemittanceCode = "36"
            ElseIf UCase(Trim(Nature)) = UCase("PAYMENTS TO SPORTS PERSON & ARTISTS") Then
                getRemittanceCode = "37"
            ElseIf UCase(Trim(Nature)) = UCase("PAYMENTS TO STUDENTS OR BUSINESS APPRENTICE") Then
                getRemittanceCode = "38"
            ElseIf UCase(Trim(Nature)) = UCase("PENSIONS(OTHER THAN THOSE RELATED TO PAST EMPLOYMENT)") Then
                getRemittanceCode = "39"
            ElseIf UCase(Trim(Nature)) = UCase("PROCESSING CHARGES") Then
                getRemittanceCode = "40"
            ElseIf UCase(Trim(Nature)) = UCase("PROFESSIONAL SERVICES") Then
                getRemittanceCode = "41"
            ElseIf UCase(Trim(Nature)) = UCase("PURCHASE OF SOFTWARE") Then
                getRemittanceCode = "42"
            ElseIf UCase(Trim(Nature)) = UCase("R&D CHARGES") Then
                getRemittanceCode = "43"
            ElseIf UCase(Trim(Nature)) = UCase("REGISTRATION CHARGES") Then
                getRemittanceCode = "44"
            ElseIf UCase(Trim(Nature)) = UCase("REIMBURSEMENT OF EXPENSES") Then
                getRemittanceCode = "45"
            ElseIf UCase(Trim(Nature)) = UCase("REPATRIATION OF SURPLUS FUNDS") Then
                getRemittanceCode = "46"
            ElseIf UCase(Trim(Nature)) = UCase("RETAINERSHIP FEES") Then
                getRemittanceCode = "47"
            ElseIf UCase(Trim(Nature)) = UCase("RETENTION FEES") Then
                getRemittanceCode = "48"
            ElseIf UCase(Trim(Nature)) = UCase("ROYALTY") Then
                getRemittanceCode = "49"
            ElseIf UCase(Trim(Nature)) = UCase("SALES AND MARKETING SERVICES") Then
                getRemittanceCode = "50"
            ElseIf UCase(Trim(Nature)) = UCase("SEISMIC DATA PROCESSING") Then
                getRemittanceCode = "51"
            ElseIf UCase(Trim(Nature)) = UCase("SHORT TERM CAPITAL GAINS") Then
                getRemittanceCode = "52"
            ElseIf UCase(Trim(Nature)) = UCase("SOFTWARE LICENCES") Then
                getRemittanceCode = "53"
            ElseIf UCase(Trim(Nature)) = UCase("SPONSORSHIP FEES") Then
                getRemittanceCode = "54"
            ElseIf UCase(Trim(Nature)) = UCase("SUBSCRIPTION FEES") Then
                getRemittanceCode = "55"
            ElseIf UCase(Trim(Nature)) = UCase("SUPERVISION CHARGES") Then
                getRemittanceCode = "56"
            ElseIf UCase(Trim(Nature)) = UCase("SURVEY FEES") Then
                getRemittanceCode = "57"
            ElseIf UCase(Trim(Nature)) = UCase("TELECASTING SERVICES") Then
                getRemittanceCode = "58"
            ElseIf UCase(Trim(Nature)) = UCase("TENDER FEES") Then
                getRemittanceCode = "59"
            ElseIf UCase(Trim(Nature)) = UCase("TESTING CHARGES") Then
                getRemittanceCode = "60"
            ElseIf UCase(Trim(Nature)) = UCase("TRAINING") Then
                getRemittanceCode = "61"
            ElseIf UCase(Trim(Nature)) = UCase("WARRANTY SERVICES") Then
                getRemittanceCode = "62"
            ElseIf UCase(Trim(Nature)) = UCase("WINNING FROM HORSE RACES.") Then
                getRemittanceCode = "63"
            ElseIf UCase(Trim(Nature)) = UCase("WINNING FROM LOTTERIES, CROSSWORD PUZZLES, CARD GAMES AND OTHER GAMES OF ANY SORT.") Then
                getRemittanceCode = "64"
            ElseIf UCase(Trim(Nature)) = UCase("CONSULAR RECEIPTS") Then
                getRemittanceCode = "65"
            ElseIf UCase(Trim(Nature)) = "SHORT TERM CAPITAL GAINS".ToUpper Then
                getRemittanceCode = "52"
            ElseIf UCase(Trim(Nature)) = "Long Term Capital Gain u/s 115E in case of Non Resident Indian Citizen".ToUpper Then
                getRemittanceCode = "66"
            ElseIf UCase(Trim(Nature)) = "Long Term Capital Gain u/s 112(1)(c)(iii)".ToUpper Then
                getRemittanceCode = "67"
            ElseIf UCase(Trim(Nature)) = "Long Term Capital Gain u/s 112".ToUpper Then
                getRemittanceCode = "68"
            ElseIf UCase(Trim(Nature)) = "Long Term Capital Gain u/s 112A".ToUpper Then
                getRemittanceCode = "69"
            ElseIf UCase(Trim(Nature)) = "SHORT TERM CAPITAL GAINS U/S 111A".ToUpper Then
                getRemittanceCode = "70"
            ElseIf UCase(Trim(Nature)) = "Long-Term Capital Gains arising from Transfer of units referred to in section 115AB".ToUpper Then
                getRemittanceCode = "71"
            ElseIf UCase(Trim(Nature)) = "Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC".ToUpper Then
                getRemittanceCode = "72"
            ElseIf UCase(Trim(Nature)) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                getRemittanceCode = "99"
            End If
        End If
    End Function
    ''' <summary>
    ''' Exact match after trimming and upper-casing; an unknown name returns Nothing. Codes are
    ''' strings, so keep them as text where the zero in "01" to "09" matters.
    ''' </summary>
    Public Function getCountryCode(ByVal Country As String) As String
        ' No error handler: Trim(Nothing) gives "", which matches nothing, so Nothing input
        ' returns Nothing. The match is on whole text, so a partial name or an abbreviation fails.
        If UCase(Trim(Country)) = UCase("AFGHANISTAN") Then
            getCountryCode = "01"
        ElseIf UCase(Trim(Country)) = UCase("AKROTIRI") Then
            getCountryCode = "02"
        ElseIf UCase(Trim(Country)) = UCase("ALBANIA") Then
            getCountryCode = "03"
        ElseIf UCase(Trim(Country)) = UCase("ALGERIA") Then
            getCountryCode = "04"
        ElseIf UCase(Trim(Country)) = UCase("AMERICAN SAMOA") Then
            getCountryCode = "05"
        ElseIf UCase(Trim(Country)) = UCase("ANDORRA") Then
            getCountryCode = "06"
        ElseIf UCase(Trim(Country)) = UCase("ANGOLA") Then
            getCountryCode = "07"
        ElseIf UCase(Trim(Country)) = UCase("ANGUILLA") Then
            getCountryCode = "08"
        ElseIf UCase(Trim(Country)) = UCase("ANTARCTICA") Then
            getCountryCode = "09"
        ElseIf UCase(Trim(Country)) = UCase("ANTIGUA AND BARBUDA") Then
            getCountryCode = "10"
        ElseIf UCase(Trim(Country)) = UCase("ARGENTINA") Then
            getCountryCode = "11"
        ElseIf UCase(Trim(Country)) = UCase("ARMENIA") Then
            getCountryCode = "12"
        ElseIf UCase(Trim(Country)) = UCase("ARUBA") Then
            getCountryCode = "13"
        ElseIf UCase(Trim(Country)) = UCase("ASHMORE AND CARTIER ISLANDS") Then
            getCountryCode = "14"
        ElseIf UCase(Trim(Country)) = UCase("AUSTRALIA") Then
            getCountryCode = "15"
        ElseIf UCase(Trim(Country)) = UCase("AUSTRIA") Then
            getCountryCode = "16"
        ElseIf UCase(Trim(Country)) = UCase("AZERBAIJAN") Then
            getCountryCode = "17"
        ElseIf UCase(Trim(Country)) = UCase("BAHRAIN") Then
            getCountryCode = "18"
        ElseIf UCase(Trim(Country)) = UCase("BAILIWICK OF GUERNSEY") Then
            getCountryCode = "19"
        ElseIf UCase(Trim(Country)) = UCase("BAILIWICK OF JERSEY") Then
            getCountryCode = "20"
        ElseIf UCase(Trim(Country)) = UCase("BAKER ISLAND") Then
            getCountryCode = "21"
        ElseIf UCase(Trim(Country)) = UCase("BANGLADESH") Then
            getCountryCode = "22"
        ElseIf UCase(Trim(Country)) = UCase("BARBADOS") Then
            getCountryCode = "23"
        ElseIf UCase(Trim(Country)) = UCase("BELARUS") Then
            getCountryCode = "24"
        ElseIf UCase(Trim(Country)) = UCase("BELGIUM") Then
            getCountryCode = "25"
        ElseIf UCase(Trim(Country)) = UCase("BELIZE") Then
            getCountryCode = "26"
        ElseIf UCase(Trim(Country)) = UCase("BENIN PORTO") Then
            getCountryCode = "27"
        ElseIf UCase(Trim(Country)) = UCase("BERMUDA") Then
            getCountryCode = "28"
        ElseIf UCase(Trim(Country)) = UCase("BHUTAN") Then
            getCountryCode = "29"
        ElseIf UCase(Trim(Country)) = UCase("BOLIVIA") Then
            getCountryCode = "30"
        ElseIf UCase(Trim(Country)) = UCase("BOSNIAAND HERZEGOVINA") Then
            getCountryCode = "31"
        ElseIf UCase(Trim(Country)) = UCase("BOTSWANA") Then
            getCountryCode = "32"
        ElseIf UCase(Trim(Country)) = UCase("BOUVET ISLAND") Then
            getCountryCode = "33"
        ElseIf UCase(Trim(Country)) = UCase("BRAZIL") Then
            getCountryCode = "34"
        ElseIf UCase(Trim(Country)) = UCase("BRITISH INDIAN OCEAN TERRITORY") Then
            getCountryCode = "35"
        ElseIf UCase(Trim(Country)) = UCase("BRUNEI") Then
            getCountryCode = "36"
        ElseIf UCase(Trim(Country)) = UCase("BULGARIA") Then
            getCountryCode = "37"
        ElseIf UCase(Trim(Country)) = UCase("BURKINA FASO") Then
            getCountryCode = "38"
        ElseIf UCase(Trim(Country)) = UCase("BURUNDI") Then
            getCountryCode = "39"
        ElseIf UCase(Trim(Country)) = UCase("CAMBODIA") Then
            getCountryCode = "40"
        ElseIf UCase(Trim(Country)) = UCase("CAMEROON") Then
            getCountryCode = "41"
        ElseIf UCase(Trim(Country)) = UCase("CANADA") Then
            getCountryCode = "42"
        ElseIf UCase(Trim(Country)) = UCase("CAPE VERDE") Then
            getCountryCode = "43"
        ElseIf UCase(Trim(Country)) = UCase("CAYMAN ISLANDS") Then
            getCountryCode = "44"
        ElseIf UCase(Trim(Country)) = UCase("CENTRAL AFRICAN REPUBLIC") Then
            getCountryCode = "45"
        ElseIf UCase(Trim(Country)) = UCase("CHAD") Then
            getCountryCode = "46"
        ElseIf UCase(Trim(Country)) = UCase("CHILE") Then
            getCountryCode = "47"
        ElseIf UCase(Trim(Country)) = UCase("CHINA") Then
            getCountryCode = "48"
        ElseIf UCase(Trim(Country)) = UCase("CHRISTMAS ISLAND") Then
            getCountryCode = "49"
        ElseIf UCase(Trim(Country)) = UCase("CLIPPERTON ISLAND") Then
            getCountryCode = "50"
        ElseIf UCase(Trim(Country)) = UCase("COCOS (KEELING) ISLANDS") Then
            getCountryCode = "51"
        ElseIf UCase(Trim(Country)) = UCase("COLOMBIA") Then
            getCountryCode = "52"
        ElseIf UCase(Trim(Country)) = UCase("COMMONWEALTH OF PUERTO RICO") Then
            getCountryCode = "53"
        ElseIf UCase(Trim(Country)) = UCase("COMMONWEALTH OF THE NORTHERN MARIANA ISLANDS") Then
            getCountryCode = "54"
        ElseIf UCase(Trim(Country)) = UCase("COMOROS") Then
            getCountryCode = "55"
        ElseIf UCase(Trim(Country)) = UCase("CONGO,DEMOCRATIC REPUBLIC OF THE") Then
            getCountryCode = "56"
        ElseIf UCase(Trim(Country)) = UCase("CONGO,REPUBLIC OF THE") Then
            getCountryCode = "57"
        ElseIf UCase(Trim(Country)) = UCase("COOK ISLANDS") Then
            getCountryCode = "58"
        ElseIf UCase(Trim(Country)) = UCase("CORAL SEA ISLANDS") Then
            getCountryCode = "59"
        ElseIf UCase(Trim(Country)) = UCase("CORAL SEA ISLANDS TERRITORY") Then
            getCountryCode = "60"
        ElseIf UCase(Trim(Country)) = UCase("COSTA RICA") Then
            getCountryCode = "61"
        ElseIf UCase(Trim(Country)) = UCase("COTE D'IVOIRE") Then
            getCountryCode = "62"
        ElseIf UCase(Trim(Country)) = UCase("CROATIA") Then
            getCountryCode = "63"
        ElseIf UCase(Trim(Country)) = UCase("CUBA") Then
            getCountryCode = "64"
        ElseIf UCase(Trim(Country)) = UCase("CYPRUS") Then
            getCountryCode = "65"
        ElseIf UCase(Trim(Country)) = UCase("CZECH REPUBLIC") Then
            getCountryCode = "66"
        ElseIf UCase(Trim(Country)) = UCase("DENMARK") Then
            getCountryCode = "67"
        ElseIf UCase(Trim(Country)) = UCase("DEPARTMENTAL COLLECTIVITY OF MAYOTTE") Then
            getCountryCode = "68"
        ElseIf UCase(Trim(Country)) = UCase("DHEKELIA") Then
            getCountryCode = "69"
        ElseIf UCase(Trim(Country)) = UCase("DJIBOUTI") Then
            getCountryCode = "70"
        ElseIf UCase(Trim(Country)) = UCase("DOMINICA") Then
            getCountryCode = "71"
        ElseIf UCase(Trim(Country)) = UCase("DOMINICAN REPUBLIC") Then
            getCountryCode = "72"
        ElseIf UCase(Trim(Country)) = UCase("EAST TIMOR (TIMORLASTE)") Then
            getCountryCode = "73"
        ElseIf UCase(Trim(Country)) = UCase("ECUADOR") Then
            getCountryCode = "74"
        ElseIf UCase(Trim(Country)) = UCase("EGYPT") Then
            getCountryCode = "75"
        ElseIf UCase(Trim(Country)) = UCase("ELSALVADOR") Then
            getCountryCode = "76"
        ElseIf UCase(Trim(Country)) = UCase("EQUATORIAL GUINEA") Then
            getCountryCode = "77"
        ElseIf UCase(Trim(Country)) = UCase("ERITREA") Then
            getCountryCode = "78"
        ElseIf UCase(Trim(Country)) = UCase("ESTONIA") Then
            getCountryCode = "79"
        ElseIf UCase(Trim(Country)) = UCase("ETHIOPIA") Then
            getCountryCode = "80"
        ElseIf UCase(Trim(Country)) = UCase("FALKLAND ISLANDS (ISLAS MALVINAS)") Then
            getCountryCode = "81"
        ElseIf UCase(Trim(Country)) = UCase("FAROE ISLANDS") Then
            getCountryCode = "82"
        ElseIf UCase(Trim(Country)) = UCase("FIJI") Then
            getCountryCode = "83"
        ElseIf UCase(Trim(Country)) = UCase("FINLAND") Then
            getCountryCode = "84"
        ElseIf UCase(Trim(Country)) = UCase("FRANCE") Then
            getCountryCode = "85"
        ElseIf UCase(Trim(Country)) = UCase("FRENCH GUIANA") Then
            getCountryCode = "86"
        ElseIf UCase(Trim(Country)) = UCase("FRENCH POLYNESIA") Then
            getCountryCode = "87"
        ElseIf UCase(Trim(Country)) = UCase("FRENCH SOUTHERN ISLANDS") Then
            getCountryCode = "88"
        ElseIf UCase(Trim(Country)) = UCase("GABON") Then
            getCountryCode = "89"
        ElseIf UCase(Trim(Country)) = UCase("GEORGIA") Then
            getCountryCode = "90"
        ElseIf UCase(Trim(Country)) = UCase("GERMANY") Then
            getCountryCode = "91"
        ElseIf UCase(Trim(Country)) = UCase("GEURNSEY") Then
            getCountryCode = "92"
        ElseIf UCase(Trim(Country)) = UCase("GHANA") Then
            getCountryCode = "93"
        ElseIf UCase(Trim(Country)) = UCase("GIBRALTAR") Then
            getCountryCode = "94"
        ElseIf UCase(Trim(Country)) = UCase("GREECE") Then
            getCountryCode = "95"
        ElseIf UCase(Trim(Country)) = UCase("GREENLAND") Then
            getCountryCode = "96"
        ElseIf UCase(Trim(Country)) = UCase("GRENADA") Then
            getCountryCode = "97"
        ElseIf UCase(Trim(Country)) = UCase("GUADELOUPE") Then
            getCountryCode = "98"
        ElseIf UCase(Trim(Country)) = UCase("GUAM") Then
            ' The codes run from "98" straight to "100"; no name in this list yields "99".
            getCountryCode = "100"
        ElseIf UCase(Trim(Country)) = UCase("GUATEMALA") Then
            getCountryCode = "101"
        ElseIf UCase(Trim(Country)) = UCase("GUERNSEY") Then
            getCountryCode = "102"
        ElseIf UCase(Trim(Country)) = UCase("GUINEA") Then
            getCountryCode = "103"
        ElseIf UCase(Trim(Country)) = UCase("GUINEABISSAU") Then
            getCountryCode = "104"
        ElseIf UCase(Trim(Country)) = UCase("GUYANA") Then
            getCountryCode = "105"
        ElseIf UCase(Trim(Country)) = UCase("HAITI") Then
            getCountryCode = "106"
        ElseIf UCase(Trim(Country)) = UCase("HEARD ISLAND AND MCDONALD ISLANDS") Then
            getCountryCode = "107"
        ElseIf UCase(Trim(Country)) = UCase("HONDURAS") Then
            getCountryCode = "108"
        ElseIf UCase(Trim(Country)) = UCase("HONG KONG") Then
            getCountryCode = "109"
        ElseIf UCase(Trim(Country)) = UCase("HOWLAND ISLAND") Then
            getCountryCode = "110"
        ElseIf UCase(Trim(Country)) = UCase("HUNGARY") Then
            getCountryCode = "111"
        ElseIf UCase(Trim(Country)) = UCase("ICELAND") Then
            getCountryCode = "112"
        ElseIf UCase(Trim(Country)) = UCase("INDIA") Then
            getCountryCode = "113"
        ElseIf UCase(Trim(Country)) = UCase("INDONESIA") Then
            getCountryCode = "114"
        ElseIf UCase(Trim(Country)) = UCase("IRAN") Then
            getCountryCode = "115"
        ElseIf UCase(Trim(Country)) = UCase("IRAQ") Then
            getCountryCode = "116"
        ElseIf UCase(Trim(Country)) = UCase("IRELAND") Then
            getCountryCode = "117"
        ElseIf UCase(Trim(Country)) = UCase("ISLE OF MAN") Then
            getCountryCode = "118"
        ElseIf UCase(Trim(Country)) = UCase("ISRAEL") Then
            getCountryCode = "119"
        ElseIf UCase(Trim(Country)) = UCase("ITALY") Then
            getCountryCode = "120"
        ElseIf UCase(Trim(Country)) = UCase("JAMAICA") Then
            getCountryCode = "121"
        ElseIf UCase(Trim(Country)) = UCase("JAN MAYEN") Then
            getCountryCode = "122"
        ElseIf UCase(Trim(Country)) = UCase("JAPAN") Then
            getCountryCode = "123"
        ElseIf UCase(Trim(Country)) = UCase("JARVIS ISLAND") Then
            getCountryCode = "124"
        ElseIf UCase(Trim(Country)) = UCase("JERSEY") Then
            getCountryCode = "125"
        ElseIf UCase(Trim(Country)) = UCase("JOHNSTON ATOLL") Then
            getCountryCode = "126"
        ElseIf UCase(Trim(Country)) = UCase("JORDAN") Then
            getCountryCode = "127"
        ElseIf UCase(Trim(Country)) = UCase("KAZAKHSTAN") Then
            getCountryCode = "128"
        ElseIf UCase(Trim(Country)) = UCase("KENYA") Then
            getCountryCode = "129"
        ElseIf UCase(Trim(Country)) = UCase("KINGMAN REEF") Then
            getCountryCode = "130"
        ElseIf UCase(Trim(Country)) = UCase("KIRIBATI") Then
            getCountryCode = "131"
        ElseIf UCase(Trim(Country)) = UCase("KOREA, NORTH") Then
            getCountryCode = "132"
        ElseIf UCase(Trim(Country)) = UCase("KOREA, SOUTH") Then
            getCountryCode = "133"
        ElseIf UCase(Trim(Country)) = UCase("KOSOVO") Then
            getCountryCode = "134"
        ElseIf UCase(Trim(Country)) = UCase("KUWAIT") Then
            getCountryCode = "135"
        ElseIf UCase(Trim(Country)) = UCase("KYRGYZSTAN") Then
            getCountryCode = "136"
        ElseIf UCase(Trim(Country)) = UCase("LAOS") Then
            getCountryCode = "137"
        ElseIf UCase(Trim(Country)) = UCase("LATVIA") Then
            getCountryCode = "138"
        ElseIf UCase(Trim(Country)) = UCase("LEBANON") Then
            getCountryCode = "139"
        ElseIf UCase(Trim(Country)) = UCase("LESOTHO") Then
            getCountryCode = "140"
        ElseIf UCase(Trim(Country)) = UCase("LIBERIA") Then
            getCountryCode = "141"
        ElseIf UCase(Trim(Country)) = UCase("LIBYA") Then
            getCountryCode = "142"
        ElseIf UCase(Trim(Country)) = UCase("LIECHTENSTEIN") Then
            getCountryCode = "143"
        ElseIf UCase(Trim(Country)) = UCase("LITHUANIA") Then
            getCountryCode = "144"
        ElseIf UCase(Trim(Country)) = UCase("LUXEMBOURG") Then
            getCountryCode = "145"
        ElseIf UCase(Trim(Country)) = UCase("MACAU") Then
            getCountryCode = "146"
        ElseIf UCase(Trim(Country)) = UCase("MACEDONIA") Then
            getCountryCode = "147"
        ElseIf UCase(Trim(Country)) = UCase("MADAGASCAR") Then
            getCountryCode = "148"
        ElseIf UCase(Trim(Country)) = UCase("MALAWI") Then
            getCountryCode = "149"
        ElseIf UCase(Trim(Country)) = UCase("MALAYSIA") Then
            getCountryCode = "150"
        ElseIf UCase(Trim(Country)) = UCase("MALAYSIA (LABUAN)") Then
            getCountryCode = "151"
        ElseIf UCase(Trim(Country)) = UCase("MALDIVES") Then
            getCountryCode = "152"
        ElseIf UCase(Trim(Country)) = UCase("MALI") Then
            getCountryCode = "153"
        ElseIf UCase(Trim(Country)) = UCase("MALTA") Then
            getCountryCode = "154"
        ElseIf UCase(Trim(Country)) = UCase("MARSHALLISLANDS") Then
            getCountryCode = "155"
        ElseIf UCase(Trim(Country)) = UCase("MARTINIQUE") Then
            getCountryCode = "156"
        ElseIf UCase(Trim(Country)) = UCase("MAURITANIA") Then
            getCountryCode = "157"
        ElseIf UCase(Trim(Country)) = UCase("MAURITIUS") Then
            getCountryCode = "158"
        ElseIf UCase(Trim(Country)) = UCase("MAYOTTE") Then
            getCountryCode = "159"
        ElseIf UCase(Trim(Country)) = UCase("MEXICO") Then
            getCountryCode = "160"
        ElseIf UCase(Trim(Country)) = UCase("MICRONESIA, FEDERATED STATES OF") Then
            getCountryCode = "161"
        ElseIf UCase(Trim(Country)) = UCase("MIDWAY ISLANDS") Then
            getCountryCode = "162"
        ElseIf UCase(Trim(Country)) = UCase("MOLDOVA") Then
            getCountryCode = "163"
        ElseIf UCase(Trim(Country)) = UCase("MONACO") Then
            getCountryCode = "164"
        ElseIf UCase(Trim(Country)) = UCase("MONGOLIA") Then
            getCountryCode = "165"
        ElseIf UCase(Trim(Country)) = UCase("MONTENEGRO") Then
            getCountryCode = "166"
        ElseIf UCase(Trim(Country)) = UCase("MONTSERRAT") Then
            getCountryCode = "167"
        ElseIf UCase(Trim(Country)) = UCase("MOROCCO") Then
            getCountryCode = "168"
        ElseIf UCase(Trim(Country)) = UCase("MOZAMBIQUE") Then
            getCountryCode = "169"
        ElseIf UCase(Trim(Country)) = UCase("MYANMAR (BURMA)") Then
            getCountryCode = "170"
        ElseIf UCase(Trim(Country)) = UCase("NAMIBIA") Then
            getCountryCode = "171"
        ElseIf UCase(Trim(Country)) = UCase("NAURU") Then
            getCountryCode = "172"
        ElseIf UCase(Trim(Country)) = UCase("NAVASSA ISLAND") Then
            getCountryCode = "173"
        ElseIf UCase(Trim(Country)) = UCase("NEPAL") Then
            getCountryCode = "174"
        ElseIf UCase(Trim(Country)) = UCase("NETHERLANDS") Then
            getCountryCode = "175"
        ElseIf UCase(Trim(Country)) = UCase("NETHERLANDS ANTILLES") Then
            getCountryCode = "176"
        ElseIf UCase(Trim(Country)) = UCase("NEW CALEDONIA") Then
            getCountryCode = "177"
        ElseIf UCase(Trim(Country)) = UCase("NEWZEALAND") Then
            getCountryCode = "178"
        ElseIf UCase(Trim(Country)) = UCase("NICARAGUA") Then
            getCountryCode = "179"
        ElseIf UCase(Trim(Country)) = UCase("NIGER") Then
            getCountryCode = "180"
        ElseIf UCase(Trim(Country)) = UCase("NIGERIA") Then
            getCountryCode = "181"
        ElseIf UCase(Trim(Country)) = UCase("NIUE") Then
            getCountryCode = "182"
        ElseIf UCase(Trim(Country)) = UCase("NORFOLK ISLAND") Then
            getCountryCode = "183"
        ElseIf UCase(Trim(Country)) = UCase("NORTHERN MARIANA ISLANDS") Then
            getCountryCode = "184"
        ElseIf UCase(Trim(Country)) = UCase("NORWAY") Then
            getCountryCode = "185"
        ElseIf UCase(Trim(Country)) = UCase("OMAN") Then
            getCountryCode = "186"
        ElseIf UCase(Trim(Country)) = UCase("PAKISTAN") Then
            getCountryCode = "187"
        ElseIf UCase(Trim(Country)) = UCase("PALAU") Then
            getCountryCode = "188"
        ElseIf UCase(Trim(Country)) = UCase("PALMYRA ATOLL") Then
            getCountryCode = "189"
        ElseIf UCase(Trim(Country)) = UCase("PANAMA") Then
            getCountryCode = "190"
        ElseIf UCase(Trim(Country)) = UCase("PAPUA NEW GUINEA") Then
            getCountryCode = "191"
        ElseIf UCase(Trim(Country)) = UCase("PARACEL ISLANDS") Then
            getCountryCode = "192"
        ElseIf UCase(Trim(Country)) = UCase("PARAGUAY") Then
            getCountryCode = "193"
        ElseIf UCase(Trim(Country)) = UCase("PERU") Then
            getCountryCode = "194"
        ElseIf UCase(Trim(Country)) = UCase("PHILIPPINES") Then
            getCountryCode = "195"
        ElseIf UCase(Trim(Country)) = UCase("PITCAIRN ISLANDS") Then
            getCountryCode = "196"
        ElseIf UCase(Trim(Country)) = UCase("PITCAIRN, HENDERSON, DUCIE, AND OENO ISLANDS") Then
            getCountryCode = "197"
        ElseIf UCase(Trim(Country)) = UCase("POLAND") Then
            getCountryCode = "198"
        ElseIf UCase(Trim(Country)) = UCase("PORTUGAL") Then
            getCountryCode = "199"
        ElseIf UCase(Trim(Country)) = UCase("PUERTO RICO") Then
            getCountryCode = "200"
        ElseIf UCase(Trim(Country)) = UCase("QATAR") Then
            getCountryCode = "201"
        ElseIf UCase(Trim(Country)) = UCase("REUNION") Then
            getCountryCode = "202"
        ElseIf UCase(Trim(Country)) = UCase("ROMANIA") Then
            getCountryCode = "203"
        ElseIf UCase(Trim(Country)) = UCase("RUSSIA") Then
            getCountryCode = "204"
        ElseIf UCase(Trim(Country)) = UCase("RWANDA") Then
            getCountryCode = "205"
        ElseIf UCase(Trim(Country)) = UCase("SAINT BARTHELEMY") Then
            getCountryCode = "206"
        ElseIf UCase(Trim(Country)) = UCase("SAINT HELENA") Then
            getCountryCode = "207"
        ElseIf UCase(Trim(Country)) = UCase("SAINT KITTS AND NEVIS") Then
            getCountryCode = "208"
        ElseIf UCase(Trim(Country)) = UCase("SAINT LUCIA") Then
            getCountryCode = "209"
        ElseIf UCase(Trim(Country)) = UCase("SAINT MARTIN") Then
            getCountryCode = "210"
        ElseIf UCase(Trim(Country)) = UCase("SAINT PIERRE AND MIQUELON") Then
            getCountryCode = "211"
        ElseIf UCase(Trim(Country)) = UCase("SAINT VINCENT AND THE GRENADINES") Then
            getCountryCode = "212"
        ElseIf UCase(Trim(Country)) = UCase("SAMOA") Then
            getCountryCode = "213"
        ElseIf UCase(Trim(Country)) = UCase("SANMARINO") Then
            getCountryCode = "214"
        ElseIf UCase(Trim(Country)) = UCase("SAO TOME AND PRINCIPE") Then
            getCountryCode = "215"
        ElseIf UCase(Trim(Country)) = UCase("SAUDI ARABIA") Then
            getCountryCode = "216"
        ElseIf UCase(Trim(Country)) = UCase("SENEGAL") Then
            getCountryCode = "217"
        ElseIf UCase(Trim(Country)) = UCase("SERBIA") Then
            getCountryCode = "218"
        ElseIf UCase(Trim(Country)) = UCase("SEYCHELLES") Then
            getCountryCode = "219"
        ElseIf UCase(Trim(Country)) = UCase("SIERRA LEONE") Then
            getCountryCode = "220"
        ElseIf UCase(Trim(Country)) = UCase("SINGAPORE") Then
            getCountryCode = "221"
        ElseIf UCase(Trim(Country)) = UCase("SLOVAKIA") Then
            getCountryCode = "222"
        ElseIf UCase(Trim(Country)) = UCase("SLOVENIA") Then
            getCountryCode = "223"
        ElseIf UCase(Trim(Country)) = UCase("SOLOMON ISLANDS") Then
            getCountryCode = "224"
        ElseIf UCase(Trim(Country)) = UCase("SOMALIA") Then
            getCountryCode = "225"
        ElseIf UCase(Trim(Country)) = UCase("SOUTH AFRICA") Then
            getCountryCode = "226"
        ElseIf UCase(Trim(Country)) = UCase("SOUTH GEORGIA AND SOUTH SANDWICH ISLANDS") Then
            getCountryCode = "227"
        ElseIf UCase(Trim(Country)) = UCase("SPRATLY ISLANDS") Then
            getCountryCode = "228"
        ElseIf UCase(Trim(Country)) = UCase("SPAIN") Then
            getCountryCode = "229"
        ElseIf UCase(Trim(Country)) = UCase("SRI LANKA") Then
            getCountryCode = "230"
        ElseIf UCase(Trim(Country)) = UCase("ST. VINCENT & GRENADINES") Then
            getCountryCode = "231"
        ElseIf UCase(Trim(Country)) = UCase("SUDAN") Then
            getCountryCode = "232"
        ElseIf UCase(Trim(Country)) = UCase("SURINAME") Then
            getCountryCode = "233"
        ElseIf UCase(Trim(Country)) = UCase("SVALBARD") Then
            getCountryCode = "234"
        ElseIf UCase(Trim(Country)) = UCase("SWAZILAND") Then
            getCountryCode = "235"
        ElseIf UCase(Trim(Country)) = UCase("SWEDEN") Then
            getCountryCode = "236"
        ElseIf UCase(Trim(Country)) = UCase("SWITZERLAND") Then
            getCountryCode = "237"
        ElseIf UCase(Trim(Country)) = UCase("SYRIA") Then
            getCountryCode = "238"
        ElseIf UCase(Trim(Country)) = UCase("TAIWAN") Then
            getCountryCode = "239"
        ElseIf UCase(Trim(Country)) = UCase("TAJIKISTAN") Then
            getCountryCode = "240"
        ElseIf UCase(Trim(Country)) = UCase("TANZANIA") Then
            getCountryCode = "241"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORIAL COLLECTIVITY OF ST. PIERRE & MIQUELON") Then
            getCountryCode = "242"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF AMERICAN SAMOA") Then
            getCountryCode = "243"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF ASHMORE AND CARTIER ISLANDS") Then
            getCountryCode = "244"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF CHRISTMAS ISLAND") Then
            getCountryCode = "245"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF COCOS (KEELING) ISLANDS") Then
            getCountryCode = "246"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF GUAM") Then
            getCountryCode = "247"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF HEARD ISLAND & MCDONALD ISLANDS") Then
            getCountryCode = "248"
        ElseIf UCase(Trim(Country)) = UCase("TERRITORY OF NORFOLK ISLAND") Then
            getCountryCode = "249"
        ElseIf UCase(Trim(Country)) = UCase("THAILAND") Then
            getCountryCode = "250"
        ElseIf UCase(Trim(Country)) = UCase("THE BAHAMAS") Then
            getCountryCode = "251"
        ElseIf UCase(Trim(Country)) = UCase("THE GAMBIA") Then
            getCountryCode = "252"
        ElseIf UCase(Trim(Country)) = UCase("TOGO") Then
            getCountryCode = "253"
        ElseIf UCase(Trim(Country)) = UCase("TOKELAU") Then
            getCountryCode = "254"
        ElseIf UCase(Trim(Country)) = UCase("TONGA") Then
            getCountryCode = "255"
        ElseIf UCase(Trim(Country)) = UCase("TRINIDAD AND TOBAGO") Then
            getCountryCode = "256"
        ElseIf UCase(Trim(Country)) = UCase("TUNISIA") Then
            getCountryCode = "257"
        ElseIf UCase(Trim(Country)) = UCase("TURKEY") Then
            getCountryCode = "258"
        ElseIf UCase(Trim(Country)) = UCase("TURKMENISTAN") Then
            getCountryCode = "259"
        ElseIf UCase(Trim(Country)) = UCase("TURKS AND CAICOS ISLANDS") Then
            getCountryCode = "260"
        ElseIf UCase(Trim(Country)) = UCase("TUVALU") Then
            getCountryCode = "261"
        ElseIf UCase(Trim(Country)) = UCase("UGANDA") Then
            getCountryCode = "262"
        ElseIf UCase(Trim(Country)) = UCase("UKRAINE") Then
            getCountryCode = "263"
        ElseIf UCase(Trim(Country)) = UCase("UNITED ARAB EMIRATES") Then
            getCountryCode = "264"
        ElseIf UCase(Trim(Country)) = UCase("UNITED KINGDOM") Then
            getCountryCode = "265"
        ElseIf UCase(Trim(Country)) = UCase("UNITED STATES VIRGIN ISLANDS") Then
            getCountryCode = "266"
        ElseIf UCase(Trim(Country)) = UCase("UNITED STATES OF AMERICA") Then
            getCountryCode = "267"
        ElseIf UCase(Trim(Country)) = UCase("URUGUAY") Then
            getCountryCode = "268"
        ElseIf UCase(Trim(Country)) = UCase("UZBEKISTAN") Then
            getCountryCode = "269"
        ElseIf UCase(Trim(Country)) = UCase("VANUATU") Then
            getCountryCode = "270"
        ElseIf UCase(Trim(Country)) = UCase("VATICAN CITY (HOLYSEE)") Then
            getCountryCode = "271"
        ElseIf UCase(Trim(Country)) = UCase("VENEZUELA") Then
            getCountryCode = "272"
        ElseIf UCase(Trim(Country)) = UCase("VIETNAM") Then
            getCountryCode = "273"
        ElseIf UCase(Trim(Country)) = UCase("VIRGIN ISLANDS, BRITISH") Then
            getCountryCode = "274"
        ElseIf UCase(Trim(Country)) = UCase("VIRGIN ISLANDS, U.S.") Then
            getCountryCode = "275"
        ElseIf UCase(Trim(Country)) = UCase("WAKE ISLAND") Then
            getCountryCode = "276"
        ElseIf UCase(Trim(Country)) = UCase("WALLIS AND FUTUNA") Then
            getCountryCode = "277"
        ElseIf UCase(Trim(Country)) = UCase("WESTERN SAHARA") Then
            getCountryCode = "278"
        ElseIf UCase(Trim(Country)) = UCase("YEMEN") Then
            getCountryCode = "279"
        ElseIf UCase(Trim(Country)) = UCase("ZAMBIA") Then
            getCountryCode = "280"
        ElseIf UCase(Trim(Country)) = UCase("ZIMBABWE") Then
            getCountryCode = "281"
        ElseIf UCase(Trim(Country)) = UCase("COMBODIA") Then
            ' A plain "CONGO" gets its own code, "283", which differs from both longer Congo
            ' entries above.
            getCountryCode = "282"
        ElseIf UCase(Trim(Country)) = UCase("CONGO") Then
            getCountryCode = "283"
        ElseIf UCase(Trim(Country)) = UCase("IVORY COAST") Then
            getCountryCode = "284"
        ElseIf UCase(Trim(Country)) = UCase("WEST INDIES") Then
            getCountryCode = "285"
        ElseIf UCase(Trim(Country)) = UCase("BRITISH VIRGIN ISLANDS") Then
            getCountryCode = "286"
        ElseIf UCase(Trim(Country)) = UCase("BAHAMAS") Then
            ' "BAHAMAS" gives "287" while "THE BAHAMAS" gives "251"; the exact text decides which
            ' code is returned.
            getCountryCode = "287"

        End If

    End Function

    ''' <summary>
    ''' Maps a section to a code of at most three characters. Most are shortened, such as 194N to
    ''' 94N and 194LC to 4LC; others take their own code, such as BA1 for 194LBA(A). An unknown
    ''' section returns Nothing.
    ''' </summary>
    Public Function getSectionCode27(ByVal section As String) As String
        'This function contains only data testing
        On Error Resume Next
        ' With On Error Resume Next, a Nothing section is trimmed to "" and matches nothing, so
        ' the result is Nothing. Example: "195" is the one section returned unchanged.
        If UCase(Trim(section)) = "195" Then
            getSectionCode27 = "195"
        ElseIf UCase(Trim(section)) = "194N" Then
            getSectionCode27 = "94N"
        ElseIf UCase(Trim(section)) = "194T" Then
            getSectionCode27 = "94T"
        ElseIf UCase(Trim(section)) = "194O" Then
            getSectionCode27 = "94O"
        ElseIf UCase(Trim(section)) = "LC1" Then
            ' Entries "LC1" to "LC3" are taken as they stand and returned unchanged.
            getSectionCode27 = "LC1"
        ElseIf UCase(Trim(section)) = "LC2" Then
            getSectionCode27 = "LC2"
        ElseIf UCase(Trim(section)) = "LC3" Then
            getSectionCode27 = "LC3"
        ElseIf UCase(Trim(section)) = "194NF" Or UCase(Trim(section)) = "194N-F" Then
            getSectionCode27 = "4NF"
            'For 194LBA
        ElseIf UCase(Trim(section)) = "194LBA(A)" Or UCase(Trim(section)) = "194LBA-A" Then
            getSectionCode27 = "BA1"
        ElseIf UCase(Trim(section)) = "194LBA(B)" Or UCase(Trim(section)) = "194LBA-B" Then
            getSectionCode27 = "BA2"
        ElseIf UCase(Trim(section)) = "194LBA(C)" Or UCase(Trim(section)) = "194LBA-C" Then
            getSectionCode27 = "BA3"
        ElseIf UCase(Trim(section)) = "196A" Then
            getSectionCode27 = "96A"
        ElseIf UCase(Trim(section)) = "196B" Then
            getSectionCode27 = "96B"
        ElseIf UCase(Trim(section)) = "196C" Then
            getSectionCode27 = "96C"
        ElseIf UCase(Trim(section)) = "196D" Then
            getSectionCode27 = "96D"
        ElseIf UCase(Trim(section)) = "196D(1A)" Then
            getSectionCode27 = "6DA"
        ElseIf UCase(Trim(section)) = "194E" Then
            getSectionCode27 = "94E"
            'Added 1 Feb 2016
        ElseIf UCase(Trim(section)) = "194LC" Then
            getSectionCode27 = "4LC"
            'For FY 15-16
        ElseIf UCase(Trim(section)) = "194LB" Then
            getSectionCode27 = "4LB"
        ElseIf UCase(Trim(section)) = "194LD" Then
            getSectionCode27 = "4LD"
            'Added 01 Feb 2016
        ElseIf UCase(Trim(section)) = "194LBA" Then
            ' "194LBA" gives "4BA", while its lettered forms "194LBA(A)" to "194LBA(C)" map to
            ' "BA1" to "BA3" above.
            getSectionCode27 = "4BA"
        ElseIf UCase(Trim(section)) = "194LBB" Then
            getSectionCode27 = "LBB"
        ElseIf UCase(Trim(section)) = "194LBC" Then
            getSectionCode27 = "LBC"
        ElseIf UCase(Trim(section)) = "192A" Then
            ' "192A" gives "2AA", a code not formed by dropping the first digit.
            getSectionCode27 = "2AA"

        End If
    End Function

    ''' <summary>
    ''' Only 206C has a code here. Every other section returns Nothing.
    ''' </summary>
    Public Function getSectionCode27E(ByVal section As String) As String
        'This function contains only data testing
        On Error Resume Next

        ' Example: " 206c " is trimmed and upper-cased to "206C" and returns "E". Any other text
        ' leaves the result as Nothing.
        If UCase(Trim(section)) = "206C" Then
            getSectionCode27E = "E"
        End If
    End Function

End Module
