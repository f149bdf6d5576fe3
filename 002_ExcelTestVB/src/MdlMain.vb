Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Xml
Imports ExcelTestVB.Frm_ExcelUtility
Imports System.Text
Imports DevExpress.XtraSpreadsheet
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Net.Http.Headers
Imports Scripting
Imports ExcelTestVB.Frm_Settings
Imports ExcelTestVB.Classes

''' <summary>
''' Holds the program's shared state, its entry point and helpers for formatting return fields,
''' logging and live updates. Main reads the command line and either shows the About dialog or opens
''' Frm_ExcelUtility on a workbook path it is given. Most helpers use module-level globals instead
''' of parameters: CreateLog and SearchOSDrivePath find folders through a TdsPath.txt or TdsPath.ini
''' file at the system drive root, compareXML reads the global FileName and sets IsUpdateNeeded, and
''' StartWaiting and FinishWaiting share the single obj_Frm_Wait form. The update path starts in
''' DownloadUpdatedXML, which fetches a version XML and then calls compareXML to compare versions,
''' back up the workbook and start the updater.
''' </summary>
Module MdlMain

    ''' <summary>
    ''' Timeout value that FinishWaiting passes when it closes the wait thread. It matches the -1
    ''' infinite wait that WaitForSingleObject takes.
    ''' </summary>
    Public Const WAIT_INFINITE As Long = -1
    ''' <summary>
    ''' Access-right value that goes with the OpenProcess and WaitForSingleObject declarations
    ''' further down.
    ''' </summary>
    Public Const SYNCHRONIZE = &H100000
    Public sw_txt As StreamWriter
    Public dlTotalNoChallan As Double
    Public dlDeducteeTotal, dlTotalNoDeductee, dlTotalNoSalary As Double
    Public CertificateReason As String = ""
    Public Downloadcertificate As Boolean = False
    ''' <summary>
    ''' Built with New, so it exists as soon as the module is first used. obj_FrmExcelUtility,
    ''' obj_FrmMain and Obj_Frm_ExcelUtility, which have the same type, start as Nothing until they
    ''' are assigned.
    ''' </summary>
    Public objFrm As New Frm_ExcelUtility
    Public IsPremiumClient As Boolean = False
    Public TotalDeducteeCount As Double = 0
    Public Global_CompanyName As String = ""
    Public Global_ResponsiblePAN As String = ""

    Public Obj_LoginCombo As Frm_LoginCombo

    Public Obj_ChallanDetails As Frm_ChallanDetails

    Public obj_FrmReceiptno As FrmReceiptno
    Public obj_FrmExcelUtility As Frm_ExcelUtility
    Public obj_RecentFile As RecentFileList
    Public obj_frmsearchdeductee As frm_SearchDeductee
    Public obj_CertiicateList As Frm_CertifiacteErrorList

    Public obj_CertiicateDetail As FrmCertification
    Public objfrm_DepartmentLogin As frm_DepartmentLogin


    Public obj_frmAbout As FormAbout
    Public obj_FrmMain As Frm_ExcelUtility

    Public frmReceiptclose As Boolean

    Public strReceiptvalue As String
    Public strRecYesNo As String
    Public var_Temp As Double = 0
    Public varsion_config As Double = 0
    Public IsPremiumTrue As String = "False"

    Public SW As StreamWriter
    ''' <summary>
    ''' Holds one row of a two-period interest computation. Every numeric member is a Double,
    ''' including the members whose names refer to dates.
    ''' </summary>
    Public Structure InterestCalc
        Public SerialNo As Double
        Public strEmpName As String
        Public TDSAmount As Double
        Public InterestFrom As Double
        Public InterestTo As Double
        Public NoofDays As Double
        Public Interest1per As Double
        Public Interest2per As Double
        Public InterestFrom2 As Double
        Public InterestTo2 As Double
        Public NoofDays2 As Double
        Public Noofmonth As Double
        Public Noofmonth1 As Double
        Public TotalInt As Double
        Public DatePay As Double
        Public DateDeduction As Double
    End Structure



    Public Structure arrSetting
        Public LindungLayar As Int16
        Public PassLindungLayar As String
        Public MenitDelay As String
        Public IntervalMenit As String
    End Structure
    ''' <summary>
    ''' Shared flags and settings that other forms set and read. Nothing in this module resets them
    ''' between runs.
    ''' </summary>
    Public TotalError As Integer
    Public CheckChallan As Boolean
    Public Global_TAN As String
    Public FileName As String
    Public FormName As String
    Public govsec As String
    Public AccYear As String
    Public issuceed As Boolean
    Public savewhere As String
    Public obj_Frm_Wait As frm_wait
    Public TraceLogin As Boolean = False
    Public SkipToProceed As Boolean
    Public WebLogin_core As Boolean
    Public DS_statecode As DataSet
    Public Global_FYearTo As Integer
    Public isTanApplied As Boolean
    Public nQuarter As String

    ''' <summary>
    ''' Module-wide tables that hold the sheet data, so that every form reads the same instances.
    ''' </summary>
    Public GlobalArrylist As ArrayList
    Public DT_ChallanDetails As DataTable
    Public DT_SalaryDetails As DataTable
    Public DT_DeducteeDetails As DataTable
    Public DT_DeductorDetails As DataTable
    Public DT_Report26Deductee As DataTable
    Public DT_Report26Challan As DataTable
    Public DTCertificate As DataTable

    Public Obj_Frm_ExcelUtility As Frm_ExcelUtility
        ''' <summary>
        ''' DevExpress worksheet references that are kept globally so that forms can reach the open
        ''' sheets without passing them around.
        ''' </summary>
        Public sheet, sheetDeductor, sheetChallan, SheetSalary, SheetSalary194P As DevExpress.Spreadsheet.Worksheet

        ''' <summary>
        ''' Keeps at most one wait form. The first call creates and shows it; later calls only
        ''' change its message until FinishWaiting clears obj_Frm_Wait. Every StartWaiting call
        ''' therefore needs a matching FinishWaiting, which is why ValidateFVU calls it on each exit
        ''' path.
        ''' </summary>
        Public Sub StartWaiting(ByVal strMess As String)
        If obj_Frm_Wait Is Nothing Then
            obj_Frm_Wait = New frm_wait
            obj_Frm_Wait.Show(strMess)
        Else
            obj_Frm_Wait.UpdateValues(strMess)
        End If
    End Sub

    ''' <summary>
    ''' Any hour of 12 or more gives "PM" when minutes and seconds are not negative; anything else
    ''' gives "AM". For example 13,5,0 gives PM, 9,30,0 gives AM and 12,-1,0 gives AM. Exceptions
    ''' are only logged.
    ''' </summary>
    Public Function getAmPM(ByVal hours As Integer, ByVal Minut As Integer, ByVal second As Integer) As String
        Try
            If hours >= 12 AndAlso Minut >= 0 AndAlso second >= 0 Then
                getAmPM = "PM"
            Else
                getAmPM = "AM"
            End If
        Catch ex As Exception
            CreateLog(ex.Message, "frm_challanList", "getAmPM")
        End Try
    End Function
    ''' <summary>
    ''' Closes the wait form only if it is still alive, then closes the wait thread with
    ''' WAIT_INFINITE. Finally it sets obj_Frm_Wait to Nothing, so the next StartWaiting builds a
    ''' new form instead of updating a disposed one.
    ''' </summary>
    Public Sub FinishWaiting()

        If Not obj_Frm_Wait Is Nothing AndAlso Not obj_Frm_Wait.IsDisposed Then
            obj_Frm_Wait.Close()
        End If
        waitThreadSubPart.Close(WAIT_INFINITE)
        obj_Frm_Wait = Nothing
    End Sub
    Public glb_ver As Double
    Public workbook As DevExpress.Spreadsheet.IWorkbook
    ''' <summary>
    ''' Reading My.Forms.Frm_ExcelUtility creates that form's default instance if none exists yet.
    ''' This field therefore holds the document of the default form's spreadsheet control, not the
    ''' document of objFrm.
    ''' </summary>
    Public workbook1 As DevExpress.Spreadsheet.IWorkbook = My.Forms.Frm_ExcelUtility.SpreadsheetControl1.Document
    Public obj_Sender As Object
    Public obj_Eventarg As EventArgs
    Public SheetFormName As String
    Private NewDatabase_Comp As String
    Public isdefaultact As Boolean
    Public IsManualCSIFile As Boolean
    ''' <summary>
    ''' Initial colour theme value taken from WebControlCS.ThemeType.
    ''' </summary>
    Public MyTheme = WebControlCS.ThemeType.ControlGreen
    Public varsion As Double = 0
