' Checks licensing state in three ways: local ini files that describe a multiuser setup, a web
' service that reports whether a CD key is blocked, and a web app that returns a subscription
' year. BlockPiracyByService goes through IsCdKeyBlockByService, and the two of them keep two
' marker files, one in the system folder and one in the Settings folder, as an offline record of a
' blocked key. RegistrationCheckWithWebApp turns the subscription year into the module-level
' permit flags and IsActivated, which other code can then read. getNextChar and getNextNumber are
' small lookups that turn a numeric code string into one character.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net

Imports com.telrik.www
Imports ExcelTestVB.com.lansavia.www
Imports Newtonsoft.Json

Partial Module mdlregistrationcheck
    ''' <summary>
    ''' These financial-year permit flags are only ever set to True in this module, never cleared,
    ''' so they build up over repeated calls within one run.
    ''' </summary>
    Public boolPermit20202021 As Boolean
    Public boolPermit20212022 As Boolean
    Public boolPermit20222023 As Boolean
    Public boolPermit20232024 As Boolean
    Public boolPermit20242025 As Boolean
    Public boolPermit20252026 As Boolean
    Public boolPermit20262027 As Boolean
    ''' <summary>
    ''' Holds the last subscription year from the web app, or 0 when the app returned no year.
    ''' </summary>
    Public Global_FYear As Integer
    Public IsActivated As Boolean
    ''' <summary>
    ''' Becomes True only after the blocking service answers without an exception.
    ''' </summary>
    Public IsValidCDXml As Boolean

    ''' <summary>
    ''' A code string from "65" to "90" gives the matching letter, and "91" to "97" wrap round to
    ''' "A" to "G", so "93" gives "C". Any other input, including an empty string, leaves the result
    ''' as Nothing.
    ''' </summary>
    Public Function getNextChar(ByVal strValue1 As String) As String
        'Next character of passed string is returned.
        '65=A 66=B 67=C 68=D 69=E 70=F 71=G 72=H 73=I 74=J 75=K 76=L 77=M 78=N 79=O 80=P 81=Q 82=R 83=S 84=T 85=U 86=V 87=W 88=X 89=Y 90=Z
        On Error GoTo ErrHandler
        Dim sValue As String
        ' Trimming means " 70 " still matches the "70" case and gives "F".
        sValue = UCase(Trim(strValue1))
        Select Case sValue
            Case "65"
                getNextChar = "A"
                Exit Function
            Case "66"
                getNextChar = "B"
                Exit Function
            Case "67"
                getNextChar = "C"
                Exit Function
            Case "68"
                getNextChar = "D"
                Exit Function
            Case "69"
                getNextChar = "E"
                Exit Function
            Case "70"
                getNextChar = "F"
                Exit Function
            Case "71"
                getNextChar = "G"
                Exit Function
            Case "72"
                getNextChar = "H"
                Exit Function
            Case "73"
                getNextChar = "I"
                Exit Function
            Case "74"
                getNextChar = "J"
                Exit Function
            Case "75"
                getNextChar = "K"
                Exit Function
            Case "76"
                getNextChar = "L"
                Exit Function
            Case "77"
                getNextChar = "M"
                Exit Function
            Case "78"
                getNextChar = "N"
                Exit Function
            Case "79"
                getNextChar = "O"
                Exit Function
            Case "80"
                getNextChar = "P"
                Exit Function
            Case "81"
                getNextChar = "Q"
                Exit Function
            Case "82"
                getNextChar = "R"
                Exit Function
            Case "83"
                getNextChar = "S"
                Exit Function
            Case "84"
                getNextChar = "T"
                Exit Function
            Case "85"
                getNextChar = "U"
                Exit Function
            Case "86"
                getNextChar = "V"
                Exit Function
            Case "87"
                getNextChar = "W"
                Exit Function
            Case "88"
                getNextChar = "X"
                Exit Function
            Case "89"
                getNextChar = "Y"
                Exit Function
            Case "90"
                getNextChar = "Z"
                Exit Function
            Case "91"
                getNextChar = "A"
                Exit Function
            Case "92"
                getNextChar = "B"
                Exit Function
            Case "93"
                getNextChar = "C"
                Exit Function
            Case "94"
                getNextChar = "D"
                Exit Function
            Case "95"
                getNextChar = "E"
                Exit Function
            Case "96"
                getNextChar = "F"
                Exit Function
            Case "97"
                getNextChar = "G"
                Exit Function
        End Select
ErrHandler:
        Exit Function
    End Function
    ''' <summary>
    ''' Codes "48" to "57" give the digits 0 to 9, and "58" to "65" wrap round to 0 to 7, so "60"
    ''' gives "2". The input is not trimmed, so " 50" matches nothing and the result is Nothing.
    ''' </summary>
    Public Function getNextNumber(ByVal sValue As String) As String
        'Next number of passed string is returned.
        On Error GoTo ErrHandler

        Select Case sValue
            Case "48"
                getNextNumber = "0"
                Exit Function
            Case "49"
                getNextNumber = "1"
                Exit Function
            Case "50"
                getNextNumber = "2"
                Exit Function
            Case "51"
                getNextNumber = "3"
                Exit Function
            Case "52"
                getNextNumber = "4"
                Exit Function
            Case "53"
                getNextNumber = "5"
                Exit Function
            Case "54"
                getNextNumber = "6"
                Exit Function
            Case "55"
                getNextNumber = "7"
                Exit Function
            Case "56"
                getNextNumber = "8"
                Exit Function
            Case "57"
                getNextNumber = "9"
                Exit Function
            Case "58"
                getNextNumber = "0"
                Exit Function
            Case "59"
                getNextNumber = "1"
                Exit Function
            Case "60"
                getNextNumber = "2"
                Exit Function
            Case "61"
                getNextNumber = "3"
                Exit Function
            Case "62"
                getNextNumber = "4"
                Exit Function
            Case "63"
                getNextNumber = "5"
                Exit Function
            Case "64"
                getNextNumber = "6"
                Exit Function
            Case "65"
                getNextNumber = "7"
                Exit Function
        End Select
ErrHandler:
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the trimmed first line of TDSTYPE.ini in the given folder. If the file is absent,
    ''' str stays Nothing and Trim turns it into "". Any error jumps to the handler, which also
    ''' returns "".
    ''' </summary>
    Public Function MultiuserRegCheck(ByVal TDSPath As String) As String
        On Error GoTo ErrHandler
        Dim objfile As Scripting.FileSystemObject
        Dim str As String
        Dim sfile As String
        objfile = New Scripting.FileSystemObject
        sfile = TDSPath & "\TDSTYPE.ini"
        If objfile.FileExists(sfile) Then
            ' Only the first line is read; anything after it is ignored.
            Dim fil As New StreamReader(sfile)
            str = fil.ReadLine
            fil.Close()
            fil.Dispose()
        End If

        Return Trim(str)
