' Fetches challan records from a web service by TAN number and financial year, turning each JSON
' list into a DataTable of string columns, and posts challan updates back. Each call follows the
' same path: point an HttpClient at the given base URL, ask for JSON, call a relative Home/
' endpoint with the filters in the query string, then copy each deserialized DowloadedChallanDto
' into a row in a fixed column order. Failure shows only in the return value. A non-success status
' gives Nothing, False or 0, and any exception is caught and the function ends without a Return,
' which yields the same defaults. Two of the lookups keep their client in the shared client
' variable instead of a local one.
Imports System.Data.SqlClient
Imports System.Text

Imports System.Data
Imports System.Random
Imports System.Net.Mail
Imports System.Drawing.Color
Imports mshtml
Imports System.Runtime.InteropServices
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel
Imports WatiN.Core
Imports System.Reflection
Imports System.Web.UI

Partial Module mdlregistrationcheck


    ''' <summary>
    ''' Returns one row per challan that the service lists for the query built from tanno, finYear
    ''' and todaydate, with all 17 columns filled from the DTO and the unconsumed amount in the last
    ''' column.
    ''' </summary>
    Public Async Function GetDowloadedChallanList_UnconsumedDate(str_Url As String, userName As String, password As String, tanno As String, finYear As String, todaydate As String) As Task(Of DataTable)


        Try
            ' Columns added by name alone are String columns, so each DTO value is stored as its
            ' string form. Rows.Add places values by position, so this column order must match its
            ' argument order below.
            Dim challanListDT As New DataTable
            challanListDT.Columns.Add("SerialNo")
            challanListDT.Columns.Add("TANNo")
            challanListDT.Columns.Add("FinancialYear")
            challanListDT.Columns.Add("cin")
            challanListDT.Columns.Add("BankReferenceNumber")
            challanListDT.Columns.Add("DateofPayment")
            challanListDT.Columns.Add("TenderDate")
            challanListDT.Columns.Add("BankName")
            challanListDT.Columns.Add("BSRcode")
            challanListDT.Columns.Add("ChallanNumber")
            challanListDT.Columns.Add("Amount")
            challanListDT.Columns.Add("CreateDt")
            challanListDT.Columns.Add("UpdateDt")
            challanListDT.Columns.Add("CreateTime")
            challanListDT.Columns.Add("UpdateTime")
            challanListDT.Columns.Add("SecCode")
            challanListDT.Columns.Add("UnconsumedAmt")
            ' Each call uses its own client, which is released when the call ends.
            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                ' Reading .Result blocks the calling thread until the response arrives, so the
                ' task this method returns is already complete when the caller gets it.
                Using response As HttpResponseMessage = client.GetAsync(String.Format("Home/GetDowloadedChallanDTUnconsumed?tanno={0}&finYear={1}&todaydate={2}", tanno, finYear, todaydate)).Result
                    If response.IsSuccessStatusCode Then

                        Dim data = response.Content.ReadAsStringAsync().Result
                        ' A body of JSON null deserializes to Nothing, which makes the For Each
                        ' throw. The Catch then swallows the error and the caller gets Nothing.
                        Dim AuthorizationTokenList = JsonConvert.DeserializeObject(Of List(Of DowloadedChallanDto))(data)

                        For Each DwdCallanList As DowloadedChallanDto In AuthorizationTokenList
                            ' Values go in by position: Serial_No fills SerialNo and so on down to
                            ' Unconsumed_Amount, which fills UnconsumedAmt.
                            challanListDT.Rows.Add(DwdCallanList.Serial_No, DwdCallanList.TAN_No, DwdCallanList.Financial_Year, DwdCallanList.CIN, DwdCallanList.BankReference_Number, DwdCallanList.Payment_Date, DwdCallanList.Tender_Date, DwdCallanList.Bank_Name, DwdCallanList.BSR_Code, DwdCallanList.Challan_Number, DwdCallanList.Amount, DwdCallanList.CreateDate, DwdCallanList.UpdateDate, DwdCallanList.CreateTime, DwdCallanList.UpdateTime, DwdCallanList.SecCode, DwdCallanList.Unconsumed_Amount)
                        Next
                        Return challanListDT
                    Else
                        ' A non-success status returns Nothing rather than an empty table, so
                        ' callers must check for Nothing before reading rows.
                        Return Nothing
                    End If
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Uses the same 17-column mapping as the unconsumed lookup, but filters by a date range and a
    ''' flag. The second column is named Tanno here instead of TANNo.
    ''' </summary>
    Public Async Function GetDowloadedChallanListData(str_Url As String, userName As String, password As String, Tan_no As String, Finyear As String, dtpfrom As String, dtpTo As String, PremUnconsumedAmt As Boolean) As Task(Of DataTable)
        Try

            Dim challanListDT As New DataTable
            challanListDT.Columns.Add("SerialNo")
            challanListDT.Columns.Add("Tanno")
            challanListDT.Columns.Add("FinancialYear")
            challanListDT.Columns.Add("cin")
            challanListDT.Columns.Add("BankReferenceNumber")
            challanListDT.Columns.Add("DateofPayment")
            challanListDT.Columns.Add("TenderDate")
            challanListDT.Columns.Add("BankName")
            challanListDT.Columns.Add("BSRcode")
            challanListDT.Columns.Add("ChallanNumber")
            challanListDT.Columns.Add("Amount")
            challanListDT.Columns.Add("CreateDt")
            challanListDT.Columns.Add("UpdateDt")
            challanListDT.Columns.Add("CreateTime")
            challanListDT.Columns.Add("UpdateTime")
            challanListDT.Columns.Add("SecCode")
            challanListDT.Columns.Add("UnconsumedAmt")

            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                ' String.Format renders the Boolean as True or False, so the query ends with, for
                ' example, PremUnconsumedAmt=True.
                Using response As HttpResponseMessage = client.GetAsync(String.Format("Home/GetDowloadedChallanListData?tanno={0}&Finyear={1}&dtpfrom={2}&dtpTo={3}&PremUnconsumedAmt={4}", Tan_no, Finyear, dtpfrom, dtpTo, PremUnconsumedAmt)).Result
                    If response.IsSuccessStatusCode Then

                        Dim data = response.Content.ReadAsStringAsync().Result
                        Dim AuthorizationTokenList = JsonConvert.DeserializeObject(Of List(Of DowloadedChallanDto))(data)

                        For Each DwdCallanList As DowloadedChallanDto In AuthorizationTokenList
                            challanListDT.Rows.Add(DwdCallanList.Serial_No, DwdCallanList.TAN_No, DwdCallanList.Financial_Year, DwdCallanList.CIN, DwdCallanList.BankReference_Number, DwdCallanList.Payment_Date, DwdCallanList.Tender_Date, DwdCallanList.Bank_Name, DwdCallanList.BSR_Code, DwdCallanList.Challan_Number, DwdCallanList.Amount, DwdCallanList.CreateDate, DwdCallanList.UpdateDate, DwdCallanList.CreateTime, DwdCallanList.UpdateTime, DwdCallanList.SecCode, DwdCallanList.Unconsumed_Amount)
                        Next
                        Return challanListDT
                    Else
                        Return Nothing
                    End If
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Sends the whole updateList as one JSON array and reports only whether the service answered
    ''' with a success status. An exception leaves the function without a Return, which gives False.
    ''' </summary>
    Public Async Function UpdateDowloadedChallanLisT(str_Url As String, userName As String, password As String, Tan_no As String, Finyear As String, updateList As List(Of ChallanUpdate)) As Task(Of Boolean)
        Try

            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                ' An empty list serializes to [] and is still posted, while a list of Nothing
                ' serializes to null.
                Dim stringPayload As String = JsonConvert.SerializeObject(updateList)
                Using httpContent As New StringContent(stringPayload, System.Text.Encoding.UTF8, "application/json")

                    ' This is the only call here that awaits its response instead of blocking on
                    ' .Result.
                    Using response As HttpResponseMessage = Await client.PostAsync(String.Format("Home/UpdateDowloadedChallanLisTData?tanno={0}&Finyear={1}", Tan_no, Finyear), httpContent)
                        If response.IsSuccessStatusCode Then

                            ' The body is read but not used, so True depends on the status code
                            ' alone.
                            Dim data = response.Content.ReadAsStringAsync().Result
                            Return True
                        Else
                            Return False
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns only the four create and update date and time fields of each DTO that the service
    ''' lists for the TAN and year.
    ''' </summary>
    Public Async Function GetUpdateCreateDate(str_Url As String, userName As String, password As String, Tan_no As String, Finyear As String) As Task(Of DataTable)
        Try

            Dim challanListDT As New DataTable
            challanListDT.Columns.Add("CreateDt")
            challanListDT.Columns.Add("UpdateDt")
            challanListDT.Columns.Add("CreateTime")
            challanListDT.Columns.Add("UpdateTime")
            ' The client goes into the shared client variable rather than a local Using block. It
            ' is therefore not disposed when the method ends, and it is replaced when this method
            ' or getdateUnconsumedData next runs.
            client = New HttpClient()
            client.BaseAddress = New Uri(str_Url)
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
            Dim response As HttpResponseMessage = client.GetAsync(String.Format("Home/GetUpdateCreateDate?tanno={0}&Finyear={1}", Tan_no, Finyear)).Result
            If response.IsSuccessStatusCode Then

                Dim data = response.Content.ReadAsStringAsync().Result
                Dim AuthorizationTokenList = JsonConvert.DeserializeObject(Of List(Of DowloadedChallanDto))(data)

                For Each DwdCallanList As DowloadedChallanDto In AuthorizationTokenList
                    challanListDT.Rows.Add(DwdCallanList.CreateDate, DwdCallanList.UpdateDate, DwdCallanList.CreateTime, DwdCallanList.UpdateTime)
                Next
                Return challanListDT
            Else
                Return Nothing
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns the unconsumed-update date and time of each listed DTO as a two-column table. It
    ''' uses the same shared client and the same Nothing-on-failure rules as GetUpdateCreateDate.
    ''' </summary>
    Public Async Function getdateUnconsumedData(str_Url As String, userName As String, password As String, Tan_no As String, Finyear As String) As Task(Of DataTable)
        Try

            Dim challanListDT As New DataTable
            challanListDT.Columns.Add("UpdateDtUnconsumed")
            challanListDT.Columns.Add("UpdateTimeUnconsumed")
            client = New HttpClient()
            client.BaseAddress = New Uri(str_Url)
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
            Dim response As HttpResponseMessage = client.GetAsync(String.Format("Home/GetdateUnconsumedData?tanno={0}&Finyear={1}", Tan_no, Finyear)).Result
            If response.IsSuccessStatusCode Then

                Dim data = response.Content.ReadAsStringAsync().Result
                Dim AuthorizationTokenList = JsonConvert.DeserializeObject(Of List(Of DowloadedChallanDto))(data)

                For Each DwdCallanList As DowloadedChallanDto In AuthorizationTokenList
                    challanListDT.Rows.Add(DwdCallanList.UpdateDtUnconsumed, DwdCallanList.UpdateTimeUnconsumed)
                Next
                Return challanListDT
            Else
                Return Nothing
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns the integer in the response body, or 0 when the status is not a success, the body is
    ''' not a plain integer, or an exception occurs (an Async Function that ends without Return
    ''' yields 0).
    ''' </summary>
    Public Async Function GetDowloadedChallanMaxNo(str_Url As String, userName As String, password As String) As Task(Of Integer)


        Dim MaxNo As Integer
        Try
            Using client As New HttpClient()
                client.BaseAddress = New Uri(str_Url)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                Using response As HttpResponseMessage = client.GetAsync("Home/GetDowloadedChallanMaxNo").Result
                    ' AndAlso short-circuits, so TryParse runs only after a success status. A body
                    ' of 42 gives 42, while a JSON-quoted "42" fails to parse and gives 0.
                    If response.IsSuccessStatusCode AndAlso Integer.TryParse(response.Content.ReadAsStringAsync().Result, MaxNo) Then
                        Return MaxNo
                    Else
                        Return 0
                    End If
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Function
End Module