#Region "Start"
    '//////////////////////////////////////////////////////////////////
    '////////////////////////  Start Function /////////////////////////
    '//////////////////////////////////////////////////////////////////

    <System.STAThread()>
    Public Sub Main()

        ' STAThread is required because the method shows WinForms dialogs. Any exception that
        ' reaches this level is shown in a message box and the process ends when Main returns.
        Try
            ' Sets TLS 1.2 for ServicePointManager-based connections opened after this point in
            ' the process, such as the WebClient downloads in DownloadUpdatedXML.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            CreateLog("Step -1", "Main Args", "")
            UtilityFunction.WriteErrorLog(Environment.GetCommandLineArgs.Length.ToString, "\Log.txt")
            CreateLog("start -1", "Main", "Environment.GetCommandLineArgs().Length -" & Environment.GetCommandLineArgs().Length)
            ' GetCommandLineArgs always includes the executable path at index 0, so a length of 1
            ' means no arguments were given and only the About dialog opens.
            If Environment.GetCommandLineArgs().Length <= 1 Then
                obj_frmAbout = New FormAbout
                obj_frmAbout.ShowDialog()
            Else
                CreateLog("start -1", "Main", "")
                CreateLog("start -1", "Main", "Environment.GetCommandLineArgs()(0) :" & UtilityFunction.DBNullToStr(Environment.GetCommandLineArgs()(0)))
                CreateLog("start -1", "Main", "Environment.GetCommandLineArgs()(1) :" & UtilityFunction.DBNullToStr(Environment.GetCommandLineArgs()(1)))
                CreateLog("start -1", "Main", "Environment.GetCommandLineArgs()(2) :" & UtilityFunction.DBNullToStr(Environment.GetCommandLineArgs()(2)))
                If Environment.GetCommandLineArgs().Length >= 2 Then
                    CreateLog("start -2-A", "Main", "CommandLineArgs(1).Length :" & UtilityFunction.DBNullToStr(Environment.GetCommandLineArgs()(1)))
                    ' The form opens only when the first argument names an existing file. The
                    ' second argument goes to SendOption as is.
                    If File.Exists(UtilityFunction.DBNullToStr(Environment.GetCommandLineArgs()(1))) Then
                        CreateLog("start -2-B", "Main", "")
                        Dim ObFragReceiptImportExcel As New Frm_ExcelUtility
                        CreateLog("start -2", "Main", "")
                        ' SendOption must run before ShowDialog so that the form has the file and
                        ' the option when it loads.
                        ObFragReceiptImportExcel.SendOption(Environment.GetCommandLineArgs()(1), Environment.GetCommandLineArgs()(2))
                        CreateLog("start -2 After SendOption", "Main", "")
                        ObFragReceiptImportExcel.ShowDialog()
                        ' Ends the process as soon as the modal form closes, without returning to
                        ' Main's remaining code.
                        Environment.Exit(0)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try


    End Sub

    '///-------------------Added on 27-4-2013-----------------------///
    Public Function GetShortName(ByRef sFile As String) As String
        ' Asks the Win32 GetShortPathName API for the short form of sFile, using a buffer of 255
        ' characters. The result is whatever the API wrote into that buffer.
        Dim sTemp(67) As Char
        Dim bTemp As StringBuilder = New StringBuilder(255)
        Dim lTemp As Integer
        lTemp = GetShortPathName(sFile, bTemp, bTemp.Capacity)
        GetShortName = bTemp.ToString()
    End Function
    ''' <summary>
    ''' Builds a copy of the name in which each allowed character is kept and every other character
    ''' becomes one space, so the length does not change. For example "Ram#Das" becomes "Ram Das".
    ''' Letters, digits, space and the listed punctuation are allowed.
    ''' </summary>
    Public Function ReplaceSplChr(ByVal strDeducteename As String) As String
        Dim i As Integer = 0
        Dim varname As String = ""
        Dim varfirstname As String = ""
        Dim varchar As String = ""
        Dim str As Char
        Dim s As String
        Dim hs() As Char = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ@&,/,(,),''.-_ <>0123456789".ToCharArray
        For Each s In strDeducteename
            varchar = s
            ' Each loop pass handles a one-character string, so varfirstname is either that
            ' character or empty.
            varfirstname = New String(varchar.Select(Function(ch) CChar(ch)).Where(Function(ch) hs.Contains(ch)).ToArray())
            If varfirstname = "" Then
                varname = varname + " "
            Else
                varname = varname + varfirstname
            End If
        Next
        Return varname
    End Function
    ''' <summary>
    ''' Runs an external jar validator on TextFilepath and returns True once that Java process has
    ''' exited. The exit code is not checked, so True means the validator ran, not that the file
    ''' passed.
    ''' </summary>
    Public Function ValidateFVU(ByVal TextFilepath As String, ByVal JarUtilityPath As String, ByVal TDSCSIFile As String) As Boolean
        Dim IsFvuValid As Boolean = False
        Try
            StartWaiting("Validating...")
            ' Sets the working directory to the application folder so that relative paths used by
            ' the validator resolve there.
            Directory.SetCurrentDirectory(Application.StartupPath)
            Dim errFilePath As String = Path.ChangeExtension(TextFilepath, ".err")
            Dim FVUFilePath As String = Path.ChangeExtension(TextFilepath, ".fvu")
            ' Uses the first line that "where java" prints. If the command fails,
            ' GetCommandOutputNew returns text that is not a path, and the File.Exists check below
            ' stops the run.
            Dim JavaPath As String = GetCommandOutputNew("cmd", "/c where java")
            CreateLog("JavaPath =" & JavaPath.ToString, "mdl_GlobalFunction", "ValidateFVU")
            If Not File.Exists(JavaPath) Then
                FinishWaiting()
                MessageBox.Show("Java may not installed in your system.Please install and try again.")
                ' Leaves with the function's default value False after the wait form has already
                ' been closed.
                Exit Function
            End If
            Dim startInfo As New ProcessStartInfo(JavaPath)
            ' Positional arguments, each in quotes: the jar, the input text file, the .err path,
            ' the .fvu path, "0", the version from mdlData.GetFVUVersion, "0" and the CSI file.
            ' Quoting keeps paths that contain spaces as single arguments.
            startInfo.Arguments = "-jar  " & """" & JarUtilityPath & """" & " " & """" & TextFilepath & """" & " " & """" & errFilePath & """" & " " & """" & FVUFilePath & """" & " " & """" & "0" & """" & " " & """" & mdlData.GetFVUVersion & """" & " " & """" & "0" & """" & " " & """" & TDSCSIFile & """"

            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            CreateLog("Argument =" & startInfo.Arguments.ToString, "mdl_GlobalFunction", "ValidateFVU")
            Dim p As New Process()
            p.StartInfo = startInfo
            p.Start()
            ' Blocks the calling thread until the validator finishes; there is no timeout.
            p.WaitForExit()
            IsFvuValid = True
            FinishWaiting()
            p.Close()
            p.Dispose()
        Catch ex As Exception
            FinishWaiting()
            CreateLog("Exception=" & ex.Message.ToString, "mdl_GlobalFunction", "ValidateFVU")
        End Try
        Return IsFvuValid
    End Function
    ''' <summary>
    ''' Runs a command hidden, with both output streams redirected, and returns one line of text. It
    ''' never returns Nothing.
    ''' </summary>
    Public Function GetCommandOutputNew(ByVal FileName As String, ByVal Parameters As String) As String
        Dim strOutput As String = String.Empty
        Try
            Dim myProcess As New Process()
            myProcess.StartInfo.FileName = FileName
            myProcess.StartInfo.Arguments = Parameters
            myProcess.StartInfo.RedirectStandardOutput = True
            myProcess.StartInfo.RedirectStandardError = True
            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.CreateNoWindow = True
            myProcess.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
            myProcess.StartInfo.ErrorDialog = False
            myProcess.Start()
            ' Waits at most 2000 ms. After that, reading still goes ahead even if the process has
            ' not exited.
            myProcess.WaitForExit(2000)
            Try
                ' Only the first line of standard output is read. With "where java" this is the
                ' first match when several Java installations exist.
                strOutput = myProcess.StandardOutput.ReadLine()
            Catch ex As Exception
                CreateLog("StandardError Exception = " & ex.Message.ToString, "mdl_GlobalFunction", "GetCommandOutputNew")
                strOutput = myProcess.StandardError.ReadLine()
            End Try
            ' Falls back to the first line of standard error when standard output gave nothing, so
            ' an error message can come back instead of a path.
            If String.IsNullOrEmpty(strOutput) Then
                strOutput = myProcess.StandardError.ReadLine()
            End If
        Catch ex As Exception
            ' On failure the wait form is closed and the exception message itself becomes the
            ' return value. Callers must therefore treat the result as possibly not being command
            ' output.
            FinishWaiting()
            CreateLog("Exception = " & ex.Message.ToString, "mdl_GlobalFunction", "GetCommandOutputNew")
            strOutput = ex.Message
        End Try
        Return IIf(strOutput Is Nothing, String.Empty, strOutput)
    End Function
    ''' <summary>
    ''' Returns the settings folder. It uses the first line of TdsPath.txt or, failing that,
    ''' TdsPath.ini in the system drive root, and otherwise a fixed Settings folder under Program
    ''' Files on that drive.
    ''' </summary>
    Public Function SearchOSDrivePath() As String
        Dim varPath As String
        Dim ConfigFile As String
        Dim objFile1 As New FileSystemObject
        ' Path.GetPathRoot on the system directory, cut to 3 characters, gives the drive root. For
        ' example C:\Windows\system32 gives C:\.
        If objFile1.FileExists(Strings.Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3) & "TdsPath.txt") Then
            ConfigFile = Strings.Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3) & "TdsPath.txt"
        Else
            ConfigFile = Strings.Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3) & "TdsPath.ini"
        End If
        Dim objFile As New FileSystemObject
        If objFile.FileExists(ConfigFile.Trim) Then
            Dim FS As StreamReader = New StreamReader(ConfigFile)
            ' Only the first line of the file counts. An empty file gives Nothing.
            varPath = FS.ReadLine
            FS.Close()
            FS.Dispose()
        Else
            varPath = Strings.Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3) & "Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
        End If
        Return varPath
    End Function
    ''' <summary>
    ''' Returns True if Path holds a Tdspath.txt or Tdspath.ini file. The On Error jump reaches the
    ''' end of the function without setting a value, so any error gives False.
    ''' </summary>
    Public Function CheckTDSPath(ByVal Path As String) As Boolean
        On Error GoTo err
        Dim varPath As Boolean = False
        Dim objfile As New FileSystemObject
        If objfile.FileExists(Path & "\Tdspath.txt") Then
            varPath = True
        ElseIf objfile.FileExists(Path & "\Tdspath.ini") Then
            varPath = True
        Else
            varPath = False
        End If
        Return varPath
err:
    End Function
    ''' <summary>
    ''' Uses the first permission flag that is set, checked from the newest year down, as an upper
    ''' limit. Any AccYear whose numeric value is above that flag's first year gives False. For
    ''' example, with boolPermit20192020 set, "2020" gives False and "2019" gives True. When no flag
    ''' is set the result is always False.
    ''' </summary>
    Public Function CheckActiveTDS(ByVal AccYear As String) As Boolean
        If boolPermit20202021 = True Then
            ' Val reads only the leading number of the text, so "2019-20" counts as 2019.
            If Val(AccYear) > 2020 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20192020 = True Then
            If Val(AccYear) > 2019 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20182019 = True Then
            If Val(AccYear) > 2018 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20172018 = True Then
            If Val(AccYear) > 2017 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20162017 = True Then
            If Val(AccYear) > 2016 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20152016 = True Then
            If Val(AccYear) > 2015 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20142015 = True Then
            If Val(AccYear) > 2014 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20132014 = True Then
            If Val(AccYear) > 2013 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20122013 = True Then
            If Val(AccYear) > 2012 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20112012 = True Then
            If Val(AccYear) > 2011 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20102011 = True Then
            If Val(AccYear) > 2010 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20092010 = True Then
            If Val(AccYear) > 2009 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20082009 = True Then
            If Val(AccYear) > 2008 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20072008 = True Then
            If Val(AccYear) > 2007 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20062007 = True Then
            If Val(AccYear) > 2006 Then
                CheckActiveTDS = False
                Exit Function
            End If
        ElseIf boolPermit20052006 = True Then
            If Val(AccYear) > 2005 Then
                CheckActiveTDS = False
                Exit Function
            End If
        Else
            CheckActiveTDS = False
            Exit Function
        End If
        ' Reached only when the chosen flag's limit is not exceeded.
        CheckActiveTDS = True
    End Function
    '************************ Function to Validate File Name***********************************'
    Public Function glb_validfilename(ByVal fname As String) As String

        ' Removes : ? / > < * ! _ ^ \ and spaces, in that order. For example "Q1 Return_2.txt"
        ' becomes "Q1Return2.txt".
        glb_validfilename = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(fname, ":", ""), "?", ""), "/", ""), ">", ""), "<", ""), "*", ""), "!", ""), "_", ""), "^", ""), "\", ""), " ", "")

    End Function
    ''' <summary>
    ''' Maps the platform and version reported by Environment.OSVersion to a label. A platform or a
    ''' major-5 or major-6 minor version with no case leaves strVersion unassigned, so the result is
    ''' Nothing. An NT major version with no case gives "Unknown".
    ''' </summary>
    Public Function GetOSVersion() As String

        Dim strVersion As String

        Select Case Environment.OSVersion.Platform

            Case PlatformID.Win32S

                strVersion = "Win 3.1"

            Case PlatformID.Win32Windows

                Select Case Environment.OSVersion.Version.Minor

                    Case 0 : strVersion = "Win95"

                    Case 10 : strVersion = "Win98"

                    Case 90 : strVersion = "WinME"

                    Case Else : strVersion = "Unknown"
                End Select


            Case PlatformID.Win32NT

                Select Case Environment.OSVersion.Version.Major

                    Case 3 : strVersion = "NT 3.51"

                    Case 4 : strVersion = "NT 4.0"

                    Case 5

                        Select Case Environment.OSVersion.Version.Minor
                            Case 0 : strVersion = "Win2000"

                            Case 1 : strVersion = "WinXP"

                            Case 2 : strVersion = "Win2003"
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0 : strVersion = "Vista"
                            Case 1 : strVersion = "Window 7"
                            Case 2 : strVersion = "Window 10"
                        End Select
                    Case Else : strVersion = "Unknown"
                End Select


            Case PlatformID.WinCE : strVersion = "Win CE"
        End Select
        GetOSVersion = strVersion
    End Function

    ''' <summary>
    ''' Case-insensitive replace-all that starts at the first character. For example xplace("A-b-c",
    ''' "-", "") gives "Abc". The result is typed Object because the function has no return type.
    ''' </summary>
    Public Function xplace(ByRef WhatStr As String, ByRef findStr As String, ByRef repStr As String)
        xplace =
            Replace(WhatStr, findStr,
                    repStr, 1, -1, CompareMethod.Text)
    End Function
    '************************ Function to Pre Add Zero ***************************************'
    Public Function PreAddZero(ByVal str As String, ByVal num As Integer) As String
        Dim mainstr As String
        Dim k As Integer
        PreAddZero = ""
        mainstr = ""
        str = Trim(xplace(str, "-", ""))
        If Len(str) < num Then
            For k = 1 To num - Len(str)
                mainstr = mainstr & "0"
            Next
            PreAddZero = mainstr & str
        Else
            PreAddZero = str
        End If
    End Function

    '************************ Function to ADD ZERO PAD WITH 0  ***************************************'
    '************************ Code for 2 decimal places FORMAT_NO ************************************'
    Public Function AddZero(ByVal str As String, ByVal num As Integer) As String
        Dim mainstr As String

        str = Trim(xplace(str, "-", ""))
        If Len(str) < num Then
            If num > 12 Then

                ' TriState.False turns off digit grouping, so no separators end up in the digits.
                str = FormatNumber(str, 2, , , TriState.False)

                ' Adds ".00" when the formatted text has no dot, so that two implied decimal
                ' digits remain after the dot is removed.
                If InStr(1, str, ".") <= 0 Then
                    str = str & ".00"
                End If
            End If
            str = xplace(str, ".", "")
            mainstr = Space(num - Len(str)) & str
            ' When the stripped text already fills num, it is used as is; otherwise the leading
            ' spaces become zeros.
            AddZero = IIf(Len(str) = num, str, xplace(mainstr, " ", "0"))
        Else
            ' Text at least num characters long loses its dots and is then cut to its first num
            ' characters. For example "123456" with num 4 gives "1234".
            str = xplace(str, ".", "")
            str = Mid(xplace(str, ".", ""), 1, num)
            mainstr = Space(num - Len(str)) & str
            AddZero = IIf(Len(str) = num, str, xplace(mainstr, " ", "0"))
        End If

    End Function
    '******************ENDS OF FORMAT_NO**************
    Public Function getMinistry(ByVal strName As String) As String
        If Trim(UCase(strName)) = UCase("Agriculture") Then
            getMinistry = "01"
        ElseIf UCase(Trim(strName)) = UCase("Atomic Energy") Then
            getMinistry = "02"
        ElseIf UCase(Trim(strName)) = UCase("Fertilizers") Then
            getMinistry = "03"
        ElseIf UCase(Trim(strName)) = UCase("Chemicals and Petrochemicals") Then
            getMinistry = "04"
        ElseIf UCase(Trim(strName)) = UCase("Civil Aviation and Tourism") Then
            getMinistry = "05"
        ElseIf UCase(Trim(strName)) = UCase("Coal") Then
            getMinistry = "06"
        ElseIf UCase(Trim(strName)) = UCase("Consumer Affairs, Food and Public Distribution") Then
            getMinistry = "07"
        ElseIf UCase(Trim(strName)) = UCase("Commerce and Textiles") Then
            getMinistry = "08"
        ElseIf UCase(Trim(strName)) = UCase("Environment and Forests and Ministry of Earth Science") Then
            getMinistry = "09"
        ElseIf UCase(Trim(strName)) = UCase("External Affairs and Overseas Indian Affairs") Then
            getMinistry = "10"
        ElseIf UCase(Trim(strName)) = UCase("Finance") Then
            getMinistry = "11"
        ElseIf UCase(Trim(strName)) = UCase("Central Board of Direct Taxes") Then
            getMinistry = "12"
        ElseIf UCase(Trim(strName)) = UCase("Central Board of Excise and Customs") Then
            getMinistry = "13"
        ElseIf UCase(Trim(strName)) = UCase("Contoller of Aid Accounts and Audit") Then
            getMinistry = "14"
        ElseIf UCase(Trim(strName)) = UCase("Central Pension Accounting Office") Then
            getMinistry = "15"
        ElseIf UCase(Trim(strName)) = UCase("Food Processing Industries") Then
            getMinistry = "16"
        ElseIf UCase(Trim(strName)) = UCase("Health and Family Welfare") Then
            getMinistry = "17"
        ElseIf UCase(Trim(strName)) = UCase("Home Affairs and Development of North Eastern Region") Then
            getMinistry = "18"
        ElseIf UCase(Trim(strName)) = UCase("Human Resource Development") Then
            getMinistry = "19"
        ElseIf UCase(Trim(strName)) = UCase("Industry") Then
            getMinistry = "20"
        ElseIf UCase(Trim(strName)) = UCase("Information and Broadcasting") Then
            getMinistry = "21"
        ElseIf UCase(Trim(strName)) = UCase("Telecommunication and Information Technology") Then
            getMinistry = "22"
        ElseIf UCase(Trim(strName)) = UCase("Labour") Then
            getMinistry = "23"
        ElseIf UCase(Trim(strName)) = UCase("Law and Justice and Company Affairs") Then
            getMinistry = "24"
        ElseIf UCase(Trim(strName)) = UCase("Personnel, Public Grievances and Pensions") Then
            getMinistry = "25"
        ElseIf UCase(Trim(strName)) = UCase("Petroleum and Natural Gas") Then
            getMinistry = "26"
        ElseIf UCase(Trim(strName)) = UCase("Plannning, Statistics and Programme Implementation") Then
            getMinistry = "27"
        ElseIf UCase(Trim(strName)) = UCase("Power") Then
            getMinistry = "28"
        ElseIf UCase(Trim(strName)) = UCase("New and Renewable Energy") Then
            getMinistry = "29"
        ElseIf UCase(Trim(strName)) = UCase("Rural Development and Panchayati Raj") Then
            getMinistry = "30"
        ElseIf UCase(Trim(strName)) = UCase("Science And Technology") Then
            getMinistry = "31"
        ElseIf UCase(Trim(strName)) = UCase("Space") Then
            getMinistry = "32"
        ElseIf UCase(Trim(strName)) = UCase("Steel") Then
            getMinistry = "33"
        ElseIf UCase(Trim(strName)) = UCase("Mines") Then
            getMinistry = "34"
        ElseIf UCase(Trim(strName)) = UCase("Social Justice and Empowerment") Then
            getMinistry = "35"
        ElseIf UCase(Trim(strName)) = UCase("Tribal Affairs") Then
            getMinistry = "36"
        ElseIf UCase(Trim(strName)) = UCase("D/o Commerce (Supply Division)") Then
            getMinistry = "37"
        ElseIf UCase(Trim(strName)) = UCase("Shipping and Road Transport and Highways") Then
            getMinistry = "38"
        ElseIf UCase(Trim(strName)) = UCase("Urban Development, Urban Employment and Poverty Alleviation") Then
            getMinistry = "39"
        ElseIf UCase(Trim(strName)) = UCase("Water Resources") Then
            getMinistry = "40"
        ElseIf UCase(Trim(strName)) = UCase("President's Secretariat") Then
            getMinistry = "41"
        ElseIf UCase(Trim(strName)) = UCase("Lok Sabha Secretariat") Then
            getMinistry = "42"
        ElseIf UCase(Trim(strName)) = UCase("Rajya Sabha secretariat") Then
            getMinistry = "43"
        ElseIf UCase(Trim(strName)) = UCase("Election Commission") Then
            getMinistry = "44"
        ElseIf UCase(Trim(strName)) = UCase("Ministry of Defence (Controller General of Defence Accounts)") Then
            getMinistry = "45"
        ElseIf UCase(Trim(strName)) = UCase("Ministry of Railways") Then
            getMinistry = "46"
        ElseIf UCase(Trim(strName)) = UCase("Department of Posts") Then
            getMinistry = "47"
        ElseIf UCase(Trim(strName)) = UCase("Department of Telecommunications") Then
            getMinistry = "48"
        ElseIf UCase(Trim(strName)) = UCase("Andaman and Nicobar Islands Administration") Then
            getMinistry = "49"
        ElseIf UCase(Trim(strName)) = UCase("Chandigarh Administration") Then
            getMinistry = "50"
        ElseIf UCase(Trim(strName)) = UCase("Dadra and Nagar Haveli") Then
            getMinistry = "51"
        ElseIf UCase(Trim(strName)) = UCase("Goa, Daman and Diu") Then
            getMinistry = "52"
        ElseIf UCase(Trim(strName)) = UCase("Lakshadweep") Then
            getMinistry = "53"
        ElseIf UCase(Trim(strName)) = UCase("Pondicherry Administration") Then
            getMinistry = "54"
        ElseIf UCase(Trim(strName)) = UCase("Pay and Accounts Officers (Audit)") Then
            getMinistry = "55"
        ElseIf UCase(Trim(strName)) = UCase("Ministry of Non-conventional energy sources") Then
            getMinistry = "56"
        ElseIf UCase(Trim(strName)) = UCase("Government Of NCT of Delhi") Then
            getMinistry = "57"
        ElseIf UCase(Trim(strName)) = UCase("Others") Then
            getMinistry = "99"
        End If
    End Function
    ''' <summary>
    ''' Trims and upper-cases the name, then returns a code with no leading zero. For example
    ''' "Gujarat " gives "11" and "ANDAMAN AND NICOBAR ISLANDS" gives "1". Both "ANY" entries give
    ''' "99". An unmatched name gives a single space, not an empty string, and State must not be
    ''' Nothing.
    ''' </summary>
    Public Function GetState(ByVal State As String) As String
        Dim varstate As String = State.ToUpper.Trim
        If varstate = "ANDAMAN AND NICOBAR ISLANDS" Then
            GetState = "1"
        ElseIf varstate = "ANDHRA PRADESH" Then
            GetState = "2"
        ElseIf varstate = "ARUNACHAL PRADESH" Then
            GetState = "3"
        ElseIf varstate = "ASSAM" Then
            GetState = "4"
        ElseIf varstate = "BIHAR" Then
            GetState = "5"
        ElseIf varstate = "CHANDIGARH" Then
            GetState = "6"
        ElseIf varstate = "DADRA & NAGAR HAVELI" Then
            GetState = "7"
        ElseIf varstate = "DAMAN & DIU" Then
            GetState = "7"
        ElseIf varstate = "DELHI" Then
            GetState = "9"
        ElseIf varstate = "GOA" Then
            GetState = "10"
        ElseIf varstate = "GUJARAT" Then
            GetState = "11"
        ElseIf varstate = "HARYANA" Then
            GetState = "12"
        ElseIf varstate = "HIMACHAL PRADESH" Then
            GetState = "13"
        ElseIf varstate = "JAMMU & KASHMIR" Then
            GetState = "14"
        ElseIf varstate = "KARNATAKA" Then
            GetState = "15"
        ElseIf varstate = "KERALA" Then
            GetState = "16"
        ElseIf varstate = "LAKHSWADEEP" Then
            GetState = "17"
        ElseIf varstate = "MADHYA PRADESH" Then
            GetState = "18"
        ElseIf varstate = "MAHARASHTRA" Then
            GetState = "19"
        ElseIf varstate = "MANIPUR" Then
            GetState = "20"
        ElseIf varstate = "MEGHALAYA" Then
            GetState = "21"
        ElseIf varstate = "MIZORAM" Then
            GetState = "22"
        ElseIf varstate = "NAGALAND" Then
            GetState = "23"
        ElseIf varstate = "ODISHA" Then
            GetState = "24"
        ElseIf varstate = "PONDICHERRY" Then
            GetState = "25"
        ElseIf varstate = "PUNJAB" Then
            GetState = "26"
        ElseIf varstate = "RAJASTHAN" Then
            GetState = "27"
        ElseIf varstate = "SIKKIM" Then
            GetState = "28"
        ElseIf varstate = "TAMILNADU" Then
            GetState = "29"
        ElseIf varstate = "TRIPURA" Then
            GetState = "30"
        ElseIf varstate = "UTTAR PRADESH" Then
            GetState = "31"
        ElseIf varstate = "WEST BENGAL" Then
            GetState = "32"
        ElseIf varstate = "CHHATISHGARH" Then
            GetState = "33"
        ElseIf varstate = "UTTARAKHAND" Then
            GetState = "34"
        ElseIf varstate = "JHARKHAND" Then
            GetState = "35"
        ElseIf varstate = "TELANGANA" Then
            GetState = "36"
        ElseIf varstate = "LADAKH" Then
            GetState = "37"
        ElseIf varstate = "ANY FOREIGN STATE" Or varstate = "ANY OTHER STATE" Then
            GetState = "99"
        Else
            GetState = " "
        End If

    End Function
    ''' <summary>
    ''' Trims the type name and compares it without regard to case, returning a single code letter.
    ''' For example "company" gives "K". Any type that is not listed leaves the result Nothing.
    ''' </summary>
    Public Function GetCompTypeCode(ByVal CompType As String) As String
        If Trim(UCase(CompType)) = UCase("Central Government") Then
            GetCompTypeCode = "A"
        ElseIf UCase(Trim(CompType)) = UCase("State Government") Then
            GetCompTypeCode = "S"
        ElseIf Trim(UCase(CompType)) = UCase("Statutory body (Central Govt.)") Then
            GetCompTypeCode = "D"
        ElseIf Trim(UCase(CompType)) = UCase("Statutory body (State Govt.)") Then
            GetCompTypeCode = "E"
        ElseIf Trim(UCase(CompType)) = UCase("Autonomous body (Central Govt.)") Then
            GetCompTypeCode = "G"
        ElseIf Trim(UCase(CompType)) = UCase("Autonomous body (State Govt.)") Then
            GetCompTypeCode = "H"
        ElseIf Trim(UCase(CompType)) = UCase("Local Authority (Central Govt.)") Then
            GetCompTypeCode = "L"
        ElseIf Trim(UCase(CompType)) = UCase("Local Authority (State Govt.)") Then
            GetCompTypeCode = "N"
        ElseIf Trim(UCase(CompType)) = UCase("Company") Then
            GetCompTypeCode = "K"
        ElseIf Trim(UCase(CompType)) = UCase("Branch / Division of Company") Then
            GetCompTypeCode = "M"

        ElseIf Trim(UCase(CompType)) = UCase("Association of Person (AOP)") Then
            GetCompTypeCode = "P"
        ElseIf Trim(UCase(CompType)) = UCase("Association of Person (Trust)") Then
            GetCompTypeCode = "T"
        ElseIf Trim(UCase(CompType)) = UCase("Artificial Juridical Person") Then
            GetCompTypeCode = "J"
        ElseIf Trim(UCase(CompType)) = UCase("Body of Individuals") Then
            GetCompTypeCode = "B"
        ElseIf UCase(Trim(CompType)) = UCase("Individual/HUF") Then
            GetCompTypeCode = "Q"
        ElseIf Trim(UCase(CompType)) = UCase("Firm") Then
            GetCompTypeCode = "F"
        End If

    End Function
    ''' <summary>
    ''' Appends one line of the form "time--form--function--message--" to LogExcelGold.log. Every
    ''' exception is swallowed, so logging never breaks the caller.
    ''' </summary>
    Public Sub CreateLog(ByVal Msgg As String, ByVal formName As String, ByVal FunctionName As String)
        Dim strLogFilePath As String
        Dim IniPath As String
        Dim objfile As String
        Dim ConfigFile As String
        Dim varPath As String

        Dim fs As New Scripting.FileSystemObject

        Try
            ' The log folder comes from the first line of TdsPath.txt, then TdsPath.ini, at the
            ' system drive root. If neither exists but webapp.ini is in the application folder,
            ' StartupPath\Settings is used.
            strLogFilePath = Strings.Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3)
            If fs.FileExists(strLogFilePath & "TdsPath.txt") Then
                ConfigFile = strLogFilePath & "TdsPath.txt"
                Dim T As IO.StreamReader
                T = New IO.StreamReader(ConfigFile)
                varPath = T.ReadLine
                T.Close()
                T.Dispose()
            ElseIf fs.FileExists(strLogFilePath & "TdsPath.ini") Then
                IniPath = strLogFilePath & "TdsPath.ini"
                Dim T As IO.StreamReader
                T = New IO.StreamReader(IniPath)
                varPath = T.ReadLine
                T.Close()
                T.Dispose()
            ElseIf File.Exists(Application.StartupPath & "\webapp.ini") Then
                varPath = Application.StartupPath & "\Settings"
            End If

            ' The log file sits beside the settings folder. For example D:\App\Settings becomes
            ' D:\App\LogExcelGold.log. If no source gave a path, opening the writer fails and the
            ' empty catch below means nothing is logged.
            objfile = Replace(varPath, "Settings", "LogExcelGold.log")
            ' The True argument opens the file for appending, so earlier entries are kept.
            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(objfile, True)
            sw.WriteLine(System.DateTime.Now & "--" & formName & "--" & FunctionName & "--" & Msgg & "--")

            sw.Flush()
            sw.Close()
            sw.Dispose()
        Catch ex As Exception
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Same as the message overload, but it writes the exception's Message. It has no webapp.ini
    ''' fallback: with neither TdsPath file, varPath stays empty and nothing is logged.
    ''' </summary>
    Public Sub CreateLog(ByRef Ex1 As Exception, ByVal formName As String, ByVal FunctionName As String)
        Dim strLogFilePath As String
        Dim IniPath As String
        Dim objfile As String
        Dim ConfigFile, varPath As String
        Dim fs As New Scripting.FileSystemObject

        varPath = ""

        Try
            strLogFilePath = Strings.Left(Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3)
            If fs.FileExists(strLogFilePath & "TdsPath.txt") Then
                ConfigFile = strLogFilePath & "TdsPath.txt"
                Dim T As IO.StreamReader
                T = New IO.StreamReader(ConfigFile)
                varPath = T.ReadLine
                T.Close()
                T.Dispose()
            ElseIf fs.FileExists(strLogFilePath & "TdsPath.ini") Then
                IniPath = strLogFilePath & "TdsPath.ini"
                Dim T As IO.StreamReader
                T = New IO.StreamReader(IniPath)
                varPath = T.ReadLine
                T.Close()
                T.Dispose()
            End If

            objfile = Replace(varPath, "Settings", "LogExcelGold.log")
            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(objfile, True)
            sw.WriteLine(System.DateTime.Now & "--" & formName & "--" & FunctionName & "--" & Ex1.Message.ToString & "--")

            sw.Flush()
            sw.Close()
            sw.Dispose()
        Catch ex As Exception
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Empties the temp folder, downloads the update XML from the primary host, tries the mirror if
    ''' no file arrived, and then always calls compareXML, even when both downloads failed.
    ''' </summary>
    Public Sub DownloadUpdatedXML()
        Dim path As String = "http://updates.example"
        Dim filePath As String = Nothing
        Dim tempPath As String = Nothing
        filePath = path & "/LiveUpdate/TDSExcel/WebeTDSExcel.xml"
        Try
            ' Deletes and recreates the temp folder, so a WebeTDSExcel.xml left over from an
            ' earlier run cannot be mistaken for a new download.
            If Directory.Exists(Application.StartupPath & "\temp") = True Then
                Try
                    Dim dir As New DirectoryInfo(Application.StartupPath & "\temp")
                    dir.Delete(True)
                    Directory.CreateDirectory(Application.StartupPath & "\temp")
                Catch ex As Exception

                End Try
            Else
                Try
                    Directory.CreateDirectory(Application.StartupPath & "\temp")
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        tempPath = Application.StartupPath & "\temp\WebeTDSExcel.xml"
        Dim Uri As New Uri(filePath)
        Dim obj1 As New System.Net.WebClient
        Try
            ' Download errors are ignored. Whether the file now exists on disk decides whether the
            ' mirror is tried.
            obj1.DownloadFile(Uri, tempPath)

        Catch ex As Exception

        End Try

        If Not IO.File.Exists(tempPath) Then
            filePath = "http://updates-mirror.example/LiveUpdate/TDSExcel/WebeTDSExcel.xml"
            Uri = New Uri(filePath)
            Try
                obj1.DownloadFile(Uri, tempPath)
            Catch ex As Exception

            End Try
        End If
        compareXML()

    End Sub
    ''' <summary>
    ''' Has the WebClient async-completion signature and only runs compareXML.
    ''' </summary>
    Private Sub obj1_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        compareXML()

    End Sub

    ''' <summary>
    ''' Compares the RegularExcel version in the downloaded XML with the one in
    ''' Config\WebeTDSExcel.xml and sets IsUpdateNeeded when the downloaded one is higher. On
    ''' confirmation it backs up the current workbook and starts the updater, then exits the
    ''' application.
    ''' </summary>
    Private Sub compareXML()
        Dim FilePath As String = Application.StartupPath & "\Config\WebeTDSExcel.xml"
        Dim tempPath As String = Nothing
        ' When PortTransfer.dll exists, tempPath stays Nothing, xmlDoc.Load fails and the catch
        ' below exits, so no version check takes place.
        If Not IO.File.Exists(Application.StartupPath & "\PortTransfer.dll") Then
            tempPath = Application.StartupPath & "\temp\WebeTDSExcel.xml"
        End If

        Dim xmlDoc As New XmlDocument
        Dim xmlDocfree As New XmlDocument
        ' With no resolver, external DTDs and entities in the downloaded XML are not fetched while
        ' it loads.
        xmlDoc.XmlResolver = Nothing
        xmlDocfree.XmlResolver = Nothing
        Dim AvailableVersion As Double = 0
        Dim InstalledVersion As Double = 0
        Try
            xmlDoc.Load(tempPath)
        Catch ex As Exception
            ' A load failure removes the Direct.txt marker before leaving, so no updater run is
            ' left flagged.
            If IO.File.Exists(Application.StartupPath & "\Direct.txt") Then
                IO.File.Delete(Application.StartupPath & "\Direct.txt")
            End If
            Exit Sub
        End Try
        Try
            If System.IO.File.Exists(FilePath) Then
                xmlDocfree.Load(FilePath)
            End If
        Catch ex As Exception
            If IO.File.Exists(Application.StartupPath & "\Direct.txt") Then
                IO.File.Delete(Application.StartupPath & "\Direct.txt")
            End If
            Exit Sub
        End Try

        Dim AvailableNodes As XmlNodeList = xmlDoc.GetElementsByTagName("RegularExcel")

        ' Only the first RegularExcel element counts. A file without one, or with text that is not
        ' numeric, throws here, and this method does not catch it.
        AvailableVersion = Double.Parse(AvailableNodes(0).InnerText)
        var_Temp = Double.Parse(AvailableNodes(0).InnerText)


        ' Without a local config file InstalledVersion stays 0, so any positive available version
        ' counts as newer. For example 5.2 against 5.1, or 5.2 against no file, both set
        ' IsUpdateNeeded.
        If System.IO.File.Exists(FilePath) Then
            Dim InstalledNodes As XmlNodeList = xmlDocfree.GetElementsByTagName("RegularExcel")
            InstalledVersion = Double.Parse(InstalledNodes(0).InnerText)
            varsion_config = Double.Parse(InstalledNodes(0).InnerText)
        End If
        If AvailableVersion > InstalledVersion Then
            ' The flag is only ever set here, never cleared, so a True from an earlier call stays.
            IsUpdateNeeded = True
        End If

        glb_ver = varclient

        ' A staged ExcelLiveupdate1.exe replaces the current updater before any update is offered,
        ' whether or not the user accepts.
        If IO.File.Exists(Application.StartupPath & "\ExcelLiveupdate1.exe") = True Then
            If IO.File.Exists(Application.StartupPath & "\ExcelLiveupdate.exe") = True Then
                IO.File.Delete(Application.StartupPath & "\ExcelLiveupdate.exe")
            End If
            IO.File.Copy(Application.StartupPath & "\ExcelLiveupdate1.exe", Application.StartupPath & "\ExcelLiveupdate.exe")
            IO.File.Delete(Application.StartupPath & "\ExcelLiveupdate1.exe")
        End If
        If IsUpdateNeeded = True Then
            If MessageBox.Show("New Update Available." & vbLf & "Do you want to continue?", "Web-e-tds Regular Excel", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                ' Creates an empty Direct.txt marker in the application folder before the updater
                ' is started.
                SW = New StreamWriter(Application.StartupPath & "\Direct.txt")
                SW.Close()
                SW = Nothing

                ' Backs up the workbook named by the global FileName into an
                ' OriginalFileBeforeupdate folder next to it, so that FileName must be set before
                ' an update is accepted.
                Dim FileDir As String = Path.GetDirectoryName(FileName)
                Dim FileFullName As String = Path.GetFileName(FileName)
                Dim OriginalFileName As String = Path.GetFileNameWithoutExtension(FileName)
                Dim TdsNxtObj As New FileSystemObject
                If Not TdsNxtObj.FolderExists(FileDir & "\OriginalFileBeforeupdate") Then
                    TdsNxtObj.CreateFolder(FileDir & "\OriginalFileBeforeupdate")
                End If
                Dim IsContinue As Boolean = False
                ' The first backup keeps the original name. Later backups add a number, and with
                ' only one backup present that number is 1.
                If Not TdsNxtObj.FileExists(FileDir & "\OriginalFileBeforeupdate\" & FileFullName) Then
                    File.Copy(FileName, FileDir & "\OriginalFileBeforeupdate\" & FileFullName)
                ElseIf System.IO.Directory.GetFiles(FileDir & "\OriginalFileBeforeupdate").Count > 0 Then
                    If System.IO.Directory.GetFiles(FileDir & "\OriginalFileBeforeupdate").Count = 1 Then
                        File.Copy(FileName, FileDir & "\OriginalFileBeforeupdate\" & OriginalFileName & "1.xlsm")
                    Else
                        Dim CountFile As Integer = 0
                        Dim dirInfo As New System.IO.DirectoryInfo(FileDir & "\OriginalFileBeforeupdate")
                        Dim AllFiles() As System.IO.FileInfo = dirInfo.GetFiles()
                        Dim Eachfile As System.IO.FileInfo
                        Dim IsCopy As Boolean = False
                        ' Looks for the first free number from 1 up to the number of files. For
                        ' example, with Book.xlsm, Book1.xlsm and Book2.xlsm present, Book1 and
                        ' Book2 are taken and Book3.xlsm is used. If all are taken, the count plus
                        ' one is used.
                        For Each Eachfile In AllFiles
                            CountFile = CountFile + 1
                            If Not TdsNxtObj.FileExists(FileDir & "\OriginalFileBeforeupdate\" & OriginalFileName & CountFile & ".xlsm") Then
                                File.Copy(FileName, FileDir & "\OriginalFileBeforeupdate\" & OriginalFileName & CountFile & ".xlsm")
                                IsCopy = True
                                Exit For
                            End If
                        Next
                        If IsCopy = False Then
                            File.Copy(FileName, FileDir & "\OriginalFileBeforeupdate\" & OriginalFileName & CountFile + 1 & ".xlsm")
                            IsCopy = True
                        End If
                    End If
                End If
                If IO.File.Exists(Application.StartupPath & "\ExcelLiveupdate1.exe") = True Then
                    If IO.File.Exists(Application.StartupPath & "\ExcelLiveupdate.exe") = True Then
                        IO.File.Delete(Application.StartupPath & "\ExcelLiveupdate.exe")
                    End If
                    IO.File.Copy(Application.StartupPath & "\ExcelLiveupdate1.exe", Application.StartupPath & "\ExcelLiveupdate.exe")
                    IO.File.Delete(Application.StartupPath & "\ExcelLiveupdate1.exe")
                End If
                If IO.File.Exists(Application.StartupPath & "\ExcelLiveupdate.exe") = True Then
                    Dim EachProcess3 As Process
                    ' Kills any running ExcelLiveupdate processes so that the new copy starts
                    ' alone.
                    For Each EachProcess3 In Process.GetProcessesByName("ExcelLiveupdate")
                        EachProcess3.Kill()
                    Next
                    If Not IO.File.Exists(Application.StartupPath & "\Direct.txt") Then
                        IO.File.Create(Application.StartupPath & "\Direct.txt")
                    End If
                    Process.Start(Path.Combine(Application.StartupPath, "ExcelLiveupdate.exe"))
                    ' Sets IsStartLiveUpdate just before Application.Exit.
                    IsStartLiveUpdate = True
                    Application.Exit()
                End If

            End If

        End If
    End Sub
    Public IsOpenfromRecentfile As Boolean = False
    Public IsStartLiveUpdate As Boolean = False
    ''' <summary>
    ''' Writes the Direct.txt marker, puts a staged TDSLiveUpdate1.exe in place of
    ''' TDSLiveUpdate.exe, kills running copies and starts it. End then stops this process at once.
    ''' If no updater file exists, it returns normally after writing only the marker.
    ''' </summary>
    Public Sub StartLiveUpdate()
        Try
            Dim SW As StreamWriter = New StreamWriter(Application.StartupPath & "\Direct.txt")
            SW.Close()
            SW = Nothing

            If IO.File.Exists(Application.StartupPath & "\TDSLiveUpdate1.exe") = True Then
                If IO.File.Exists(Application.StartupPath & "\TDSLiveUpdate.exe") = True Then
                    IO.File.Delete(Application.StartupPath & "\TDSLiveUpdate.exe")
                End If

                IO.File.Copy(Application.StartupPath & "\TDSLiveUpdate1.exe", Application.StartupPath & "\TDSLiveUpdate.exe")
                IO.File.Delete(Application.StartupPath & "\TDSLiveUpdate1.exe")
            End If
            If IO.File.Exists(Application.StartupPath & "\TDSLiveUpdate.exe") = True Then
                Dim EachProcess2 As Process
                For Each EachProcess2 In Process.GetProcessesByName("TDSLiveUpdate")
                    EachProcess2.Kill()
                Next

                Process.Start(Application.StartupPath & "\TDSLiveUpdate.exe")

                End
            End If
        Catch ex As Exception
            CreateLog("Error : " & ex.Message.ToString, "mdlMain", "StartLiveUpdate")
        End Try
    End Sub
    ''' <summary>
    ''' Starts PatchDownloader.exe with the quoted argument "WEB TDS" and then ends this process. If
    ''' the start throws, the error is logged and the application keeps running.
    ''' </summary>
    Public Sub StartPatchDownloader()
        Try
            Dim Proc As New ProcessStartInfo
            Dim strCmd As String = Application.StartupPath & "\PatchDownloader.exe"
            Proc.FileName = strCmd
            Proc.Arguments = """" & "WEB TDS" & """"
            Proc.WindowStyle = ProcessWindowStyle.Normal
            Process.Start(Proc)
            End
        Catch ex As Exception
            CreateLog("Error : " & ex.Message.ToString, "mdlMain", "StartPatchDounloader")
        End Try
    End Sub