ErrHandler:
        Return ""
    End Function

    ''' <summary>
    ''' Reads setmultiuserpath.ini in the given folder, where the first line is the path and the
    ''' second is the type. "TYPE" or "PATH" picks which one is returned, trimmed. A missing file
    ''' gives "", while any other selector, or an exception that the empty Catch swallows, leaves
    ''' the result as Nothing.
    ''' </summary>
    Public Function readfromfile(ByVal str As String, ByVal TDSPath As String) As String
        Dim sMultiypath As String
        Dim sMultiyType As String
        Dim objfile As Scripting.FileSystemObject
        objfile = New Scripting.FileSystemObject
        Try
            Dim path As String
            path = TDSPath & "\setmultiuserpath.ini"
            If (objfile.FileExists(path)) Then
                ' The read order matters: swapping these two ReadLine calls would swap the meaning
                ' of "TYPE" and "PATH".
                Dim fil As New StreamReader(path)
                sMultiypath = fil.ReadLine
                sMultiyType = fil.ReadLine
                fil.Close()
                fil.Dispose()
            Else
                objfile.FileExists(path)
            End If

            If str = "TYPE" Then
                readfromfile = Trim(sMultiyType)
            ElseIf str = "PATH" Then
                readfromfile = Trim(sMultiypath)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the key is to be treated as blocked. With no internet connection, the
    ''' answer rests entirely on whether either marker file is left from an earlier online check.
    ''' </summary>
    Public Function BlockPiracyByService(ByVal cdkey As String) As Boolean
        CreateLog("Key=(hidden)", "Mdl_CompanyTDS_Splash", "BlockPiracy")

        ' Offline, if either marker file exists the key counts as blocked. If neither exists, or
        ' checking them throws, the result is False.
        If Frm_ExcelUtility.IsInternetAvailable() = False Then
            Try
                If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WinTD.enc") Then
                    Return True
                End If
            Catch ex2 As Exception

            End Try
            Try
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Settings\RegTD.enc") Then
                    Return True
                End If
            Catch ex2 As Exception

            End Try
            CreateLog("IsInternetAvailable=false", "Mdl_CompanyTDS_Splash", "BlockPiracy")
            Return False
        End If
        CreateLog("IsInternetAvailable=true", "Mdl_CompanyTDS_Splash", "BlockPiracy")
        ' IsCdKeyBlockByService deletes both markers after a successful service call. It runs
        ' before the creation below, so a key that is still blocked gets fresh markers, and an
        ' unblocked key ends up with none.
        If IsCdKeyBlockByService(cdkey) Then 'cd key is block!
            CreateLog("IsCdKeyBlockByService=true", "Mdl_CompanyTDS_Splash", "BlockPiracy")
            Try
                ' The 9999 is the bufferSize argument of File.Create. Each creation sits in its
                ' own Try, so a failure to write in the system folder does not stop the Settings
                ' copy from being written.
                IO.File.Create(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WinTD.enc", 9999)
            Catch ex2 As Exception

            End Try
            Try
                IO.File.Create(My.Application.Info.DirectoryPath & "\Settings\RegTD.enc", 9999)
            Catch ex2 As Exception

            End Try
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Asks the service whether the key is blocked. On success the marker files are deleted and the
    ''' service's answer is returned. If the call throws, the existing markers decide the result,
    ''' just as in the offline path of BlockPiracyByService.
    ''' </summary>
    Private Function IsCdKeyBlockByService(ByVal cdkey As String) As Boolean
        Dim regserv As New com.lansavia.www.Service1
        Dim auth As New AuthHeader
        Try
            auth.UserName = "YOUR_SERVICE_USERNAME"
            auth.Password = "YOUR_SERVICE_PASSWORD"
            regserv.AuthHeaderValue = auth
            Dim proxyaddress As String = ""
            Dim proxyPort As Integer = 0

            Dim Proxyusername As String = ""
            Dim proxyPassword As String = ""

            getproxySetting(Application.StartupPath, proxyaddress, proxyPort, Proxyusername, proxyPassword)
            If proxyaddress.Length > 0 And proxyPort > 0 Then
                Dim wproxy As New System.Net.WebProxy("http://" & proxyaddress & ":" & proxyPort)
                wproxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                regserv.Proxy = wproxy
            End If

            ' An exception from this call skips the marker deletion and IsValidCDXml, and goes
            ' straight to the Catch fallback.
            Dim result As Boolean = regserv.CdkeyBlock(cdkey)
            Try
                If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WinTD.enc") Then
                    IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WinTD.enc")
                End If
            Catch ex2 As Exception
            End Try
            Try
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Settings\RegTD.enc") Then
                    IO.File.Delete(My.Application.Info.DirectoryPath & "\Settings\RegTD.enc")
                End If
            Catch ex2 As Exception

            End Try
            IsValidCDXml = True
            Return result
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdl_CompanyTDS_Splash", "IsCdKeyBlockByService")
            Try
                ' If the service is unreachable or fails, the key counts as blocked only when a
                ' marker from an earlier blocked answer is still present.
                If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WinTD.enc") Then
                    Return True
                End If
            Catch ex2 As Exception

            End Try
            Try
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Settings\RegTD.enc") Then
                    Return True
                End If
            Catch ex2 As Exception
            End Try
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Blocks synchronously on the async year lookup and then enables the permit flags for that
    ''' year and every earlier one back to 2020-2021. An exception before the result is assigned
    ''' makes the function return False.
    ''' </summary>
    Public Function RegistrationCheckWithWebApp(ByVal str_Url As String, ByVal username As String, ByVal password As String) As Boolean

        Try


            ' Calling .Result waits on the calling thread. If() turns a Nothing year into 0, and 0
            ' matches none of the branches below.
            Global_FYear = If(GetSubscriptionYearAsync(str_Url, username, password).Result, 0)
            MdlMain.CreateLog("Step 1", "RegistrationCheckWithWebApp", "Global_FYear = " & Global_FYear)


            ' A year Y turns on the Y-(Y+1) flag and all earlier ones. For example, 2023 turns on
            ' the 2020-2021 to 2023-2024 flags and IsActivated. A year outside 2020 to 2026
            ' changes nothing.
            If Global_FYear = 2026 Then
                boolPermit20262027 = True
                boolPermit20252026 = True
                boolPermit20242025 = True
                boolPermit20232024 = True
                boolPermit20222023 = True
                boolPermit20212022 = True
                boolPermit20202021 = True
                IsActivated = True
            ElseIf Global_FYear = 2025 Then
                boolPermit20252026 = True
                boolPermit20242025 = True
                boolPermit20232024 = True
                boolPermit20222023 = True
                boolPermit20212022 = True
                boolPermit20202021 = True
                IsActivated = True
            ElseIf Global_FYear = 2024 Then
                boolPermit20242025 = True
                boolPermit20232024 = True
                boolPermit20222023 = True
                boolPermit20212022 = True
                boolPermit20202021 = True
                IsActivated = True
            ElseIf Global_FYear = 2023 Then
                boolPermit20232024 = True
                boolPermit20222023 = True
                boolPermit20202021 = True
                boolPermit20212022 = True
                IsActivated = True
            ElseIf Global_FYear = 2022 Then
                boolPermit20222023 = True
                boolPermit20202021 = True
                boolPermit20212022 = True
                IsActivated = True

            ElseIf Global_FYear = 2021 Then
                boolPermit20202021 = True
                boolPermit20212022 = True
                IsActivated = True

            ElseIf Global_FYear = 2020 Then
                boolPermit20202021 = True
                IsActivated = True

            End If

            ' Because IsActivated is module-level and never reset here, an unmatched year still
            ' returns True if an earlier call already activated.
            RegistrationCheckWithWebApp = IsActivated
            MdlMain.CreateLog("Step 1", "RegistrationCheckWithWebApp", "RegistrationCheckWithWebApp = " & RegistrationCheckWithWebApp)

        Catch ex As Exception

        End Try

    End Function


End Module
