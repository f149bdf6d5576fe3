' Starts an external filing utility for the return open on the form. It checks the year and the
' file paths, reads a registration key from the first settings file found, and launches the
' utility with that key, the saved text file and the utility's folder. Control runs top to bottom
' through one method on the partial form and leaves with a message at each failed precondition.
' The method reads and writes state held outside it: AccYear, FormName, SaveWhere, Glb_TDSType,
' sheetDeductor and IsComboSingleUser. Which files are searched depends on three things: whether
' the installation is multi-user, whether this machine is the server, and whether a
' drive-configuration file exists.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Data.OleDb
Imports System.Math
Imports System.Xml
Imports unvell.ReoGrid
Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.CellTypes
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports System.Net.Mail
Imports ExtExpress
Imports DevExpress.Spreadsheet
Imports System.Data.SqlClient
Imports System.Diagnostics.FileVersionInfo
Imports DevExpress.Utils
Imports DevExpress.Data
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports System.Web.Services
Imports Newtonsoft.Json

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the caller's thread, and both sleeps below block it, so the form stops responding
    ''' for several seconds. Process.Start returns without waiting for the utility, so the method
    ''' ends as soon as the launch is issued and never sees whether the utility succeeded.
    ''' </summary>
    Public Sub TDSADPFile()

        Dim TdsFilePath As String
        ' Holds the expected path of the utility executable, derived from TdsFilePath; only its
        ' existence is checked here, and its folder later becomes the third launch argument.
        Dim fname As String
        Dim SearchCombo As String

        ' Feeds only the Step 6 log entry. It stays empty when the key comes from a settings file
        ' that does not record its path, from the default text or from GetADPActivation.
        Dim activationFilePath As String = ""
        ' Default key passed to the utility when no settings file is found. Every search branch
        ' that finds no file writes this same text back, so the outcome is the same whichever
        ' branch runs.
        Dim scdKeyText As String = "123456-123456-123456"
        Dim scdFilePath As String

        ' Logs AccYear as it stands on entry, before it is replaced by the year read from the
        ' details sheet further down.
        CreateLog("Step A", "TDSADPFile", "YEAR - " & AccYear)

        ' Val reads leading digits only, so "abc" gives 0 and an empty AccYear also gives 0, and
        ' both fail the check. This gate uses AccYear from before the sheet is read; the year
        ' taken from the sheet later is not compared against it.
        If Val(AccYear) < 2013 Then
            MsgBox("Web-TDSADP is applicable from FY 2013-14 onwards." & Environment.NewLine & "Please Verify first. ")
            Exit Sub
        End If
        ' The searched path is kept, trimmed, only when webapp.ini is absent beside the running
        ' program. Otherwise it is replaced by the Settings folder under the startup path, so both
        ' branches end with a folder path without a trailing separator.
        TdsFilePath = SearchOSDrivePath()

        If System.IO.File.Exists(Application.StartupPath & "\" & "webapp.ini") = True Then
            TdsFilePath = Application.StartupPath & "\Settings"
            CreateLog("Step B A", "TDSADPFile", "TdsFilePath :" & TdsFilePath)
        Else
            TdsFilePath = TdsFilePath.Trim
            CreateLog("Step B -B", "TDSADPFile", "TdsFilePath :" & TdsFilePath)
        End If
        CreateLog("Step B", "TDSADPFile", "TdsFilePath :" & TdsFilePath)

        ' Replace is case-sensitive and changes every occurrence, so "C:\App\Settings" becomes the
        ' executable's path inside "C:\App". A path without "Settings" comes through as a folder
        ' path, File.Exists returns False for a folder, and the method stops with the not-found
        ' message.
        fname = Replace(TdsFilePath, "Settings", "Web-TDSADP.exe")
        If System.IO.File.Exists(fname.Trim) = False Then
            MsgBox("Web-TDSADP file not found")
            Exit Sub
        End If

        ' The details sheet comes from the form's spreadsheet document. Forms named 27EQ use the
        ' collector sheet and every other form the deductor sheet. sheetDeductor is not declared
        ' here, so the chosen sheet stays visible to other members after this method returns.
        Dim Workbook As IWorkbook = Me.SpreadsheetControl1.Document
        If FormName = "27EQ" Then
            sheetDeductor = Workbook.Worksheets("Collector Details")
        Else
            sheetDeductor = Workbook.Worksheets("Deductor Details")
        End If

        ' SaveWhere must already hold the path of the generated text file. That file must exist,
        ' it names the error file checked below, and it becomes the second launch argument.
        scdFilePath = SaveWhere

        If System.IO.File.Exists(scdFilePath) = False Then
            MsgBox("Text File not found")
            Exit Sub
        End If

        ''check for errors file
        Dim errFilePath As String
        ' This and the sheet read below run before the Try, so an exception here goes to the
        ' caller rather than to the handler at the end.
        CreateLog("Step C", "TDSADPFile", " ")
        ' Cells.Item is zero-based, so column 1 is column B, and the row differs by form (30 for
        ' 24Q, 29 for 26Q, 28 otherwise). Only the first four characters of the displayed text are
        ' kept: "2023-24" gives "2023". Text shorter than four characters stops the method with a
        ' message.
        Dim YearText As String
        If FormName = "24Q" Then
            YearText = sheetDeductor.Cells.Item(30, 1).DisplayText.ToString
        ElseIf FormName = "26Q" Then
            YearText = sheetDeductor.Cells.Item(29, 1).DisplayText.ToString
        Else
            YearText = sheetDeductor.Cells.Item(28, 1).DisplayText.ToString
        End If
        ' Len of Nothing is 0, so an empty cell also takes this exit.
        If Len(YearText) < 4 Then
            MsgBox("Financial year not found on the details sheet." & Environment.NewLine & "Please Verify first. ")
            Exit Sub
        End If
        ' Overwrites the shared AccYear, so later code, including the Step C 1 log, sees the year
        ' from the sheet rather than the one checked at the top.
        AccYear = YearText.Substring(0, 4)
        CreateLog("Step C 1", "TDSADPFile AccYear -" & AccYear, "SaveFileName -" & scdFilePath)
        ' Swaps the extension, so "C:\Out\Q1.txt" gives "C:\Out\Q1.err". The match is
        ' case-sensitive: for "Q1.TXT" nothing changes, errFilePath names the text file itself,
        ' which was just shown to exist, and nothing further runs.
        errFilePath = Replace(scdFilePath, ".txt", ".err")

        ' When the error file exists, the method ends here with no message and no further log
        ' entry.
        If Not (System.IO.File.Exists(errFilePath) = True) Then
            CreateLog("Step D", "TDSADPFile", " ")
            ' Blocks the calling thread for three seconds before the registration check.
            System.Threading.Thread.Sleep(3000)
            ' The registration check decides the installation type. When it yields nothing or only
            ' spaces, the TYPE entry read from the settings folder is used instead; Trim of
            ' Nothing gives an empty string, so a Nothing result falls back too.
            Glb_TDSType = mdlregistrationcheck.MultiuserRegCheck(TdsFilePath)
            If Len(Trim(Glb_TDSType)) <= 0 Then
                Glb_TDSType = readfromfile("TYPE", TdsFilePath)
            End If

            CreateLog("Step 1", "TDSADPFile", "Glb_TDSType :" & Glb_TDSType)

            Dim result As Boolean = False
            ' Any failure from here to the launch is logged and shown to the user.
            Try
                ' Only the exact upper-case text MULTIUSER takes the multi-user path. Any other
                ' value, including an empty one after both lookups, is handled by the single-user
                ' branch.
                If Glb_TDSType = "MULTIUSER" Then
                    ' The server name is used both for the connection below and for deciding
                    ' whether this machine is the server.
                    Dim getServerName As String = mdlregistrationcheck.GetServer(TdsFilePath)
                    result = openConnection(getServerName, "tdsmain", TdsFilePath)
                    CreateLog("Step 1-A", "TDSADPFile", "openConnection :" & result)
                    CreateLog("Step 1-B", "TDSADPFile", "CheckADPRegistration :" & "TRUE")

                    ' Compared without regard to case. Only on the server itself is the key read
                    ' from settings files; every other machine takes it from GetADPActivation.
                    If UCase(My.Computer.Name) = UCase(getServerName) Then
                        CreateLog("Step 2", "TDSADPFile", "Server :" & getServerName & ", Computer.Name:" & UCase(My.Computer.Name))
                        ' Replace drops "Settings" from the folder path, so "C:\App\Settings"
                        ' gives "C:\App\" and the check looks in its Config folder. When the
                        ' drive-configuration file exists there, the settings folder on the
                        ' configured drive is searched first and the local settings folder second;
                        ' without it only the local folder is searched.
                        If System.IO.File.Exists(Replace(TdsFilePath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
                            ' The result of Getcombodrivename is used as a drive letter: "D" gives
                            ' "D:\Program Files\..." followed by the fixed settings folder.
                            SearchCombo = mdlregistrationcheck.Getcombodrivename(TdsFilePath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
                            CreateLog("Step 3", "TDSADPFile", "strFilePath :" & SearchCombo)
                            ' The names are tried strictly in this order and the first file found
                            ' supplies the key. Only its first line is read; an empty file makes
                            ' ReadLine return Nothing, which the argument string later turns into
                            ' empty text.
                            If System.IO.File.Exists(SearchCombo & "\regGQSettingsTTTT.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTTTT.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                ' The key itself never reaches the log. Each entry that mentions
                                ' it writes asterisks instead.
                                CreateLog("Step 4", "TDSADPFile", "scdKeyText :" & "****")
                                activationFilePath = SearchCombo & "\regGQSettingsTTTT.ini"
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsENBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsENBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                activationFilePath = SearchCombo & "\regGQSettingsENBM.ini"
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsSEBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsSEBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                activationFilePath = SearchCombo & "\regGQSettingsSEBM.ini"
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsSSBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsSSBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsFSBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsFSBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsFFBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsFFBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsTFBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTFBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsTTBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTTBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsETBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsETBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsTEBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTEBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()

                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTTTT.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTTTT.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                activationFilePath = TdsFilePath & "\regGQSettingsTTTT.ini"
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsENBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsENBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                activationFilePath = TdsFilePath & "\regGQSettingsENBM.ini"
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsSEBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsSEBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                activationFilePath = TdsFilePath & "\regGQSettingsSEBM.ini"
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsSSBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsSSBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsFSBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsFSBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsFFBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsFFBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTFBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTFBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTTBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTTBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsETBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsETBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTEBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTEBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsNTBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsNTBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()

                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()

                            Else
                                ' Same text as the starting default, so a search that finds
                                ' nothing leaves the key as it began.
                                scdKeyText = "123456-123456-123456"
                            End If
                            CreateLog("Step 5", "TDSADPFile", "scdKeyText :" & "****")
                        Else

                            ' Without the drive-configuration file, only the local settings folder
                            ' is searched, using the same names and order as the local fallback
                            ' above.
                            CreateLog("Step 6", "TDSADPFile", "TdsFilePath :" & TdsFilePath)
                            If System.IO.File.Exists(TdsFilePath & "\regGQSettingsTTTT.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTTTT.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                CreateLog("Step 6-A", "TDSADPFile", "scdKeyText :" & "****")
                                activationFilePath = TdsFilePath & "\regGQSettingsTTTT.ini"
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsENBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsENBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                CreateLog("Step 6-B", "TDSADPFile", "scdKeyText :" & "****")
                                activationFilePath = TdsFilePath & "\regGQSettingsENBM.ini"
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsSEBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsSEBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                                activationFilePath = TdsFilePath & "\regGQSettingsSEBM.ini"
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsSSBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsSSBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsFSBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsFSBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsFFBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsFFBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTFBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTFBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTTBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTTBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsETBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsETBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTEBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTEBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsNTBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsNTBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsBM.ini") = True Then
                                Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsBM.ini")
                                scdKeyText = iFile1.ReadLine
                                iFile1.Close()
                                iFile1.Dispose()
                            Else
                                scdKeyText = "123456-123456-123456"
                            End If
                            CreateLog("Step 7", "TDSADPFile", "scdKeyText :" & "****")
                        End If
                        ' Whichever folder supplied the key, the flow rejoins here and goes on to
                        ' the launch.
                        CreateLog("Step 8", "TDSADPFile", "scdKeyText :" & "****")
                    Else
                        ' On a multi-user machine that is not the server, the key comes from
                        ' GetADPActivation, no settings file is read, and activationFilePath stays
                        ' empty.
                        scdKeyText = GetADPActivation()
                    End If
                    CreateLog("Step 9", "TDSADPFile", "scdKeyText :" & "****")

                Else
                    CreateLog("Step 2", "TDSADPFile", "Glb_TDSType :" & Glb_TDSType)
                    ' Single-user installations search a different set of file names. The flag
                    ' decides whether they are looked for under Program Files or in the local
                    ' settings folder.
                    If IsComboSingleUser Then
                        CreateLog("Step 3", "TDSADPFile", "Glb_TDSType : Goldmine single user")
                        ' Without the drive-configuration file, the system drive is used. A system
                        ' directory of "C:\Windows\system32" has root "C:\", whose first two
                        ' characters give "C:", so the search folder becomes "C:\Program
                        ' Files\..." plus the fixed settings folder.
                        If System.IO.File.Exists(Replace(TdsFilePath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
                            SearchCombo = mdlregistrationcheck.Getcombodrivename(TdsFilePath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
                        Else
                            SearchCombo = Strings.Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
                        End If
                        ' On this branch only this folder is searched. Unlike the multi-user
                        ' search, there is no fallback to the local settings folder when no name
                        ' matches.
                        If System.IO.File.Exists(SearchCombo & "\regGQSettings2223BS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettings2223BS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                            activationFilePath = SearchCombo & "\regGQSettings2223BS.ini"
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsENBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsENBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                            activationFilePath = SearchCombo & "\regGQSettingsENBS.ini"
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettings1819BS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettings1819BS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                            activationFilePath = SearchCombo & "\regGQSettings1819BS.ini"
                            ' Of the single-user names, only this one also logs the full path of
                            ' the file it used.
                            CreateLog("Step A", "TDSADPFile", "File path :" & SearchCombo & "\regGQSettings1819BS.ini")
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsSEBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsSEBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsSSBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsSSBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsFSBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsFSBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsFFBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsFFBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsTFBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTFBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsTTBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTTBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsETBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsETBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsTEBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsTEBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsNTBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsNTBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(SearchCombo & "\regGQSettingsBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(SearchCombo & "\regGQSettingsBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        Else
                            scdKeyText = "123456-123456-123456"
                        End If
                    Else
                        ' Searches only the local settings folder, with the same names in the same
                        ' order as the branch above.
                        CreateLog("Step 4", "TDSADPFile", "Glb_TDSType : Single user")
                        If System.IO.File.Exists(TdsFilePath & "\regGQSettings2223BS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettings2223BS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                            activationFilePath = TdsFilePath & "\regGQSettings2223BS.ini"
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsENBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsENBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                            activationFilePath = TdsFilePath & "\regGQSettingsENBS.ini"
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettings1819BS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettings1819BS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                            activationFilePath = TdsFilePath & "\regGQSettings1819BS.ini"
                            CreateLog("Step B", "TDSADPFile", "File path :" & TdsFilePath & "\regGQSettings1819BS.ini")
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsSEBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsSEBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsSSBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsSSBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsFSBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsFSBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsFFBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsFFBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTFBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTFBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTTBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTTBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsETBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsETBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsTEBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsTEBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsNTBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsNTBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        ElseIf System.IO.File.Exists(TdsFilePath & "\regGQSettingsBS.ini") = True Then
                            Dim iFile1 As New IO.StreamReader(TdsFilePath & "\regGQSettingsBS.ini")
                            scdKeyText = iFile1.ReadLine
                            iFile1.Close()
                            iFile1.Dispose()
                        Else
                            ' Same default text as at the start, so an installation with no
                            ' settings file still launches, with this key.
                            scdKeyText = "123456-123456-123456"
                        End If
                    End If

                End If
                ' From here TdsFilePath is the utility's folder, not the settings folder:
                ' "C:\App\Web-TDSADP.exe" becomes "C:\App", whichever separator the path uses.
                TdsFilePath = IO.Path.GetDirectoryName(fname)
                ' Glb_TDSType is logged again after the search, so the log shows which branch
                ' produced the key.
                CreateLog("Step 5", "TDSADPFile", "Glb_TDSType :" & Glb_TDSType)
                CreateLog("Step 6", "TDSADPFile", "Activation file path :" & activationFilePath)
                ' Writes a masked argument line to the log. The key appears as asterisks and the
                ' paths are quoted as the launch quotes them.
                CreateLog("Step 7", "TDSADPFile", "Activation file path Arguments :" & CStr(0) & " " & CStr(2017) & " " & CStr(0) & " 14 " & CStr(0) & " A ""****"" """ & scdFilePath & """ """ & TdsFilePath & """")

                Dim pr As New ProcessStartInfo
                ' Blocks the calling thread for five more seconds before the launch.
                System.Threading.Thread.Sleep(5000)
                ' With webapp.ini present, the utility starts with no arguments, so the key and
                ' paths found above are not passed to it. Without it, the key, the text file and
                ' the utility folder are passed as three quoted arguments.
                If System.IO.File.Exists(Application.StartupPath & "\" & "webapp.ini") = True Then
                    ' The executable always comes from the startup folder. With webapp.ini
                    ' present, this is the same file checked near the top, because the settings
                    ' path was built from the startup folder.
                    pr.FileName = IO.Path.Combine(Application.StartupPath, "Web-TDSADP.exe")
                    pr.WindowStyle = ProcessWindowStyle.Normal
                    Process.Start(pr)
                Else
                    CreateLog("Step 11", "TDSADPFile", "SaveFileName:" & scdFilePath.ToString)
                    ' When webapp.ini is absent, the existence check near the top looked in the
                    ' folder from the drive search, which is also what the third argument carries.
                    ' The file started here is always the one in the startup folder.
                    pr.FileName = IO.Path.Combine(Application.StartupPath, "Web-TDSADP.exe")
                    ' Each value is wrapped in double quotes so spaces survive. Key K, file C:\My
                    ' Out\Q1.txt and folder C:\App give "K" "C:\My Out\Q1.txt" "C:\App". A Nothing
                    ' key from an empty settings file becomes "" here.
                    pr.Arguments = """" & scdKeyText & """ """ & scdFilePath & """ """ & TdsFilePath & """"
                    CreateLog("Step 11", "TDSADPFile", "pr.Arguments :" & """****"" """ & scdFilePath & """ """ & TdsFilePath & """")

                    pr.WindowStyle = ProcessWindowStyle.Normal
                    ' Starts the utility without waiting. Its exit code and output are not read by
                    ' this method.
                    Process.Start(pr)
                End If

            Catch ex As Exception
                ' Failures from the registration check, the file reads and the launch all end here
                ' and are logged and shown.
                CreateLog(ex, Name, "TDSADPFile")
                ' Only failures raised inside the Try reach this message. The sheet read and file
                ' checks above the Try pass their exceptions to the caller instead.
                MsgBox("Web-TDSADP could not be started." & Environment.NewLine & ex.Message)
            End Try

        End If

    End Sub
End Class
