Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Threading.Thread
Imports WebtelPostActivity
Imports Newtonsoft.Json.Linq
Imports Controllar
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports webdatacon_FY

''' <summary>
''' Lists the tax-payment challans of one TAN and financial year in a grid, and passes the ticked or
''' double-clicked challans back through ChallanArray before the form closes. Data comes from a web
''' server when webapp.ini sits beside the program, and from the local database otherwise.
''' Glb_TDSType chooses between MULTIUSER syntax with numeric dates and SINGLEUSER syntax with date
''' values. SendOption sets the picker range first. ChallenListdetails then fills the grid, and when
''' it comes back empty it calls GetandInsertChallanInTable, which downloads the portal list through
''' getchallanlist, inserts or updates rows by CIN and refills the grid through LoadDataFromDB.
''' btn_update_Click signs in to the department site, rewrites the unconsumed balances and reloads
''' through ChallenListdetails, and the shared fields str_Url, username and password are read again
''' from webapp.ini before each server call.
''' </summary>
Public Class Frm_ChallanDetails
    Dim status As String
    ''' <summary>
    ''' Holds the portal list returned by the last getchallanlist call. GetandInsertChallanInTable
    ''' copies out the rows of one assessment year and then empties it.
    ''' </summary>
    Dim dtPaymentHistory As DataTable = New DataTable()
    Dim headerCheckBox As CheckBox = New CheckBox()
    ''' <summary>
    ''' The downloaded rows for the latest assessment year. The insert-or-update loop in
    ''' GetandInsertChallanInTable walks this table, one CIN lookup per row.
    ''' </summary>
    Dim dtChallanListDownload As DataTable = New DataTable()
    Public taxdepositedNewIsTrue As Boolean = False
    Public dateofdeposit As String = ""
    ''' <summary>
    ''' Filled by SearchOSDrivePath on every ChallenListdetails call and passed straight to
    ''' MultiuserRegCheck, which decides Glb_TDSType.
    ''' </summary>
    Dim ospath As String
    ''' <summary>
    ''' The first line of TdsPath.txt or TdsPath.ini at the system drive root. If neither file
    ''' exists it keeps its last value. Only ChallenListdetails passes it to GetDataSet; the other
    ''' loads pass an empty string.
    ''' </summary>
    Dim TdsFilePath As String

    Public BankChallanNo As Double = 0, _
    BranchCode As Double = 0, _
    PrevUnconsumedAmt As Double = 0, _
     PreviouslyConsumedAmount As Double = 0,
     isLoad As Boolean = True
    ''' <summary>
    ''' Web-server address and login shared by most methods. Each one overwrites them from
    ''' webapp.ini right before its server call, so their values between calls come from whichever
    ''' method ran last.
    ''' </summary>
    Dim str_Url As String = "", username As String = "", password As String = ""
    ''' <summary>
    ''' Sets the date range used by every later load. Call it before the form fills its grid. Any
    ''' exception here is swallowed, so the pickers keep their previous values.
    ''' </summary>
    Public Sub SendOption(fromDate As Date, toDate As Date)
        Try
            ' The theme call runs first, so if it throws, the Catch also skips setting both
            ' pickers.
            Call WebControlCS.Theme.ApplyTheme(Me, MyTheme)
            Dim dt As String
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)

            ' Every later load reads dtpFrom and dtpTo for its DateofPayment bounds, so these two
            ' values decide which rows appear in the grid.
            dtpFrom.Value = fromDate
            dtpTo.Value = toDate

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Signs in to the income-tax portal and returns its challan list for Global_FYear. If the
    ''' stored ITD password is empty or the sign-in fails, the user is prompted for it again.
    ''' </summary>
    Public Function getchallanlist() As DataSet
        ' Declared as Object, so ds.Tables is resolved at run time. The local query result
        ' replaces it on each pass, while on the webapp.ini path it is created only once and
        ' Tables(0) stays the first table added.
        Dim ds As Object = New DataSet
        ' This local hides the field of the same name. The portal login goes here, while
        ' web-server credentials read later in this method are written through Me.username.
        Dim username As String = ""
        ' The ITD password handed to SignIn. It comes from the stored company row or from the
        ' login dialog.
        Dim pass As String = ""
        Dim str As String = ""
        ' The value returned on success. It is replaced by the DataSet the callee writes into
        ' params(2).
        Dim dtchallanList As New DataSet
        Try
            ' Each pass re-reads the credentials and signs in again. The loop ends only on a
            ' successful fetch (Exit While), a cancelled login dialog, a short webapp.ini, a
            ' failed list call or an exception.
            While True

                ' The company row from the web server. Its first column is read below as the ITD
                ' password, just like the local query's first column.
                Dim dt As DataTable
                ' When webencrypt.ini exists, the three lines are used as they stand. Otherwise
                ' each line is passed through EncryptionHelper.Decrypt. Line order is URL, user,
                ' password.
                If File.Exists(Application.StartupPath + "\webapp.ini") Then

                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    Dim str_Url As String, str_username As String, str_password As String
                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            str_username = line(1)
                            str_password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            str_username = EncryptionHelper.Decrypt(line(1))
                            str_password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Function
                    End If
                    MdlMain.CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")

                    ' Result blocks the calling thread until the asynchronous call finishes, so
                    ' the form does not respond during the request.
                    dt = GetCompanyListIncomeTax(str_Url, str_username, str_password, Global_TAN).Result
                    ds.Tables.Add(dt)

                Else
                    ' The local path asks mstcompany for the same two values, with the password
                    ' first so that column index 0 means the same thing on both paths.
                    ds = GetDataSet("Select ITDPassword,TANNo from mstcompany where TANNo ='" & MdlMain.Global_TAN & "'", DatabaseComp_Main, "")
                End If


                ' Column 0 is read as the ITD password. The local query lists ITDPassword first so
                ' that this index holds.
                If ds.Tables(0).Rows.Count > 0 Then
                    ' A stored password that is empty or only spaces counts as missing, because
                    ' the value is trimmed before its length is checked.
                    If Len(ds.Tables(0).Rows(0)(0).ToString.Trim) = 0 Then
                        Call FinishWaiting()

                        MsgBox("Please Enter ITD Login Password", MsgBoxStyle.Information)

                        ' The dialog opens with the TAN as the user id, and only the password
                        ' typed in it is used.
                        Dim objfrmITLogin As New frm_ITLoginDetail()
                        objfrmITLogin.txtUserid.Text = Global_TAN
                        If objfrmITLogin.ShowDialog = Windows.Forms.DialogResult.OK Then
                            username = Global_TAN
                            pass = objfrmITLogin.txtpass.Text

                            ' A new password is saved on the server through UpdateITDPassword when
                            ' webapp.ini exists, and otherwise straight into mstcompany. On both
                            ' routes the loop then goes on to SignIn with the typed value.
                            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                                Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                                If line.Length >= 3 Then
                                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                        str_Url = line(0)
                                        Me.username = line(1)
                                        password = line(2)
                                    Else
                                        str_Url = EncryptionHelper.Decrypt(line(0))
                                        Me.username = EncryptionHelper.Decrypt(line(1))
                                        password = EncryptionHelper.Decrypt(line(2))
                                    End If
                                Else
                                    MessageBox.Show("webapp.ini does not have enough values.")
                                    Exit Function
                                End If
                                ' The result of this call is not inspected. SignIn below still
                                ' uses pass from the dialog, whatever the update returned.
                                Dim result = UpdateITDPassword(str_Url, Me.username, password, Global_TANNo, pass).Result
                            Else
                                Dim cls As Object = New CTRL_General
                                ' Single quotes in the password are doubled so it fits inside the
                                ' SQL literal.
                                str = "update mstcompany set ITDPassword= '" & pass.Replace("'", "''") & "'" _
                                & " where TANNo ='" & MdlMain.Global_TAN & "'"
                                cls.ExecuteNonQuery(str, Global_FYear, DatabaseComp_Main)

                            End If

                        Else
                            ' A cancelled dialog leaves through Exit Function, so the caller gets
                            ' Nothing instead of a DataSet.
                            Exit Function
                        End If

                    Else
                        ' Concatenating with "" turns a DBNull column into an empty string, so
                        ' ToString never sees a null value.
                        username = (ds.Tables(0).Rows(0)("TANNo") & "").ToString
                        pass = (ds.Tables(0).Rows(0)("ITDPassword") & "").ToString

                    End If
                End If

                ' DoEvents lets the form repaint before and after StartWaiting, because the
                ' blocking calls that follow hold up the message loop.
                System.Windows.Forms.Application.DoEvents()
                Call StartWaiting("Please wait record importing..")
                System.Windows.Forms.Application.DoEvents()
                ' A new PostActivity is created on every pass, so each sign-in attempt starts from
                ' a fresh object.
                objPostActivity_IncomTax = New PostActivity("WebTelUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
                ' This local hides the field of the same name. It only fills the last slot of the
                ' argument array.
                Dim status As String = ""
                ' The callee's results are read back from this same array. After a failed SignIn,
                ' slot 4 holds the error text.
                Dim params As Object() = New Object() {username, pass, "", "", status}
                ' When no company row was found, username and pass keep their earlier values,
                ' which are empty on the first pass, and SignIn is tried with them.
                If objPostActivity_IncomTax.CallMethod("SignIn", params) Then

                    ' New argument layout: slot 2 receives the challan DataSet and slot 3 the
                    ' error text.
                    params = New Object() {username, Global_FYear.ToString, dtchallanList, status}
                    ' The financial year goes in as text, for example "2023" when Global_FYear is
                    ' 2023.
                    If objPostActivity_IncomTax.CallMethod("GetChallan_Download_Json", params) Then

                        ' The callee wrote the challan DataSet into the array slot, so it must be
                        ' read back from params and not from the local that was passed in.
                        dtchallanList = params(2)
                        Exit While

                    Else
                        ' A failed list call is not retried. The user sees the error and the
                        ' caller gets Nothing.
                        Dim strerror As String = params(3).ToString()
                        Call FinishWaiting()
                        MessageBox.Show("Unable to get Challan List" & ", Error : " & strerror)
                        Exit Function
                    End If
                Else

                    Dim strerror As String = params(4).ToString()
                    Call FinishWaiting()
                    MessageBox.Show("Unable to Login department" & ", Error : " & strerror)

                    ' The dialog opens with the password that just failed, so the user can correct
                    ' it instead of typing it again.
                    Dim objfrmITLogin As New frm_ITLoginDetail()
                    objfrmITLogin.txtUserid.Text = Global_TAN
                    objfrmITLogin.txtpass.Text = pass

                    ' Cancelling here returns Nothing. Confirming stores the new password and goes
                    ' round the loop to try SignIn again.
                    If objfrmITLogin.ShowDialog = Windows.Forms.DialogResult.OK Then
                        username = Global_TAN
                        pass = objfrmITLogin.txtpass.Text

                        If File.Exists(Application.StartupPath + "\webapp.ini") Then
                            Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                            If line.Length >= 3 Then
                                If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                    str_Url = line(0)
                                    Me.username = line(1)
                                    password = line(2)
                                Else
                                    str_Url = EncryptionHelper.Decrypt(line(0))
                                    Me.username = EncryptionHelper.Decrypt(line(1))
                                    password = EncryptionHelper.Decrypt(line(2))
                                End If
                            Else
                                MessageBox.Show("webapp.ini does not have enough values.")
                                Exit Function
                            End If
                            Dim result = UpdateITDPassword(str_Url, Me.username, password, Global_TANNo, pass).Result
                            ' Either outcome goes round the loop again. Continue While only skips
                            ' the rest of this pass, which is already empty.
                            If result = 1 Then
                                Continue While
                            End If
                        Else
                            ' On the local path the new password is written to mstcompany, and the
                            ' next pass reads it back from there through the query above.
                            Dim cls As Object = New CTRL_General
                            str = "update mstcompany set ITDPassword= '" & pass.Replace("'", "''") & "'" _
                            & " where TANNo ='" & MdlMain.Global_TAN & "'"
                            cls.ExecuteNonQuery(str, Global_FYear, DatabaseComp_Main)
                        End If

                    Else

                        ' A cancelled retry dialog returns Nothing to the caller.
                        Exit Function
                    End If

                End If

            End While

        Catch ex As Exception
            ' Ending the wait state here keeps it from staying up after an exception. Only the
            ' message is logged.
            FinishWaiting()
            CreateLog("Exception = " & ex.Message, Me.Name, "btnReceiptNo_Click")
        End Try
        ' Every Exit Function path returns Nothing, while an exception returns the empty DataSet
        ' from the start. Callers must check for both.
        Return dtchallanList

    End Function

    ''' <summary>
    ''' Returns the stored challans of the current financial year paid within the picker range. Any
    ''' exception is swallowed and an empty DataSet is returned.
    ''' </summary>
    Public Function GetDownlodedChallan() As DataSet
        Dim Strsql As String = ""
        Dim DSChallan As New DataSet()
        Dim dt As String = ""
        Try


            ' The financial year label. Example: a Global_FYear of 2023 gives "2023" & "-" & "24"
            ' = "2023-24", the form stored in FinancialYear.
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)

            ' Here the three webapp.ini lines are used as they stand, and EncryptionHelper.Decrypt
            ' is not called, whether or not webencrypt.ini exists.
            If File.Exists(Application.StartupPath + "\webapp.ini") Then

                Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")

                If line.Length >= 3 Then
                    str_Url = line(0)
                    username = line(1)
                    password = line(2)
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Function
                End If

                ' False asks for every challan in the range. It matches the local query below,
                ' which has no UnconsumedAmt>0 filter.
                PremUnconsumedAmt = False

                ' The server receives the same TAN, year and picker range that the local query
                ' below filters on.
                Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
                DSChallan.Tables.Add(theTable)

            Else
                If Glb_TDSType = "MULTIUSER" Then
                    ' MULTIUSER uses MySQL syntax with dates stored as numbers (GetDateNumber).
                    ' The other mode uses Access/Jet syntax with date values. Both bounds are
                    ' inclusive.
                    Strsql = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " order by DateofPayment"
                Else
                    Strsql = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " order by DateofPayment"
                End If


                ' The local query replaces the DataSet created at the start, so the result is
                ' whatever GetDataSet returns.
                DSChallan = GetDataSet(Strsql, DatabaseComp_Main, "")

            End If

        Catch ex As Exception
        End Try

        Return DSChallan

    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' SQL literal. Nothing and DBNull
    ''' become an empty string.
    ''' </summary>
    Private Shared Function QuoteText(ByVal value As Object) As String
        ' Example: a value of ab'c becomes ab''c, which SQL reads back as ab'c inside quotes.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Replaces every occurrence, ignoring case (vbTextCompare, start 1, count -1). The return type
    ''' is Object.
    ''' </summary>
    Public Function xplace(ByRef WhatStr As String, _
              ByRef findStr As String, _
              ByRef repStr As String)
        ' Example: xplace("A-b-C", "-", "") gives "AbC". Because the comparison ignores case,
        ' searching for "a" also removes "A".
        xplace = Replace(WhatStr, findStr, repStr, 1, -1, vbTextCompare)
    End Function

    ''' <summary>
    ''' Removes dashes and dots and left-pads with zeros to num characters. Example: AddZero("42",
    ''' 5) gives "00042". A minus sign is dropped, so a negative value loses its sign.
    ''' </summary>
    Public Function AddZero(ByRef str_Renamed As String, ByRef num As Short) As String
        ' The parameter is ByRef, so a variable passed in is left holding the stripped value. The
        ' callers in this form pass expressions, so nothing of theirs changes.
        str_Renamed = Trim(xplace(str_Renamed, "-", ""))
        Dim paddedValue As String
        paddedValue = ""
        ' Values shorter than the width are padded on the left. Values at or over the width go to
        ' the Else branch and are cut from the left.
        If Len(str_Renamed) < num Then
            If num > 12 Then
                ' Only for widths above 12: the value gets exactly two decimals without digit
                ' grouping before the dot is removed. Example: "1234.5" becomes "1234.50", then
                ' "123450", then zero-padded.
                str_Renamed = FormatNumber(str_Renamed, 2, , , TriState.False)
                ' Adds ".00" whenever the formatted text has no dot, so removing the dot below
                ' leaves two trailing digits either way.
                If InStr(1, str_Renamed, ".") <= 0 Then
                    str_Renamed = str_Renamed & ".00"
                End If
            End If
            ' For widths of 12 or less, the dot is simply removed. Example: "4.2" with width 5
            ' becomes "42" and then "00042".
            str_Renamed = xplace(str_Renamed, ".", "")
            ' Padding is built from spaces that are then turned into zeros. Any space inside the
            ' value also becomes a zero.
            paddedValue = IIf(Len(str_Renamed) = num, str_Renamed, xplace(Space(num - Len(str_Renamed)) + str_Renamed, " ", "0"))
        Else
            ' Example: "123456" with width 5 is cut to "12345". A value exactly as wide as num
            ' comes back unchanged.
            str_Renamed = xplace(str_Renamed, ".", "")
            str_Renamed = Mid(xplace(str_Renamed, ".", ""), 1, num)
            paddedValue = IIf(Len(str_Renamed) = num, str_Renamed, xplace(Space(num - Len(str_Renamed)) + str_Renamed, " ", "0"))
        End If
        Return paddedValue
    End Function
    ''' <summary>
    ''' Asks TRACES for the unconsumed balance of each challan in the range and writes it back.
    ''' Challans the reply does not mention end with 0. Then the grid is reloaded.
    ''' </summary>
    Private Sub btn_update_Click(sender As Object, e As EventArgs) Handles btn_update.Click
        Try
            CreateLog("Start", "", "")
            Dim dt As String
            ' Financial year label, for example "2023-24". It scopes both the list sent to the
            ' department site and the update statements built below.
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)
            Dim strSql As String = ""
            Dim dtUnconsumed As New DataSet
            ' On the server path the full range list is fetched, without the unconsumed filter,
            ' and used as the input list for the department call.
            If File.Exists(Application.StartupPath + "\webapp.ini") Then

                Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                If line.Length >= 3 Then
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = line(0)
                        username = line(1)
                        password = line(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(line(0))
                        username = EncryptionHelper.Decrypt(line(1))
                        password = EncryptionHelper.Decrypt(line(2))
                    End If
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Sub
                End If
                PremUnconsumedAmt = False

                Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
                dtUnconsumed.Tables.Add(theTable)
                CreateLog("strQuery=" & strSql, "", "")
            Else

                ' The same range query as GetDownlodedChallan. It supplies the challans whose
                ' balances the department call looks up.
                If Glb_TDSType = "MULTIUSER" Then
                    strSql = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " order by DateofPayment"
                Else
                    strSql = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " order by DateofPayment"
                End If
                CreateLog("strQuery=" & strSql, "", "")
                dtUnconsumed = GetDataSet(strSql, DatabaseComp_Main, "")
            End If




            ' A result with one table goes on even if that table is empty. Only a missing DataSet
            ' or one with no table stops here.
            If dtUnconsumed IsNot Nothing AndAlso dtUnconsumed.Tables.Count > 0 Then

                Dim gotoTDS As Boolean = False

                ' A separate PostActivity from the one getchallanlist uses. It is created on every
                ' click before the sign-in check.
                objPostActivity = New PostActivity("WebTelUserControl", "testRequest.TracesDashboard.DITOperation", "TDS")
                Dim sParams() As String = New String() {}
                ' DirectCast throws unless CallMethod returns a boxed Boolean. The outer Catch
                ' then only logs, and the click does nothing more.
                gotoTDS = DirectCast(objPostActivity.CallMethod("AllreadyLogedIN", sParams), Boolean)
                If gotoTDS = False Then
                    objfrm_DepartmentLogin = New frm_DepartmentLogin()
                    ' The login dialog is shown only when stored credentials exist. IsLoggedIn is
                    ' read either way. As for generation's overbooked-challan check, the sign-in
                    ' loads no certificates.
                    OverbookedChallan = True
                    If objfrm_DepartmentLogin.IsCredential Then
                        objfrm_DepartmentLogin.ShowDialog()
                    End If
                    OverbookedChallan = False
                    ' IsLoggedIn is read even when the dialog was not shown, so without stored
                    ' credentials the outcome is whatever the new form reports.
                    gotoTDS = objfrm_DepartmentLogin.IsLoggedIn
                End If

                If gotoTDS = True Then

                    CreateLog("IsLogedIn=true", "", "")
                    ' Global flag. Later in this method and in ChallenListdetails it decides
                    ' whether the last unconsumed-update time is shown.
                    TraceLogin = True
                    Dim msg As String = ""
                    Dim dtUnconsumed11 As New DataTable

                    ' Slot 0 is the input list, slot 1 receives the unconsumed rows, slot 2
                    ' receives the error text.
                    Dim params As Object() = {dtUnconsumed.Tables(0), dtUnconsumed11, msg}
                    ' On failure the callee's message from slot 2 is shown, with a standard text
                    ' when that message is empty. The balances stay as they were.
                    If objPostActivity.CallMethod("Get_UnconsumedChallanDetail", params) = False Then
                        CreateLog("status=false", "", "")
                        ' params always has three slots here, so this test always passes.
                        If params.Length > 0 Then
                            msg = params(2)

                            If msg.Length > 0 Then
                                MessageBox.Show(msg, "Web-e-TDS")
                            Else
                                MessageBox.Show("Unable to get unconsumed challan.", "Web-e-TDS")
                            End If
                        End If

                    Else
                        CreateLog("status=true", "", "")
                        CreateLog("update", "", "")
                        ' With webapp.ini present, the statements are collected in clist and sent
                        ' in one batch. Otherwise each one runs against the local database in the
                        ' Else branch.
                        If File.Exists(Application.StartupPath + "\webapp.ini") Then
                            Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                            If line.Length >= 3 Then
                                If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                    str_Url = line(0)
                                    username = line(1)
                                    password = line(2)
                                Else
                                    str_Url = EncryptionHelper.Decrypt(line(0))
                                    username = EncryptionHelper.Decrypt(line(1))
                                    password = EncryptionHelper.Decrypt(line(2))
                                End If
                            Else
                                MessageBox.Show("webapp.ini does not have enough values.")
                                Exit Sub
                            End If


                            Dim clist As New List(Of ChallanUpdate)()

                            Dim cup As New ChallanUpdate()
                            ' Every unconsumed amount for this TAN and year is zeroed first, and
                            ' the returned rows then set their own amount. This query must stay
                            ' ahead of the per-row updates in clist, or the zeroing would wipe
                            ' them.
                            cup.Querystr = "UPDATE DowloadedChallan SET  UnconsumedAmt  = 0  WHERE Tanno='" & Global_TAN & "' and FinancialYear='" & dt & "'"
                            clist.Add(cup)


                            ' The unconsumed rows are read back from slot 1, which the callee
                            ' filled, and not from the local passed in.
                            If params.Length > 0 Then
                                dtUnconsumed11 = params(1)
                            End If

                            ' The batch is sent only when the reply has rows, so an empty reply
                            ' leaves every stored balance on the server unchanged, the zeroing
                            ' statement included.
                            If dtUnconsumed11 IsNot Nothing AndAlso dtUnconsumed11.Rows.Count > 0 Then
                                Dim intCount As Integer = dtUnconsumed11.Rows.Count - 1

                                ' One UPDATE per returned row. A row whose six key values match no
                                ' stored challan updates nothing.
                                For i As Integer = 0 To intCount

                                    ' The time parts are not zero-padded: 09:05:07 is stored as
                                    ' "9:5:7".
                                    Dim t As String = DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                    Dim c As New ChallanUpdate
                                    ' A row is matched on BSR code, challan number, amount,
                                    ' payment date, TAN and year. CURRENT_DATE() + 0 stores today
                                    ' as a yyyymmdd number, the same numeric form the MULTIUSER
                                    ' queries use.
                                    c.Querystr = "UPDATE DowloadedChallan SET  UnconsumedAmt  = " & Val(dtUnconsumed11.Rows(i)("UnconsumedAmt")) & " , UpdateDtUnconsumed = CURRENT_DATE() + 0, UpdateTimeUnconsumed='" & t & "' " _
                                                 & " WHERE BSRCode=" & Val(dtUnconsumed11.Rows(i)("BSRCode")) & " and ChallanNumber=" & Val(dtUnconsumed11.Rows(i)("ChallanNumber")) & "" _
                                                 & " and Amount=" & Val(dtUnconsumed11.Rows(i)("Amount")) & " and dateOfPayment=" & Val(dtUnconsumed11.Rows(i)("dateOfPayment")) & " and Tanno='" & QuoteText(dtUnconsumed11.Rows(i)("Tanno")) & "' and FinancialYear='" & QuoteText(dtUnconsumed11.Rows(i)("FinancialYear")) & "'"


                                    clist.Add(c)
                                Next

                                ' The result is not inspected. The grid reload below runs whatever
                                ' the server returned.
                                Dim result = UpdateDowloadedChallanLisT(str_Url, username, password, Global_TAN, dt, clist).Result
                            End If

                        Else
                            ' Same zero-then-set order as the server batch. The zeroing must run
                            ' before the loop below.
                            strSql = "UPDATE DowloadedChallan SET  UnconsumedAmt  = 0  WHERE Tanno='" & Global_TAN & "' and FinancialYear='" & dt & "'"

                            ' The zeroing runs before the reply is checked, so on the local path
                            ' an empty reply leaves every balance of this TAN and year at 0.
                            ExecuteNonQuery(strSql, DatabaseComp_Main, "")
                            CreateLog("update Sql" & strSql, "", "")
                            If params.Length > 0 Then
                                dtUnconsumed11 = params(1)
                            End If


                            If dtUnconsumed11 IsNot Nothing AndAlso dtUnconsumed11.Rows.Count > 0 Then
                                CreateLog("dtUnconsumed have data", "", "")
                                Dim abc As Integer = dtUnconsumed11.Rows.Count - 1

                                For i As Integer = 0 To abc


                                    ' The mode is checked again for each row, and it decides how
                                    ' the update date and the payment-date match are written.
                                    If Glb_TDSType = "MULTIUSER" Then
                                        CreateLog("updating  data", "", "")
                                        Dim t As String = DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                        ' In MULTIUSER the payment date is matched as a number
                                        ' through Val, the same numeric form the range queries
                                        ' use.
                                        ExecuteNonQuery("UPDATE DowloadedChallan SET  UnconsumedAmt  = " & Val(dtUnconsumed11.Rows(i)("UnconsumedAmt")) & " , UpdateDtUnconsumed = CURRENT_DATE() + 0, UpdateTimeUnconsumed='" & t & "' " _
                                                        & " WHERE BSRCode=" & Val(dtUnconsumed11.Rows(i)("BSRCode")) & " and ChallanNumber=" & Val(dtUnconsumed11.Rows(i)("ChallanNumber")) & "" _
                                                        & " and Amount=" & Val(dtUnconsumed11.Rows(i)("Amount")) & " and dateOfPayment=" & Val(dtUnconsumed11.Rows(i)("dateOfPayment")) & " and Tanno='" & QuoteText(dtUnconsumed11.Rows(i)("Tanno")) & "' and FinancialYear='" & QuoteText(dtUnconsumed11.Rows(i)("FinancialYear")) & "'", DatabaseComp_Main, "")


                                    Else

                                        ' The date part follows the current culture's short date
                                        ' format, and the time is unpadded.
                                        Dim t1 As String = DateTime.Now.Date & " " & DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                        ' Jet date literals between # signs are read month first,
                                        ' hence MM/dd/yyyy.
                                        ExecuteNonQuery("UPDATE DowloadedChallan SET  UnconsumedAmt  = " & Val(dtUnconsumed11.Rows(i)("UnconsumedAmt")) & " , UpdateDtUnconsumed= '" & t1 & "' " _
                                                        & " WHERE BSRCode=" & Val(dtUnconsumed11.Rows(i)("BSRCode")) & " and ChallanNumber=" & Val(dtUnconsumed11.Rows(i)("ChallanNumber")) & "" _
                                                        & " and Amount=" & Val(dtUnconsumed11.Rows(i)("Amount")) & " and dateOfPayment=#" & Format(CDate(dtUnconsumed11.Rows(i)("dateOfPayment")), "MM/dd/yyyy") & "# and Tanno='" & QuoteText(dtUnconsumed11.Rows(i)("Tanno")) & "' and FinancialYear='" & QuoteText(dtUnconsumed11.Rows(i)("FinancialYear")) & "'", DatabaseComp_Main, "")

                                    End If

                                Next
                            End If
                        End If
                        CreateLog("ChallenListdetails start", "", "")
                        ' Reloads the grid and the unconsumed label so the new balances show at
                        ' once.
                        ChallenListdetails()
                        CreateLog("ChallenListdetails end", "", "")
                    End If

                End If

            End If
            ' Reached after a failed or skipped TRACES login. The last update time is then shown
            ' only if some row was updated before.
            If TraceLogin = True Then
                CreateLog("TraceLogin true", "", "")
            Else
                CreateLog("TraceLogin false", "", "")
                Dim strCal As String = ""
                Dim dtUpdateDtUnconsumed As New DataSet
                If File.Exists(Application.StartupPath + "\webapp.ini") Then
                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If
                    ' A global flag set just before GetDowloadedChallanAlldata. This method never
                    ' clears it.
                    UpdateDtUnconsumedval = True
                    ' Every stored challan of this TAN and year is fetched. Any row at all means
                    ' some balance has been written before.
                    Dim theTable As DataTable = GetDowloadedChallanAlldata(str_Url, username, password, Global_TAN, dt).Result
                    dtUpdateDtUnconsumed.Tables.Add(theTable)
                Else
                    If Glb_TDSType = "MULTIUSER" Then
                        ' In MULTIUSER a zero update date means never updated. In the other mode a
                        ' Null means never updated.
                        strCal = "Select * from DowloadedChallan where UpdateDtUnconsumed<>0 and TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "'  "
                    Else
                        strCal = "Select * from DowloadedChallan where UpdateDtUnconsumed is Not Null and TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' "
                    End If
                    CreateLog("sql1= " & strCal, "", "")
                    dtUpdateDtUnconsumed = GetDataSet(strCal, DatabaseComp_Main, "")
                End If
                ' And evaluates both sides, so a DataSet with no table throws at Tables(0). The
                ' outer Catch then only logs it.
                If dtUpdateDtUnconsumed.Tables.Count > 0 And dtUpdateDtUnconsumed.Tables(0).Rows.Count > 0 Then

                    ' The label then shows the latest stored update time, even though no new
                    ' balances came in during this click.
                    getdateUnconsumed()
                Else
                    ' Shown when no row has ever received an unconsumed update.
                    lblUnconsumedMessage.Text = "Data of Unused Challans are not imported yet."
                End If
            End If

        Catch ex As Exception
            CreateLog("Exception=" & ex.Message.ToString, "", "")

        End Try
    End Sub
    ''' <summary>
    ''' Shows the most recent unconsumed-balance update on lblUnconsumedMessage and returns that
    ''' label text. If no row has a usable date, the label keeps its previous text, and that text is
    ''' returned. Returns Nothing on exception.
    ''' </summary>
    Public Function getdateUnconsumed() As String
        Try
            Dim ds, dsUnconsumed As New DataSet
            Dim dtUnconsumed As New DataTable
            Dim strSql As String = ""
            Dim dt As String = ""
            ' Financial year label, for example "2023-24", the only filter besides the TAN.
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                If line.Length >= 3 Then
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = line(0)
                        username = line(1)
                        password = line(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(line(0))
                        username = EncryptionHelper.Decrypt(line(1))
                        password = EncryptionHelper.Decrypt(line(2))
                    End If
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Function
                End If
                ' The server returns the latest unconsumed-update stamp for this TAN and year.
                Dim theTable As DataTable = getdateUnconsumedData(str_Url, username, password, Global_TAN, dt).Result
                dsUnconsumed.Tables.Add(theTable)
            Else
                ' SINGLEUSER uses Access TOP 1, and MULTIUSER uses MySQL LIMIT 1. Either way only
                ' the first row after descending date order is read below.
                If Glb_TDSType = "SINGLEUSER" Then
                    strSql = "Select distinct top 1 UpdateDtUnconsumed from DowloadedChallan WHERE tanno='" & Global_TAN & "' And FinancialYear = '" & dt & "' order by UpdateDtUnconsumed Desc"
                Else
                    strSql = "Select distinct UpdateDtUnconsumed,UpdateTimeUnconsumed  from DowloadedChallan where tanno='" & Global_TAN & "' And FinancialYear = '" & dt & "' order by UpdateDtUnconsumed Desc,UpdateTimeUnconsumed limit 1"
                End If

                dsUnconsumed = GetDataSet(strSql, DatabaseComp_Main, "")
            End If
            ' If no table came back, dtUnconsumed stays the empty table created above, and the
            ' label is left alone.
            If dsUnconsumed IsNot Nothing AndAlso dsUnconsumed.Tables.Count > 0 Then
                dtUnconsumed = dsUnconsumed.Tables(0)
            End If
            Dim strD As String = ""
            Dim dtstart As DateTime
            Dim TempTimeD As New TimeSpan
            If dtUnconsumed IsNot Nothing AndAlso dtUnconsumed.Rows.Count > 0 Then

                If Glb_TDSType = "MULTIUSER" Then
                    ' The MULTIUSER date is a number. Lengths of 0 or 1 and the value 0 all count
                    ' as no date.
                    If dtUnconsumed.Rows(0)("UpdateDtUnconsumed").ToString.Length > 1 Then

                        If Val(dtUnconsumed.Rows(0)("UpdateDtUnconsumed").ToString) <> 0 Then
                            ' Assigning the returned date to a String uses the current culture's
                            ' date format, and the stored time text is then appended.
                            strD = GetNumberToDate(dtUnconsumed.Rows(0)("UpdateDtUnconsumed"))
                            strD = strD & " " & dtUnconsumed.Rows(0)("UpdateTimeUnconsumed").ToString
                        End If
                    End If
                    If strD.Length = 0 Then
                        TimeSpan.TryParse(dtUnconsumed.Rows(0)("UpdateTimeUnconsumed").ToString, TempTimeD)

                    ElseIf strD.Length > 0 Then

                        ' If the stored time does not parse, TempTimeD becomes zero and getAmPM
                        ' receives 0, 0 and 0.
                        TimeSpan.TryParse(dtUnconsumed.Rows(0)("UpdateTimeUnconsumed").ToString, TempTimeD)
                        lblUnconsumedMessage.Text = "Last Unconsumed Challan Update Date is " & strD & " " & getAmPM(TempTimeD.Hours, TempTimeD.Minutes, TempTimeD.Seconds) & "."
                    End If
                Else


                    ' A DBNull date gives an empty string, so strD stays empty and the label is
                    ' not changed here.
                    If dtUnconsumed.Rows(0)("UpdateDtUnconsumed").ToString.Length > 0 Then
                        strD = CDate(dtUnconsumed.Rows(0)("UpdateDtUnconsumed"))
                    End If

                    If (strD.Length > 0) Then
                        ' The hour, minute and second come from the stored value itself, because
                        ' the local update writes date and time as one text.
                        dtstart = CDate(dtUnconsumed.Rows(0)("UpdateDtUnconsumed"))
                        lblUnconsumedMessage.Text = "Last Unconsumed Challan Update Date is " & CDate(dtUnconsumed.Rows(0)("UpdateDtUnconsumed")) & " " & getAmPM(dtstart.Hour, dtstart.Minute, dtstart.Second) & "."

                    ElseIf strD.Length = 0 Then
                        ' For a DBNull date CDate throws here, so the Catch logs it and the
                        ' function returns Nothing.
                        dtstart = CDate(dtUnconsumed.Rows(0)("UpdateDtUnconsumed"))
                    End If
                End If
            End If

            ' Returns whatever the label now holds, which may be the text set earlier by another
            ' method.
            getdateUnconsumed = lblUnconsumedMessage.Text


            dsUnconsumed = Nothing

        Catch ex As Exception
            CreateLog(ex.Message, "frm_ChallanList", "getdate")
        End Try
    End Function

    ''' <summary>
    ''' Shows on lblMessage the later of the create and update stamps of the stored challans, and
    ''' returns the label text. Returns Nothing on exception.
    ''' </summary>
    Public Function getdate() As String

        Try
            Dim ds As New DataSet
            Dim strSql As String = ""
            Dim dt As String = ""
            ' Financial year label, for example "2023-24". Only rows with this year and the
            ' current TAN count.
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                If line.Length >= 3 Then
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = line(0)
                        username = line(1)
                        password = line(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(line(0))
                        username = EncryptionHelper.Decrypt(line(1))
                        password = EncryptionHelper.Decrypt(line(2))
                    End If
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Function
                End If
                ' On the server path the create and update stamps come back in the same columns
                ' the local queries select.
                Dim theTable As DataTable = GetUpdateCreateDate(str_Url, username, password, Global_TAN, dt).Result
                ds.Tables.Add(theTable)
            Else
                ' Only the first row after this ordering is read below. SINGLEUSER selects only
                ' the two dates, and MULTIUSER adds the two time columns.
                If Glb_TDSType = "SINGLEUSER" Then
                    strSql = "Select distinct top 1 CreateDt, UpdateDt from  DowloadedChallan WHERE tanno='" & Global_TAN & "' And FinancialYear = '" & dt & "' order by CreateDt, UpdateDt Desc"
                Else
                    strSql = "Select distinct CreateDt,UpdateDt,CreateTime,UpdateTime from DowloadedChallan where tanno='" & Global_TAN & "' And FinancialYear = '" & dt & "' order by CreateDt,UpdateDt,CreateTime,UpdateTime limit 1"
                End If
                ds = GetDataSet(strSql, DatabaseComp_Main, "")
            End If


            Dim dtUpdateCreate As New DataTable


            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                dtUpdateCreate = ds.Tables(0)

            End If


            Dim strD As String = ""
            Dim strD1 As String = ""
            Dim dtstart As DateTime
            Dim TempTimeD As New TimeSpan


            If dtUpdateCreate IsNot Nothing AndAlso dtUpdateCreate.Rows.Count > 0 Then
                If Glb_TDSType = "MULTIUSER" Then
                    ' A length above 1 and a value other than 0 together mark a real numeric date.
                    ' Values such as "0" or "" are skipped.
                    If dtUpdateCreate.Rows(0)("CreateDt").ToString.Length > 1 Then

                        If Val(dtUpdateCreate.Rows(0)("CreateDt").ToString) <> 0 Then
                            strD = GetNumberToDate(dtUpdateCreate.Rows(0)("CreateDt"))
                            strD = strD & " " & dtUpdateCreate.Rows(0)("CreateTime").ToString
                        End If

                    End If
                    If dtUpdateCreate.Rows(0)("UpdateDt").ToString.Length > 1 Then

                        If Val(dtUpdateCreate.Rows(0)("UpdateDt").ToString) <> 0 Then
                            strD1 = GetNumberToDate(dtUpdateCreate.Rows(0)("UpdateDt"))
                            strD1 = strD1 & " " & dtUpdateCreate.Rows(0)("UpdateTime").ToString
                        End If


                    End If

                    ' When only the update stamp exists, or neither does, lblMessage keeps its
                    ' earlier text.
                    If strD.Length > 0 AndAlso strD1.Length = 0 Then
                        TimeSpan.TryParse(dtUpdateCreate.Rows(0)("CreateTime").ToString, TempTimeD)
                        ' The create time is parsed separately, so its AM or PM suffix comes from
                        ' CreateTime, not from the text in strD.
                        lblMessage.Text = " Last Challan From ITD Update Date is " & strD & " " & getAmPM(TempTimeD.Hours, TempTimeD.Minutes, TempTimeD.Seconds) & "."
                    ElseIf strD.Length > 0 AndAlso strD1.Length > 0 Then

                        ' Both strings are parsed back with CDate in the current culture, so they
                        ' must keep the culture's date format.
                        If CDate(strD) > CDate(strD1) Then
                            TimeSpan.TryParse(dtUpdateCreate.Rows(0)("CreateTime").ToString, TempTimeD)
                            lblMessage.Text = "Last Challan From ITD Update Date is " & strD & " " & getAmPM(TempTimeD.Hours, TempTimeD.Minutes, TempTimeD.Seconds) & "."

                        Else
                            ' Equal stamps fall to this branch, so on a tie the update stamp is
                            ' shown.
                            TimeSpan.TryParse(dtUpdateCreate.Rows(0)("UpdateTime").ToString, TempTimeD)

                            lblMessage.Text = "Last Challan From ITD Update Date is " & strD1 & " " & getAmPM(TempTimeD.Hours, TempTimeD.Minutes, TempTimeD.Seconds) & "."
                        End If
                    End If

                Else


                    ' In the non-MULTIUSER mode the columns hold date values. CDate turns them
                    ' into text in the current culture's format.
                    If dtUpdateCreate.Rows(0)("CreateDt").ToString.Length > 0 Then
                        strD = CDate(dtUpdateCreate.Rows(0)("CreateDt"))
                    End If

                    If dtUpdateCreate.Rows(0)("UpdateDt").ToString.Length > 0 Then
                        strD1 = CDate(dtUpdateCreate.Rows(0)("UpdateDt"))

                    End If


                    ' Same rule as above: the create stamp alone, or the later of the two. Hour,
                    ' minute and second come from the chosen date value.
                    If (strD.Length > 0 AndAlso strD1.Length = 0) Then
                        dtstart = CDate(dtUpdateCreate.Rows(0)("CreateDt"))
                        lblMessage.Text = "Last Challan From ITD Update Date  is " & CDate(dtUpdateCreate.Rows(0)("CreateDt")) & " " & getAmPM(dtstart.Hour, dtstart.Minute, dtstart.Second) & "."

                    ElseIf strD.Length > 0 AndAlso strD1.Length > 0 Then

                        ' A tie again goes to the update stamp in the Else branch.
                        If CDate(strD) > CDate(strD1) Then
                            dtstart = CDate(dtUpdateCreate.Rows(0)("CreateDt"))
                            lblMessage.Text = "Last Challan From ITD Update Date is " & CDate(dtUpdateCreate.Rows(0)("CreateDt")) & " " & getAmPM(dtstart.Hour, dtstart.Minute, dtstart.Second) & "."
                        Else
                            dtstart = CDate(dtUpdateCreate.Rows(0)("UpdateDt"))
                            lblMessage.Text = "Last Challan From ITD Update Date is " & CDate(dtUpdateCreate.Rows(0)("UpdateDt")) & " " & getAmPM(dtstart.Hour, dtstart.Minute, dtstart.Second) & "."
                        End If
                    End If
                End If
            End If
            ' Returns the label text, which is unchanged when no stamp qualified.
            getdate = lblMessage.Text

            ds = Nothing
        Catch ex As Exception
            CreateLog(ex.Message, "frm_ChallanList", "getdate")
        End Try
    End Function
    ''' <summary>
    ''' Loads the grid for the picker range. If nothing is found, it downloads from the portal
    ''' instead.
    ''' </summary>
    Public Sub ChallenListdetails()
        Try
            ' DoEvents around StartWaiting lets the wait indicator paint before the blocking work
            ' begins.
            System.Windows.Forms.Application.DoEvents()
            Call StartWaiting("Please wait record is loading..")
            System.Windows.Forms.Application.DoEvents()

            Dim dtChallanList As DataTable
            Dim strQuery As String = ""
            Dim Dspath As String = ""
            Dim DSChallanList As New DataSet
            Dim dt As String = ""

            ' Financial year label, for example "2023-24", used by every query and server call
            ' below.
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)

            ospath = SearchOSDrivePath()
            ' Recomputed on every call. It picks the MULTIUSER or SINGLEUSER query syntax and date
            ' storage used everywhere on this form.
            Glb_TDSType = MultiuserRegCheck(ospath)
            ' The root of the system drive, for example "C:\". TdsPath.txt is preferred over
            ' TdsPath.ini, and only the first line is used.
            Dspath = Strings.Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3)

            If IO.File.Exists(Dspath & "TdsPath.txt") Then
                SR = New StreamReader(Dspath & "TdsPath.txt")
                ' Only the first line is kept. When neither file exists, TdsFilePath keeps its
                ' earlier value.
                TdsFilePath = (SR.ReadLine())
                SR.Close()
                SR.Dispose()
            ElseIf IO.File.Exists(Dspath & "TdsPath.ini") Then
                SR = New StreamReader(Dspath & "TdsPath.ini")
                TdsFilePath = (SR.ReadLine())
                SR.Close()
                SR.Dispose()
            End If
            Dim FilePremium As Boolean = False
            ' A missing FilePrem.enc means no premium setting, which hides the unconsumed column
            ' and its controls below.
            If File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                SR = New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                ' CBool accepts "True", "False" or a number. Any other first line throws and ends
                ' this method through the outer Catch.
                FilePremium = CBool(SR.ReadLine())

            End If
            ' The unconsumed-only filter applies only with the premium setting. Otherwise the full
            ' range is loaded even when the box is ticked.
            If (chk_UnconsumedAmt.Checked = True And FilePremium = True) Then
                ' With the box ticked and premium on, only challans with a positive unconsumed
                ' balance are loaded.
                If File.Exists(Application.StartupPath + "\webapp.ini") Then

                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")

                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If

                    ' True is the server-side counterpart of the UnconsumedAmt>0 filter in the
                    ' local query below.
                    PremUnconsumedAmt = True

                    Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
                    DSChallanList.Tables.Add(theTable)
                    CreateLog("strQuery=" & strQuery, "", "")
                Else

                    If Glb_TDSType = "MULTIUSER" Then
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " and UnconsumedAmt>0 order by DateofPayment"
                    Else
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " and UnconsumedAmt>0 order by DateofPayment"
                    End If
                    ' Only this method passes TdsFilePath to GetDataSet. The other loads on this
                    ' form pass an empty string.
                    DSChallanList = GetDataSet(strQuery, DatabaseComp_Main, TdsFilePath)
                End If
            Else
                If File.Exists(Application.StartupPath + "\webapp.ini") Then
                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If

                    ' False asks the server for every challan in the picker range, matching the
                    ' unfiltered local query.
                    PremUnconsumedAmt = False

                    Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
                    DSChallanList.Tables.Add(theTable)
                    CreateLog("strQuery=" & strQuery, "", "")
                Else

                    If Glb_TDSType = "MULTIUSER" Then
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " order by DateofPayment"
                    Else
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " order by DateofPayment"
                    End If
                    DSChallanList = GetDataSet(strQuery, DatabaseComp_Main, TdsFilePath)
                End If
            End If

            '--------------------Table View------------------

            dtChallanList = New DataTable
            If DSChallanList IsNot Nothing Then
                ' Only the first table is used. Rows are then copied by hand into the grid's
                ' designer columns.
                dtChallanList = DSChallanList.Tables(0)
            End If
            ' The grid is emptied before the column visibility is set, so old rows never show with
            ' the new layout.
            dgvChallanList.Rows.Clear()
            If dgvChallanList.Columns.Count > 0 Then

                ' The premium setting decides whether the unconsumed column, the update button and
                ' its label are visible.
                If (FilePremium = True) Then

                    If TraceLogin Then
                        ' The unconsumed stamp is only looked up after a department sign-in in
                        ' this session, which TraceLogin records.
                        getdateUnconsumed()
                    Else
                        lblUnconsumedMessage.Text = "Data of Unused Challans are not imported yet. "

                    End If
                    ' Index 12 is Col_UnconsumedAmt in the designer's column order. Reordering the
                    ' columns breaks this; Col_UnconsumedAmt.Index names the same column.
                    dgvChallanList.Columns(12).Visible = True
                    btn_update.Visible = True
                    lblUnconsumedMessage.Visible = True
                Else
                    dgvChallanList.Columns(12).Visible = False
                    ' Without premium the checkbox is hidden too, so the unconsumed filter cannot
                    ' be switched on from this form.
                    chk_UnconsumedAmt.Visible = False
                    btn_update.Visible = False
                    lblUnconsumedMessage.Visible = False
                End If
            End If

            '--------------------Table View End------------------

            Try

                If dgvChallanList.ColumnCount > 0 Then
                    ' Widens CIN past its designer width of 80.
                    dgvChallanList.Columns(Col_Cin.Index).Width = 120
                End If

                ' With no challan table, the button offers a fresh download. The check after the
                ' Try then sets the same state.
                If dtChallanList IsNot Nothing Then

                    If dtChallanList.Rows.Count > 0 Then
                        Dim i As Integer = 0
                        Dim SerialNo As Integer = 0
                        dgvChallanList.Rows.Clear()

                        ' Each stored row becomes one grid row. The loop writes the same fields in
                        ' the same way as LoadDataFromDB.
                        For Each dr As DataRow In dtChallanList.Rows
                            ' AllowUserToAddRows is False, so the new row lands at index i, and
                            ' Rows.Count equals the number of challans. The checks after the loop
                            ' rely on that.
                            dgvChallanList.Rows.Add()
                            SerialNo = SerialNo + 1
                            ' A 1-based position in the grid, unrelated to the SerialNo column
                            ' stored in the table.
                            dgvChallanList.Rows(i).Cells(Col_serialno.Index).Value = SerialNo
                            dgvChallanList.Rows(i).Cells(Col_Tanno.Index).Value = dr("Tanno")
                            dgvChallanList.Rows(i).Cells(Col_FinancialYear.Index).Value = dr("FinancialYear")
                            dgvChallanList.Rows(i).Cells(Col_Cin.Index).Value = dr("CIn")
                            dgvChallanList.Rows(i).Cells(Col_BankReferenceNumber.Index).Value = NullCheckString(dr("BankReferenceNumber"))
                            If Glb_TDSType = "SINGLEUSER" Then
                                ' SINGLEUSER stores a date value; MULTIUSER stores a number that
                                ' GetNumberToDate converts. The "/" in the format becomes the
                                ' current culture's date separator.
                                dgvChallanList.Rows(i).Cells(Col_DateofPayment.Index).Value = CDate(dr("DateofPayment")).ToString("dd/MMM/yyyy")
                            Else
                                ' MULTIUSER stores the payment date as a number, so it is
                                ' converted with CLng before GetNumberToDate.
                                dgvChallanList.Rows(i).Cells(Col_DateofPayment.Index).Value = GetNumberToDate(CLng(dr("DateofPayment"))).ToString("dd/MMM/yyyy")
                            End If
                            dgvChallanList.Rows(i).Cells(Col_BankName.Index).Value = dr("BankName")
                            dgvChallanList.Rows(i).Cells(colSecCode.Index).Value = dr("SecCode")
                            ' A BSR code is padded to 7 digits and a challan number to 5. For
                            ' example, 42 becomes "00042".
                            dgvChallanList.Rows(i).Cells(Col_BSRcode.Index).Value = AddZero(dr("BSRcode").ToString.PadLeft(7, "0"), 7)
                            ' A challan number longer than 5 digits is cut to its first 5.
                            ' Example: 123456 gives "12345".
                            dgvChallanList.Rows(i).Cells(Col_ChallanNumber.Index).Value = AddZero(dr("ChallanNumber"), 5)
                            dgvChallanList.Rows(i).Cells(Col_Amount.Index).Value = dr("Amount")

                            '--------------------Table View------------------


                            If dr("BankName").ToString.Length = 0 AndAlso Val(NullCheckString(dr("BankReferenceNumber"))) = 0 Then
                                ' Left padding as wide as the cell pushes the button text out of
                                ' view for challans that have neither a bank name nor a bank
                                ' reference.
                                Dim w As Double = dgvChallanList.Rows(i).Cells(Col_Download.Index).Size.Width
                                Dim sp As New DataGridViewCellStyle With {.Padding = New Padding(w + 0, 0, 0, 0)}

                                dgvChallanList.Rows(i).Cells(Col_Download.Index).Style = sp
                            End If

                            '--------------------Table View End------------------
                            If (FilePremium = True) Then

                                ' With premium, the unconsumed balance is shown next to the full
                                ' amount. btnSelectChallan_Click passes it on instead of the
                                ' amount.
                                dgvChallanList.Rows(i).Cells(Col_UnconsumedAmt.Index).Value = dr("UnconsumedAmt")
                            End If
                            i = i + 1
                        Next
                        ' The download column is hidden once any row is loaded.
                        Col_Download.Visible = False
                    End If
                Else

                    ' Reached only when no table was loaded. The button then offers to fetch
                    ' challans.
                    CheckChallan = False


                    btnProceed.Text = "Get Challan Details"

                End If

            Catch ex1 As Exception
            End Try

            ' CheckChallan is a global flag. It and the button text follow whether any challan was
            ' loaded.
            If dtChallanList IsNot Nothing AndAlso dtChallanList.Rows.Count > 0 Then
                CheckChallan = True

                btnProceed.Text = "Refresh Challan Details"

            Else
                CheckChallan = False

                btnProceed.Text = "Get Challan Details"

            End If


            ' The last create or update stamp is looked up only when the grid shows rows.
            If dgvChallanList.Rows.Count > 0 Then
                getdate()
            End If

            ' An empty grid also results when the unconsumed filter excludes every row. Ticking
            ' the checkbox can therefore start a full portal download.
            If dgvChallanList.Rows.Count = 0 Then
                ' The download ends by calling LoadDataFromDB, which never downloads again, so
                ' this path cannot repeat itself.
                GetandInsertChallanInTable()
            End If


            System.Windows.Forms.Application.DoEvents()
            Call FinishWaiting()
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' Only the message is logged. No wait-state cleanup happens on this path.
            CreateLog(ex.Message, Me.Name, "ChallenListdetails")
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the portal list, inserts new challans (matched by CIN) or updates existing ones,
    ''' reloads the grid and returns the stored rows for the picker range.
    ''' </summary>
    Public Function GetandInsertChallanInTable() As DataSet
        Dim ds As New DataSet
        Dim Strsql As String = ""
        Dim dt As String = ""
        Dim sqlq As String = ""
        Try

            Dim SecCode As String = ""

            '------------------------Get Previous Record From ITD Challan List---
            Try
                ' Errors from the download are swallowed here. If no DataSet or no table comes
                ' back, Exit Function returns Nothing and the trailing reload below does not run.
                ds = getchallanlist()
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    dtPaymentHistory = ds.Tables(0)
                Else
                    Exit Function
                End If

            Catch ex As Exception

            End Try


            System.Windows.Forms.Application.DoEvents()
            ' The wait state starts only after the download, because getchallanlist manages its
            ' own wait state and login dialogs.
            Call StartWaiting("Please wait record is loading..")
            System.Windows.Forms.Application.DoEvents()

            Dim LatestAsmntYear As String = ""
            ' The assessment year after Global_FYear. Example: 2023 gives "2024-25".
            LatestAsmntYear = (CInt(Global_FYear) + 1) & "-" & (CInt(Global_FYear) + 2).ToString.Substring(2, 2)

            ' CopyToDataTable throws when no row matches. The Catch below then logs it, and the
            ' trailing reload after the Try still runs.
            dtChallanListDownload = dtPaymentHistory.Select("[assessmentYear]='" & LatestAsmntYear & "'").CopyToDataTable()
            ' dtPaymentHistory is emptied once its matching rows have been copied out.
            dtPaymentHistory.Rows.Clear()
            '------------------------Get Previous Record From ITD Challan List End---

            Dim SerialNumber As Integer = 0
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)
            ' The web server supplies every stored challan of this TAN and year. Each downloaded
            ' CIN is looked up in that table.
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                If line.Length >= 3 Then
                    If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                        str_Url = line(0)
                        username = line(1)
                        password = line(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(line(0))
                        username = EncryptionHelper.Decrypt(line(1))
                        password = EncryptionHelper.Decrypt(line(2))
                    End If
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Function
                End If


                Dim theTable As DataTable = GetDowloadedChallanAlldata(str_Url, username, password, Global_TAN, dt).Result
                ds = New DataSet
                ds.Tables.Add(theTable)
            Else
                ' Existing rows of this TAN and year. Each portal row is looked up here by CIN to
                ' choose insert or update.
                ds = GetDataSet("Select * from DowloadedChallan where Tanno='" & Global_TAN & "' and FinancialYear = '" & dt & "' order by DateofPayment", DatabaseComp_Main, "")

            End If

            Try
                ' The serial number is read once, before the loop, and each insert below raises it
                ' by one.
                If File.Exists(Application.StartupPath + "\webapp.ini") Then
                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Function
                    End If
                    ' The next serial number continues from the maximum over the whole table, for
                    ' every TAN. It stays 0 if this lookup fails.
                    SerialNumber = GetDowloadedChallanMaxNo(str_Url, username, password).Result
                Else
                    If Glb_TDSType = "MULTIUSER" Then
                        ' MySQL If and Access iif both turn an empty table into 0.
                        sqlq = "Select If(isNull(max(SerialNo)),0,max(SerialNo)) From  DowloadedChallan "
                    Else
                        sqlq = "Select iif(isNull(max(SerialNo)),0,max(SerialNo)) From  DowloadedChallan "
                    End If
                    ' CInt of the scalar. The If or iif in the query already turns an empty table
                    ' into 0.
                    SerialNumber = CInt(ExecuteScalar(sqlq))

                End If


            Catch
            End Try

            Dim dr() As DataRow = Nothing
            Dim arrPaymentdata() As String
            Dim BankBranchCode1 As String = "", _
                cin1 As String = "", _
                bsr As Double = 0, _
                Challan As Double = 0, _
                tDate As String = "", _
                BName As String = "", _
                pTime As String = "", _
                BAmt As Double = 0, _
                pDate As String = "", _
                MajHead1 As String = "", _
                strAsmtYr As String = ""

            Dim clist As New List(Of ChallanUpdate)()

            ' An empty download skips the loop and the batch, so only the reload and the trailing
            ' query run.
            If dtChallanListDownload.Rows.Count > 0 Then

                For Each dr1 As DataRow In dtChallanListDownload.Rows
                    ' Zero matches means insert and one match means update. Two or more matches
                    ' fall into neither branch.
                    dr = ds.Tables(0).Select("CIN ='" & QuoteText(dr1("CIN")) & "' ")


                    ' Example: "2024-25" splits into "2024" and "25".
                    arrPaymentdata = dr1("assessmentYear").ToString.Split(New Char() {"-"c})
                    ' Turns the assessment year back into the financial year. Example: "2024-25"
                    ' gives (2024-1) & "-" & (25-1) = "2023-24".
                    strAsmtYr = (Val(arrPaymentdata(0)) - 1) & "-" & (Val(arrPaymentdata(1)) - 1)

                    ' SINGLEUSER stores dates as dd/MMM/yyyy strings and writes each row at once.
                    ' The other paths store numeric dates.
                    If Glb_TDSType = "SINGLEUSER" Then
                        ' An empty payment date is rebuilt below from paymentTime, or from the CIN
                        ' when paymentTime is empty too.
                        If (NullCheckString(dr1("Date of Payment")).Trim()) = "" Then
                            pDate = ""
                        Else
                            pDate = CDate(NullCheckString(dr1("Date of Payment")).Trim).ToString("dd/MMM/yyyy")
                        End If
                        If (NullCheckString(dr1("Tender Date")).Trim()) = "" Then
                            tDate = ""
                        Else
                            tDate = CDate(NullCheckString(dr1("Tender Date")).Trim).ToString("dd/MMM/yyyy")
                        End If

                        ' The brnNum field is stored in the BankReferenceNumber column, with
                        ' quotes doubled for the SQL literal.
                        BankBranchCode1 = NullCheckString(dr1("brnNum")).Trim.Replace("'", "''")
                        bsr = Val(NullCheckString(dr1("BSR code")).Trim)
                        Challan = Val(NullCheckString(dr1("Challan Number")).Trim)
                        cin1 = NullCheckString(dr1("CIN")).Trim
                        pTime = NullCheckString(dr1("paymentTime").ToString).Trim

                        If pDate = "" Then
                            If pTime = "" Then
                                ' Fallback when the portal gives no date: CIN characters 7 to 14
                                ' are reordered from 0-1, 2-3, 4-7 into 4-7, 2-3, 0-1. Example:
                                ' "abcdefgh" becomes "efghcdab". The CIN needs at least 15
                                ' characters.
                                Dim ab As String = cin1.Substring(7, 8).ToString()
                                pDate = ab.Substring(4, 4) & ab.Substring(2, 2) & ab.Substring(0, 2)

                            Else
                                ' paymentTime is parsed by CDate in the current culture and
                                ' written as an 11-character dd/MMM/yyyy string.
                                pDate = CDate(pTime).ToString("dd/MMM/yyyy")
                            End If
                            ' A dd/MMM/yyyy string is 11 characters long. Anything shorter is
                            ' taken as the 8-digit form from the CIN and converted.
                            If pDate.Length < 11 Then
                                pDate = GetNumberToDate(CLng(pDate)).ToString("dd/MMM/yyyy")
                            End If
                        End If
                        ' The tender date is filled in with the same fallbacks as the payment
                        ' date: paymentTime first, then the CIN.
                        If tDate = "" Then
                            If pTime = "" Then
                                Dim ab As String = cin1.Substring(7, 8).ToString()
                                tDate = ab.Substring(4, 4) & ab.Substring(2, 2) & ab.Substring(0, 2)

                            Else
                                tDate = CDate(pTime).ToString("dd/MMM/yyyy")
                            End If
                            If tDate.Length < 11 Then
                                tDate = GetNumberToDate(CLng(tDate)).ToString("dd/MMM/yyyy")
                            End If
                        End If

                        If bsr = 0 Then
                            ' Fallback BSR code: the first 7 characters of the CIN.
                            bsr = CDbl(NullCheckString(dr1("CIN")).Substring(0, 7))
                        End If
                        If Challan = 0 Then
                            ' Fallback challan number: CIN characters 15 to 19. The CIN needs at
                            ' least 20 characters.
                            Challan = CDbl(NullCheckString(dr1("CIN")).Substring(15, 5))
                        End If

                        ' Culture-dependent date followed by an unpadded time.
                        Dim t As String = DateTime.Now.Date & " " & DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second

                        ' Quotes are doubled in each text field that goes straight into the
                        ' statement.
                        BName = NullCheckString(dr1("Bank Name")).Trim.Replace("'", "''")
                        BAmt = Val(NullCheckString(dr1("Amount")).Trim)
                        SecCode = NullCheckString(dr1("SecCode")).Trim.Replace("'", "''")
                        MajHead1 = NullCheckString(dr1("majorHead")).Trim.Replace("'", "''")


                        ' Only inserts take a new serial number. Updates keep the one the row
                        ' already has.
                        If dr.Length = 0 Then
                            SerialNumber = SerialNumber + 1
                            ' FinancialYear gets the year derived from this row's assessment year,
                            ' not dt. CreateDt gets the date-and-time text t.
                            Strsql = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,SecCode,MajorHead) values (" & SerialNumber & ",'" & Global_TAN & "','" & strAsmtYr & "','" & QuoteText(cin1) & "','" & BankBranchCode1 & "','" & QuoteText(pDate) & "','" & QuoteText(tDate) & "','" & BName & "'," & bsr & "," & Challan & "," & BAmt & ", '" & t & "','" & SecCode & "','" & MajHead1 & "')"
                        ElseIf dr.Length = 1 Then

                            ' An update matches on CIN and TAN only and overwrites the payment
                            ' fields and UpdateDt with the fresh values.
                            Strsql = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & BankBranchCode1 & "', DateofPayment ='" & QuoteText(pDate) & "',TenderDate='" & QuoteText(tDate) & "',BankName ='" & BName & "' ,BSRcode=" & bsr & ",ChallanNumber =" & Challan & ",Amount =" & BAmt & ",UpdateDt = '" & t & "',SecCode='" & SecCode & "',MajorHead='" & MajHead1 & "' WHERE cin = '" & QuoteText(cin1) & "' And Tanno='" & Global_TAN & "' "
                        End If
                        ' Each statement runs as soon as it is built. Its result goes to issuceed
                        ' and is not checked here.
                        issuceed = ExecuteNonQuery(Strsql, DatabaseComp_Main, "")
                    Else

                        ' "0" from GetDateToNumber is treated below as no date.
                        pDate = GetDateToNumber(NullCheckString(dr1("Date of Payment")).Trim)
                        tDate = GetDateToNumber(NullCheckString(dr1("Tender Date")).Trim)
                        BankBranchCode1 = NullCheckString(dr1("brnNum")).Trim.Replace("'", "''")
                        bsr = Val(NullCheckString(dr1("BSR code")).Trim)
                        Challan = Val(NullCheckString(dr1("Challan Number")).Trim)
                        ' paymentTime is used only if it holds at least 10 characters.
                        If (pDate = "0" And NullCheckString(dr1("paymentTime")).Trim.Length >= 10) Then
                            ' paymentTime is used only if it has at least 10 characters and the
                            ' portal gave no payment date.
                            pDate = GetDateToNumber(NullCheckString(dr1("paymentTime")).Trim)
                        End If
                        If (tDate = "0" And NullCheckString(dr1("paymentTime")).Trim.Length >= 10) Then
                            tDate = GetDateToNumber(NullCheckString(dr1("paymentTime")).Trim)
                        End If
                        If bsr = 0 Then
                            ' The same CIN fallbacks as SINGLEUSER: the first 7 characters for the
                            ' BSR code and characters 15 to 19 for the challan number.
                            bsr = CDbl(NullCheckString(dr1("CIN")).Trim.Substring(0, 7))
                        End If
                        If Challan = 0 Then
                            Challan = CDbl(NullCheckString(dr1("CIN")).Trim.Substring(15, 5))
                        End If
                        ' Only the time of day is kept in t. The date comes from CURRENT_DATE()+0
                        ' in the SQL text.
                        Dim t As String = DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                        BName = NullCheckString(dr1("Bank Name")).Trim.Replace("'", "''")
                        BAmt = Val(NullCheckString(dr1("Amount")).Trim)
                        cin1 = NullCheckString(dr1("cin")).Trim
                        SecCode = NullCheckString(dr1("SecCode")).Trim.Replace("'", "''")
                        MajHead1 = NullCheckString(dr1("majorHead")).Trim.Replace("'", "''")

                        ' Taken for every row on this path, even when both dates are present. Each
                        ' CIN here must therefore have at least 15 characters.
                        Dim ab As String = cin1.Substring(7, 8)

                        ' On this path the reordered 8-character value is stored as it is, without
                        ' the conversion used in SINGLEUSER.
                        If pDate = "0" And cin1.Length > 0 Then
                            pDate = ab.Substring(4, 4) & ab.Substring(2, 2) & ab.Substring(0, 2)

                        End If
                        If tDate = "0" And cin1.Length > 0 Then
                            tDate = ab.Substring(4, 4) & ab.Substring(2, 2) & ab.Substring(0, 2)

                        End If
                        ' The web server receives every statement in one batch after the loop. The
                        ' local database runs each one straight away.
                        If File.Exists(Application.StartupPath + "\webapp.ini") Then
                            Dim clist1 As New ChallanUpdate()

                            If dr.Length = 0 Then
                                SerialNumber = SerialNumber + 1
                                ' Inserts on this path also store CreateTime, so getdate can show
                                ' the time next to the numeric CreateDt.
                                clist1.Querystr = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & SerialNumber & ",'" & Global_TAN & "','" & strAsmtYr & "','" & QuoteText(cin1) & "','" & BankBranchCode1 & "','" & QuoteText(pDate) & "','" & QuoteText(tDate) & "','" & BName & "'," & bsr.ToString.PadLeft(7, "0") & "," & Challan & "," & BAmt & ",CURRENT_DATE()+0,'" & t & "','" & SecCode & "','" & MajHead1 & "')"

                            ElseIf dr.Length = 1 Then

                                ' Updates on this path stamp UpdateDt numerically and UpdateTime
                                ' as text. getdate compares these against the create stamps.
                                clist1.Querystr = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & BankBranchCode1 & "', DateofPayment ='" & QuoteText(pDate) & "',TenderDate='" & QuoteText(tDate) & "',BankName ='" & BName & "' ,BSRcode=" & bsr.ToString.PadLeft(7, "0") & ",ChallanNumber =" & Challan & ",Amount =" & BAmt & ",UpdateDt = CURRENT_DATE() + 0,UpdateTime='" & t & "',SecCode='" & SecCode & "',MajorHead='" & MajHead1 & "' WHERE cin = '" & QuoteText(cin1) & "' And Tanno='" & Global_TAN & "' "
                            End If
                            ' Statements are only collected here. Nothing reaches the server until
                            ' the batch call after the loop.
                            clist.Add(clist1)

                        Else
                            If dr.Length = 0 Then
                                SerialNumber = SerialNumber + 1
                                Strsql = "INSERT into DowloadedChallan(SerialNo,Tanno,FinancialYear,cin,BankReferenceNumber,DateofPayment,TenderDate,BankName,BSRcode,ChallanNumber,Amount,CreateDt,CreateTime,SecCode,MajorHead) values (" & SerialNumber & ",'" & Global_TAN & "','" & strAsmtYr & "','" & QuoteText(cin1) & "','" & BankBranchCode1 & "','" & QuoteText(pDate) & "','" & QuoteText(tDate) & "','" & BName & "'," & bsr.ToString.PadLeft(7, "0") & "," & Challan & "," & BAmt & ",CURRENT_DATE()+0,'" & t & "','" & SecCode & "','" & MajHead1 & "')"

                            ElseIf dr.Length = 1 Then

                                Strsql = "UPDATE DowloadedChallan SET BankReferenceNumber = '" & BankBranchCode1 & "', DateofPayment ='" & QuoteText(pDate) & "',TenderDate='" & QuoteText(tDate) & "',BankName ='" & BName & "' ,BSRcode=" & bsr.ToString.PadLeft(7, "0") & ",ChallanNumber =" & Challan & ",Amount =" & BAmt & ",UpdateDt = CURRENT_DATE() + 0,UpdateTime='" & t & "',SecCode='" & SecCode & "',MajorHead='" & MajHead1 & "' WHERE cin = '" & QuoteText(cin1) & "' And Tanno='" & Global_TAN & "' "
                            End If
                            ' On the local database each insert or update runs at once, so rows
                            ' already written stay even if a later row throws.
                            issuceed = ExecuteNonQuery(Strsql, DatabaseComp_Main, "")

                        End If
                    End If
                Next

                ' After the loop the credentials are read again, and the whole batch is sent in
                ' one call.
                If File.Exists(Application.StartupPath + "\webapp.ini") Then
                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Function
                    End If
                    PremUnconsumedAmt = False

                    ' The result is not inspected. The reload below shows whatever the server now
                    ' holds.
                    Dim result = UpdateDowloadedChallanLisT(str_Url, username, password, Global_TAN, dt, clist).Result

                End If
            End If

            ' Reloads the grid from the stored data so it shows what was just written.
            LoadDataFromDB()

            System.Windows.Forms.Application.DoEvents()
            Call FinishWaiting()
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' Ends the wait state after an exception, so the form is not left waiting.
            Call FinishWaiting()
            CreateLog(ex.Message, "frm_ChallanList", "btnProceed_Click")
        End Try

        ' Runs even after an exception above. Returns the stored rows for the picker range.
        dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)
        If File.Exists(Application.StartupPath + "\webapp.ini") Then

            Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")

            If line.Length >= 3 Then
                If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                    str_Url = line(0)
                    username = line(1)
                    password = line(2)
                Else
                    str_Url = EncryptionHelper.Decrypt(line(0))
                    username = EncryptionHelper.Decrypt(line(1))
                    password = EncryptionHelper.Decrypt(line(2))
                End If
            Else
                MessageBox.Show("webapp.ini does not have enough values.")
                Exit Function
            End If

            PremUnconsumedAmt = False

            Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
            ' On this path the range table is added to ds, which still holds the tables it had
            ' from earlier in this method.
            ds.Tables.Add(theTable)
        Else
            If Glb_TDSType = "MULTIUSER" Then
                Strsql = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " order by DateofPayment"
            Else
                Strsql = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " order by DateofPayment"
            End If
            ' On the local path the range query replaces ds, so its first table holds the stored
            ' rows for the picker range.
            ds = GetDataSet(Strsql, DatabaseComp_Main, "")
        End If

        ' btnProceed_Click ignores this value, and ChallenListdetails does not read it either.
        Return ds
    End Function

    ''' <summary>
    ''' Fills the grid from stored data only. Unlike ChallenListdetails, an empty result does not
    ''' start a download.
    ''' </summary>
    Public Sub LoadDataFromDB()

        Try


            Dim strQuery As String = ""
            Dim DSChallanList As New DataSet
            Dim dt As String = ""


            ' Financial year label, for example "2023-24", used by each query below.
            dt = Global_FYear & "-" & (Global_FYear + 1).ToString.Substring(2, 2)


            Dim FilePremium As Boolean = False
            Dim SR1 As StreamReader
            If File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                SR1 = New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                ' The same premium check as ChallenListdetails. If the first line is not a Boolean
                ' or a number, CBool throws and the Catch logs it.
                FilePremium = CBool(SR1.ReadLine())
            End If
            ' FilePremium <> False is the same test as FilePremium = True. The filter needs both
            ' the tick and premium.
            If (chk_UnconsumedAmt.Checked = True AndAlso FilePremium <> False) Then


                If File.Exists(Application.StartupPath + "\webapp.ini") Then

                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")

                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If

                    PremUnconsumedAmt = True

                    Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
                    DSChallanList.Tables.Add(theTable)
                Else

                    If Glb_TDSType = "MULTIUSER" Then
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " and UnconsumedAmt>0 order by DateofPayment"
                    Else
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " and UnconsumedAmt>0 order by DateofPayment"
                    End If
                    ' This local query passes an empty third argument, while ChallenListdetails
                    ' passes TdsFilePath.
                    DSChallanList = GetDataSet(strQuery, DatabaseComp_Main, "")
                End If
            Else
                If File.Exists(Application.StartupPath + "\webapp.ini") Then
                    Dim line() As String = File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    If line.Length >= 3 Then
                        If File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = line(0)
                            username = line(1)
                            password = line(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(line(0))
                            username = EncryptionHelper.Decrypt(line(1))
                            password = EncryptionHelper.Decrypt(line(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If

                    PremUnconsumedAmt = False

                    Dim theTable As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, dt, dtpFrom.Value, dtpTo.Value, PremUnconsumedAmt).Result
                    DSChallanList.Tables.Add(theTable)
                Else

                    If Glb_TDSType = "MULTIUSER" Then
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & GetDateNumber(dtpFrom.Value) & " and  DateofPayment<=" & GetDateNumber(dtpTo.Value) & " order by DateofPayment"
                    Else
                        strQuery = "Select * from DowloadedChallan where TanNo='" & Global_TAN & "' and FinancialYear = '" & dt & "' and DateofPayment>=" & StrDateFormtQuery(dtpFrom.Value) & " and  DateofPayment<=" & StrDateFormtQuery(dtpTo.Value) & " order by DateofPayment"
                    End If
                    DSChallanList = GetDataSet(strQuery, DatabaseComp_Main, "")
                End If
            End If
            ' The grid is cleared before the columns are set, as in ChallenListdetails.
            dgvChallanList.Rows.Clear()
            If dgvChallanList.Columns.Count > 0 Then

                If (FilePremium = True) Then

                    If TraceLogin Then
                        getdateUnconsumed()
                    Else
                        lblUnconsumedMessage.Text = "Data of Unused Challans are not imported yet. "

                    End If
                    dgvChallanList.Columns(12).Visible = True
                    btn_update.Visible = True
                    lblUnconsumedMessage.Visible = True
                Else
                    dgvChallanList.Columns(12).Visible = False
                    chk_UnconsumedAmt.Visible = False
                    btn_update.Visible = False
                    lblUnconsumedMessage.Visible = False
                End If
            End If
            ' A DataSet with no table throws at Tables(0), and the Catch only logs it.
            If DSChallanList.Tables(0).Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim SerialNo As Integer = 0
                dgvChallanList.Rows.Clear()

                ' Each stored row is copied into the grid in the same way as in
                ' ChallenListdetails.
                For Each dr As DataRow In DSChallanList.Tables(0).Rows
                    dgvChallanList.Rows.Add()
                    SerialNo = SerialNo + 1
                    dgvChallanList.Rows(i).Cells(Col_serialno.Index).Value = SerialNo
                    dgvChallanList.Rows(i).Cells(Col_Tanno.Index).Value = dr("Tanno")
                    dgvChallanList.Rows(i).Cells(Col_FinancialYear.Index).Value = dr("FinancialYear")
                    dgvChallanList.Rows(i).Cells(Col_Cin.Index).Value = dr("CIn")
                    dgvChallanList.Rows(i).Cells(Col_BankReferenceNumber.Index).Value = NullCheckString(dr("BankReferenceNumber"))
                    If Glb_TDSType = "SINGLEUSER" Then
                        dgvChallanList.Rows(i).Cells(Col_DateofPayment.Index).Value = CDate(dr("DateofPayment")).ToString("dd/MMM/yyyy")
                    Else
                        dgvChallanList.Rows(i).Cells(Col_DateofPayment.Index).Value = GetNumberToDate(CLng(dr("DateofPayment"))).ToString("dd/MMM/yyyy")
                    End If
                    dgvChallanList.Rows(i).Cells(Col_BankName.Index).Value = dr("BankName")
                    dgvChallanList.Rows(i).Cells(colSecCode.Index).Value = dr("SecCode")
                    ' Example: a stored BSR of 510032 is padded to "0510032", and AddZero leaves
                    ' that 7-character value as it is.
                    dgvChallanList.Rows(i).Cells(Col_BSRcode.Index).Value = AddZero(dr("BSRcode").ToString.PadLeft(7, "0"), 7)
                    dgvChallanList.Rows(i).Cells(Col_ChallanNumber.Index).Value = AddZero(dr("ChallanNumber"), 5)
                    dgvChallanList.Rows(i).Cells(Col_Amount.Index).Value = dr("Amount")

                    '--------------------Table View------------------


                    If dr("BankName").ToString.Length = 0 AndAlso Val(NullCheckString(dr("BankReferenceNumber"))) = 0 Then
                        Dim w As Double = dgvChallanList.Rows(i).Cells(Col_Download.Index).Size.Width
                        Dim sp As New DataGridViewCellStyle With {.Padding = New Padding(w + 0, 0, 0, 0)}

                        dgvChallanList.Rows(i).Cells(Col_Download.Index).Style = sp
                    End If

                    '--------------------Table View End------------------
                    If (FilePremium = True) Then

                        dgvChallanList.Rows(i).Cells(Col_UnconsumedAmt.Index).Value = dr("UnconsumedAmt")
                    End If
                    i = i + 1
                Next
            End If
            ' The download column is hidden whether or not any row was loaded.
            Col_Download.Visible = False

            If DSChallanList.Tables(0).Rows.Count > 0 Then
                CheckChallan = True

                btnProceed.Text = "Refresh Challan Details"

            Else
                CheckChallan = True

                btnProceed.Text = "Get Challan Details"

            End If


            ' The last create or update stamp is looked up only when the grid shows rows.
            If dgvChallanList.Rows.Count > 0 Then
                getdate()
            End If


        Catch ex As Exception
            CreateLog(ex.Message, "frm_ChallanList", "LoadDataFromDB")
        End Try

    End Sub

    ''' <summary>
    ''' Always downloads from the portal again, whatever the grid holds.
    ''' </summary>
    Private Sub btnProceed_Click(sender As Object, e As EventArgs) Handles btnProceed.Click
        ' The returned DataSet is ignored. The grid is refilled inside the call through
        ' LoadDataFromDB.
        GetandInsertChallanInTable()

    End Sub

    ''' <summary>
    ''' Every toggle reloads, and an empty result triggers a portal download.
    ''' </summary>
    Private Sub chk_UnconsumedAmt_CheckedChanged(sender As Object, e As EventArgs) Handles chk_UnconsumedAmt.CheckedChanged
        ' The event also fires when code changes Checked, so setting the box in code starts a
        ' reload as well.
        ChallenListdetails()
    End Sub
    ''' <summary>
    ''' Adds each ticked row to ChallanArray and closes the form. The form closes even when nothing
    ''' is ticked.
    ''' </summary>
    Private Sub btnSelectChallan_Click(sender As Object, e As EventArgs) Handles btnSelectChallan.Click

        Dim indx As Integer = 0
        Dim ChallanData As Array
        Dim FilePremium As Boolean = False
        Dim SR1 As StreamReader
        ' The premium setting decides whether the amount or the unconsumed balance goes into each
        ' selected entry.
        If File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
            SR1 = New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
            FilePremium = CBool(SR1.ReadLine())
        End If

        If dgvChallanList.Rows.Count > 0 Then
            ' Every grid row is checked. Rows whose select cell was never ticked count as
            ' unticked.
            For indx = 0 To dgvChallanList.Rows.Count - 1
                ' An unticked cell's value is Nothing, and Convert.ToBoolean turns that into
                ' False.
                If Convert.ToBoolean(dgvChallanList.Rows(indx).Cells(SelectColumn.Index).Value) = True Then
                    If FilePremium = False Then
                        ' Element order is section, amount, BSR code, payment date text, challan
                        ' number, source label. With the premium setting the amount is the
                        ' unconsumed balance.
                        ChallanData = {Trim(dgvChallanList.Rows(indx).Cells(colSecCode.Index).Value).ToUpper(), Val(dgvChallanList.Rows(indx).Cells(Col_Amount.Index).Value), dgvChallanList.Rows(indx).Cells(Col_BSRcode.Index).Value, Me.dgvChallanList.Rows(indx).Cells(Col_DateofPayment.Index).Value.ToString(), Me.dgvChallanList.Rows(indx).Cells(Col_ChallanNumber.Index).Value.ToString(), "Text - Challan"}
                    Else
                        ' With premium, Val of the unconsumed column replaces the full amount in
                        ' the second element.
                        ChallanData = {Trim(dgvChallanList.Rows(indx).Cells(colSecCode.Index).Value).ToUpper(), Val(dgvChallanList.Rows(indx).Cells(Col_UnconsumedAmt.Index).Value), dgvChallanList.Rows(indx).Cells(Col_BSRcode.Index).Value, Me.dgvChallanList.Rows(indx).Cells(Col_DateofPayment.Index).Value.ToString(), Me.dgvChallanList.Rows(indx).Cells(Col_ChallanNumber.Index).Value.ToString(), "Text - Challan"}
                    End If

                    ' Appended to whatever ChallanArray already holds. It is not cleared here.
                    ChallanArray.Add(ChallanData)
                End If
            Next

        End If
        ' The form closes after the selection is copied, whether or not anything was added.
        Close()
    End Sub

    ''' <summary>
    ''' Adds the double-clicked row to ChallanArray and closes the form, with the same element order
    ''' as btnSelectChallan_Click.
    ''' </summary>
    Private Sub dgvChallanList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvChallanList.CellDoubleClick

        ' A double-click on the header row (index -1) is ignored.
        If e.RowIndex < 0 Then Exit Sub
        Dim indx As Integer = 0
        Dim ChallanData As Array
        ' FilePremium is not read from the settings file here. It stays False, so the full amount
        ' column is always used.
        Dim FilePremium As Boolean = False

        If dgvChallanList.Rows.Count > 0 Then
            ' The body runs at most once and uses e.RowIndex, not indx.
            For indx = 0 To dgvChallanList.Rows.Count - 1
                If FilePremium = False Then
                    ChallanData = {Trim(dgvChallanList.Rows(e.RowIndex).Cells(colSecCode.Index).Value).ToUpper(), Val(dgvChallanList.Rows(e.RowIndex).Cells(Col_Amount.Index).Value), dgvChallanList.Rows(e.RowIndex).Cells(Col_BSRcode.Index).Value, Me.dgvChallanList.Rows(e.RowIndex).Cells(Col_DateofPayment.Index).Value.ToString(), Me.dgvChallanList.Rows(e.RowIndex).Cells(Col_ChallanNumber.Index).Value.ToString(), "Text - Challan"}
                Else
                    ChallanData = {Trim(dgvChallanList.Rows(e.RowIndex).Cells(colSecCode.Index).Value).ToUpper(), Val(dgvChallanList.Rows(e.RowIndex).Cells(Col_UnconsumedAmt.Index).Value), dgvChallanList.Rows(e.RowIndex).Cells(Col_BSRcode.Index).Value, Me.dgvChallanList.Rows(e.RowIndex).Cells(Col_DateofPayment.Index).Value.ToString(), Me.dgvChallanList.Rows(e.RowIndex).Cells(Col_ChallanNumber.Index).Value.ToString(), "Text - Challan"}
                End If

                ' Like the button handler, this appends to ChallanArray without clearing it first.
                ChallanArray.Add(ChallanData)
                Exit For
            Next

        End If
        ' The form closes right after the double-clicked row is added. A double-click on the
        ' header row returns earlier and leaves the form open.
        Close()
    End Sub
End Class
