' Downloads a URL through the WinINet API, either into memory or into a file, and then pulls
' tokens out of the downloaded text. Init opens a session handle that ReadUrl reuses for every
' request, so Init must run before ReadUrl. ReadUrl fills sContents, which ParseHTML and
' GetRawHTML read afterwards. Errors are not raised to the caller: they are stored in sLastError,
' either from the Win32 code through CheckError and TranslateErrorCode or from a caught
' exception's message, and read back through GetLastError. Progress text goes to sStatus and to an
' optional control set with SetStatusWindow.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Public Class CNetGet
#Region "-- Internet Function Declarations --"
    ''' <summary>
    ''' ANSI entry points are used (the "A" aliases), and every WinINet handle is held in a 32-bit
    ''' Integer.
    ''' </summary>
    Private Declare Function InternetOpen Lib "wininet.dll" Alias "InternetOpenA" (ByVal lpszAgent As String, ByVal dwAccessType As Integer, ByVal lpszProxyName As String, ByVal lpszProxyBypass As String, ByVal dwFlags As Integer) As Integer
    Private Declare Function InternetCloseHandle Lib "wininet.dll" (ByVal hInet As Integer) As Short
    Private Declare Function InternetOpenUrl Lib "wininet.dll" Alias "InternetOpenUrlA" (ByVal hInternetSession As Integer, ByVal lpszUrl As String, ByVal lpszHeaders As String, ByVal dwHeadersLength As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Integer
    Private Declare Function InternetReadFile Lib "wininet.dll" (ByVal hFile As Integer, ByVal lpBuffer As String, ByVal dwNumberOfBytesToRead As Integer, ByRef lNumberOfBytesRead As Integer) As Short
#End Region

#Region "-- Internet Constants --"
    ''' <summary>
    ''' Zero tells InternetOpen to take its proxy settings from the system configuration instead of
    ''' naming a proxy here.
    ''' </summary>
    Private Const INTERNET_OPEN_TYPE_PRECONFIG As Short = 0
    Private Const INTERNET_FLAG_EXISITING_CONNECT As Integer = &H20000000
    Private Const INTERNET_FLAG_RELOAD As Integer = &H80000000
#End Region

#Region "-- Parse Constants --"
    ''' <summary>
    ''' ParseHTML tests one character at a time against this set, so a quote, '&gt;', '?' or '#'
    ''' ends a captured item.
    ''' </summary>
    Private Const scTagDelimiter As String = """>?#"  'Characters that signal the end of an HTML tag
    Private Const scBlankStr As String = ""
#End Region

#Region "-- Private and Public Variables --"
    ' Private
    Private hInternetSession As Integer
    ''' <summary>
    ''' Set by Init only when InternetOpen returned a non-zero handle, and cleared by a successful
    ''' Term.
    ''' </summary>
    Private bInitialized As Boolean
    ''' <summary>
    ''' Zero means no request is open; ReadUrl closes this handle and sets it back to zero when a
    ''' read finishes.
    ''' </summary>
    Private hUrlFile As Integer
    Private RC, Sock As Object
    ''' <summary>
    ''' Cleared each time ReadUrl opens a URL, so after a download to a file it is empty rather than
    ''' holding the previous page.
    ''' </summary>
    Private sContents As String 'Raw html or binary contents from a URL throughput
    Private sLastError As String
    Private sStatus As String   'Current status
    Private objWindow As Object 'Window that is to be used for the reporting of status.
    Private sUserAgent As String

    ' Public
    Public IsUpdate As Boolean
    Public iVisitNo As Short


    Dim CurrentRevision, UpdateRevision As Double
    Dim FileSize As Integer
#End Region


    ''' <summary>
    ''' Err.LastDllError holds the Win32 code from the most recent Declare call, so this must run
    ''' right after the failing call. A zero code leaves the earlier message in sLastError
    ''' untouched.
    ''' </summary>
    Public Sub CheckError()
        Dim LastError As Integer
        LastError = Err.LastDllError
        If LastError > 0 Then
            sLastError = TranslateErrorCode(LastError)
        End If
    End Sub

#Region "Init Internet subroutine"
    ''' <summary>
    ''' Both branches assign sUserAgent, so the agent comes from the argument or else from the
    ''' assembly name, replacing any value set earlier through SetUserAgent.
    ''' </summary>
    Public Sub Init(Optional ByRef vInUserAgent As Object = Nothing)
        Try
            If IsNothing(vInUserAgent) Then
                sUserAgent = My.Application.Info.AssemblyName
            Else
                sUserAgent = CStr(vInUserAgent)
            End If

            ' Closes any earlier session before a new one is opened. On the first call the handle
            ' is still 0, so the close fails and may record an error, which the reset of
            ' sLastError below then discards.
            Term()
            hUrlFile = 0 'Initialize handles and reset class variables
            sContents = scBlankStr
            sLastError = scBlankStr
            sStatus = scBlankStr
            ' Synchronous session (flags 0) with no explicit proxy name or bypass list.
            hInternetSession = InternetOpen(sUserAgent, INTERNET_OPEN_TYPE_PRECONFIG, vbNullString, vbNullString, 0)
            bInitialized = (hInternetSession <> 0)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Parse sContents into colItems (collection object) when sToken is found"
    ''' <summary>
    ''' Finds every case-insensitive occurrence of sToken in sContents and adds the text that
    ''' follows it, up to the first delimiter character, to colItems. Example: in &lt;a
    ''' href="x.htm"&gt; with sToken href=" the scan starts at 'x', stops at the closing quote with
    ''' iTagLen 6, and stores x.htm. It returns True only when the whole scan completes.
    ''' </summary>
    Public Function ParseHTML(ByVal sToken As String, ByRef colItems As Collection, Optional ByVal vDelimiter As Object = Nothing) As Boolean
        Try
            Dim colTmp As Collection, iStartPos As Integer
            Dim iTagLen As Short, iChar As Short
            Dim sItem As String, sDelimiter As String

            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.SetStatus("Parsing page...")
            ' When the contents are empty or no longer than the token, nothing is scanned and the
            ' result stays False.
            If Len(sContents) > Len(sToken) Then
                If IsNothing(vDelimiter) Then
                    sDelimiter = scTagDelimiter
                Else
                    sDelimiter = CStr(vDelimiter)
                End If

                iStartPos = InStr(1, sContents, sToken, vbTextCompare)
                Do While iStartPos <> 0
                    'Initialization in this block should go here
                    iTagLen = 0
                    iStartPos = iStartPos + Len(sToken)

                    Do   'Find the end of the tag
                        ' Past the end of sContents, Mid returns an empty string, and InStr with
                        ' an empty search string returns 1, so an item with no closing delimiter
                        ' simply runs to the end of the text and the loop still ends.
                        iChar = CShort(InStr(1, sDelimiter, Mid(sContents, iStartPos + iTagLen, 1), vbTextCompare))
                        iTagLen = iTagLen + 1
                    Loop While iChar = 0

                    ' iTagLen - 1 drops the delimiter character itself from the item.
                    sItem = StripChars(Mid(sContents, iStartPos, iTagLen - 1)) 'Remove non-printable characters
                    ' An item that is empty after stripping, such as a token followed directly by
                    ' a delimiter, is skipped.
                    If Len(sItem) Then
                        ' The item is also its key, so a repeated item makes Add throw. The Catch
                        ' then records the message and the function returns False, keeping the
                        ' items already added.
                        colItems.Add(sItem, sItem, Nothing, Nothing)
                    End If
                    ' The next search starts just past the delimiter, so the delimiter is not
                    ' scanned again.
                    iStartPos = InStr(iStartPos + iTagLen, sContents, sToken, vbTextCompare)
                Loop
                ParseHTML = True
            End If
            Me.SetStatus("Ready")
            Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            sLastError = ex.Message.ToString
            Me.SetStatus("Ready")
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function
#End Region

#Region "Read contents of sUrl into string sContents"
    ''' <summary>
    ''' Reads sUrl in chunks of 2048 characters. With vFileName the data is written to that file;
    ''' otherwise it is accumulated in sContents. It returns True only when the URL handle opened
    ''' and the read loop finished without an exception.
    ''' </summary>
    Public Function ReadUrl(ByVal sUrl As String, Optional ByRef vFileName As Object = Nothing) As Boolean
        Const bufferSize As Integer = 2048
        Dim bytesRetrieved As Integer
        Dim totalBytes As Integer
        Dim connectionOpen As Boolean
        Dim isFileOpen As Boolean
        Dim fileHandle As Short
        ' Gives the API a string of exactly bufferSize characters to fill.
        Dim buffer As New Compatibility.VB6.FixedLengthString(bufferSize)

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.SetStatus("Opening: " & sUrl)

            hUrlFile = 0
            If Not IsNothing(vFileName) Then
                fileHandle = CShort(FreeFile())
                ' The old file is removed first because Binary mode writes over existing bytes
                ' without shortening the file.
                System.IO.File.Delete(CStr(vFileName))
                FileOpen(CInt(fileHandle), CStr(vFileName), OpenMode.Binary)
                isFileOpen = True
            End If

            ' Uses the session handle from Init, with no extra headers and only the
            ' existing-connection flag.
            hUrlFile = InternetOpenUrl(hInternetSession, sUrl, vbNullString, 0, INTERNET_FLAG_EXISITING_CONNECT, 0)

            If hUrlFile Then
                sContents = scBlankStr
                connectionOpen = True

                Do While connectionOpen
                    ' Clear the buffer, read the next section of data
                    ' the function returns False and the bytesReceived count is zero when the last of the data has been read
                    buffer.Value = scBlankStr
                    ' The loop stops either on a failed read, which records its Win32 error, or on
                    ' a read that returns zero bytes (see below).
                    connectionOpen = CBool(InternetReadFile(hUrlFile, buffer.Value, Len(buffer.Value), bytesRetrieved))
                    If Not connectionOpen Then Me.CheckError()

                    totalBytes = totalBytes + bytesRetrieved
                    Me.SetStatus("Reading Url: " & CStr(totalBytes) & " bytes read")

                    If bytesRetrieved Then
                        ' bytesRetrieved contains the number of bytes read in the last read operation
                        ' Append those bytes to the file or summing string
                        If isFileOpen Then
                            ' Left keeps only the characters actually filled by this read, not the
                            ' whole buffer.
                            FilePut(CInt(fileHandle), Left(buffer.Value, bytesRetrieved))
                        Else
                            sContents = sContents & Left(buffer.Value, bytesRetrieved)
                        End If
                    Else
                        ' A read that returns zero bytes marks the end of the data even when the
                        ' call itself reported success.
                        connectionOpen = False
                    End If
                Loop

                InternetCloseHandle(hUrlFile)
                hUrlFile = 0
                ' FileClose with no argument closes every file opened with FileOpen, not only
                ' fileHandle.
                If isFileOpen Then FileClose()
                ReadUrl = True
            Else
                ' The URL could not be opened: the Win32 error is recorded and the function
                ' returns False. The target file was already deleted and recreated, so it is left
                ' empty.
                Me.CheckError()
                If isFileOpen Then FileClose(CInt(fileHandle))
            End If

            Me.SetStatus("Ready")
            Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            sLastError = ex.Message.ToString
            ' On an exception the URL handle and the file are released here before returning
            ' False.
            If hUrlFile Then InternetCloseHandle(hUrlFile)
            If isFileOpen Then FileClose(CInt(fileHandle))
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Stores the text and, only when objWindow is a Windows Forms control, shows it as that
    ''' control's Text. DoEvents lets pending window messages run, so the display repaints during
    ''' the read loop and other UI events can also be handled in the middle of a call.
    ''' </summary>
    Private Sub SetStatus(ByRef sInStatus As String)
        Try
            sStatus = sInStatus
            If TypeOf objWindow Is Windows.Forms.Control Then CType(objWindow, Windows.Forms.Control).Text = sInStatus
            Windows.Forms.Application.DoEvents() 'Give the form a chance to update
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes characters with codes 9 to 13 (tab, line feed, vertical tab, form feed, carriage
    ''' return) and keeps every other character; for example "a" &amp; vbCrLf &amp; "b" becomes
    ''' "ab". Input longer than 32767 characters overflows the Short in CShort, and the Catch then
    ''' returns Nothing, which ParseHTML skips as empty.
    ''' </summary>
    Private Function StripChars(ByVal sInput As String) As String
        Dim iLen As Short, i As Short, iChar As Short, sOutput As String

        Try
            iLen = CShort(Len(sInput))
            For i = 1 To iLen
                iChar = CShort(Asc(Mid(sInput, i, 1)))
                If Not ((iChar >= 9 And iChar <= 13)) Then   'Characters 9-13 are non-blank non-printables
                    sOutput = sOutput & Chr(iChar)
                End If
            Next
            StripChars = sOutput
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Closes the session handle. On success it clears bInitialized and resets the status; on
    ''' failure it records the Win32 error.
    ''' </summary>
    Public Sub Term()
        Try
            'Close the base Internet connection
            If InternetCloseHandle(hInternetSession) Then
                bInitialized = False
                Me.SetStatus("Ready")
            Else
                Me.CheckError()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the WinINet codes 12001 to 12031 and 12036 to readable text; any other code, including
    ''' general Win32 codes, gives "Error details not available."
    ''' </summary>
    Public Function TranslateErrorCode(ByVal lErrorCode As Integer) As String
        Select Case lErrorCode
            Case 12001 ' INTERNET_OUT_OF_HANDLES
                TranslateErrorCode = "No more handles could be generated at this time"
                Exit Function
            Case 12002 'INTERNET_TIMEOUT
                TranslateErrorCode = "The request has timed out."
                Exit Function
            Case 12003 'INTERNET_EXTENDED_ERROR
                TranslateErrorCode = "An extended error was returned from the server."
                Exit Function
            Case 12004 'INTERNET_INTERNAL_ERROR
                TranslateErrorCode = "An internal error has occurred."
                Exit Function
            Case 12005 'INTERNET_INVALID_URL
                TranslateErrorCode = "The URL is invalid."
                Exit Function
            Case 12006 'INTERNET_UNRECOGNIZED_SCHEME
                TranslateErrorCode = "The URL scheme could not be recognized, or is not supported."
                Exit Function
            Case 12007 'INTERNET_NAME_NOT_RESOLVED
                TranslateErrorCode = "The server name could not be resolved."
                Exit Function
            Case 12008 'INTERNET_PROTOCOL_NOT_FOUND
                TranslateErrorCode = "The requested protocol could not be located."
                Exit Function
            Case 12009 'INTERNET_INVALID_OPTION
                TranslateErrorCode = "A request to InternetQueryOption or InternetSetOption specified an invalid option value."
                Exit Function
            Case 12010 'INTERNET_BAD_OPTION_LENGTH
                TranslateErrorCode = "The length of an option supplied to InternetQueryOption or InternetSetOption is incorrect for the type of option specified."
                Exit Function
            Case 12011 'INTERNET_OPTION_NOT_SETTABLE
                TranslateErrorCode = "The request option can not be set, only queried. "  'Possible cause: The call to InternetOpen was not used for synchronous data transfers.
                Exit Function
            Case 12012 'INTERNET_SHUTDOWN
                TranslateErrorCode = "The Win32 Internet support is being shutdown or unloaded."
                Exit Function
            Case 12013 'INTERNET_INCORRECT_USER_NAME
                TranslateErrorCode = "The request to connect and login to an FTP server could not be completed because the supplied user name is incorrect."
                Exit Function
            Case 12014 'INTERNET_INCORRECT_PASSWORD
                TranslateErrorCode = "The request to connect and login to an FTP server could not be completed because the supplied password is incorrect. "
                Exit Function
            Case 12015 'INTERNET_LOGIN_FAILURE
                TranslateErrorCode = "The request to connect to and login to an FTP server failed."
                Exit Function
            Case 12016 'INTERNET_INVALID_OPERATION
                TranslateErrorCode = "The requested operation is invalid. "
                Exit Function
            Case 12017 'INTERNET_OPERATION_CANCELLED
                TranslateErrorCode = "The operation was canceled, usually because the handle on which the request was operating was closed before the operation completed."
                Exit Function
            Case 12018 'INTERNET_INCORRECT_HANDLE_TYPE
                TranslateErrorCode = "The type of handle supplied is incorrect for this operation."
                Exit Function
            Case 12019 'INTERNET_INCORRECT_HANDLE_STATE
                TranslateErrorCode = "The requested operation can not be carried out because the handle supplied is not in the correct state."
                Exit Function
            Case 12020 'INTERNET_NOT_PROXY_REQUEST
                TranslateErrorCode = "The request can not be made via a proxy."
                Exit Function
            Case 12021 'INTERNET_REGISTRY_VALUE_NOT_FOUND
                TranslateErrorCode = "A required registry value could not be located. "
                Exit Function
            Case 12022 'INTERNET_BAD_REGISTRY_PARAMETER
                TranslateErrorCode = "A required registry value was located but is an incorrect type or has an invalid value."
                Exit Function
            Case 12023 'INTERNET_NO_DIRECT_ACCESS
                TranslateErrorCode = "Direct network access cannot be made at this time. "
                Exit Function
            Case 12024 'INTERNET_NO_CONTEXT
                TranslateErrorCode = "An asynchronous request could not be made because a zero context value was supplied."
                Exit Function
            Case 12025 'INTERNET_NO_CALLBACK
                TranslateErrorCode = "An asynchronous request could not be made because a callback function has not been set."
                Exit Function
            Case 12026 'INTERNET_REQUEST_PENDING
                TranslateErrorCode = "The required operation could not be completed because one or more requests are pending."
                Exit Function
            Case 12027 'INTERNET_INCORRECT_FORMAT
                TranslateErrorCode = "The format of the request is invalid."
                Exit Function
            Case 12028 'INTERNET_ITEM_NOT_FOUND
                TranslateErrorCode = "The requested item could not be located."
                Exit Function
            Case 12029 'INTERNET_CANNOT_CONNECT
                TranslateErrorCode = "The attempt to connect to the server failed."
                Exit Function
            Case 12030 'INTERNET_CONNECTION_ABORTED
                TranslateErrorCode = "The connection with the server has been terminated."
                Exit Function
            Case 12031 'INTERNET_CONNECTION_RESET
                TranslateErrorCode = "The connection with the server has been reset."
                Exit Function
            Case 12036 'INTERNET_ALREADY_EXISTS
                TranslateErrorCode = "The request failed because the handle already exists."
                Exit Function
            Case Else
                TranslateErrorCode = "Error details not available."
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' Any object is accepted, but SetStatus only writes to it when it is a Windows Forms control.
    ''' </summary>
    Public WriteOnly Property SetStatusWindow() As Object
        Set(ByVal Value As Object)
            Try
                objWindow = Value
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public ReadOnly Property GetRawHTML() As String
        Get
            ' Trim removes only leading and trailing spaces; tabs and line breaks at the ends
            ' remain.
            Return Trim(sContents)
        End Get
    End Property

    ''' <summary>
    ''' Only Init clears this message, so a later successful call does not remove an earlier error.
    ''' </summary>
    Public ReadOnly Property GetLastError() As String
        Get
            Return sLastError
        End Get
    End Property

    Public WriteOnly Property SetUserAgent() As String
        Set(ByVal Value As String)
            ' An empty value is ignored and the previous agent is kept.
            If Len(Value) > 0 Then
                sUserAgent = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Releases the session handle through Term.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        Me.Term()
    End Sub
End Class
