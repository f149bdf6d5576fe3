' Checks whether the workstation is activated for the financial year of the open return, and
' supplies the small data and date helpers used around that check. Every database read goes
' through ExecuteScalar, which uses MySQL or OLE DB depending on Glb_TDSType and returns the first
' cell of the first row as text, or Nothing when there are no rows or an error occurs. Activation
' is stored as marker rows in bankdata whose bankname is 'ServerActive' followed by a four-digit
' year pair, and each fCheckActFor function probes one marker. CheckServerActivation reads the
' year from the deductor sheet and ORs the markers allowed for that year. It then requires a row
' dated today and a registered computer name in ActiveUser, and at the first failing step it shows
' a message box and returns False.
Option Strict Off
Option Explicit On
Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports Express
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Net
''' <summary>
''' The module keeps no state of its own; it reads and writes globals such as Glb_ConStr,
''' Glb_TDSType, connoledb, FormName, AccYear, sheetDeductor and ServerDotnet.
''' </summary>
Module MdlServerActive
    ''' <summary>
    ''' True when at least one activation marker row exists in bankdata for any listed year, and the
    ''' bare 'ServerActive' name counts too. A failed query makes ExecuteScalar return Nothing,
    ''' which Val turns into 0, so the result is False.
    ''' </summary>
    Function isServerAvbl() As Boolean
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive' or bankname= 'ServerActive0809' or bankname= 'ServerActive0910' or bankname= 'ServerActive1011'  or bankname= 'ServerActive1112' or bankname = 'ServerActive1213' or bankname= 'ServerActive1314' or bankname= 'ServerActive1415' or bankname = 'ServerActive1516' or bankname= 'ServerActive1617' or bankname= 'ServerActive1718' or bankname= 'ServerActive1819' or bankname= 'ServerActive1920' or bankname= 'ServerActive2021' or bankname= 'ServerActive2122' or bankname= 'ServerActive2223' or bankname= 'ServerActive2324' or bankname= 'ServerActive2425' or bankname= 'ServerActive2526' or bankname= 'ServerActive2627'")) > 0 Then
            isServerAvbl = True
        Else
            isServerAvbl = False
        End If
    End Function
    ''' <summary>
    ''' Returns the CDKey of the first userdata row. It returns an empty string when there is no
    ''' row, when the value is empty, or when the query fails, because Len of the Nothing that
    ''' ExecuteScalar gives is 0.
    ''' </summary>
    Function GetADPActivation() As String
        Dim strADPActivatedFor As String

        strADPActivatedFor = ExecuteScalar("select CDKey from userdata limit 1")
        If Len(strADPActivatedFor) <= 0 Then
            GetADPActivation = ""
        Else
            GetADPActivation = strADPActivatedFor
        End If

    End Function
    ''' <summary>
    ''' True only when IsDefaultActive of the first ActiveUser row evaluates to exactly 1. For
    ''' example "1" gives True, while "2", "0", an empty value or a failed query all give False,
    ''' since Val gives 0 for the last two.
    ''' </summary>
    Function CheckADPRegistration() As Boolean
        Dim strIsADP As String

        strIsADP = ExecuteScalar("select IsDefaultActive from ActiveUser limit 1")
        If Val(strIsADP) <= 0 Then
            CheckADPRegistration = False
        ElseIf Val(strIsADP) = 1 Then
            CheckADPRegistration = True
        Else
            CheckADPRegistration = False
        End If
    End Function

    ''' <summary>
    ''' Converts a field value to text. DBNull and Nothing become a single space rather than an
    ''' empty string, so callers that test for empty text will not treat them as empty.
    ''' </summary>
    Public Function NullCheckString(ByVal NewVal As Object) As String
        If TypeOf NewVal Is DBNull OrElse NewVal Is Nothing Then
            NullCheckString = " "
        ElseIf TypeOf NewVal Is String Then
            NullCheckString = CType(NewVal, String)
        ElseIf TypeOf NewVal Is DateTime Then
            ' Converting a DateTime to String uses the current culture, so the text varies with
            ' the machine's regional settings.
            NullCheckString = CType(NewVal, String)
        ElseIf TypeOf NewVal Is Boolean Then
            ' Under Option Strict Off this compares the boxed Object with True through late
            ' binding.
            If NewVal = True Then
                NullCheckString = "1"
            Else
                NullCheckString = "0"
            End If
        Else
            ' Str always uses a period as the decimal separator and reserves a leading space for
            ' non-negative numbers. For example, 5 gives " 5" and -5 gives "-5".
            NullCheckString = Str(NewVal)
        End If
    End Function

    ''' <summary>
    ''' Glb_TDSType selects the provider: "MULTIUSER" uses MySQL and any other value uses OLE DB,
    ''' both with Glb_ConStr. When the query returns no rows the result is never assigned and stays
    ''' Nothing. The outer Catch swallows any exception, such as a bad connection string or an SQL
    ''' error, with the same result. Callers wrap the result in Val, which turns Nothing into 0.
    ''' </summary>
    Function ExecuteScalar(ByVal strQuery As String) As String
        Try
            If Glb_TDSType = "MULTIUSER" Then
                Dim con As New MySqlConnection(Glb_ConStr)
                Try
                    ' A freshly created connection is Closed, so this step simply opens it.
                    If con.State = ConnectionState.Closed Then
                        con.Open()
                    End If
                    Dim da As New MySqlDataAdapter(strQuery, con)
                    Dim ds As New DataSet
                    ' Fill returns the number of rows loaded, and a non-zero count converts to
                    ' True. The first cell is therefore read only when at least one row came back,
                    ' which avoids an index error on an empty result.
                    If da.Fill(ds) Then
                        ExecuteScalar = ds.Tables(0).Rows(0)(0).ToString
                    End If

                Finally
                    ' Finally closes the connection even when Fill throws, before the outer Catch
                    ' discards the exception.
                    If con.State = ConnectionState.Open Then con.Close()
                End Try
                con = Nothing
            Else
                ' The OLE DB connection is held in the shared connoledb variable rather than a
                ' local. It is replaced on every call and set to Nothing once the query finishes.
                connoledb = New OleDb.OleDbConnection(Glb_ConStr)
                Try
                    If (connoledb.State = ConnectionState.Closed) Then connoledb.Open()
                    Dim da As New OleDb.OleDbDataAdapter(strQuery, connoledb)
                    Dim ds As New DataSet
                    ' Uses the same row-count guard as the MySQL branch, so an empty result leaves
                    ' the function result as Nothing.
                    If da.Fill(ds) Then
                        ExecuteScalar = ds.Tables(0).Rows(0)(0).ToString
                    End If
                Finally
                    If connoledb.State = ConnectionState.Open Then connoledb.Close()
                End Try
                connoledb = Nothing
            End If


        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Turns a yyyyMMdd number into a Date by slicing its decimal digits. For 20160702 the year is
    ''' the left four digits "2016", the month is the first two of the last four "0702" → "07", and
    ''' the day is "02", giving 2 July 2016.
    ''' </summary>
    Function GetNumberToDate(ByVal Number_To_Date As Long) As Date

        ' Values below 16000101, including 0, return Nothing, which for a Date is the default 1
        ' January 0001.
        If Number_To_Date < 16000101 Then
            GetNumberToDate = Nothing
            Exit Function
        End If

        Dim d_Year As Integer = Val(Left(CStr(Number_To_Date), 4))
        Dim d_Month As Integer = Val(Left(Right(CStr(Number_To_Date), 4), 2))
        Dim d_Day As Integer = Val(Right(CStr(Number_To_Date), 2))

        ' A number with an impossible month or day, such as 20161302, makes the Date constructor
        ' throw ArgumentOutOfRangeException, and nothing here catches it.
        GetNumberToDate = New Date(d_Year, d_Month, d_Day)

    End Function
    ''' <summary>
    ''' Returns 0 for any type other than String or Date, for a string Date.Parse cannot read, and
    ''' after CreateLog records any exception.
    ''' </summary>
    Function GetDateToNumber(ByVal Date_To_Number) As Double
        'This Function Gives YYYYMMDD Format from Date Only----02/07/2016 = 20160702
        GetDateToNumber = 0
        Try
            ' Date.Parse uses the current culture, so whether a text date is read day-first or
            ' month-first depends on the machine's regional settings.
            If TypeOf (Date_To_Number) Is String Then
                GetDateToNumber = Val(Date.Parse(Date_To_Number).ToString("yyyyMMdd"))
            ElseIf TypeOf Date_To_Number Is Date Then
                GetDateToNumber = Val(DirectCast(Date_To_Number, Date).ToString("yyyyMMdd"))
            ElseIf TypeOf Date_To_Number Is DateTime Then
                GetDateToNumber = Val(DirectCast(Date_To_Number, DateTime).ToString("yyyyMMdd"))
            End If
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdl_GlobalFunction", "GetDateToNumber")
        End Try
    End Function


    ''' <summary>
    ''' Reads RegKey and CDKey from the first userdata row into the ByRef arguments, always through
    ''' MySQL whatever Glb_TDSType says. It returns True only when Fill loaded at least one row.
    ''' With no rows it returns False and leaves RegNo and CDNo as the caller passed them.
    ''' </summary>
    Function GetRegistrationCDKey(ByRef RegNo As String, ByRef CDNo As String) As Boolean
        Dim ds As New DataSet
        Dim da As MySqlDataAdapter
        Dim connet As MySqlConnection

        On Error GoTo Error_Handler

        connet = New MySqlConnection(Glb_ConStr)
        If connet.State = ConnectionState.Closed Then connet.Open()
        da = New MySqlDataAdapter("SELECT RegKey,CDKey FROM userdata Limit 1", connet)
        ' A zero row count converts to False, so the function result keeps its default False on
        ' that path.
        If da.Fill(ds) Then

            If ds.Tables(0).Rows.Count > 0 Then
                RegNo = ds.Tables(0).Rows(0)(0).ToString
                CDNo = ds.Tables(0).Rows(0)(1).ToString
            Else
                RegNo = ""
                CDNo = ""
            End If

            GetRegistrationCDKey = True
        End If
        If connet.State = ConnectionState.Open Then connet.Close()
        connet = Nothing

        Exit Function
' Any runtime error in the body lands here, so a connection or SQL failure returns False.
Error_Handler:
        GetRegistrationCDKey = False
    End Function


    ''' <summary>
    ''' True when mstcompany holds a row whose FinancialYear equals FinYear; for example, a stored
    ''' 2024 compared with FinYear 2024 gives 2024 = 2024. With no row, ExecuteScalar gives Nothing
    ''' and Val gives 0, so any non-zero year returns False.
    ''' </summary>
    Function CheckFinYearFromMstcompany(ByVal FinYear As Integer) As Boolean
        Try
            Dim isValidFinYr As Boolean = False
            ' FinYear is an Integer, so the text joined into the SQL can only be a number.
            If Val(ExecuteScalar("SELECT FinancialYear FROM mstcompany where FinancialYear = " & FinYear & " Limit 1")) = Val(FinYear) Then
                isValidFinYr = True
            End If
            CheckFinYearFromMstcompany = isValidFinYr

        Catch ex As Exception
            CheckFinYearFromMstcompany = False
        End Try

    End Function


    ''' <summary>
    ''' Reports whether the 'ServerActive2021' marker exists. It is one of the nine markers that
    ''' CheckServerActivation accepts for every year from 2008 to 2026. An error jumps to errHandler
    ''' and leaves the default False.
    ''' </summary>
    Function fCheckActFor2021() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2021' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2021 = isValidFinYr
        Exit Function
errHandler:
    End Function


    ''' <summary>
    ''' The 2627 marker is also among the nine accepted for every year from 2008 to 2026.
    ''' </summary>
    Function fCheckActFor2627() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2627' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2627 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 2526 marker is accepted for every year from 2008 to 2026, in the same way as 2627.
    ''' </summary>
    Function fCheckActFor2526() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2526' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2526 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 2425 marker is accepted for every year from 2008 to 2026.
    ''' </summary>
    Function fCheckActFor2425() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2425' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2425 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 2324 marker is accepted for every year from 2008 to 2026.
    ''' </summary>
    Function fCheckActFor2324() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2324' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2324 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 2223 marker is accepted for every year from 2008 to 2026.
    ''' </summary>
    Function fCheckActFor2223() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2223' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2223 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 2122 marker is accepted for every year from 2008 to 2026.
    ''' </summary>
    Function fCheckActFor2122() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive2122' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor2122 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1920 marker is accepted for every year from 2008 to 2026.
    ''' </summary>
    Function fCheckActFor1920() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1920' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1920 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1819 marker is the oldest marker that CheckServerActivation accepts for every year up to
    ''' 2026.
    ''' </summary>
    Function fCheckActFor1819() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1819' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1819 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1718 marker unlocks the years 2017 back to 2008 only, so it does not unlock 2018 or
    ''' later.
    ''' </summary>
    Function fCheckActFor1718() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1718' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1718 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1617 marker unlocks the years 2016 back to 2008.
    ''' </summary>
    Function fCheckActFor1617() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1617' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1617 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1516 marker unlocks the years 2015 back to 2008.
    ''' </summary>
    Function fCheckActFor1516() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1516' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1516 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1415 marker unlocks the years 2014 back to 2008.
    ''' </summary>
    Function fCheckActFor1415() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1415' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1415 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1314 marker unlocks the years 2013 back to 2008.
    ''' </summary>
    Function fCheckActFor1314() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1314' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1314 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1213 marker unlocks the years 2012 back to 2008.
    ''' </summary>
    Function fCheckActFor1213() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1213' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1213 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' The 1112 marker unlocks the years 2011 back to 2008.
    ''' </summary>
    Function fCheckActFor1112() As Boolean
        On Error GoTo errHandler
        Dim isValidFinYr As Boolean = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1112' ")) > 0 Then
            isValidFinYr = True
        End If
        fCheckActFor1112 = isValidFinYr
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' Sets the function result directly instead of through a local, which behaves the same: False
    ''' unless the 1011 marker exists. In CheckServerActivation it unlocks 2010 back to 2008.
    ''' </summary>
    Function fCheckActFor1011() As Boolean
        On Error GoTo errHandler
        fCheckActFor1011 = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive1011' ")) > 0 Then
            fCheckActFor1011 = True
        End If
        Exit Function
