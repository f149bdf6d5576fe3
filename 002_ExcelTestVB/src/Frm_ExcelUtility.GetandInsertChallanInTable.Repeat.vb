Imports System.Data.OleDb
Imports unvell.ReoGrid
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.IO
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Print
Imports System.Web
Imports System.Security.Cryptography

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Downloads the challan list from the TDS file, keeps only rows for the assessment year after
    ''' AccYear, and inserts or updates each challan in DowloadedChallan by CIN. It then reloads the
    ''' saved challans for the AccYear financial year and returns them. Nothing is returned when the
    ''' initial load fails or when webapp.ini has fewer than three lines. When webapp.ini exists,
    ''' the work goes through the remote service; otherwise it runs as SQL against the local
    ''' database.
    ''' </summary>
    Public Function GetandInsertChallanInTable(TdsFilePath As String) As DataSet
        ' ds is reused three ways: it holds the loaded challan list, then the existing saved
        ' challans used for matching, and finally the reloaded result that is returned.
        Dim ds As DataSet = New DataSet
        Dim strInsertUpdatequery As String = ""
        Dim FY As String = ""
        Dim strMaxSerialQuery As String = ""

        Try

            Dim challanMaxSerialno As Integer
            Dim serial As Integer = 0
            Dim ChallanMatchRowscount As DataRow()
            Dim ChallanMatchRows As DataRow()
            Dim strAClist As String()
            Dim AssessYear As String

            Dim DateofPayment As String = ""
            Dim TenderDate As String = ""
            Dim ReferenceNo As String = ""
            Dim BSRCode As Double = 0
            Dim ChallanNo As Double = 0
            Dim CIN As String = ""
            Dim Amount As Double = 0
            Dim MinorHead As Double = 0
            Dim ActualDateofPayment As String = ""
            Dim ActualTenderEntryDate As String = ""
            Dim ActualCIN As String = ""
            Dim PaymentTime As String = ""
            Dim BankName As String = ""
            Dim Amountminor As Double = 0
            Dim membertypestr As String = ""
            Dim srrecordstr As String = ""
            Dim mobiletypestr As String = ""
            Dim SecCode As String = ""
            Dim MajorCode As String = ""
            Dim AsMakeDate As Date
            Dim AsMakedate1 As Date
            Dim FY1 As String
            Dim strchallanlistqurey As String = ""
            Dim strchallanTimequery As String = ""
            Dim DowlodedChallan As Boolean
            Dim CIN1 As String = ""

            Try
                ' getchallanlist supplies the source rows. Only its first table is used, through
                ' the shared dtPaymentHistory field.
                ds = getchallanlist(TdsFilePath)
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    dtPaymentHistory = ds.Tables(0)
                Else
                    ' An empty or table-less result ends the method before the wait indicator is
                    ' shown, so FinishWaiting is not needed here.
                    Return Nothing
                End If
            Catch ex As Exception
                CreateLog(ex.Message, "frm_ChallanList", "GetandInsertChallanInTable")
                Return Nothing

            End Try

            ' DoEvents before and after StartWaiting lets the form paint the wait message before
            ' the long loop blocks the UI thread.
            Application.DoEvents()
            StartWaiting("Please wait record is loading..")
            Application.DoEvents()
            AssessYear = ""
            membertypestr = ""
            Dim FY2 As String
            ' For AccYear 2023, FY2 is "2023-24": the year plus one gives "2024", and Substring(2,
            ' 2) keeps its last two digits, "24".
            FY2 = AccYear & "-" & (AccYear + 1).ToString().Substring(2, 2)
            ' The assessment year is one year after the financial year. For AccYear 2023 this
            ' gives "2024-25", which is the value the assessmentYear filter below expects.
            AssessYear = Val(AccYear) + 1 & "-" & (Val(AccYear) + 2).ToString().Substring(2, 2)

            ' Only rows whose assessmentYear equals AssessYear exactly are kept. The comparison is
            ' a string match inside a DataTable.Select expression.
            Dim AYRows As DataRow() = dtPaymentHistory.Select("[assessmentYear]='" & AssessYear & "'")
            If AYRows.Length > 0 Then
                ' CopyToDataTable builds a separate table, so clearing dtPaymentHistory afterwards
                ' does not empty dtChallanListDownload.
                dtChallanListDownload = AYRows.CopyToDataTable()
            Else
                ' Clone copies the schema without rows, so the loop below sees zero rows and skips
                ' straight to the reload, while column lookups stay valid.
                dtChallanListDownload = dtPaymentHistory.Clone()
            End If

            ' The source rows are no longer needed once the filtered copy exists.
            dtPaymentHistory.Rows.Clear()
            challanMaxSerialno = 0

            ' The presence of webapp.ini alone selects remote mode. The same check recurs later in
            ' the method to choose between the list sent to the service and direct SQL.
            If File.Exists(Application.StartupPath & "\webapp.ini") = True Then
                'web application code start
                Dim dblines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                If dblines.Length >= 3 Then
                    ' The first three lines of webapp.ini are the URL, user name and password.
                    ' They are read as plain text when webencrypt.ini exists and passed through
                    ' EncryptionHelper.Decrypt otherwise.
                    If File.Exists(Application.StartupPath & "\webencrypt.ini") = True Then
                        str_Url = dblines(0)
                        username = dblines(1)
                        password = dblines(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(dblines(0))
                        username = EncryptionHelper.Decrypt(dblines(1))
                        password = EncryptionHelper.Decrypt(dblines(2))
                    End If
                Else
                    ' Handle the case where the array is shorter than expected
                    MessageBox.Show("webapp.ini does not have enough values.")
                    FinishWaiting()
                    Return Nothing
                End If
                Dim dttable1 As DataTable
                ' .Result blocks the UI thread until the async call finishes. The table fetched
                ' for FY2 is added to ds after the tables from getchallanlist.
                dttable1 = mdlregistrationcheck.GetDowloadedChallanAlldata(str_Url, username, password, Global_TAN, FY2).Result
                ' Adding the table last matters because the matching loop always reads
                ' ds.Tables(ds.Tables.Count - 1).
                ds.Tables.Add(dttable1)
                'web application code end
            Else
                ' In local mode, ds is replaced by the saved challans for this TAN and financial
                ' year, so its last table is again the one used for matching.
                Dim strDownloadChallanQueryStr As String = "Select * from DowloadedChallan where Tanno='" & Global_TANNo & "' and FinancialYear = '" & FY2 & "' order by DateofPayment"
                ds = GetDataSet(strDownloadChallanQueryStr, DatabaseComp_Main, TdsFilePath)

            End If

            ' The current highest SerialNo is the base for numbering new rows. Each insert in the
            ' loop takes the next number after it.
            Try
                If File.Exists(Application.StartupPath & "\webapp.ini") = True Then
                    'web application code start
                    Dim dblines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                    If dblines.Length >= 3 Then
                        If File.Exists(Application.StartupPath & "\webencrypt.ini") = True Then
                            str_Url = dblines(0)
                            username = dblines(1)
                            password = dblines(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(dblines(0))
                            username = EncryptionHelper.Decrypt(dblines(1))
                            password = EncryptionHelper.Decrypt(dblines(2))
                        End If
                    Else
                        ' Handle the case where the array is shorter than expected
                        MessageBox.Show("webapp.ini does not have enough values.")
                        FinishWaiting()
                        Return Nothing
                    End If
                    ' Remote mode asks the service for the highest serial number. This call passes
                    ' no TAN or year, unlike the other service calls.
                    challanMaxSerialno = mdlregistrationcheck.GetDowloadedChallanMaxNo(str_Url, username, password).Result
                    'web application code end
                Else

                    ' Both queries return 0 when the table has no rows, so numbering then starts
                    ' at 1. They differ only in the conditional function name, If for MULTIUSER
                    ' and IIf otherwise.
                    If Glb_TDSType = "MULTIUSER" Then
                        strMaxSerialQuery = "Select If(isNull(max(SerialNo)),0,max(SerialNo)) From  DowloadedChallan "
                    Else
                        strMaxSerialQuery = "Select iif(isNull(max(SerialNo)),0,max(SerialNo)) From  DowloadedChallan "
                    End If
                    challanMaxSerialno = ExecuteScalar(strMaxSerialQuery)
                End If
            Catch ex As Exception
                ' A rethrown error lands in the outer Catch, which skips the whole save loop but
                ' still falls through to the reload at the end.
                Throw
            End Try

            ' ChallanMatchRowscount starts as Nothing and is reassigned only when the last table
            ' of ds has rows. An empty saved table therefore sends every row down an insert
            ' branch.
            ChallanMatchRowscount = Nothing
            ChallanMatchRows = Nothing
            strAClist = Nothing

            DateofPayment = ""
            TenderDate = ""
            ReferenceNo = ""
            BSRCode = 0
            ChallanNo = 0
            CIN = ""
            Amount = 0
            MinorHead = 0
            ActualDateofPayment = ""
            ActualTenderEntryDate = ""
            ActualCIN = ""
            PaymentTime = ""
            BankName = ""
            Amountminor = 0
            SecCode = ""
            MajorCode = ""
            ' With no rows for the assessment year, nothing is written, and even in remote mode no
            ' service update is sent.
            If dtChallanListDownload.Rows.Count > 0 Then
                ' lstList is filled only on the non-SINGLEUSER remote path. It is sent to the
                ' service in one call after the loop.
                Dim lstList As List(Of ChallanUpdate) = New List(Of ChallanUpdate)
                For Each rw As DataRow In dtChallanListDownload.Rows

                    If ds.Tables.Count > 0 Then
                        If ds.Tables(ds.Tables.Count - 1).Rows.Count > 0 Then
                            ' Matching is by CIN only, against the saved challans. The result
                            ' decides between insert (no match) and update (one or more matches).
                            ChallanMatchRowscount = ds.Tables(ds.Tables.Count - 1).Select("CIN ='" & rw("CIN") & "' ")
                        End If
                    End If

                    strAClist = rw("assessmentYear").ToString.Split("-")
                    ' For an assessmentYear of "2024-25", strAClist is {"2024", "25"} and FY1
                    ' becomes "2023-24". This matches the FY3 value used to reload rows for
                    ' AccYear 2023.
                    FY1 = (Val(strAClist(0)) - 1) & "-" & (Val(strAClist(1)) - 1)
                    ' SINGLEUSER stores dates as "dd/MMM/yyyy" strings. Every other TDS type
                    ' stores them as numbers from GetDateToNumber, with "0" meaning no date.
                    If Glb_TDSType = "SINGLEUSER" Then
                        If NullCheckString(rw("Date of Payment")).Trim() = "" Then
                            DateofPayment = ""
                        Else
                            ' The trimmed text is converted with CType to Date, so an unparseable
                            ' value throws and ends the loop through the outer Catch.
                            DateofPayment = CType(NullCheckString(rw("Date of Payment")).Trim(), Date).ToString("dd/MMM/yyyy")

                        End If

                        If NullCheckString(rw("Tender Date")).Trim() = "" Then
                            TenderDate = ""
                        Else
                            TenderDate = CType(NullCheckString(rw("Tender Date")).Trim(), Date).ToString("dd/MMM/yyyy")

                        End If

                        ReferenceNo = NullCheckString(rw("brnNum")).Trim()
                        BSRCode = Val(NullCheckString(rw("BSR code")).Trim())

                        ChallanNo = Val(NullCheckString(rw("Challan Number")).Trim())
                        CIN = NullCheckString(rw("CIN")).Trim()
                        PaymentTime = NullCheckString(rw("paymentTime").ToString()).Trim()
                        ' A missing payment date falls back first to paymentTime, and then to the
                        ' date embedded in the CIN.
                        If DateofPayment = "" Then
                            If PaymentTime = "" Then
                                ' Characters 7 to 14 of the CIN hold the date as ddMMyyyy. For an
                                ' embedded "05062024", the rearranged string is "20240605".
                                ActualCIN = CIN.Substring(7, 8).ToString()
                                DateofPayment = ActualCIN.Substring(4, 4) + ActualCIN.Substring(2, 2) + ActualCIN.Substring(0, 2)

                            Else
                                DateofPayment = CType(PaymentTime, Date).ToString("dd/MMM/yyyy")
                            End If
                            ' A formatted date such as "05/Jun/2024" is 11 characters long.
                            ' Anything shorter is the 8-digit yyyyMMdd form built from the CIN,
                            ' and GetNumberToDate converts it before formatting.
                            If DateofPayment.Length < 11 Then
                                DateofPayment = GetNumberToDate(DateofPayment).ToString("dd/MMM/yyyy")
                            End If

                        End If
                        ' TenderDate uses the same fallback order as DateofPayment, so when both
                        ' are blank they end up with the same value.
                        If TenderDate = "" Then
                            If PaymentTime = "" Then
                                ActualCIN = CIN.Substring(7, 8).ToString()
                                TenderDate = ActualCIN.Substring(4, 4) + ActualCIN.Substring(2, 2) + ActualCIN.Substring(0, 2)
                            Else
                                TenderDate = CType(PaymentTime, Date).ToString("dd/MMM/yyyy")
                            End If
                            If TenderDate.Length < 11 Then
                                TenderDate = GetNumberToDate(TenderDate).ToString("dd/MMM/yyyy")
                            End If
                        End If
                        ' A zero BSR code is taken from the first seven CIN characters, and a zero
                        ' challan number from characters 15 to 19. This needs a CIN of at least 20
                        ' characters.
                        If BSRCode = 0 Then
                            BSRCode = CType((NullCheckString(rw("CIN")).Substring(0, 7)), Double)
                        End If
                        If ChallanNo = 0 Then
                            ChallanNo = CType((NullCheckString(rw("CIN")).Substring(15, 5)), Double)
                        End If
                        ' The date and time are built from Date.Now and written as one string into
                        ' CreateDt or UpdateDt.
                        Dim CreateDate1 As String = Date.Now.Date & " " & Date.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                        BankName = NullCheckString(rw("Bank Name")).Trim()
                        Amount = Val(NullCheckString(rw("Amount")).Trim())
                        SecCode = NullCheckString(rw("SecCode")).Trim()
                        MajorCode = NullCheckString(rw("majorHead")).Trim()
                        ' A new CIN consumes the next serial number. An update leaves the counter
                        ' unchanged. Starting from a maximum of 40 with three new CINs, the new
                        ' rows get 41, 42 and 43.
                        If ChallanMatchRowscount Is Nothing Then
                            challanMaxSerialno = challanMaxSerialno + 1
                            strInsertUpdatequery = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,SecCode,MajorHead) values (" & challanMaxSerialno & ",'" & Global_TANNo & "','" & FY1 & "','" & EscapeSqlLiteral(CIN) & "','" & EscapeSqlLiteral(ReferenceNo) & "','" & DateofPayment & "','" & TenderDate & "','" & EscapeSqlLiteral(BankName) & "'," & BSRCode & "," & ChallanNo & "," & Amount & ", '" & CreateDate1 & "','" & EscapeSqlLiteral(SecCode) & "','" & EscapeSqlLiteral(MajorCode) & "')"
                        ElseIf ChallanMatchRowscount.Length = 0 Then
                            challanMaxSerialno = challanMaxSerialno + 1
                            strInsertUpdatequery = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,SecCode,MajorHead) values (" & challanMaxSerialno & ",'" & Global_TANNo & "','" & FY1 & "','" & EscapeSqlLiteral(CIN) & "','" & EscapeSqlLiteral(ReferenceNo) & "','" & DateofPayment & "','" & TenderDate & "','" & EscapeSqlLiteral(BankName) & "'," & BSRCode & "," & ChallanNo & "," & Amount & ", '" & CreateDate1 & "','" & EscapeSqlLiteral(SecCode) & "','" & EscapeSqlLiteral(MajorCode) & "')"
                        ElseIf ChallanMatchRowscount.Length >= 1 Then
                            ' The update keys on both CIN and TAN. Every saved row with that pair
                            ' is overwritten, and SerialNo and FinancialYear keep their stored
                            ' values.
                            strInsertUpdatequery = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & EscapeSqlLiteral(ReferenceNo) & "', DateofPayment ='" & DateofPayment & "',TenderDate='" & TenderDate & "',BankName ='" & EscapeSqlLiteral(BankName) & "' ,BSRcode=" & BSRCode & ",ChallanNumber =" & ChallanNo & ",Amount =" & Amount & ",UpdateDt = '" & CreateDate1 & "',SecCode='" & EscapeSqlLiteral(SecCode) & "',MajorHead='" & EscapeSqlLiteral(MajorCode) & "' WHERE cin = '" & EscapeSqlLiteral(CIN) & "' And Tanno='" & Global_TANNo & "' "
                        End If
                        ' Each row is written immediately in SINGLEUSER mode, so rows already
                        ' saved stay saved if a later row throws.
                        issuceed = ExecuteNonQuery(strInsertUpdatequery, DatabaseComp_Main, TdsFilePath)
                    Else
                        ' GetDateToNumber is used here instead of the string format. Its "0"
                        ' result is what the paymentTime and CIN fallbacks below test for.
                        DateofPayment = GetDateToNumber(NullCheckString(rw("Date of Payment")).Trim())
                        TenderDate = GetDateToNumber(NullCheckString(rw("Tender Date")).Trim())
                        ReferenceNo = NullCheckString(rw("brnNum")).Trim()
                        BSRCode = Val(NullCheckString(rw("BSR code")).Trim().ToString())
                        ChallanNo = Val(NullCheckString(rw("Challan Number")).Trim().ToString())
                        ' paymentTime is used only when it has at least 10 characters, so shorter
                        ' values leave the date at "0" for the CIN fallback to handle.
                        If DateofPayment = "0" And NullCheckString(rw("paymentTime")).Trim().ToString().Length >= 10 Then
                            DateofPayment = GetDateToNumber(NullCheckString(rw("paymentTime")).Trim())
                        End If
                        If TenderDate = "0" And NullCheckString(rw("paymentTime")).Trim().ToString().Length >= 10 Then
                            TenderDate = GetDateToNumber(NullCheckString(rw("paymentTime")).Trim())
                        End If
                        ' Unlike the SINGLEUSER branch, the CIN is trimmed before slicing. A CIN
                        ' shorter than 20 characters makes Substring throw here.
                        If BSRCode = 0 Then
                            BSRCode = CType(NullCheckString(rw("CIN")).Trim().ToString().Substring(0, 7), Double)
                        End If
                        If ChallanNo = 0 Then
                            ChallanNo = CType(NullCheckString(rw("CIN")).Trim().ToString().Substring(15, 5), Double)
                        End If

                        ' Only the time of day is kept here, stored in CreateTime or UpdateTime.
                        ' The date columns are set inside the SQL with CURRENT_DATE()+0.
                        Dim CreateDate1 As String = Date.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                        BankName = NullCheckString(rw("Bank Name")).Trim()
                        Amount = Val(NullCheckString(rw("Amount")).Trim())
                        CIN = NullCheckString(rw("cin")).Trim()
                        SecCode = NullCheckString(rw("SecCode")).Trim()
                        MajorCode = NullCheckString(rw("majorHead")).Trim()
                        ' Substring(7, 8) needs at least 15 characters. A shorter CIN yields an
                        ' empty ActualCIN, which leaves a "0" date unchanged.
                        ActualCIN = If(CIN.Length >= 15, CIN.Substring(7, 8), "")
                        ' The rearrangement gives yyyyMMdd, e.g. "05062024" becomes "20240605". It
                        ' is stored as is, with no GetNumberToDate conversion.
                        If DateofPayment = "0" And ActualCIN.Length > 0 Then
                            DateofPayment = ActualCIN.Substring(4, 4) + ActualCIN.Substring(2, 2) + ActualCIN.Substring(0, 2)

                        End If
                        If TenderDate = "0" And ActualCIN.Length > 0 Then
                            TenderDate = ActualCIN.Substring(4, 4) + ActualCIN.Substring(2, 2) + ActualCIN.Substring(0, 2)

                        End If

                        ' Remote mode only builds the SQL text and queues it. Nothing reaches the
                        ' database until the list is sent after the loop.
                        If File.Exists(Application.StartupPath & "\webapp.ini") = True Then
                            Dim chllan As ChallanUpdate = New ChallanUpdate
                            ' The remote path inserts when there is no match and updates only when
                            ' exactly one saved row has the CIN. It uses Global_TAN where the
                            ' local path uses Global_TANNo.
                            If ChallanMatchRowscount Is Nothing OrElse ChallanMatchRowscount.Length = 0 Then
                                challanMaxSerialno = challanMaxSerialno + 1
                                ' PadLeft widens the BSR code to seven digits, so 12345 is written
                                ' as 0012345.
                                chllan.Querystr = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & challanMaxSerialno & ",'" & Global_TAN & "','" & FY1 & "','" & EscapeSqlLiteral(CIN) & "','" & EscapeSqlLiteral(ReferenceNo) & "','" & DateofPayment & "','" & TenderDate & "','" & EscapeSqlLiteral(BankName) & "'," & BSRCode.ToString().PadLeft(7, "0") & "," & ChallanNo & "," & Amount & ",CURRENT_DATE()+0,'" & CreateDate1 & "','" & EscapeSqlLiteral(SecCode) & "','" & EscapeSqlLiteral(MajorCode) & "')"
                            ElseIf ChallanMatchRowscount.Length = 1 Then
                                chllan.Querystr = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & EscapeSqlLiteral(ReferenceNo) & "', DateofPayment ='" & DateofPayment & "',TenderDate='" & TenderDate & "',BankName ='" & EscapeSqlLiteral(BankName) & "' ,BSRcode=" & BSRCode.ToString().PadLeft(7, "0") & ",ChallanNumber =" & ChallanNo & ",Amount =" & Amount & ",UpdateDt = CURRENT_DATE() + 0,UpdateTime='" & CreateDate1 & "',SecCode='" & EscapeSqlLiteral(SecCode) & "',MajorHead='" & EscapeSqlLiteral(MajorCode) & "' WHERE cin = '" & EscapeSqlLiteral(CIN) & "' And Tanno='" & Global_TAN & "' "
                            End If
                            lstList.Add(chllan)
                        Else
                            ' The local non-SINGLEUSER path keeps the SINGLEUSER matching rules:
                            ' Nothing or zero matches insert, and any number of matches updates.
                            If ChallanMatchRowscount Is Nothing Then
                                challanMaxSerialno = challanMaxSerialno + 1
                                strInsertUpdatequery = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & challanMaxSerialno & ",'" & Global_TANNo & "','" & FY1 & "','" & EscapeSqlLiteral(CIN) & "','" & EscapeSqlLiteral(ReferenceNo) & "','" & DateofPayment & "','" & TenderDate & "','" & EscapeSqlLiteral(BankName) & "'," & BSRCode.ToString().PadLeft(7, "0") & "," & ChallanNo & "," & Amount & ",CURRENT_DATE()+0,'" & CreateDate1 & "','" & EscapeSqlLiteral(SecCode) & "','" & EscapeSqlLiteral(MajorCode) & "')"
                            ElseIf ChallanMatchRowscount.Length = 0 Then
                                challanMaxSerialno = challanMaxSerialno + 1
                                strInsertUpdatequery = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & challanMaxSerialno & ",'" & Global_TANNo & "','" & FY1 & "','" & EscapeSqlLiteral(CIN) & "','" & EscapeSqlLiteral(ReferenceNo) & "','" & DateofPayment & "','" & TenderDate & "','" & EscapeSqlLiteral(BankName) & "'," & BSRCode.ToString().PadLeft(7, "0") & "," & ChallanNo & "," & Amount & ",CURRENT_DATE()+0,'" & CreateDate1 & "','" & EscapeSqlLiteral(SecCode) & "','" & EscapeSqlLiteral(MajorCode) & "')"
                            ElseIf ChallanMatchRowscount.Length >= 1 Then
                                strInsertUpdatequery = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & EscapeSqlLiteral(ReferenceNo) & "', DateofPayment ='" & DateofPayment & "',TenderDate='" & TenderDate & "',BankName ='" & EscapeSqlLiteral(BankName) & "' ,BSRcode=" & BSRCode.ToString().PadLeft(7, "0") & ",ChallanNumber =" & ChallanNo & ",Amount =" & Amount & ",UpdateDt = CURRENT_DATE() + 0,UpdateTime='" & CreateDate1 & "',SecCode='" & EscapeSqlLiteral(SecCode) & "',MajorHead='" & EscapeSqlLiteral(MajorCode) & "' WHERE cin = '" & EscapeSqlLiteral(CIN) & "' And Tanno='" & Global_TANNo & "' "
                            End If
                            ' As in SINGLEUSER, each statement runs immediately against
                            ' DatabaseComp_Main for TdsFilePath.
                            issuceed = ExecuteNonQuery(strInsertUpdatequery, DatabaseComp_Main, TdsFilePath)
                        End If
                    End If

                Next
                ' The connection settings are read again because they may have been set in an
                ' earlier step that did not run in this mode.
                If File.Exists(Application.StartupPath & "\webapp.ini") = True Then
                    'web application code start
                    Dim dblines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                    If dblines.Length >= 3 Then
                        If File.Exists(Application.StartupPath & "\webencrypt.ini") = True Then
                            str_Url = dblines(0)
                            username = dblines(1)
                            password = dblines(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(dblines(0))
                            username = EncryptionHelper.Decrypt(dblines(1))
                            password = EncryptionHelper.Decrypt(dblines(2))
                        End If
                    Else
                        ' Handle the case where the array is shorter than expected
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Return Nothing
                    End If
                    PremUnconsumedAmt = False
                    ' All queued insert and update statements go to the service in one blocking
                    ' call, along with Global_TAN and FY. The returned string is not checked.
                    Dim restrC As String = mdlregistrationcheck.UpdateDowloadedChallanLisT(str_Url, username, password, Global_TAN, FY, lstList).Result
                    'web application code end
                End If
            End If


            ' FinishWaiting runs only on normal completion here, or in the Catch below when an
            ' exception occurs.
            Application.DoEvents()
            FinishWaiting()
            Application.DoEvents()


        Catch ex As Exception
            ' Errors are logged and not rethrown. Execution continues to the reload, so a caller
            ' can get the saved rows even after a partial save.
            FinishWaiting()
            CreateLog(ex.Message, "frm_ChallanList", "btnProceed_Click")
        End Try

        ' The reload covers the financial year from 1 April AccYear to 31 March AccYear + 1. For
        ' AccYear 2023 that is 2023-04-01 to 2024-03-31, with FY3 "2023-24".
        Dim FY3 As String
        FY3 = AccYear & "-" & (AccYear + 1).ToString().Substring(2, 2)
        Dim startDate1 As Date = New Date(AccYear, 4, 1)
        Dim toDate1 As Date = New Date(AccYear + 1, 3, 31)

        ' Remote mode again needs the URL and credentials, this time to fetch the saved list for
        ' the date range.
        If File.Exists(Application.StartupPath & "\webapp.ini") = True Then
            Dim dblines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
            If dblines.Length >= 3 Then
                If File.Exists(Application.StartupPath & "\webencrypt.ini") = True Then
                    str_Url = dblines(0)
                    username = dblines(1)
                    password = dblines(2)
                Else
                    str_Url = EncryptionHelper.Decrypt(dblines(0))
                    username = EncryptionHelper.Decrypt(dblines(1))
                    password = EncryptionHelper.Decrypt(dblines(2))
                End If
            Else
                ' Handle the case where the array is shorter than expected
                MessageBox.Show("webapp.ini does not have enough values.")
                Return Nothing
            End If
            PremUnconsumedAmt = False
            Dim dttable1 As DataTable
            ' PremUnconsumedAmt is cleared beforehand and passed to the service along with FY3 and
            ' the date bounds.
            dttable1 = mdlregistrationcheck.GetDowloadedChallanListData(str_Url, username, password, Global_TAN, FY3, startDate1, toDate1, PremUnconsumedAmt).Result
            ' A fresh DataSet replaces the one used for matching, so the caller gets only the
            ' reloaded table.
            ds = New DataSet
            ds.Tables.Add(dttable1)

        Else


            ' The date bounds are rendered differently per mode: GetDateNumber for MULTIUSER and
            ' StrDateFormtQuery otherwise, to suit how each database stores DateofPayment.
            If Glb_TDSType = "MULTIUSER" Then
                strMaxSerialQuery = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & FY3 & "' and DateofPayment>=" & GetDateNumber(startDate1) & " and  DateofPayment<=" & GetDateNumber(toDate1) & " order by DateofPayment"
            Else
                strMaxSerialQuery = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & FY3 & "' and DateofPayment>=" & StrDateFormtQuery(startDate1) & " and  DateofPayment<=" & StrDateFormtQuery(toDate1) & " order by DateofPayment"
            End If
            ' The local result, ordered by DateofPayment, becomes the returned set.
            ds = GetDataSet(strMaxSerialQuery, DatabaseComp_Main, TdsFilePath)
        End If


        ' The returned set holds the saved challans for the financial year, not the rows that were
        ' just downloaded.
        Return ds
    End Function


End Class
