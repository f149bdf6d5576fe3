' Runs the product's registration and activation check and fetches subscription and company data
' from a web service. RegistrationCheckWithDiffDrive reads the install type from a settings
' folder. For a multiuser install it connects to the server and sets the module-level year
' permission flags from the activated financial year; for either type it records the install path
' on the system drive. AskForActivateSoftwareWithDiffDrive lets the user pick the program's exe
' and passes the Settings folder beside it into that check. The async functions share the client
' field, rebuilding it on every call, and return their results as DataTables or a nullable year.
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Management
Imports Scripting
Imports System.Windows.forms
Imports System.Data
Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Module mdlregistrationcheck
    ''' <summary>
    ''' Permission flags for each financial year, read elsewhere in the module; the multiuser path
    ''' below sets the listed older-year flags to True.
    ''' </summary>
    Public boolPermit20052006 As Boolean
    Public boolPermit20062007 As Boolean
    Public boolPermit20072008 As Boolean
    Public boolPermit20082009 As Boolean
    Public boolPermit20092010 As Boolean
    Public boolPermit20102011 As Boolean
    Public boolPermit20112012 As Boolean
    Public boolPermit20122013 As Boolean
    Public boolPermit20132014 As Boolean
    Public boolPermit20142015 As Boolean
    Public boolPermit20152016 As Boolean
    Public boolPermit20162017 As Boolean
    Public boolPermit20172018 As Boolean
    Public boolPermit20182019 As Boolean
    Public boolPermit20192020 As Boolean
    ''' <summary>
    ''' Install type, "MULTIUSER" or "SINGLEUSER", decided in RegistrationCheckWithDiffDrive; later
    ''' checks trim and upper-case it before comparing.
    ''' </summary>
    Public Glb_TDSType As String
    ''' <summary>
    ''' Shared by the three async web calls, each of which replaces it with a new HttpClient before
    ''' sending its request.
    ''' </summary>
    Private client As HttpClient
    Public Glb_SQLType As String
    ''' <summary>
    ''' Counts the calls to RegistrationCheckWithDiffDrive that run to the end without returning
    ''' early.
    ''' </summary>
    Public intAsk As Integer


    ''' <summary>
    ''' Filled by GetRegistrationCDKey during the multiuser check, together with Global_RegNo.
    ''' </summary>
    Public Global_CDKey As String
    Public Global_RegNo As String
    ''' <summary>
    ''' The result stays False unless a branch sets it. A missing TDSTYPE.ini only shows a message,
    ''' and the SINGLEUSER test at the end still runs with whatever Glb_TDSType already held.
    ''' </summary>
    Public Function RegistrationCheckWithDiffDrive(ByVal ospath As String, route As Integer) As Boolean
        Dim oFSO As New Scripting.FileSystemObject
        Dim bol_Permit As Boolean = False
        Dim TDSTypeini As String = ""
        Dim TdsPath As String
        CreateLog("Step 2 A", "ospath\TDSTYPE.ini : " & ospath & "\TDSTYPE.ini", "Generatefile")
        If oFSO.FileExists(ospath + "\TDSTYPE.ini") Then
            bol_Permit = False
            Glb_SQLType = ""
            ' DatabaseComp_Main is set only from this first answer, so a type found later through
            ' readfromfile leaves it unchanged. This comparison is exact, while the ones below
            ' trim and upper-case.
            Glb_TDSType = MultiuserRegCheck(ospath)
            If Glb_TDSType = "MULTIUSER" Then
                DatabaseComp_Main = "TDSMain"
            ElseIf Glb_TDSType = "SINGLEUSER" Then
                DatabaseComp_Main = "TDSMain.mdb"
            End If
            CreateLog("Step 1", "RegistrationCheckWithDiffDrive, Glb_TDSType : " & Glb_TDSType, "Generatefile")
            ' If the multiuser check gave nothing usable, the TYPE entry from the settings path is
            ' tried instead.
            If Len(Trim(Glb_TDSType)) <= 0 Then
                Glb_TDSType = readfromfile("TYPE", ospath)
            End If
            CreateLog("Step 2", "RegistrationCheckWithDiffDrive, Glb_TDSType : " & Glb_TDSType, "Generatefile")
            If Glb_TDSType.Trim.ToUpper = "MULTIUSER" Then
                ' The server name comes from GetServer, which reads config.xml beside the settings
                ' folder; a failed connection returns False at once.
                If openConnection(GetServer(ospath.Trim), "tdsmain", ospath.Trim) = True Then
                    ServerDotnet = True
                    If CheckServerActivation() = False Then
                        ' The prefix is the first two characters of the system directory's root,
                        ' for example "C:" from "C:\Windows\system32\". If server activation
                        ' fails, only one of TDSPath.txt or TDSPath.ini is deleted, with .txt
                        ' checked first, and the function returns False.
                        If oFSO.FileExists((Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) + "TDSPath.txt")) = True Then
                            File.Delete((Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) + "TDSPath.txt"))
                        ElseIf oFSO.FileExists(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) + "TDSPath.ini") = True Then
                            File.Delete((Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) + "TDSPath.ini"))
                        End If
                        Return False
                    End If
                    boolPermit20052006 = True
                    boolPermit20062007 = True
                    boolPermit20072008 = True
                    boolPermit20082009 = True
                    boolPermit20092010 = True
                    boolPermit20102011 = True
                    boolPermit20122013 = True
                    boolPermit20132014 = True
                    boolPermit20142015 = True
                    boolPermit20152016 = True
                    boolPermit20162017 = True
                    boolPermit20172018 = True
                    boolPermit20182019 = True
                    boolPermit20192020 = True
                    ' The registration number and CD key are read first because
                    ' RectifyActivatedYear takes both along with Global_FYear. Global_FYear is
                    ' read again right after that call.
                    GetRegistrationCDKey(Global_RegNo, Global_CDKey)
                    CreateLog("Step 1", "GetRegistrationCDKey ", "RegNo :" & Global_RegNo & ", CDNo :" & Global_CDKey)
                    RectifyActivatedYear(Global_FYear, Global_CDKey, Global_RegNo)
                    GetCDKey = Global_CDKey
                    CreateLog("Step 2", "RectifyActivatedYear", "FYear :" & Global_FYear)
                    ' With no activated year, company years are probed newest first: 2025, 2024,
                    ' 2021, then 2020. The first match raises Global_FYear to that year; for
                    ' example, 2025 absent and 2024 present gives 2024. If none match, it stays 0.
                    If Global_FYear = 0 Then
                        CreateLog("Step 3", "CheckFinYearFromMstcompany ", "FYear :" & Global_FYear)
                        If CheckFinYearFromMstcompany(2025) = True Then
                            If Global_FYear < 2025 Then
                                Global_FYear = 2025
                            End If
                            CreateLog("Step 4", "CheckFinYearFromMstcompany ", "FYear :" & Global_FYear)
                        ElseIf CheckFinYearFromMstcompany(2024) = True Then
                            If Global_FYear < 2024 Then
                                Global_FYear = 2024
                            End If
                            CreateLog("Step 4", "CheckFinYearFromMstcompany ", "FYear :" & Global_FYear)
                        ElseIf CheckFinYearFromMstcompany(2021) = True Then
                            If Global_FYear < 2021 Then
                                Global_FYear = 2021
                            End If
                            CreateLog("Step 4", "CheckFinYearFromMstcompany ", "FYear :" & Global_FYear)
                        ElseIf CheckFinYearFromMstcompany(2020) = True Then
                            If Global_FYear < 2020 Then
                                Global_FYear = 2020
                            End If
                            CreateLog("Step 4", "CheckFinYearFromMstcompany ", "FYear :" & Global_FYear)
                        End If

                    End If
                    'Year Authorize code
                    If Global_FYear = 2026 Then
                        ' Each branch turns on a span of flags reaching back to 2020-21. For
                        ' example, 2024 turns on 2020-21 through 2024-25, and 2021 turns on
                        ' 2020-21 and 2021-22.
                        boolPermit20262027 = True
                        boolPermit20252026 = True
                        boolPermit20242025 = True
                        boolPermit20232024 = True
                        boolPermit20222023 = True
                        boolPermit20212022 = True
                        boolPermit20202021 = True
                        boolPermit20202021 = True
                    ElseIf Global_FYear = 2025 Then
                        boolPermit20252026 = True
                        boolPermit20242025 = True
                        boolPermit20232024 = True
                        boolPermit20222023 = True
                        boolPermit20212022 = True
                        boolPermit20202021 = True
                        boolPermit20202021 = True
                    ElseIf Global_FYear = 2024 Then
                        boolPermit20242025 = True
                        boolPermit20232024 = True
                        boolPermit20222023 = True
                        boolPermit20212022 = True
                        boolPermit20202021 = True
                    ElseIf Global_FYear = 2023 Then
                        boolPermit20232024 = True
                        boolPermit20222023 = True
                        boolPermit20202021 = True
                        boolPermit20212022 = True
                    ElseIf Global_FYear = 2022 Then
                        boolPermit20232024 = True
                        boolPermit20222023 = True
                        boolPermit20202021 = True
                        boolPermit20212022 = True
                    ElseIf Global_FYear = 2021 Then
                        boolPermit20202021 = True
                        boolPermit20212022 = True
                    ElseIf Global_FYear = 2020 Then
                        boolPermit20202021 = True
                    Else
                        ' Reached when Global_FYear is still 0 or matches no branch above. The
                        ' activation checks run from 2026-27 down to 2020-21, and only the first
                        ' one that passes sets flags.
                        If fCheckActFor2627() = True Then
                            boolPermit20262027 = True

                            boolPermit20252026 = True
                            boolPermit20242025 = True
                            boolPermit20232024 = True
                            boolPermit20222023 = True
                            boolPermit20212022 = True
                            boolPermit20202021 = True

                        ElseIf fCheckActFor2526() = True Then
                            boolPermit20252026 = True

                            boolPermit20242025 = True
                            boolPermit20232024 = True
                            boolPermit20222023 = True
                            boolPermit20212022 = True
                            boolPermit20202021 = True

                        ElseIf fCheckActFor2425() = True Then
                            boolPermit20242025 = True
                            boolPermit20232024 = True
                            boolPermit20222023 = True
                            boolPermit20202021 = True
                            boolPermit20212022 = True
                        ElseIf fCheckActFor2324() = True Then
                            boolPermit20232024 = True
                            boolPermit20222023 = True
                            boolPermit20202021 = True
                            boolPermit20212022 = True
                        ElseIf fCheckActFor2223() = True Then
                            boolPermit20232024 = True
                            boolPermit20222023 = True
                            boolPermit20202021 = True
                            boolPermit20212022 = True
                            'Add Permission for the 2021-22
                        ElseIf fCheckActFor2122() = True Then


                            boolPermit20202021 = True
                            boolPermit20212022 = True
                        ElseIf fCheckActFor2021() = True Then

                            boolPermit20202021 = True
                        End If
                    End If
                    ' Success here does not end the function; control falls through to the
                    ' path-recording block, which also handles MULTIUSER.
                    RegistrationCheckWithDiffDrive = True
                Else
                    Return False
                End If
            End If

            CreateLog("Step 4", "RegistrationCheckWithDiffDrive, Glb_TDSType : " & Glb_TDSType.Trim.ToUpper, "Generatefile")
            ' Both install types record the settings path on the system drive: the existing path
            ' file is checked and updated if CheckTDSPath succeeds, otherwise a new one is
            ' created.
            If Glb_TDSType.Trim.ToUpper = "MULTIUSER" Or Glb_TDSType.Trim.ToUpper = "SINGLEUSER" Then
                CreateLog("Step 5", "Before CheckTDSPath :" & Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2), "Generatefile")
                If CheckTDSPath(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2)) = True Then
                    CreateLog("Step 6 A", "after CheckTDSPath", "Generatefile")
                    CheckPathInTdsFile(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2), ospath)
                    RegistrationCheckWithDiffDrive = True
                    CreateLog("Step 6 B", "after CheckTDSPath", "Generatefile")
                Else
                    CreateLog("Step 7", "Before CreateTdsFilePath", "Generatefile")
                    CreateTdsFilePath(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2), ospath)
                    RegistrationCheckWithDiffDrive = True
                    CreateLog("Step 8", "after CreateTdsFilePath", "Generatefile")
                End If
                CreateLog("Step 9", "after CheckTDSPath", "Generatefile")
                bol_Permit = True
            Else
                ' An unknown type clears ospath and leaves the result False, so the SINGLEUSER
                ' block below is skipped.
                ospath = ""
            End If
        Else
            ' Reached only when the chosen folder has no TDSTYPE.ini.
            MsgBox("Web-e-Tds is not running")
        End If
        CreateLog("Step 9", "after CheckTDSPath", "Generatefile")
        ' SINGLEUSER runs the path step again after SetLoginYearPrecedence and then exits, so
        ' intAsk is not incremented on that path.
        If Glb_TDSType.Trim.ToUpper = "SINGLEUSER" Then
            CreateLog("Step 10", "before SetLoginYearPrecedence", "Generatefile")
            If SetLoginYearPrecedence(ospath) = True Then
                If CheckTDSPath(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2)) = True Then
                    CheckPathInTdsFile(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2), ospath)
                    RegistrationCheckWithDiffDrive = True
                    CreateLog("Step 9", "before SetLoginYearPrecedence", "Generatefile")
                Else
                    CreateTdsFilePath(Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2), ospath)
                    RegistrationCheckWithDiffDrive = True
                End If
                bol_Permit = True
                CreateLog("Step 10", "after SetLoginYearPrecedence", "Generatefile")
                Exit Function
            Else
                ' The result set to True in the block above is left as it is, so a single-user
                ' check still returns True when SetLoginYearPrecedence fails.
                bol_Permit = False
            End If
        End If
        intAsk = intAsk + 1
    End Function

    'Registration Checks
    Public Function AskForActivateSoftwareWithDiffDrive() As Boolean
        Dim TdsPath As String
        Dim Driverename As String
        Dim strPath As String
        Dim rtPath As DialogResult
        Dim oFSO As New Scripting.FileSystemObject
        Dim filefformat As String
        Dim adopenflag As Boolean
        ' Builds the settings path from the exe the user selects and passes it to
        ' RegistrationCheckWithDiffDrive. Cancelling leaves FileName empty, so the function
        ' returns False without a message.
        Dim openDialog As New OpenFileDialog
        openDialog.Title = "Select Web E TDS Path which is activated"
        openDialog.Filter = "Exe Files |*.exe"
        If openDialog.ShowDialog() = DialogResult.OK Then
            strPath = openDialog.FileName
        End If
        If openDialog.FileName <> "" Then
            ' Every occurrence of the file name in the full path is replaced with "Settings"; for
            ' example, "D:\App\WebTds.exe" becomes "D:\App\Settings".
            Dim pathValue As String = openDialog.FileName.Replace(openDialog.SafeFileName, "Settings")
            CreateLog("Step 11", "before pathValue check :" & pathValue, "AskForActivateSoftwareWithDiffDrive")
            openDialog.Title = ""
            ' The second argument, 1, is passed as the route parameter, and the registration
            ' check's result is returned unchanged.
            If oFSO.FolderExists(pathValue) = True Then
                If RegistrationCheckWithDiffDrive(pathValue, 1) = True Then
                    Return True
                Else
                    Return False
                End If
            Else
                AskForActivateSoftwareWithDiffDrive = False
                CreateLog("Step 12", "AskForActivateSoftwareWithDiffDrive :" & AskForActivateSoftwareWithDiffDrive, "AskForActivateSoftwareWithDiffDrive")
                VB.MsgBox("Your are not Authorised", MsgBoxStyle.Information)

            End If


        End If
    End Function
    ''' <summary>
    ''' Removes every "Settings" from the path, loads Config\MySqlPathDrive.xml under what remains,
    ''' and returns the text of the first MYSQL element. Any error, such as a missing file or no
    ''' such element, is swallowed and the function returns Nothing.
    ''' </summary>
    Public Function Getcombodrivename(TDSPath As String) As String
        Dim Xinifilepath As String
        Dim Updatexmlinfo As XmlDocument
        Dim Gettingvalue As XmlNodeList
        Dim node As XmlNode
        Try
            Xinifilepath = VB.Replace(TDSPath, "Settings", "")
            Updatexmlinfo = New XmlDocument
            Updatexmlinfo.Load(Xinifilepath + "\Config\MySqlPathDrive.xml")
            Gettingvalue = Updatexmlinfo.GetElementsByTagName("MYSQL")
            node = Gettingvalue(0)
            Getcombodrivename = Gettingvalue.Item(0).InnerText.ToString()

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Works the same way as Getcombodrivename but reads the first ServerName element of
    ''' Config\config.xml. On failure it logs the exception and returns Nothing.
    ''' </summary>
    Public Function GetServer(TDSPath As String) As String
        Dim Xinifilepath As String
        Dim Updatexmlinfo As XmlDocument
        Dim Gettingvalue As XmlNodeList
        Dim node As XmlNode
        Dim stServer As String = ""

        Try
            CreateLog("Step  1", "TDSPath : " & TDSPath, "GetServer")
            Updatexmlinfo = New XmlDocument
            Xinifilepath = VB.Replace(TDSPath, "Settings", "")
            Updatexmlinfo.Load(Xinifilepath + "\Config\config.xml")
            Gettingvalue = Updatexmlinfo.GetElementsByTagName("ServerName")
            node = Gettingvalue(0)
            stServer = Gettingvalue.Item(0).InnerText.ToString()
            GetServer = stServer

        Catch ex As Exception
            CreateLog(ex.Message.ToString, "GetServer -" & stServer, "GetServer")
        End Try
    End Function
    ''' <summary>
    ''' Returns the port from the first line of MySqlPort.ini in the given folder. When IsCombo is
    ''' set, a stored "3306" is rewritten to the file as "3310" and returned. With no file, the
    ''' default is 3310 for IsCombo and 3306 otherwise.
    ''' </summary>
    Public Function Getportno(TDSPath As String) As String
        Dim myStreamReader As StreamReader
        Dim myStreamWrite As IO.StreamWriter
        Dim strData As String
        Dim strourceFile As String = ""
        Dim FSO As FileSystemObject
        strourceFile = TDSPath + "\MySqlPort.ini"
        Try
            If System.IO.File.Exists(strourceFile) = True Then
                myStreamReader = New StreamReader(strourceFile)
                strData = myStreamReader.ReadLine
                myStreamReader.Close()
                myStreamReader.Dispose()
                If IsCombo = True Then
                    ' The line is compared before trimming, so only an exact "3306" triggers the
                    ' rewrite; " 3306 " is returned trimmed as it is.
                    If strData = "3306" Then
                        strData = "3310"
                        System.IO.File.Delete(strourceFile)
                        myStreamWrite = New StreamWriter(strourceFile)
                        myStreamWrite.WriteLine(strData)
                        myStreamWrite.Close()
                    End If
                End If
            Else
                If IsCombo = True Then
                    strData = "3310"
                Else
                    strData = "3306"
                End If
            End If
            ' An empty file makes ReadLine return Nothing, which Trim turns into an empty string.
            ' An IO error skips this line and returns Nothing.
            Getportno = Trim(strData)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Creates a late-bound WScript.Shell object; On Error Resume Next makes it return Nothing if
    ''' creation fails.
    ''' </summary>
    Private Function GetShell() As Object
        On Error Resume Next
        GetShell = CreateObject("WScript.Shell")
    End Function
    Public Sub GetCDKeyforADP(Excel As Object, Form As Integer)
        Dim exapp As Object
    End Sub
    ''' <summary>
    ''' Set from Global_CDKey in the multiuser branch of RegistrationCheckWithDiffDrive.
    ''' </summary>
    Public GetCDKey As String

    ''' <summary>
    ''' Sends the credentials in the query string, each escaped, with Nothing sent as an empty
    ''' string. Network errors are not caught and reach the caller.
    ''' </summary>
    Public Async Function GetSubscriptionYearAsync(str_Url As String, userName As String, password As String) As Task(Of Integer?)
        client = New HttpClient
        client.BaseAddress = New Uri(str_Url)
        ' Add an Accept header for JSON format.
        client.DefaultRequestHeaders.Accept.Clear()
        client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))

        ' List data response.
        Dim responseMessage = Await client.GetAsync(String.Format("api/RegistrationApi/CheckSubscription?UserName={0}&Password={1}", Uri.EscapeDataString(If(userName, "")), Uri.EscapeDataString(If(password, ""))))
        If responseMessage.IsSuccessStatusCode Then
            ' Parse the response body.
            Dim Year As Integer
            ' The whole body must parse as an integer, so a body of 2025 gives 2025, while a JSON
            ' string such as "2025" in quotes fails and falls through.
            If Integer.TryParse(responseMessage.Content.ReadAsStringAsync().Result, Year) Then
                Return Year
            End If
        End If

        ' Returns Nothing, meaning no year, for a failed status or an unparsable body.
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns one DisplayName row per company from Home/GetCompanyListData. A failed status, bad
    ''' JSON or any exception returns Nothing, while an empty JSON array gives an empty table.
    ''' </summary>
    Public Async Function GetCompanyList(str_Url As String, userName As String, password As String) As Task(Of DataTable)
        Try
            Dim dt_List = New DataTable
            dt_List.Columns.Add("DisplayName")
            client = New HttpClient
            client.BaseAddress = New Uri(str_Url)
            ' Add an Accept header for JSON format.
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
            ' List data response.
            Dim responseMessage = Await client.GetAsync("Home/GetCompanyListData")
            If responseMessage.IsSuccessStatusCode Then
                ' Parse the response body.
                Dim json = responseMessage.Content.ReadAsStringAsync().Result
                ' A JSON body of null deserializes to Nothing; the loop then throws, and the Catch
                ' turns that into a Nothing result.
                Dim SubscriptionList As List(Of Companymaster) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Companymaster))(json)
                For Each row As Companymaster In SubscriptionList

                    dt_List.Rows.Add(row.DisplayName)

                Next
                Return dt_List


            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Fetches one company's details by escaped name and maps them into a twelve-column table.
    ''' Failures return Nothing, just as in GetCompanyList.
    ''' </summary>
    Public Async Function GetCompanyData(str_Url As String, userName As String, password As String, companyname As String) As Task(Of DataTable)
        Try
            Dim dt_List = New DataTable
            dt_List.Columns.Add("OrgName")
            dt_List.Columns.Add("OrgCode")
            dt_List.Columns.Add("OrgType")
            dt_List.Columns.Add("Block1")
            dt_List.Columns.Add("Build2")
            dt_List.Columns.Add("PostOffice3")
            dt_List.Columns.Add("SubDivi4")
            dt_List.Columns.Add("Town")
            dt_List.Columns.Add("State")
            dt_List.Columns.Add("Pincode")
            dt_List.Columns.Add("TANNo")
            dt_List.Columns.Add("PANNo")
            client = New HttpClient
            client.BaseAddress = New Uri(str_Url)
            ' Add an Accept header for JSON format.
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
            ' List data response.
            Dim responseMessage = Await client.GetAsync(String.Format("Home/GetCompanytData?Companyname={0}", Uri.EscapeDataString(If(companyname, ""))))
            If responseMessage.IsSuccessStatusCode Then
                ' Parse the response body.
                Dim json = responseMessage.Content.ReadAsStringAsync().Result
                Dim SubscriptionList As List(Of Companymaster) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Companymaster))(json)
                For Each row As Companymaster In SubscriptionList
                    ' Rows.Add fills columns by position, so the arguments must stay in the same
                    ' order as the columns added above; for example, Company_TANNo goes to TANNo
                    ' and Comapny_PAN to PANNo.
                    dt_List.Rows.Add(row.CompanyName, row.CompanyCode, row.CompanyType, row.Company_Flat_Door, row.Company_Building, row.Company_PostOffice, row.Company_SubDivi, row.Company_Town_City, row.Company_State, row.Pincode, row.Company_TANNo, row.Comapny_PAN)

                Next
                Return dt_List


            End If
        Catch ex As Exception

        End Try
    End Function

End Module