#End Region

#Region "Variables"
    '//////////////////////////////////////////////////////////////////
    '////////////////////////  Start Variables  ///////////////////////
    '//////////////////////////////////////////////////////////////////


#Region "Api Declarations"
    '//////////////////////////////////////////////////////////////////
    '////////////////////////  Start Api Dclarations  /////////////////
    '//////////////////////////////////////////////////////////////////

    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Long
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Long, ByVal bInheritHandle As Long, ByVal dwProcessID As Long) As Long
    Public Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Long, ByVal dwMilliseconds As Long) As Long
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Long) As Long


    '//////////////////////////////////////////////////////////////////
    '////////////////////////  Start Api Dclarations  /////////////////
    '//////////////////////////////////////////////////////////////////
#End Region


#End Region

#Region "Clipboard Functions"
    '//////////////////////////////////////////////////////////////////
    '////////////////////////  Start Cut/Copy Function  ///////////////
    '//////////////////////////////////////////////////////////////////


    'copy code
    Public Structure KeyboardBytes
        ''' <summary>
        ''' VBFixedArray(255) together with ReDim to 255 gives 256 bytes (0 to 255), the size of the
        ''' buffer that GetKeyboardState and SetKeyboardState use.
        ''' </summary>
        <VBFixedArray(255)> Public kbByte() As Byte
        ''' <summary>
        ''' A new KeyboardBytes has a Nothing array, so Initialize must be called before it is
        ''' passed to GetKeyboardState or SetKeyboardState.
        ''' </summary>
        Public Sub Initialize()
            ReDim kbByte(255)
        End Sub
    End Structure
    Public Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode entry point. GetShortName uses this
    ''' declaration.
    ''' </summary>
    Public Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal lpszLongPath As String, ByVal lpszShortPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Long) As Integer
    Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer
    Public Declare Function GetKeyboardState Lib "user32" (ByRef kbArray As KeyboardBytes) As Integer
    Public Declare Function SetKeyboardState Lib "user32" (ByRef kbArray As KeyboardBytes) As Integer
    ''' <summary>
    ''' Virtual-key code of Caps Lock, which goes with keybd_event and the key-state calls above.
    ''' </summary>
    Public Const VK_CAPITAL = 20
    Public Const KEYEVENTF_EXTENDEDKEY = 1
    Public Const KEYEVENTF_KEYUP = 2

    '//////////////////////////////////////////////////////////////////
    '////////////////////////  End Cut/Copy Function  ///////////////
    '//////////////////////////////////////////////////////////////////
#End Region
    ''' <summary>
    ''' Shared buffer for the keyboard-state calls. Initialize has to be called on it before use.
    ''' </summary>
    Public kbArray As KeyboardBytes
    ''' <summary>
    ''' Set by compareXML when the downloaded version is higher than the installed one.
    ''' </summary>
    Public IsUpdateNeeded As Boolean
    Public CompareForcely As Boolean
    Public varserver As Double
    ''' <summary>
    ''' compareXML copies this value into glb_ver.
    ''' </summary>
    Public varclient As Double
    Public IsIntCon As Boolean
    Public SR As StreamReader

End Module