errHandler:
    End Function


    ''' <summary>
    ''' The 0910 marker unlocks 2009 and 2008 in CheckServerActivation.
    ''' </summary>
    Function fCheckActFor0910() As Boolean
        On Error GoTo errHandler
        fCheckActFor0910 = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive0910' ")) > 0 Then
            fCheckActFor0910 = True
        End If
        Exit Function
errHandler:
    End Function


    ''' <summary>
    ''' The 0809 marker unlocks only 2008 in CheckServerActivation.
    ''' </summary>
    Function fCheckActFor0809() As Boolean
        On Error GoTo errHandler
        fCheckActFor0809 = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive0809' ")) > 0 Then
            fCheckActFor0809 = True
        End If
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' Probes the 'ServerActive0708' marker and returns False on any error.
    ''' </summary>
    Function fCheckActFor0708() As Boolean
        On Error GoTo errHandler
        fCheckActFor0708 = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive0708' ")) > 0 Then
            fCheckActFor0708 = True
        End If
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' Probes the 'ServerActive0607' marker and returns False on any error.
    ''' </summary>
    Function fCheckActFor0607() As Boolean
        On Error GoTo errHandler
        fCheckActFor0607 = False
        If Val(ExecuteScalar("select count(*) from bankdata where bankname= 'ServerActive0607' ")) > 0 Then
            fCheckActFor0607 = True
        End If
        Exit Function
