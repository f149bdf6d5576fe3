Imports System.IO

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the challans for the current financial year after merging downloaded payment rows
    ''' into the DowloadedChallan store. Rows whose assessment year is the year after the current
    ''' one are inserted, or updated when their CIN already exists. The store is reached either
    ''' through web calls, when webapp.ini exists, or through the local database. Early exits return
    ''' Nothing because the function name is never assigned. A failure after loading is logged, and
    ''' the final query still runs.
    ''' </summary>
    Function GetandInsertChallanInTable(TdsFilePath As String) As DataSet
        Dim dsChallan As DataSet = New DataSet
        ' Str_InsCI holds each insert or update statement in turn and is reused at the end for the
        ' final select. SrNo stays empty and is passed as is to the web update call.
        Dim Str_InsCI, SrNo, Str_MaxQuery As String
        Str_InsCI = ""
        SrNo = ""
        Str_MaxQuery = ""
        Try
            Dim Str_FY, Str_CurFinancialYear As String
            Dim MaxNo As Integer
            Dim rows() As DataRow
            Dim str_AYearArr() As String
            Dim str_FinancialYear, str_DOP, str_TenderDate, Str_brnNum As String
            Dim BsrCode, Str_ChlNo As Double
            Dim Cin, createtime, str_BankName As String
            Dim Amount As Double
            Dim Strdate, str_SecCode, str_MajorCode As String

            Try
                ' dsChallan starts as the freshly read challan list, and its first table becomes
                ' the shared dtPaymentHistory that the later filter reads.
                dsChallan = getchallanlist(TdsFilePath)
                If dsChallan IsNot Nothing AndAlso dsChallan.Tables.Count > 0 Then

                    dtPaymentHistory = dsChallan.Tables(0)
                Else

                    ' No tables means nothing to merge, so the caller receives Nothing.
                    Exit Function

                End If
            Catch ex As Exception
                ' A read failure is logged and the caller receives Nothing. The waiting indicator
                ' has not been shown yet at this point, so there is nothing to close.
                CreateLog(ex.Message, "frm_ChallanList", "GetandInsertChallanInTable")
                Exit Function
            End Try

            ' DoEvents before and after StartWaiting lets the form repaint so the message appears
            ' before the long work begins.
            Application.DoEvents()
            StartWaiting("Please wait record is loading..")
            Application.DoEvents()
            Str_FY = ""
            ' For an AccYear of 2024, this gives "2024-25", which is the financial-year key used
            ' in the store queries.
            Str_CurFinancialYear = AccYear & "-" & (AccYear + 1).ToString().Substring(2, 2)

            ' The assessment year is one year later. For 2024, the value is 2025 & "-" & "26",
            ' giving "2025-26", which is the only value kept by the filter below.
            Str_FY = Val(AccYear) + 1 & "-" & (Val(AccYear) + 2).ToString().Substring(2, 2)

            Dim AYRows() As DataRow = dtPaymentHistory.Select("[assessmentYear]='" + Str_FY + "'")
            ' Only matching rows are copied. When none match, Clone keeps the column layout with
            ' no rows, so the loop below is skipped but later code can still read the table.
            dtChallanListDownload = If(AYRows.Length > 0, AYRows.CopyToDataTable(), dtPaymentHistory.Clone())
            ' The matching rows now live in their own copied table, so clearing the shared table
            ' does not empty dtChallanListDownload.
            dtPaymentHistory.Rows.Clear()
            MaxNo = 0
            ' The presence of webapp.ini decides the storage path here, and the same test is
            ' repeated at each later step. Its first three lines hold the URL, user name and
            ' password.
            If File.Exists(Application.StartupPath & "\webapp.ini") Then
                Dim ceckar() As String
                ceckar = File.ReadAllLines(Application.StartupPath & "\webapp.ini")

                If ceckar.Length < 3 Then
                    MessageBox.Show("webapp.ini does not have enough values.")
                    FinishWaiting()

                    Exit Function

                End If

                ' When webencrypt.ini exists, the three lines are used exactly as stored.
                ' Otherwise each line is passed through EncryptionHelper.Decrypt first.
                If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                    str_Url = ceckar(0)
                    username = ceckar(1)
                    password = ceckar(2)
                Else


                    str_Url = EncryptionHelper.Decrypt(ceckar(0))
                    username = EncryptionHelper.Decrypt(ceckar(1))
                    password = EncryptionHelper.Decrypt(ceckar(2))
                End If



                ' The existing challans for this TAN and year are appended as the last table of
                ' dsChallan. The loop looks up CINs only in that last table.
                Dim dtChallanLists As DataTable = GetDowloadedChallanAlldata(str_Url, username, password, mdlMain.Global_TAN, Str_CurFinancialYear).Result()
                dsChallan.Tables.Add(dtChallanLists)

            Else

                ' In local mode dsChallan is replaced by the stored rows for this TAN and year,
                ' ordered by payment date, so its last table is the one searched below.
                dsChallan = GetDataSet("Select * from DowloadedChallan where Tanno='" & Global_TANNo & "' and FinancialYear = '" & Str_CurFinancialYear & "' order by DateofPayment", DatabaseComp_Main, TdsFilePath)
            End If

            Try
                If File.Exists(Application.StartupPath & "\webapp.ini") Then
                    Dim ceckar() As String
                    ceckar = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                    If ceckar.Length < 3 Then
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Function
                    End If

                    If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                        str_Url = ceckar(0)
                        username = ceckar(1)
                        password = ceckar(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(ceckar(0))
                        username = EncryptionHelper.Decrypt(ceckar(1))
                        password = EncryptionHelper.Decrypt(ceckar(2))
                    End If


                    ' MaxNo is the highest serial number already stored. Each new insert below
                    ' takes MaxNo + 1, so with a maximum of 40, two new challans get serial
                    ' numbers 41 and 42.
                    MaxNo = GetDowloadedChallanMaxNo(str_Url, username, password).Result()

                Else
                    ' Both queries return 0 instead of null for an empty table. They differ only
                    ' in the conditional function name each database mode accepts.
                    If Glb_TDSType = "MULTIUSER" Then
                        Str_MaxQuery = "Select If(isNull(max(SerialNo)),0,max(SerialNo)) From  DowloadedChallan "
                    Else
                        Str_MaxQuery = "Select iif(isNull(max(SerialNo)),0,max(SerialNo)) From  DowloadedChallan "
                    End If

                    MaxNo = MdlServerActive.ExecuteScalar(Str_MaxQuery)
                End If

            Catch ex As Exception
                ' The error is rethrown to the outer handler, which logs it and skips the merge.
                ' The final query still runs.
                Throw
            End Try

            ' The working variables are reset once before the loop. If the last table never has
            ' rows, rows stays Nothing, and every downloaded challan is treated as new.
            rows = Nothing
            str_AYearArr = Nothing
            str_FinancialYear = ""
            str_DOP = ""
            str_TenderDate = ""
            Str_brnNum = ""
            BsrCode = 0
            Str_ChlNo = 0
            Cin = ""
            createtime = ""
            str_BankName = ""
            Amount = 0
            Strdate = ""
            str_SecCode = ""
            str_MajorCode = ""

            If dtChallanListDownload.Rows.Count > 0 Then
                Dim dwChallanListUpdate As New List(Of ChallanUpdate)

                For Each DRow As DataRow In dtChallanListDownload.Rows
                    If dsChallan.Tables.Count > 0 Then
                        If dsChallan.Tables(dsChallan.Tables.Count - 1).Rows.Count > 0 Then
                            ' The match is made on CIN alone. Zero matches leads to an insert, and
                            ' one or more leads to an update.
                            rows = dsChallan.Tables(dsChallan.Tables.Count - 1).Select("CIN ='" & DRow("CIN") & "' ")
                        End If
                    End If
                    str_AYearArr = DRow("assessmentYear").ToString.Split("-"c)
                    ' The assessment year is turned back into a financial year by subtracting one
                    ' from each side. For "2025-26", the parts 2025 and 26 give "2024-25".
                    str_FinancialYear = (Val(str_AYearArr(0)) - 1) & "-" & (Val(str_AYearArr(1)) - 1)
                    ' Single-user mode stores dates as dd/MMM/yyyy text and runs each statement
                    ' immediately. The other modes store numeric dates.
                    If Glb_TDSType = "SINGLEUSER" Then

                        If NullCheckString(DRow("Date of Payment")).Trim() = "" Then
                            str_DOP = ""
                        Else
                            str_DOP = CDate(NullCheckString(DRow("Date of Payment")).Trim()).ToString("dd/MMM/yyyy")
                        End If
                        If NullCheckString(DRow("Tender Date")).Trim() = "" Then
                            str_TenderDate = ""
                        Else
                            str_TenderDate = CDate(NullCheckString(DRow("Tender Date")).Trim()).ToString("dd/MMM/yyyy")
                        End If
                        Str_brnNum = NullCheckString(DRow("brnNum")).Trim()
                        BsrCode = Val(NullCheckString(DRow("BSR code")).Trim())
                        Str_ChlNo = Val(NullCheckString(DRow("Challan Number")).Trim())

                        Cin = NullCheckString(DRow("CIN")).Trim()
                        createtime = NullCheckString(DRow("paymentTime").ToString).Trim

                        If str_DOP = "" Then
                            If createtime = "" Then
                                ' With no payment date and no payment time, eight characters from
                                ' position 7 of the CIN are reordered as year, month, day. For
                                ' example, "01042024" becomes "20240401".
                                Strdate = Cin.Substring(7, 8).ToString()
                                str_DOP = Strdate.Substring(4, 4) & Strdate.Substring(2, 2) & Strdate.Substring(0, 2)
                            Else
                                str_DOP = CDate(createtime).ToString("dd/MMM/yyyy")
                            End If
                            ' A formatted dd/MMM/yyyy value is 11 characters long. A shorter value
                            ' is therefore the eight-digit form, which GetNumberToDate turns into
                            ' a real date before it is formatted.
                            If str_DOP.Length < 11 Then
                                str_DOP = Mdlserveractive.GetNumberToDate(str_DOP).ToString("dd/MMM/yyyy")
                            End If
                        End If
                        If str_TenderDate = "" Then
                            If createtime = "" Then
                                Strdate = Cin.Substring(7, 8).ToString()
                                str_TenderDate = Strdate.Substring(4, 4) & Strdate.Substring(2, 2) & Strdate.Substring(0, 2)
                            Else
                                str_TenderDate = CDate(createtime).ToString("dd/MMM/yyyy")
                            End If
                            If str_TenderDate.Length < 11 Then
                                str_TenderDate = Mdlserveractive.GetNumberToDate(str_TenderDate).ToString("dd/MMM/yyyy")
                            End If
                        End If
                        ' A missing or zero BSR code is taken from the first seven characters of
                        ' the CIN, converted from text to a number on assignment.
                        If BsrCode = 0 Then

                            BsrCode = NullCheckString(DRow("CIN")).Substring(0, 7)
                        End If
                        ' A zero challan number is taken from the five CIN characters that start
                        ' at position 15.
                        If Str_ChlNo = 0 Then


                            Str_ChlNo = NullCheckString(DRow("CIN")).Substring(15, 5)

                        End If

                        ' The stamp is built from unpadded parts, so 9:05:03 is written as 9:5:3
                        ' after the date.
                        Dim strNowStamp As String = DateTime.Now.Date & " " & DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second

                        str_BankName = NullCheckString(DRow("Bank Name")).Trim()
                        Amount = Val(NullCheckString(DRow("Amount")).Trim())
                        str_SecCode = NullCheckString(DRow("SecCode")).Trim()
                        str_MajorCode = NullCheckString(DRow("majorHead")).Trim()
                        ' Nothing and an empty match both insert a new row with the next serial
                        ' number. Any match updates the existing row, which is keyed by CIN and
                        ' TAN.
                        If rows Is Nothing Then
                            MaxNo = MaxNo + 1
                            Str_InsCI = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,SecCode,MajorHead) values (" & MaxNo & ",'" & Global_TANNo & "','" & str_FinancialYear & "','" & EscapeSqlLiteral(Cin) & "','" & EscapeSqlLiteral(Str_brnNum) & "','" & str_DOP & "','" & str_TenderDate & "','" & EscapeSqlLiteral(str_BankName) & "'," & BsrCode & "," & Str_ChlNo & "," & Amount & ", '" & strNowStamp & "','" & EscapeSqlLiteral(str_SecCode) & "','" & EscapeSqlLiteral(str_MajorCode) & "')"
                        ElseIf rows.Length = 0 Then
                            MaxNo = MaxNo + 1
                            Str_InsCI = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,SecCode,MajorHead) values (" & MaxNo & ",'" & Global_TANNo & "','" & str_FinancialYear & "','" & EscapeSqlLiteral(Cin) & "','" & EscapeSqlLiteral(Str_brnNum) & "','" & str_DOP & "','" & str_TenderDate & "','" & EscapeSqlLiteral(str_BankName) & "'," & BsrCode & "," & Str_ChlNo & "," & Amount & ", '" & strNowStamp & "','" & EscapeSqlLiteral(str_SecCode) & "','" & EscapeSqlLiteral(str_MajorCode) & "')"
                        ElseIf rows.Length >= 1 Then
                            Str_InsCI = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & EscapeSqlLiteral(Str_brnNum) & "', DateofPayment ='" & str_DOP & "',TenderDate='" & str_TenderDate & "',BankName ='" & EscapeSqlLiteral(str_BankName) & "' ,BSRcode=" & BsrCode & ",ChallanNumber =" & Str_ChlNo & ",Amount =" & Amount & ",UpdateDt = '" & strNowStamp & "',SecCode='" & EscapeSqlLiteral(str_SecCode) & "',MajorHead='" & EscapeSqlLiteral(str_MajorCode) & "' WHERE cin = '" & EscapeSqlLiteral(Cin) & "' And Tanno='" & Global_TANNo & "' "
                        End If
                        ' In single-user mode each row is written as soon as its statement is
                        ' built. issuceed keeps only the outcome of the last write.
                        issuceed = ExecuteNonQuery(Str_InsCI, DatabaseComp_Main, TdsFilePath)
                    Else
                        ' A result of "0" from GetDateToNumber is treated as a missing date. The
                        ' payment time is tried next, but only when it has at least 10 characters.
                        str_DOP = GetDateToNumber(NullCheckString(DRow("Date of Payment")).Trim())
                        str_TenderDate = GetDateToNumber(NullCheckString(DRow("Tender Date")).Trim())
                        Str_brnNum = NullCheckString(DRow("brnNum")).Trim()
                        BsrCode = Val(NullCheckString(DRow("BSR code")).Trim().ToString)
                        Str_ChlNo = Val(NullCheckString(DRow("Challan Number")).Trim().ToString)
                        If str_DOP = "0" And NullCheckString(DRow("paymentTime")).Trim().ToString.Length >= 10 Then
                            str_DOP = GetDateToNumber(NullCheckString(DRow("paymentTime")).Trim())
                        End If
                        If str_TenderDate = "0" And NullCheckString(DRow("paymentTime")).Trim().ToString.Length >= 10 Then
                            str_TenderDate = GetDateToNumber(NullCheckString(DRow("paymentTime")).Trim())
                        End If

                        If BsrCode = 0 Then

                            BsrCode = NullCheckString(DRow("CIN")).Trim().ToString.Substring(0, 7)

                        End If
                        If Str_ChlNo = 0 Then


                            Str_ChlNo = NullCheckString(DRow("CIN")).Trim().ToString.Substring(15, 5)
                        End If

                        Dim strNowTime As String = DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                        str_BankName = NullCheckString(DRow("Bank Name")).Trim()
                        Amount = Val(NullCheckString(DRow("Amount")).Trim())

                        Cin = NullCheckString(DRow("cin")).Trim()
                        str_SecCode = NullCheckString(DRow("SecCode")).Trim()
                        str_MajorCode = NullCheckString(DRow("majorHead")).Trim()
                        ' Unlike the single-user path, this path checks the CIN length first. A
                        ' CIN shorter than 15 characters leaves both dates at "0" instead of
                        ' throwing.
                        Strdate = If(Cin.Length >= 15, Cin.Substring(7, 8), "")


                        ' This is the same reordering as in single-user mode. Characters 7 to 14
                        ' of the CIN, read as day, month, year, become a yyyymmdd string.
                        If str_DOP = "0" And Strdate.Length > 0 Then
                            str_DOP = Strdate.Substring(4, 4) & Strdate.Substring(2, 2) & Strdate.Substring(0, 2)

                        End If
                        If str_TenderDate = "0" And Strdate.Length > 0 Then
                            str_TenderDate = Strdate.Substring(4, 4) & Strdate.Substring(2, 2) & Strdate.Substring(0, 2)

                        End If


                        ' In web mode the statements are not run here. They are collected in
                        ' dwChallanListUpdate and sent together after the loop.
                        If File.Exists(Application.StartupPath & "\webapp.ini") Then

                            Dim objdwChallanListUpdate As New ChallanUpdate
                            ' An insert is queued when there is no match and an update when there
                            ' is exactly one. The BSR code is padded to seven digits, so 510
                            ' becomes 0000510.
                            If rows Is Nothing OrElse rows.Length = 0 Then
                                MaxNo = MaxNo + 1
                                ' CURRENT_DATE()+0 lets the database supply the creation date in
                                ' numeric form, while the time of day comes from this machine.
                                objdwChallanListUpdate.Querystr = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & MaxNo & ",'" & mdlMain.Global_TAN & "','" & str_FinancialYear & "','" & EscapeSqlLiteral(Cin) & "','" & EscapeSqlLiteral(Str_brnNum) & "','" & str_DOP & "','" & str_TenderDate & "','" & EscapeSqlLiteral(str_BankName) & "'," & BsrCode.ToString().PadLeft(7, "0"c) & "," & Str_ChlNo & "," & Amount & ",CURRENT_DATE()+0,'" & strNowTime & "','" & EscapeSqlLiteral(str_SecCode) & "','" & EscapeSqlLiteral(str_MajorCode) & "')"
                            ElseIf rows.Length = 1 Then

                                objdwChallanListUpdate.Querystr = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & EscapeSqlLiteral(Str_brnNum) & "', DateofPayment ='" & str_DOP & "',TenderDate='" & str_TenderDate & "',BankName ='" & EscapeSqlLiteral(str_BankName) & "' ,BSRcode=" & BsrCode.ToString().PadLeft(7, "0"c) & ",ChallanNumber =" & Str_ChlNo & ",Amount =" & Amount & ",UpdateDt = CURRENT_DATE() + 0,UpdateTime='" & strNowTime & "',SecCode='" & EscapeSqlLiteral(str_SecCode) & "',MajorHead='" & EscapeSqlLiteral(str_MajorCode) & "' WHERE cin = '" & EscapeSqlLiteral(Cin) & "' And Tanno='" & mdlMain.Global_TAN & "' "
                            End If
                            dwChallanListUpdate.Add(objdwChallanListUpdate)
                        Else
                            If rows Is Nothing Then
                                MaxNo = MaxNo + 1
                                Str_InsCI = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & MaxNo & ",'" & Global_TANNo & "','" & str_FinancialYear & "','" & EscapeSqlLiteral(Cin) & "','" & EscapeSqlLiteral(Str_brnNum) & "','" & str_DOP & "','" & str_TenderDate & "','" & EscapeSqlLiteral(str_BankName) & "'," & BsrCode.ToString().PadLeft(7, "0"c) & "," & Str_ChlNo & "," & Amount & ",CURRENT_DATE()+0,'" & strNowTime & "','" & EscapeSqlLiteral(str_SecCode) & "','" & EscapeSqlLiteral(str_MajorCode) & "')"
                            ElseIf rows.Length = 0 Then
                                MaxNo = MaxNo + 1
                                Str_InsCI = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & MaxNo & ",'" & Global_TANNo & "','" & str_FinancialYear & "','" & EscapeSqlLiteral(Cin) & "','" & EscapeSqlLiteral(Str_brnNum) & "','" & str_DOP & "','" & str_TenderDate & "','" & EscapeSqlLiteral(str_BankName) & "'," & BsrCode.ToString().PadLeft(7, "0"c) & "," & Str_ChlNo & "," & Amount & ",CURRENT_DATE()+0,'" & strNowTime & "','" & EscapeSqlLiteral(str_SecCode) & "','" & EscapeSqlLiteral(str_MajorCode) & "')"
                            ElseIf rows.Length >= 1 Then
                                Str_InsCI = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & EscapeSqlLiteral(Str_brnNum) & "', DateofPayment ='" & str_DOP & "',TenderDate='" & str_TenderDate & "',BankName ='" & EscapeSqlLiteral(str_BankName) & "' ,BSRcode=" & BsrCode.ToString().PadLeft(7, "0"c) & ",ChallanNumber =" & Str_ChlNo & ",Amount =" & Amount & ",UpdateDt = CURRENT_DATE() + 0,UpdateTime='" & strNowTime & "',SecCode='" & EscapeSqlLiteral(str_SecCode) & "',MajorHead='" & EscapeSqlLiteral(str_MajorCode) & "' WHERE cin = '" & EscapeSqlLiteral(Cin) & "' And Tanno='" & Global_TANNo & "' "
                            End If
                            issuceed = ExecuteNonQuery(Str_InsCI, DatabaseComp_Main, TdsFilePath)

                        End If

                    End If
                Next


                ' After the loop, all queued statements are sent in one web call. The credentials
                ' are re-read from webapp.ini in the same way as before.
                If File.Exists(Application.StartupPath & "\webapp.ini") Then
                    Dim CheckAry() As String
                    CheckAry = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                    If CheckAry.Length < 3 Then
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Function
                    End If

                    If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                        str_Url = CheckAry(0)
                        username = CheckAry(1)
                        password = CheckAry(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(CheckAry(0))
                        username = EncryptionHelper.Decrypt(CheckAry(1))
                        password = EncryptionHelper.Decrypt(CheckAry(2))
                    End If
                    ' PremUnconsumedAmt is a shared flag reset to False before each web call that
                    ' uses it.
                    PremUnconsumedAmt = False
                    Dim issucesee = UpdateDowloadedChallanLisT(str_Url, username, password, mdlMain.Global_TAN, SrNo, dwChallanListUpdate).Result()
                End If

            End If
            ' Closing the waiting indicator happens only on the normal path. The catch below
            ' closes it separately on failure.
            Application.DoEvents()
            FinishWaiting()
            Application.DoEvents()
        Catch ex As Exception
            FinishWaiting()
            ' A failure anywhere in the merge is logged, and execution continues to the final
            ' query, so the caller still receives current data.
            CreateLog(ex.Message, "frm_ChallanList", "btnProceed_Click")
        End Try

        Dim str_FinancialYearr As String
        Dim DateOfPayment As DateTime
        Dim endDateOfPayment As DateTime

        ' The year key is rebuilt from AccYear because the one computed inside the Try is not
        ' visible here. For 2024, it gives "2024-25".
        str_FinancialYearr = AccYear & "-" & (AccYear + 1).ToString.Substring(2, 2)

        ' The payment window covers the financial year, from 1 April of AccYear to 31 March of the
        ' next year. For 2024, that is 1 Apr 2024 to 31 Mar 2025.
        DateOfPayment = New Date(CInt(AccYear), 4, 1)
        endDateOfPayment = New Date(AccYear + 1, 3, 31)

        If File.Exists(Application.StartupPath & "\webapp.ini") Then
            Dim CheckAry() As String

            CheckAry = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
            If CheckAry.Length < 3 Then
                MessageBox.Show("webapp.ini does not have enough values.")
                Exit Function
            End If

            If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                str_Url = CheckAry(0)
                username = CheckAry(1)
                password = CheckAry(2)
            Else
                str_Url = EncryptionHelper.Decrypt(CheckAry(0))
                username = EncryptionHelper.Decrypt(CheckAry(1))
                password = EncryptionHelper.Decrypt(CheckAry(2))
            End If
            PremUnconsumedAmt = False
            ' In web mode the result is the single table returned for this TAN, year and payment
            ' window, wrapped in a new data set.
            Dim dtATtchedChallan As DataTable = GetDowloadedChallanListData(str_Url, username, password, mdlMain.Global_TAN, str_FinancialYearr, DateOfPayment, endDateOfPayment, PremUnconsumedAmt).Result()

            dsChallan = New DataSet
            dsChallan.Tables.Add(dtATtchedChallan)
            Return dsChallan
        Else
            ' The two query forms differ only in how the window dates are written. GetDateNumber
            ' is used for multi-user mode and StrDateFormtQuery otherwise, to match how each mode
            ' stores DateofPayment.
            If Glb_TDSType = "MULTIUSER" Then
                Str_InsCI = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & str_FinancialYearr & "' and DateofPayment>=" & GetDateNumber(DateOfPayment) & " and  DateofPayment<=" & GetDateNumber(endDateOfPayment) & " order by DateofPayment"
            Else
                Str_InsCI = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & str_FinancialYearr & "' and DateofPayment>=" & StrDateFormtQuery(DateOfPayment) & " and  DateofPayment<=" & StrDateFormtQuery(endDateOfPayment) & " order by DateofPayment"
            End If

            Return GetDataSet(Str_InsCI, DatabaseComp_Main, TdsFilePath)
        End If

    End Function


End Class
