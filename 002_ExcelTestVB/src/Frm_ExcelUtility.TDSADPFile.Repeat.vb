Imports System.IO
Imports System.Threading
Imports System.Data.OleDb
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Import
Imports DevExpress.XtraSpreadsheet.Commands
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the financial year and the return text file, picks a licence key from the settings
    ''' files that match the install type, then starts Web-TDSADP.exe with the key, the text file
    ''' and the program folder. The early checks stop with a message box or silently. From the
    ''' install-type lookup onward, errors are logged and shown to the user. The method does not wait for the
    ''' launched program and returns nothing to its caller.
    ''' </summary>
    Sub TDSADPFile()

#Region "Main Variables"
        ' Starts as the settings folder. At the end it is reused to hold the folder that contains
        ' Web-TDSADP.exe, which becomes the third argument of the launch.
        Dim TdsFilePath As String
        ' Holds the path of the settings file the key was read from and is used only in the
        ' activation-path log. It stays empty when the default key is kept or when the matching
        ' branch does not record a path.
        Dim Sw_TdsPathExists As String = ""
        ' Built from the settings folder by swapping the word Settings for the executable name. It
        ' is later cut back to a bare folder.
        Dim TDSAdpFilePath As String
        Dim strFilePath As String
        ' Key sent to Web-TDSADP.exe when none of the searched settings files exists. Each
        ' successful read replaces it with the first line of that file.
        Dim scdKeyText As String = "123456-123456-123456"
        Dim serverpath As String
        ' Full path of the generated return text file. It is passed to Web-TDSADP.exe and is also
        ' used to find an .err file beside it.
        Dim SaveFileName As String
#End Region

        ' The logged year is AccYear as it stands on entry, before it is read again from the sheet
        ' further down.
        CreateLog("Step A", "TDSADPFile", "YEAR - " & AccYear)

        ' Val reads only leading digits, so a value such as "abc" gives 0 and is rejected here.
        ' The check uses AccYear as it was on entry, because the sheet value is read only after
        ' this test.
        If Val(AccYear) < 2013 Then
            MsgBox("Web-TDSADP is applicable from FY 2013-14 onwards." + Environment.NewLine + "Please Verify first. ")
            Return
        End If

        ' Default settings folder. It is kept only when webapp.ini is absent from the startup
        ' folder.
        TdsFilePath = SearchOSDrivePath()

        ' When webapp.ini sits beside the running program, the Settings folder under the startup
        ' folder replaces the searched path. The same file later also decides whether
        ' Web-TDSADP.exe gets any arguments.
        If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
            TdsFilePath = Application.StartupPath & "\Settings"
            CreateLog("Step B A", "TDSADPFile", "TdsFilePath :" & TdsFilePath)
        Else
            ' Trim removes surrounding spaces so that the Replace and File.Exists calls below work
            ' on the exact folder text.
            TdsFilePath = TdsFilePath.Trim()
            CreateLog("Step B -B", "TDSADPFile", "TdsFilePath :" & TdsFilePath)
        End If

        CreateLog("Step B", "TDSADPFile", "TdsFilePath :" & TdsFilePath)

        ' Replace is case-sensitive and swaps every occurrence, so "C:\App\Settings" becomes
        ' "C:\App\Web-TDSADP.exe". A lower-case "settings" is left untouched. The check below then
        ' tests the folder itself, which File.Exists reports as missing.
        TDSAdpFilePath = Replace(TdsFilePath, "Settings", "Web-TDSADP.exe")
        ' Only the path derived from the settings folder is checked here. The program actually
        ' started later is the copy under Application.StartupPath.
        If System.IO.File.Exists(TDSAdpFilePath.Trim.ToUpper) = False Then
            MsgBox("Web-TDSADP file not found")
            Return
        End If
        Dim doc = SpreadsheetControl1.Document


        ' Form 27EQ keeps its header data on a "Collector Details" sheet and every other form on
        ' "Deductor Details". sheetDeductor is not a local, so the chosen sheet stays set after
        ' the method returns.
        If FormName = "27EQ" Then
            sheetDeductor = doc.Worksheets("Collector Details")
        Else
            sheetDeductor = doc.Worksheets("Deductor Details")
        End If

        ' savewhere supplies the path of the generated return text. If that file does not exist,
        ' nothing further is looked up or launched.
        SaveFileName = savewhere

        If System.IO.File.Exists(SaveFileName) = False Then
            MsgBox("Text File not found")
            Return
        End If

        CreateLog("Step C", "TDSADPFile", " ")


        ' Cells is indexed from zero, so (30, 1) is row 31, column B for 24Q; (29, 1) is row 30
        ' for 26Q; and (28, 1) is row 29 for every other form. Text shorter than four characters
        ' stops the method with a message.
        Dim YearText As String
        If FormName = "24Q" Then
            YearText = sheetDeductor.Cells(30, 1).DisplayText.ToString()
        ElseIf FormName = "26Q" Then
            YearText = sheetDeductor.Cells(29, 1).DisplayText.ToString()
        Else
            YearText = sheetDeductor.Cells(28, 1).DisplayText.ToString()
        End If

        If Len(YearText) < 4 Then
            MsgBox("Financial year not found on the details sheet." + Environment.NewLine + "Please Verify first. ")
            Return
        End If
        ' AccYear is not a local, so this overwrite changes the year value that other code in
        ' the program reads later.
        AccYear = YearText.Substring(0, 4)

        CreateLog("Step C 1", "TDSADPFile AccYear -" & AccYear, "SaveFileName -" & SaveFileName)

        ' An .err file beside the return stops the method silently, with no message and no launch.
        ' For example, "C:\Out\r.txt" maps to "C:\Out\r.err". The ".txt" match is case-sensitive,
        ' so "R.TXT" is never mapped to an .err name.
        If System.IO.File.Exists(Replace(SaveFileName, ".txt", ".err")) Then
            Exit Sub
        End If
        CreateLog("Step D", "TDSADPFile", " ")

        ' Thread.Sleep blocks the calling thread for three seconds. If TDSADPFile runs on the
        ' form's UI thread, the window does not respond during that time.
        Thread.Sleep(3000)

        ' The install type is taken first from MultiuserRegCheck. The result is kept in the shared
        ' Glb_TDSType and decides which set of settings files is searched below.
        Glb_TDSType = MultiuserRegCheck(TdsFilePath)

        ' VB's Trim turns Nothing into an empty string. So both a blank result and a missing
        ' result fall back to the TYPE entry read from the settings folder.
        If Len(Trim(Glb_TDSType)) <= 0 Then
            Glb_TDSType = readfromfile("TYPE", TdsFilePath)
        End If

        CreateLog("Step 1", "TDSADPFile", "Glb_TDSType :" & Glb_TDSType)

        Dim CheckADPRegistration As Boolean = False

        ' Everything from the key lookup to the process start runs inside this Try. A failed file
        ' read or a failed Process.Start is therefore logged and reported to the user.
        Try

            ' The match is exact and case-sensitive. Any other value, including an empty one, goes
            ' to the combo or single-user branch.
            If Glb_TDSType = "MULTIUSER" Then

                ' The server name returned here serves both as the connection target and as the
                ' value compared with this machine's name.
                serverpath = GetServer(TdsFilePath)

                ' Opens a connection to the tdsmain database on that server. The Boolean result is
                ' only written to the log, and the key lookup below runs whatever it returns.
                CheckADPRegistration = openConnection(serverpath, "tdsmain", TdsFilePath)

                CreateLog("Step 1-A", "TDSADPFile", "openConnection :" & CheckADPRegistration)

                CreateLog("Step 1-B", "TDSADPFile", "CheckADPRegistration :" & "TRUE")

                ' Settings files are searched only when this machine is itself the server; the
                ' names are compared without regard to case. Any other machine takes its key from
                ' GetADPActivation instead.
                If UCase(My.Computer.Name) = UCase(serverpath) Then

                    CreateLog("Step 2", "TDSADPFile", "Server :" & serverpath & _
                              ", Computer.Name:" & UCase(My.Computer.Name))

                    ' Removing "Settings" and adding the Config path turns "C:\App\Settings" into
                    ' "C:\App\\Config\MySqlPathDrive.xml". When that file exists, the MySQL
                    ' settings folder is searched before the program's own settings folder.
                    If System.IO.File.Exists(Replace(TdsFilePath, "Settings", "") & _
                                             "\Config\MySqlPathDrive.xml") Then
                        ' The value from Getcombodrivename is placed before ":\" as the drive,
                        ' giving the MySQL Server 5.0 Settings folder on that drive.
                        strFilePath = Getcombodrivename(TdsFilePath) & _
                            ":\Program Files\MySQL\MySQL Server 5.0\Settings"
                        CreateLog("Step 3", "TDSADPFile", "strFilePath :" & strFilePath)

                        ' The chain is tried from top to bottom and the first existing file wins.
                        ' When several settings files are present, only the earliest name in this
                        ' order supplies the key.
                        If System.IO.File.Exists(strFilePath & _
                             "\regGQSettingsTTTT.ini") Then

                            ' ReadLine returns only the first line, untrimmed. An empty file
                            ' yields Nothing, which the & operator later treats as an empty
                            ' string, so the key argument becomes an empty quoted value.
                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                         "\regGQSettingsTTTT.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            CreateLog("Step 4", "TDSADPFile", "scdKeyText :" & scdKeyText)
                            ' Only the first three names in this chain record their path. A key
                            ' from any later name leaves the activation-path log empty.
                            Sw_TdsPathExists = strFilePath & "\regGQSettingsTTTT.ini"

                        ElseIf System.IO.File.Exists(strFilePath & _
                                                     "\regGQSettingsENBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                     "\regGQSettingsENBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            Sw_TdsPathExists = strFilePath & "\regGQSettingsENBM.ini"

                        ElseIf System.IO.File.Exists(strFilePath & _
                                                     "\regGQSettingsSEBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsSEBM.ini")
                            ' From SSBM onward, a match replaces only the key and records no
                            ' source path.
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            Sw_TdsPathExists = strFilePath & "\regGQSettingsSEBM.ini"

                        ElseIf System.IO.File.Exists(strFilePath & _
                                                     "\regGQSettingsSSBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsSSBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(strFilePath & _
                                               "\regGQSettingsFSBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsFSBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(strFilePath & _
                                               "\regGQSettingsFFBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsFFBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(strFilePath & _
                                               "\regGQSettingsTFBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsTFBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(strFilePath & _
                                               "\regGQSettingsTTBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsTTBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(strFilePath & _
                                               "\regGQSettingsETBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsETBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(strFilePath & _
                                               "\regGQSettingsTEBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                      "\regGQSettingsTEBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                             "\regGQSettingsTTTT.ini") Then
                            ' If none of the names exists in the MySQL folder, the same names are
                            ' tried in the program's settings folder, again with the first match
                            ' winning.
                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                         "\regGQSettingsTTTT.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            ' As in the MySQL part, only TTTT, ENBM and SEBM record their source
                            ' path here.
                            Sw_TdsPathExists = TdsFilePath & "\regGQSettingsTTTT.ini"

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                                     "\regGQSettingsENBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsENBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            Sw_TdsPathExists = TdsFilePath & "\regGQSettingsENBM.ini"

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                                     "\regGQSettingsSEBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsSEBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            Sw_TdsPathExists = TdsFilePath & "\regGQSettingsSEBM.ini"

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                                     "\regGQSettingsSSBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsSSBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsFSBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsFSBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsFFBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsFFBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsTFBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsTFBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsTTBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsTTBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsETBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsETBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsTEBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsTEBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsNTBM.ini") Then

                            ' NTBM and BM are searched only in the program's settings folder,
                            ' never in the MySQL folder, and they come last in the order.
                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsNTBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                              "\regGQSettingsBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                      "\regGQSettingsBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        Else
                            ' If no file matched in either folder, the key stays the value it was
                            ' declared with.
                            scdKeyText = "123456-123456-123456"
                        End If
                        CreateLog("Step 5", "TDSADPFile", "scdKeyText :" & scdKeyText)
                    Else
                        ' Without MySqlPathDrive.xml only the program's settings folder is
                        ' searched, using the same names and order as the fallback part of the
                        ' branch above.
                        CreateLog("Step 6", "TDSADPFile", "TdsFilePath :" & TdsFilePath)

                        If System.IO.File.Exists(TdsFilePath & _
                                "\regGQSettingsTTTT.ini") Then
                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                         "\regGQSettingsTTTT.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            ' Only the TTTT and ENBM matches in this chain log the key they read.
                            ' The other matches are seen only in the Step 7 log after the chain.
                            CreateLog("Step 6-A", "TDSADPFile", "scdKeyText :" & scdKeyText)
                            Sw_TdsPathExists = TdsFilePath & "\regGQSettingsTTTT.ini"

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                "\regGQSettingsENBM.ini") Then
                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                         "\regGQSettingsENBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            CreateLog("Step 6-B", "TDSADPFile", "scdKeyText :" & scdKeyText)
                            Sw_TdsPathExists = TdsFilePath & "\regGQSettingsENBM.ini"

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                           "\regGQSettingsSEBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                       "\regGQSettingsSEBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()
                            Sw_TdsPathExists = TdsFilePath & "\regGQSettingsSEBM.ini"

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                                    "\regGQSettingsSSBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsSSBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsFSBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsFSBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsFFBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsFFBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsTFBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsTFBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsTTBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsTTBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsETBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsETBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsTEBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsTEBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                               "\regGQSettingsNTBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsNTBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        ElseIf System.IO.File.Exists(TdsFilePath & _
                                                "\regGQSettingsBM.ini") Then

                            Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                     "\regGQSettingsBM.ini")
                            scdKeyText = objReader.ReadLine()
                            objReader.Close()
                            objReader.Dispose()

                        Else
                            ' No match here also leaves the declared key in place.
                            scdKeyText = "123456-123456-123456"

                        End If
                        CreateLog("Step 7", "TDSADPFile", "scdKeyText :" & scdKeyText)
                    End If

                    CreateLog("Step 8", "TDSADPFile", "scdKeyText :" & scdKeyText)

                Else
                    ' On a multi-user machine that is not the server, the key comes entirely from
                    ' GetADPActivation and no settings file is read.
                    scdKeyText = GetADPActivation()

                End If
                CreateLog("Step 9", "TDSADPFile", "scdKeyText :" & scdKeyText)
            Else
                ' The step labels 2 to 7 are reused in both branches and after them, so the branch
                ' a log line came from must be judged by its message text, not its label.
                CreateLog("Step 2", "TDSADPFile", "Glb_TDSType :" & Glb_TDSType)

                ' A combo install keeps its settings files in the MySQL Server 5.0 Settings folder
                ' rather than in the program's own folder. Both single-user chains look for names
                ' ending in BS rather than the BM names used for multi-user.
                If IsComboSingleUser = True Then
                    CreateLog("Step 3", "TDSADPFile", "Glb_TDSType : Goldmine single user")

                    ' MySqlPathDrive.xml decides the drive exactly as in the multi-user server
                    ' branch.
                    If System.IO.File.Exists(Replace(TdsFilePath, "Settings", "") & _
                                             "\Config\MySqlPathDrive.xml") Then
                        strFilePath = Getcombodrivename(TdsFilePath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
                    Else
                        ' Without the XML file the system drive is used. For a SystemDirectory of
                        ' "C:\Windows\system32", GetPathRoot gives "C:\" and Left(…, 2) gives
                        ' "C:". The folder then becomes "C:\Program Files\MySQL\MySQL Server
                        ' 5.0\Settings".
                        strFilePath = Microsoft.VisualBasic.Left(System.IO.Path.GetPathRoot(System.Environment.SystemDirectory), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
                    End If

                    ' This chain uses the same first-match order as the plain single-user chain
                    ' below, but searches only the MySQL folder. It has no fallback to the
                    ' program's settings folder.
                    If System.IO.File.Exists(strFilePath & _
                           "\regGQSettings2223BS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                     "\regGQSettings2223BS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()
                        ' As in the BM chains, only the first three names record a source path.
                        ' The names after them replace only the key.
                        Sw_TdsPathExists = strFilePath & "\regGQSettings2223BS.ini"

                    ElseIf System.IO.File.Exists(strFilePath & _
                                       "\regGQSettingsENBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                "\regGQSettingsENBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()
                        Sw_TdsPathExists = strFilePath & "\regGQSettingsENBS.ini"

                    ElseIf System.IO.File.Exists(strFilePath & _
                                       "\regGQSettings1819BS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                     "\regGQSettings1819BS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()
                        Sw_TdsPathExists = strFilePath & "\regGQSettings1819BS.ini"
                        ' This is the only combo match that logs its source path at read time. Its
                        ' "Step A" label is also used at the start of the method.
                        CreateLog("Step A", "TDSADPFile", "File path :" & strFilePath & "\regGQSettings1819BS.ini")

                    ElseIf System.IO.File.Exists(strFilePath & _
                                                "\regGQSettingsSEBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsSEBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                                 "\regGQSettingsSSBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsSSBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                    "\regGQSettingsFSBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsFSBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                    "\regGQSettingsFFBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsFFBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                    "\regGQSettingsTFBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsTFBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                   "\regGQSettingsTTBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsTTBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                           "\regGQSettingsETBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsETBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                           "\regGQSettingsTEBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsTEBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                           "\regGQSettingsNTBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsNTBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(strFilePath & _
                                          "\regGQSettingsBS.ini") Then

                        ' BS is the last name tried. Every more specific name above takes
                        ' precedence over it.
                        Dim objReader As New System.IO.StreamReader(strFilePath & _
                                                  "\regGQSettingsBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    Else
                        ' No match in the MySQL folder leaves the declared key, and the
                        ' activation-path log stays empty.
                        scdKeyText = "123456-123456-123456"

                    End If
                Else
                    ' A plain single-user install searches only the program's settings folder,
                    ' using the same names and order as the combo chain above.
                    CreateLog("Step 4", "TDSADPFile", "Glb_TDSType : Single user")

                    If System.IO.File.Exists(TdsFilePath & _
                           "\regGQSettings2223BS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                     "\regGQSettings2223BS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()
                        Sw_TdsPathExists = TdsFilePath & "\regGQSettings2223BS.ini"

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                       "\regGQSettingsENBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                "\regGQSettingsENBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()
                        Sw_TdsPathExists = TdsFilePath & "\regGQSettingsENBS.ini"

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                       "\regGQSettings1819BS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                     "\regGQSettings1819BS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()
                        Sw_TdsPathExists = TdsFilePath & "\regGQSettings1819BS.ini"
                        ' This "Step B" label is also used for the settings-folder log near the
                        ' start of the method.
                        CreateLog("Step B", "TDSADPFile", "File path :" & TdsFilePath & "\regGQSettings1819BS.ini")

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                                "\regGQSettingsSEBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsSEBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                                 "\regGQSettingsSSBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsSSBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                                    "\regGQSettingsFSBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsFSBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                                    "\regGQSettingsFFBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsFFBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                                    "\regGQSettingsTFBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsTFBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                   "\regGQSettingsTTBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsTTBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                           "\regGQSettingsETBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsETBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                           "\regGQSettingsTEBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsTEBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                           "\regGQSettingsNTBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsNTBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    ElseIf System.IO.File.Exists(TdsFilePath & _
                                          "\regGQSettingsBS.ini") Then

                        Dim objReader As New System.IO.StreamReader(TdsFilePath & _
                                                  "\regGQSettingsBS.ini")
                        scdKeyText = objReader.ReadLine()
                        objReader.Close()
                        objReader.Dispose()

                    Else
                        ' With no matching file, the declared key is passed on unchanged.
                        scdKeyText = "123456-123456-123456"

                    End If

                End If
            End If

            ' Removing the executable name turns "C:\App\Web-TDSADP.exe" into "C:\App". This
            ' folder, not the settings folder, is the third argument given to Web-TDSADP.exe.
            TdsFilePath = Replace(TDSAdpFilePath, "\Web-TDSADP.exe", "")

            CreateLog("Step 5", "TDSADPFile", "Glb_TDSType :" & Glb_TDSType)

            CreateLog("Step 6", "TDSADPFile", "Activation file path :" & Sw_TdsPathExists)

            ' The logged text has extra fixed values in front of the key, file and folder. The
            ' argument string actually passed is built separately in the launch branch below.
            CreateLog("Step 7", "TDSADPFile", "Activation file path Arguments :" & _
                        0 & " " & 2017 & " " & 0 & " 14 " & _
                      0 & " " & "A" & " " & """" & scdKeyText & """" & " " & """" & SaveFileName & """" & " " & """" & TdsFilePath & """")

            Dim pr As New System.Diagnostics.ProcessStartInfo()

            ' A further five-second pause on the calling thread before the launch. It blocks the
            ' thread in the same way as the earlier pause.
            Thread.Sleep(5000)

            ' With webapp.ini present the program is started without arguments. The key, the
            ' return file and the folder worked out above are not passed to it.
            If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                pr.FileName = Application.StartupPath & "\Web-TDSADP.exe"
                pr.WindowStyle = ProcessWindowStyle.Normal
                System.Diagnostics.Process.Start(pr)
            Else
                CreateLog("Step 11", "TDSADPFile", "SaveFileName:" & SaveFileName.ToString)

                ' The file started is always the copy in the startup folder, even though the
                ' earlier existence check used the path derived from the settings folder.
                pr.FileName = Application.StartupPath & "\Web-TDSADP.exe"
                ' Each value is wrapped in double quotes so that paths with spaces stay single
                ' arguments. For example, key ABC, file C:\My Files\r.txt and folder C:\App give
                ' "ABC" "C:\My Files\r.txt" "C:\App". A double quote inside any value would break
                ' this quoting.
                pr.Arguments = """" & scdKeyText & """" & " " & """" & SaveFileName & """" & " " & """" & TdsFilePath & """"
                ' Logged just before the start, so the log shows the exact argument string handed
                ' to the process.
                CreateLog("Step 11", "TDSADPFile", "pr.Arguments :" & pr.Arguments.ToString)

                pr.WindowStyle = ProcessWindowStyle.Normal
                ' The Process object returned here is discarded. The method does not wait for
                ' Web-TDSADP.exe to finish and never sees its exit code.
                System.Diagnostics.Process.Start(pr)

            End If

        Catch ex As Exception
            ' The exception is logged with the form's Name and the method name. A message is shown
            ' to the user, and the method then ends.
            CreateLog(ex, Name, "TDSADPFile")
            MsgBox("Web-TDSADP could not be started." + Environment.NewLine + ex.Message)
        End Try

    End Sub


End Class