errHandler:
    End Function

    ''' <summary>
    ''' Builds a yyyyMMdd number from a date and ignores the time of day; for example, 2 July 2016
    ''' gives "2016" &amp; "07" &amp; "02" = 20160702. CheckCurrentDate uses this to encode today.
    ''' </summary>
    Function GetDateNumber(ByVal Date_To_Number As Date) As Double

        Dim d_Year As String = Year(Date_To_Number)
        Dim d_Month As String
        Dim d_Day As String
        Dim Num_Day As Double = 0

        ' Zero-padding keeps the eight-digit layout. Without it, 2 July 2016 would give 201672,
        ' which GetNumberToDate would reject as below 16000101.
        If Val(Month(Date_To_Number)) < 10 Then
            d_Month = "0" & Month(Date_To_Number)
        Else
            d_Month = Month(Date_To_Number)
        End If

        If Val(DateAndTime.Day(Date_To_Number)) < 10 Then
            d_Day = "0" & DateAndTime.Day(Date_To_Number)
        Else
            d_Day = DateAndTime.Day(Date_To_Number)
        End If

        ' Val turns the concatenated digits back into a number, so the result has no leading zeros
        ' to lose.
        Num_Day = Val(d_Year & d_Month & d_Day)
        GetDateNumber = Num_Day

    End Function


    ''' <summary>
    ''' Reverses a yyyyMMdd number into "dd/MM/yyyy" text and parses it with CDate. An input of 0
    ''' exits early, leaving Nothing, which is 1 January 0001.
    ''' </summary>
    Function GetNumberDate(ByVal Number_To_Date As Long) As Date
        Dim d_Day As String

        If Val(Number_To_Date) = 0 Then Exit Function
        ' Right of 4 digits gives "0702" for 20160702; its right two digits are the day "02", its
        ' left two the month "07", and the left four digits of the number are the year, so the
        ' text is "02/07/2016". CDate reads it with the current culture, so it becomes 2 July only
        ' where the culture puts the day first.
        d_Day = Right(Right(CStr(Number_To_Date), 4), 2) & "/" & Left(Right(CStr(Number_To_Date), 4), 2) & "/" & Left(CStr(Number_To_Date), 4)
        GetNumberDate = CDate(d_Day)

    End Function

    ''' <summary>
    ''' True when ActiveUser lists this computer by machine name or by its first resolved IP
    ''' address, and the ServerDotnet flag forces True. Any exception, such as a failed name lookup,
    ''' skips the flag check as well and returns the default False.
    ''' </summary>
    Function CheckValidClient() As Boolean
        Dim ServerComponent As String
        Try

            ' Only the first entry of the host's AddressList is used, so a machine with several
            ' addresses matches only on whichever one is listed first.
            ServerComponent = Dns.GetHostByName(Dns.GetHostName).AddressList(0).ToString()

            ' Both candidates are upper-cased before being joined into the SQL, and ComputerName
            ' is upper-cased in the query, so the match ignores case.
            If Val(ExecuteScalar("select count(*) from ActiveUser where upper(ComputerName) = '" & UCase(My.Computer.Name) & "' or upper(ComputerName) = '" & UCase(ServerComponent) & "' ")) <= 0 Then
                CheckValidClient = False
            Else
                CheckValidClient = True
            End If

            ' The override is applied after the lookup, so the query runs even when the flag
            ' decides the result.
            If ServerDotnet Then
                CheckValidClient = True
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' True when ActiveUser holds the row with id -1 whose ComputerName column carries today's date
    ''' as yyyyMMdd. CheckServerActivation reports the server as not running when that row is
    ''' missing or holds another date.
    ''' </summary>
    Function CheckCurrentDate() As Boolean
        On Error GoTo errHandler
        CheckCurrentDate = False
        ' Str gives a leading space for the positive number, such as " 20160702", so Trim is
        ' needed for the text to equal '20160702'.
        If Val(ExecuteScalar("select count(*) from ActiveUser where ComputerName = '" & Trim(Str(GetDateNumber(Today.Date))) & "' and id = -1 ")) > 0 Then
            CheckCurrentDate = True
        End If
        Exit Function
