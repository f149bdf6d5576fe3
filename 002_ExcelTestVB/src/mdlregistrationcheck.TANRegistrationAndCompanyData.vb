Imports System
Imports System.Collections.Generic
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.CellTypes
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Partial Module mdlregistrationcheck
    ''' <summary>
    ''' Builds a table of every challan the web app holds for one TAN and financial year. When
    ''' UpdateDtUnconsumedval is True, a challan is kept only if its UpdateDtUnconsumed is not
    ''' Date.MinValue; otherwise every challan is kept. A non-success status gives Nothing, and any
    ''' exception is passed on to the caller.
    ''' </summary>
    Public Async Function GetDowloadedChallanAlldata(str_Url As String, userName As String, password As String, Tan_no As String, Finyear As String) As Task(Of DataTable)
        Try

            ' The columns are untyped and filled by position, so their order must stay the same as
            ' the argument order in both Rows.Add calls below. Adding, removing or moving a column
            ' means changing all three places.
            Dim DowloadedDatatable As DataTable = New DataTable()
            DowloadedDatatable.Columns.Add("SerialNo")
            DowloadedDatatable.Columns.Add("Tanno")
            DowloadedDatatable.Columns.Add("FinancialYear")
            DowloadedDatatable.Columns.Add("cin")
            DowloadedDatatable.Columns.Add("BankReferenceNumber")
            DowloadedDatatable.Columns.Add("DateofPayment")
            DowloadedDatatable.Columns.Add("TenderDate")
            DowloadedDatatable.Columns.Add("BankName")
            DowloadedDatatable.Columns.Add("BSRcode")
            DowloadedDatatable.Columns.Add("ChallanNumber")
            DowloadedDatatable.Columns.Add("Amount")
            DowloadedDatatable.Columns.Add("CreateDt")
            DowloadedDatatable.Columns.Add("UpdateDt")
            DowloadedDatatable.Columns.Add("CreateTime")
            DowloadedDatatable.Columns.Add("UpdateTime")
            DowloadedDatatable.Columns.Add("SecCode")
            DowloadedDatatable.Columns.Add("UnconsumedAmt")
            DowloadedDatatable.Columns.Add("UpdateDtUnconsumed")
            DowloadedDatatable.Columns.Add("UpdateTimeUnconsumed")
            DowloadedDatatable.Columns.Add("MajorHead")

            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                Dim response As HttpResponseMessage = client.GetAsync($"Home/GetDowloadedChallanAlldata?tanno={Tan_no}&Finyear={Finyear}").Result
                If response.IsSuccessStatusCode Then

                    ' The body must be a JSON array. A body of "null" deserializes to Nothing, and
                    ' the For Each then throws, which the Catch passes on.
                    Dim todos As List(Of DowloadedChallanDto) = JsonConvert.DeserializeObject(Of List(Of DowloadedChallanDto))(response.Content.ReadAsStringAsync().Result)
                    For Each todo As DowloadedChallanDto In todos
                        If UpdateDtUnconsumedval = True Then
                            ' A challan whose UpdateDtUnconsumed equals Date.MinValue is treated
                            ' as having no unconsumed-balance update and is skipped only in this
                            ' filtered mode.
                            If todo.UpdateDtUnconsumed <> Date.MinValue Then
                                DowloadedDatatable.Rows.Add(todo.Serial_No, todo.TAN_No, todo.Financial_Year, todo.CIN, todo.BankReference_Number, todo.Payment_Date, todo.Tender_Date, todo.Bank_Name, todo.BSR_Code, todo.Challan_Number, todo.Amount, todo.CreateDate, todo.UpdateDate, todo.CreateTime, todo.UpdateTime, todo.SecCode, todo.Unconsumed_Amount, todo.UpdateDtUnconsumed, todo.UpdateTimeUnconsumed, todo.MajorHead)
                            End If
                        Else
                            ' This is the same column order as the filtered branch above.
                            DowloadedDatatable.Rows.Add(todo.Serial_No, todo.TAN_No, todo.Financial_Year, todo.CIN, todo.BankReference_Number, todo.Payment_Date, todo.Tender_Date, todo.Bank_Name, todo.BSR_Code, todo.Challan_Number, todo.Amount, todo.CreateDate, todo.UpdateDate, todo.CreateTime, todo.UpdateTime, todo.SecCode, todo.Unconsumed_Amount, todo.UpdateDtUnconsumed, todo.UpdateTimeUnconsumed, todo.MajorHead)
                        End If
                    Next
                    Return DowloadedDatatable
                Else
                    Return Nothing
                End If
            End Using


        Catch ex As Exception
            ' A bare Throw keeps the original stack trace for the caller.
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Downloads the whole company list and filters it on the client by TAN, returning one
    ''' ITDPassword and TANNo row per match. No match gives an empty table, not Nothing. Nothing
    ''' means the server returned a non-success status. Exceptions are passed on.
    ''' </summary>
    Public Async Function GetCompanyListIncomeTax(str_Url As String, userName As String, password As String, tanNo As String) As Task(Of DataTable)
        Try

            Dim Tanregcheck As DataTable = New DataTable()
            Tanregcheck.Columns.Add("ITDPassword")
            Tanregcheck.Columns.Add("TANNo")


            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                Dim response As HttpResponseMessage = client.GetAsync($"Home/GetCompanyListData").Result
                If response.IsSuccessStatusCode Then

                    Dim todos As List(Of Companymaster) = JsonConvert.DeserializeObject(Of List(Of Companymaster))(response.Content.ReadAsStringAsync().Result)
                    For Each todo As Companymaster In todos
                        ' Several companies with the same TAN each add a row, so callers reading a
                        ' single password should expect more than one row.
                        If todo.Company_TANNo = tanNo Then
                            Tanregcheck.Rows.Add(todo.ITDPassword, todo.Company_TANNo)
                        End If
                    Next
                    Return Tanregcheck
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Returns user name, password and registration number rows for tanNo. The server filters by
    ''' the TanNo query value, so every returned item becomes a row. A non-success status returns
    ''' Nothing. An exception is caught and ignored, and the function then also ends with Nothing,
    ''' so the caller cannot tell the two cases apart.
    ''' </summary>
    Public Async Function GetTANRegistrationList(str_Url As String, userName As String, password As String, tanNo As String) As Task(Of DataTable)
        Try

            Dim Tanregcheck As DataTable = New DataTable()
            Tanregcheck.Columns.Add("strUserName")
            Tanregcheck.Columns.Add("strPassword")
            Tanregcheck.Columns.Add("tanregno")


            ' A new HttpClient is assigned on each call. BaseAddress and headers are set on it
            ' before the first request, because HttpClient does not allow BaseAddress to change
            ' once a request has been sent.
            client = New HttpClient()
            client.BaseAddress = New Uri(str_Url)
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
            Dim response As HttpResponseMessage = client.GetAsync($"Home/GetTANRegistrationList?TanNo={tanNo}").Result
            If response.IsSuccessStatusCode Then

                Dim todos As List(Of TanRegistrationDto) = JsonConvert.DeserializeObject(Of List(Of TanRegistrationDto))(response.Content.ReadAsStringAsync().Result)
                For Each todo As TanRegistrationDto In todos
                    Tanregcheck.Rows.Add(todo.strUser_Name, todo.str_Password, todo.tan_regno)
                Next
                Return Tanregcheck
            Else
                Return Nothing
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Posts the registration change as form fields. It returns True for any success status,
    ''' whatever the body says, because the body is read but never inspected. A non-success status
    ''' returns False. An exception is ignored, and falling off the end returns the default Boolean,
    ''' False.
    ''' </summary>
    Public Async Function UpdateTANRegistration(str_Url As String, userName As String, password As String, Tanno As String, userIdname As String, user_password As String, newtanno As String, updatetype As Boolean) As Task(Of Boolean)
        Try
            client = New HttpClient()
            client.BaseAddress = New Uri(str_Url)
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
            ' CStr turns updatetype into the text "True" or "False", so the server receives those
            ' words rather than 1 or 0.
            Dim content = New System.Net.Http.FormUrlEncodedContent(New Dictionary(Of String, String) From
            {
            {"Tanno", Tanno},
            {"userIdname", userIdname},
            {"user_password", user_password},
            {"newtanno", newtanno},
            {"updatetype", CStr(updatetype)}
         })
            ' This call is awaited, while the other requests in this file read .Result and block
            ' until the response arrives.
            Dim response As HttpResponseMessage = Await client.PostAsync("Home/UpdateTANRegistration", content)
            If response.IsSuccessStatusCode Then
                Dim responseData = response.Content.ReadAsStringAsync().Result
                Return (True)
            Else
                Return False
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Loads one company and the state list into a DataSet. Table 0 holds the company row and table
    ''' 1 holds the states, so callers index the tables by position. A non-success status returns
    ''' Nothing, and exceptions are passed on.
    ''' </summary>
    Public Async Function GetAllData(str_Url As String, userName As String, password As String, CompId As String) As Task(Of DataSet)
        Try

            Dim TebListds As DataSet = New DataSet
            Dim ResultDatatable As DataTable = New DataTable()
            ' These 37 columns are filled by position at the Rows.Add below, and several names
            ' differ from their source fields. Block1 takes Company_Flat_Door, BsrDvision takes
            ' Company_Branch, Other2 takes MobileNo and Other3 takes Responsible_Email.
            ResultDatatable.Columns.Add("OrgCode")
            ResultDatatable.Columns.Add("DisplayName")
            ResultDatatable.Columns.Add("Block1")
            ResultDatatable.Columns.Add("Build2")
            ResultDatatable.Columns.Add("PostOffice3")
            ResultDatatable.Columns.Add("SubDivi4")
            ResultDatatable.Columns.Add("Town")
            ResultDatatable.Columns.Add("State")
            ResultDatatable.Columns.Add("Pincode")
            ResultDatatable.Columns.Add("Email")
            ResultDatatable.Columns.Add("OrgType")
            ResultDatatable.Columns.Add("PANNo")
            ResultDatatable.Columns.Add("TANNo")
            ResultDatatable.Columns.Add("RespName")
            ResultDatatable.Columns.Add("RespDesignation")
            ResultDatatable.Columns.Add("RespAddress1")
            ResultDatatable.Columns.Add("RespAddress2")
            ResultDatatable.Columns.Add("RespAddress3")
            ResultDatatable.Columns.Add("RespAddress4")
            ResultDatatable.Columns.Add("RespAddress5")
            ResultDatatable.Columns.Add("RespState")
            ResultDatatable.Columns.Add("RespPincode")
            ResultDatatable.Columns.Add("TelePhone")
            ResultDatatable.Columns.Add("RespTelePhone")
            ResultDatatable.Columns.Add("ResPan")
            ResultDatatable.Columns.Add("BsrDvision")
            ResultDatatable.Columns.Add("MinistryCode")
            ResultDatatable.Columns.Add("PAOCode")
            ResultDatatable.Columns.Add("DDOCode")
            ResultDatatable.Columns.Add("PAORegiNo")
            ResultDatatable.Columns.Add("DDORegiNo")
            ResultDatatable.Columns.Add("Other1")
            ResultDatatable.Columns.Add("Other2")
            ResultDatatable.Columns.Add("Other3")
            ResultDatatable.Columns.Add("STD")
            ResultDatatable.Columns.Add("RespSTD")
            ResultDatatable.Columns.Add("Ainno")

            Dim StatesDatatable As DataTable = New DataTable()
            StatesDatatable.Columns.Add("StateCode")
            StatesDatatable.Columns.Add("StateName")
            client = New HttpClient()

            client.BaseAddress = New Uri(str_Url)
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
            Dim response As HttpResponseMessage = client.GetAsync($"Home/GetMstCompanyListWithExt?mstCompId={CompId}").Result
            If response.IsSuccessStatusCode Then
                ' The response body is a JSON string whose text is itself JSON, so it is
                ' deserialized twice: first to String, then to AllCompanyDto. If companyMaster or
                ' companyMasterExtDto is missing, the next line throws and the exception is passed
                ' on.
                Dim todos As AllCompanyDto = JsonConvert.DeserializeObject(Of AllCompanyDto)(JsonConvert.DeserializeObject(Of String)(response.Content.ReadAsStringAsync().Result))
                ' The binary If stores DBNull.Value in BsrDvision when Company_Branch is Nothing.
                ' The order of the 37 arguments must match the column list exactly.
                ResultDatatable.Rows.Add(todos.companyMaster.CompanyCode, todos.companyMaster.DisplayName, todos.companyMaster.Company_Flat_Door, todos.companyMaster.Company_Building, todos.companyMaster.Company_Road_Street, todos.companyMaster.Company_Area_Locality, todos.companyMaster.Company_Town_City, todos.companyMaster.Company_State, todos.companyMaster.Pincode, todos.companyMaster.Company_Email, todos.companyMaster.CompanyType, todos.companyMaster.Comapny_PAN, todos.companyMaster.Company_TANNo, todos.companyMaster.Responsible_Name, todos.companyMaster.Responsible_Designation, todos.companyMaster.Resp_Flat, todos.companyMaster.Responsible_Building, todos.companyMaster.Resp_Road, todos.companyMaster.Responsible_Area_Locality, todos.companyMaster.Responsible_Town_City, todos.companyMaster.Responsible_State, todos.companyMaster.Responsible_Pincode, todos.companyMaster.Comapny_TelePhone, todos.companyMaster.Responsible_TelePhone, todos.companyMaster.ResponsiblePan, If(todos.companyMaster.Company_Branch, DBNull.Value), todos.companyMasterExtDto.Ministry_Code, todos.companyMasterExtDto.PAO_Code, todos.companyMasterExtDto.DDO_Code, todos.companyMasterExtDto.PAO_RegiNo, todos.companyMasterExtDto.DDO_RegiNo, todos.companyMasterExtDto.Other1, todos.companyMasterExtDto.MobileNo, todos.companyMasterExtDto.Responsible_Email, todos.companyMasterExtDto.Company_STD, todos.companyMasterExtDto.Responsible_STD, todos.companyMasterExtDto.AIN_No)

                ' A missing lstStatesDto makes this loop throw, so no DataSet is returned, even
                ' though the company row was already built.
                For Each Statebjects As Lststatesdto In todos.lstStatesDto
                    StatesDatatable.Rows.Add(Statebjects.State_Code, Statebjects.State_Name)
                Next
                ' The tables are added only after both are filled, which keeps the company table
                ' at index 0 and the states table at index 1.
                TebListds.Tables.Add(ResultDatatable)
                TebListds.Tables.Add(StatesDatatable)
                Return TebListds
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Returns 1 when the server accepts the new ITD password and 0 for a non-success status. An
    ''' exception is caught and ignored, and the function then ends with Nothing, because its result
    ''' is a nullable Integer. Callers therefore see three outcomes: 1, 0 and Nothing.
    ''' </summary>
    Public Async Function UpdateITDPassword(str_Url As String, userName As String, password As String, tanNo As String, ITDPassword As String) As Task(Of Integer?)
        Dim responses As Integer

        Try
            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                ' The form field names "tanno" and "ITDPassword" are what the server endpoint
                ' reads, so renaming the parameters here does not change them.
                Dim content = New System.Net.Http.FormUrlEncodedContent(New Dictionary(Of String, String) From
                {
                {"tanno", tanNo},
                {"ITDPassword", ITDPassword}
             })
                Dim response As HttpResponseMessage = client.PostAsync("Home/UpdateITDPassword", content).Result
                If response.IsSuccessStatusCode Then

                    responses = 1
                Else
                    responses = 0
                End If
                ' The Return is inside the Using block, so the client is disposed after the value
                ' is set and before the task completes.
                Return responses
            End Using
        Catch ex As Exception

        End Try

    End Function

End Module