errHandler:
        CheckCurrentDate = False
    End Function


    ''' <summary>
    ''' Starts True and turns False only when a step fails, and each failing step shows its own
    ''' message box.
    ''' </summary>
    Function CheckServerActivation() As Boolean
        CheckServerActivation = True
        ' The year comes from a different cell of the deductor sheet for each form: zero-based row
        ' 30 for 24Q, 29 for 26Q, and 28 for 27Q and any other form, all in column index 1. Only
        ' the first four displayed characters are kept, so "2024-25" gives "2024".
        If FormName = "24Q" Then
            AccYear = Left(sheetDeductor.Cells(30, 1).DisplayText.ToString, 4)
        ElseIf FormName = "26Q" Then
            AccYear = Left(sheetDeductor.Cells(29, 1).DisplayText.ToString, 4)
        ElseIf FormName = "27Q" Then
            AccYear = Left(sheetDeductor.Cells(28, 1).DisplayText.ToString, 4)
        Else
            AccYear = Left(sheetDeductor.Cells(28, 1).DisplayText.ToString, 4)
        End If

        ' Each year branch ORs the markers that unlock it. The nine markers from 1819 to 2627
        ' unlock every year from 2008 to 2026, while an older marker opens its own start year and
        ' earlier ones; for example, 1516 opens 2015 back to 2008 but not 2016. Or does not
        ' short-circuit, so every listed marker is queried even after one matches.
        If AccYear = 2026 Then
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                ' For 2011 and later, the row dated today must exist before the client check runs.
                ' If it is missing, the restart message is shown and the client check is skipped.
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                ' The message names the year pair being checked; for example, AccYear 2026 gives
                ' "2026-2027".
                MsgBox("Your TDSServer is not active for 2026-2027" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2025 Then
            ' The same nine markers as for 2026 are accepted, followed by the same date and client
            ' steps.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2025-2026" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If

        ElseIf AccYear = 2024 Then
            ' The 2024 branch repeats the 2026 logic with its own message.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2024-2025" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2023 Then
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2023-2024" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If

        ElseIf AccYear = 2022 Then
            ' Years from 2018 to 2026 all accept exactly the same nine-marker set.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2022-2023" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2021 Then
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2021-2022" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2020 Then
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2020-2021" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2019 Then
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2019-2020" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2018 Then
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2018-2019" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2017 Then
            ' 2017 is the first year to accept 1718 in addition to the common nine markers.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2017-2018" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2016 Then
            ' 2016 also accepts 1617, and 1718 still counts.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1617() Or fCheckActFor1819()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2016-2017" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2015 Then
            ' Each branch going back in time adds one older marker: 2015 adds 1516.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2015-2016" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2014 Then
            ' 2014 adds 1415.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2014-2015" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2013 Then
            ' 2013 adds 1314.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1314() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2013-2014" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2012 Then
            ' 2012 adds 1213.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1314() Or fCheckActFor1213() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2012-2013" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2011 Then
            ' 2011 adds 1112 and is the oldest year that still requires the row dated today.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1314() Or fCheckActFor1213() Or fCheckActFor1112() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If CheckCurrentDate() Then
                    If Not CheckValidClient() Then
                        MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                        CheckServerActivation = False
                    End If
                Else
                    MsgBox("TDSServer is not running." & vbCrLf & "Please restart your TDSServer.", vbCritical)
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2011-2012" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2010 Then
            ' From 2010 back there is no CheckCurrentDate call, so a marker and a mapped client
            ' are enough; 2010 adds 1011.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1314() Or fCheckActFor1213() Or fCheckActFor1112() Or fCheckActFor1011() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If Not CheckValidClient() Then
                    MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2010-2011" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2009 Then
            ' 2009 adds 0910 and, like 2010, skips the date check.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1314() Or fCheckActFor1213() Or fCheckActFor1112() Or fCheckActFor1011() Or fCheckActFor0910() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If Not CheckValidClient() Then
                    MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2009-2010" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        ElseIf AccYear = 2008 Then
            ' 2008 adds 0809, and its marker list is the longest.
            If (fCheckActFor2627() Or fCheckActFor2526() Or fCheckActFor2425() Or fCheckActFor2324() Or fCheckActFor2223() Or fCheckActFor2122() Or fCheckActFor2021() Or fCheckActFor1920() Or fCheckActFor1718() Or fCheckActFor1819() Or fCheckActFor1314() Or fCheckActFor1213() Or fCheckActFor1112() Or fCheckActFor1011() Or fCheckActFor0910() Or fCheckActFor0809() Or fCheckActFor1415() Or fCheckActFor1516() Or fCheckActFor1617()) Then
                If Not CheckValidClient() Then
                    MsgBox("This system is not mapped with TdsServer" & vbCrLf & "Please Add this System to Client List", MsgBoxStyle.Information, "Web e-TDS")
                    CheckServerActivation = False
                End If
            Else
                MsgBox("Your TDSServer is not active for 2008-2009" & vbCrLf & "Kindly contact your vendor", vbCritical)
                CheckServerActivation = False
            End If
        Else
            ' Any other year, such as a blank cell or a year outside 2008–2026, falls back to
            ' CheckForServer, which accepts any ServerActive marker whatever its year.
            If CheckForServer() = False Then
                CheckServerActivation = False
            End If

        End If
    End Function

    ''' <summary>
    ''' True when isServerAvbl finds any marker; otherwise it shows a message and returns False. A
    ''' runtime error jumps to errHandler and returns False without a message.
    ''' </summary>
    Function CheckForServer() As Boolean
        On Error GoTo errHandler
        If isServerAvbl() = True Then
            CheckForServer = True
        Else
            CheckForServer = False
            MsgBox("No Server Available", MsgBoxStyle.OkOnly)
        End If
        Exit Function
errHandler:
    End Function

End Module
