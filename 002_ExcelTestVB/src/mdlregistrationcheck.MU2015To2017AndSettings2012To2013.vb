' Checks whether registration files for several product editions are validly keyed, with one
' Boolean function per edition. Each function finds its settings file, opens a reader at the start
' of the file, and reads the first three lines, each holding three dash-separated fields. Fields
' from line one pass through getScramblekeyNew6 and are combined with the matching fields of line
' two by generatingKey6. The results must equal line three, ignoring case and surrounding spaces.
' Some functions also set the shared NoofUser and ServerDotnet values, and every function that
' opens its file clears IsCombo.
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports BrasatiaDownload.Ext
Partial Module mdlregistrationcheck
    ''' <summary>
    ''' Returns True only when the first existing candidate regGQSettingsSEBM.ini validates, and
    ''' sets the shared ServerDotnet to the same result.
    ''' </summary>
    Private Function RegistrySettingsMU2017Dotnet(ByVal TDSPath As String) As Boolean
        ' Any runtime error, such as a line with fewer than three dash-separated fields, jumps to
        ' PROC_EXIT and returns the default False.
        On Error GoTo PROC_EXIT
        Dim fso As New Scripting.FileSystemObject
        Dim f As StreamReader
        Dim tdsname1 As String
        Dim tdsname2 As String
        Dim tdsname3 As String
        Dim tdsname4 As String
        Dim tdsname5 As String
        Dim tdsname6 As String
        Dim tdsname7 As String
        Dim tdsname8 As String
        ' Every occurrence of "Settings" is removed from TDSPath before the config suffix is
        ' added, so "D:\App\Settings" is searched as "D:\App\" followed by
        ' "\Config\MySqlPathDrive.xml". When that file exists, eight install folders are tried
        ' instead of two.
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            ' Getcombodrivename's result is used as a bare drive letter here, because ":" is
            ' appended right after it.
            tdsname1 = Getcombodrivename(TDSPath) & ":" & "\Program Files\Brasatia\Web-E-TDSServer\Settings"
            tdsname2 = Getcombodrivename(TDSPath) & ":" & "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
            tdsname7 = Getcombodrivename(TDSPath) & ":" & "\Program Files (x86)\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
            tdsname8 = Getcombodrivename(TDSPath) & ":" & "\Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"


            ' Left(..., 2) keeps only the drive of the Windows folder, e.g. "C:\Windows" gives
            ' "C:", so these candidates sit on the system drive.
            tdsname3 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\Brasatia\Web-E-TDSServer\Settings"

            tdsname4 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"

            tdsname5 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files (x86)\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"

            tdsname6 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"

        Else
            ' Without the marker file, only candidates 1 and 2 are built, and both are on the
            ' system drive; tdsname3 to tdsname8 keep no folder part.
            tdsname1 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\Brasatia\Web-E-TDSServer\Settings"

            tdsname2 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"

        End If

        ' Every candidate gets the same file name, so the folder alone tells the candidates apart.
        tdsname1 = tdsname1 & "\regGQSettingsSEBM.ini"

        tdsname2 = tdsname2 & "\regGQSettingsSEBM.ini"

        tdsname3 = tdsname3 & "\regGQSettingsSEBM.ini"


        tdsname4 = tdsname4 & "\regGQSettingsSEBM.ini"

        tdsname5 = tdsname5 & "\regGQSettingsSEBM.ini"

        tdsname6 = tdsname6 & "\regGQSettingsSEBM.ini"

        tdsname7 = tdsname7 & "\regGQSettingsSEBM.ini"

        tdsname8 = tdsname8 & "\regGQSettingsSEBM.ini"

        ' Candidates are tried in numeric order and the first existing one wins. With the marker
        ' file, that means the marker's drive first, then the system drive, then the marker's
        ' drive again for the remaining folders.
        If fso.FileExists(tdsname1) = True Then
            ' f stays at the start of the file for the key check below, while the separate
            ' filestream reader skips ahead to the fourth line.
            f = New StreamReader(tdsname1)
            Dim filestream As New StreamReader(tdsname1)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            ' Val takes the leading number of the fourth line: "5" gives 5, "12abc" gives 12, and
            ' an empty or missing line gives 0.
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname2) = True Then
            f = New StreamReader(tdsname2)
            Dim filestream As New StreamReader(tdsname2)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname3) = True Then
            f = New StreamReader(tdsname3)
            Dim filestream As New StreamReader(tdsname3)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname4) = True Then
            f = New StreamReader(tdsname4)
            Dim filestream As New StreamReader(tdsname4)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname5) = True Then
            f = New StreamReader(tdsname5)
            Dim filestream As New StreamReader(tdsname5)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname6) = True Then
            f = New StreamReader(tdsname6)
            Dim filestream As New StreamReader(tdsname6)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname7) = True Then
            f = New StreamReader(tdsname7)
            Dim filestream As New StreamReader(tdsname7)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        ElseIf fso.FileExists(tdsname8) = True Then
            f = New StreamReader(tdsname8)
            Dim filestream As New StreamReader(tdsname8)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        Else
            ' When no candidate exists, the function returns False and leaves NoofUser,
            ' ServerDotnet and IsCombo as they were.
            Exit Function
        End If

        Dim datatoread As String
        datatoread = f.ReadLine()
        Dim datatemp() As String
        Dim keys1 As String
        Dim keys2 As String
        Dim keys3 As String
        Dim key1 As String
        Dim key2 As String
        Dim strread1 As String
        Dim strread2 As String
        Dim strread3 As String
        Dim i As Integer
        Dim regkey As String
        ' Both results start False, so an error raised during parsing leaves them False.
        RegistrySettingsMU2017Dotnet = False
        ServerDotnet = False


        IsCombo = False
        ' An empty first line skips validation, and the function returns False after closing the
        ' file.
        If Len(datatoread) > 0 Then
            ' The first line must split into at least three parts. "AB-CD-EF" gives three fields,
            ' extra parts are ignored, and fewer than three raises an error.
            datatemp = Split(datatoread, "-")
            ' Each field is scrambled with its own pair of fixed arguments, and these pairs differ
            ' from one function to the next, so one edition's file does not validate under
            ' another's routine.
            strread1 = getScramblekeyNew6(Trim(datatemp(0)), 4, 6576)
            strread2 = getScramblekeyNew6(Trim(datatemp(1)), 6, 589)
            strread3 = getScramblekeyNew6(Trim(datatemp(2)), i, 5)
            ' The second line supplies the three values that are combined, position by position,
            ' with the scrambled fields.
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            keys1 = (datatemp(0))
            keys2 = (datatemp(1))
            keys3 = (datatemp(2))
            regkey = generatingKey6(keys1, strread1)
            key1 = generatingKey6(keys2, strread2)
            key2 = generatingKey6(keys3, strread3)
            ' The third line holds the expected results in the same three positions.
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            ' All three positions must match. Trim and UCase make " ab12 " equal "AB12".
            If UCase(Trim(regkey)) = UCase(Trim(datatemp(0))) And UCase(Trim(key1)) = UCase(Trim(datatemp(1))) And UCase(Trim(key2)) = UCase(Trim(datatemp(2))) Then
                RegistrySettingsMU2017Dotnet = True
                ServerDotnet = True
            Else
                RegistrySettingsMU2017Dotnet = False
                ServerDotnet = False
            End If
        End If
        ' The reader is closed only on the normal path; the error path leaves through PROC_EXIT
        ' without reaching this line.
        f.Close()
        fso = Nothing
        Exit Function
PROC_EXIT:
        Exit Function
    End Function
    ''' <summary>
    ''' Validates regGQSettingsSSBM.ini under TDSPath, or a fixed fallback file, and stores the
    ''' file's fourth-line user count in NoofUser.
    ''' </summary>
    Private Function RegistrySettingsMU2016(ByVal TDSPath As String) As Boolean
        On Error GoTo PROC_EXIT
        Dim fso As New Scripting.FileSystemObject
        Dim f As StreamReader
        Dim tdsname1 As String
        tdsname1 = TDSPath & "\regGQSettingsSSBM.ini"
        ' The fallback is tried only when the file under TDSPath is absent, and it uses a
        ' different file name under a fixed folder on the system drive.
        If fso.FileExists(tdsname1) = False Then tdsname1 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsFSBM.ini"

        If fso.FileExists(tdsname1) = True Then
            f = New StreamReader(tdsname1)
            ' This second reader exists only to reach the fourth line, so f can still start from
            ' the first line.
            Dim filestream As New StreamReader(tdsname1)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        Else
            Exit Function
        End If
        Dim datatoread As String
        datatoread = f.ReadLine()
        Dim datatemp() As String
        Dim keys1 As String
        Dim keys2 As String
        Dim keys3 As String
        Dim key1 As String
        Dim key2 As String
        Dim strread1 As String
        Dim strread2 As String
        Dim strread3 As String
        Dim regkey As String
        RegistrySettingsMU2016 = False

        IsCombo = False
        If Len(datatoread) > 0 Then
            datatemp = Split(datatoread, "-")
            strread1 = getScramblekeyNew6(Trim(datatemp(0)), 3, 6578)
            strread2 = getScramblekeyNew6(Trim(datatemp(1)), 5, 587)
            ' The user count just read becomes an argument of the third scramble, so editing the
            ' fourth line changes the expected third key.
            strread3 = getScramblekeyNew6(Trim(datatemp(2)), NoofUser, 5)
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            keys1 = (datatemp(0))
            keys2 = (datatemp(1))
            keys3 = (datatemp(2))
            regkey = generatingKey6(keys1, strread1)
            key1 = generatingKey6(keys2, strread2)
            key2 = generatingKey6(keys3, strread3)
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            ' The result depends only on the three-way match; this function does not touch
            ' ServerDotnet.
            If UCase(Trim(regkey)) = UCase(Trim(datatemp(0))) And UCase(Trim(key1)) = UCase(Trim(datatemp(1))) And UCase(Trim(key2)) = UCase(Trim(datatemp(2))) Then
                RegistrySettingsMU2016 = True
            Else
                RegistrySettingsMU2016 = False
            End If
        End If
        f.Close()
        fso = Nothing
        Exit Function
PROC_EXIT:
        Exit Function
    End Function
    ''' <summary>
    ''' Follows the same steps as RegistrySettingsMU2016, but looks for regGQSettingsFSBM.ini under
    ''' TDSPath and uses its own scramble constants.
    ''' </summary>
    Private Function RegistrySettingsMU2015(ByVal TDSPath As String) As Boolean
        On Error GoTo PROC_EXIT
        Dim fso As New Scripting.FileSystemObject
        Dim f As StreamReader
        Dim tdsname1 As String
        tdsname1 = TDSPath & "\regGQSettingsFSBM.ini"
        ' Its fallback path is identical to the one in RegistrySettingsMU2016, so both functions
        ' can end up reading the same fallback file.
        If fso.FileExists(tdsname1) = False Then tdsname1 = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsFSBM.ini"

        If fso.FileExists(tdsname1) = True Then
            f = New StreamReader(tdsname1)
            Dim filestream As New StreamReader(tdsname1)
            filestream.ReadLine()
            filestream.ReadLine()
            filestream.ReadLine()
            NoofUser = Val(filestream.ReadLine())
            filestream.Close()
            filestream.Dispose()
        Else
            Exit Function
        End If


        Dim datatoread As String
        datatoread = f.ReadLine()
        Dim datatemp() As String
        Dim keys1 As String
        Dim keys2 As String
        Dim keys3 As String
        Dim key1 As String
        Dim key2 As String
        Dim strread1 As String
        Dim strread2 As String
        Dim strread3 As String
        Dim regkey As String
        RegistrySettingsMU2015 = False

        IsCombo = False
        If Len(datatoread) > 0 Then
            datatemp = Split(datatoread, "-")
            strread1 = getScramblekeyNew6(Trim(datatemp(0)), 9, 2596)
            strread2 = getScramblekeyNew6(Trim(datatemp(1)), 2, 399)
            ' As in RegistrySettingsMU2016, NoofUser feeds the third scramble, which ties the key
            ' to the recorded user count.
            strread3 = getScramblekeyNew6(Trim(datatemp(2)), NoofUser, 5)
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            keys1 = (datatemp(0))
            keys2 = (datatemp(1))
            keys3 = (datatemp(2))
            regkey = generatingKey6(keys1, strread1)
            key1 = generatingKey6(keys2, strread2)
            key2 = generatingKey6(keys3, strread3)
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            If UCase(Trim(regkey)) = UCase(Trim(datatemp(0))) And UCase(Trim(key1)) = UCase(Trim(datatemp(1))) And UCase(Trim(key2)) = UCase(Trim(datatemp(2))) Then
                RegistrySettingsMU2015 = True
            Else
                RegistrySettingsMU2015 = False
            End If
        End If
        f.Close()
        fso = Nothing
        Exit Function
PROC_EXIT:
        Exit Function
    End Function
    ''' <summary>
    ''' Validates regGQSettingsTTBS.ini under TDSPath only; it has no fallback folder and never
    ''' reads or changes NoofUser.
    ''' </summary>
    Private Function RegistrySettings2012(ByVal TDSPath As String) As Boolean
        On Error GoTo PROC_EXIT
        Dim fso As New Scripting.FileSystemObject
        Dim f As StreamReader
        Dim tdsname1 As String
        tdsname1 = TDSPath & "\regGQSettingsTTBS.ini"
        ' A missing file returns False before IsCombo is cleared.
        If fso.FileExists(tdsname1) = True Then
            f = New StreamReader(tdsname1)
        Else
            Exit Function
        End If
        Dim datatoread As String
        datatoread = f.ReadLine()
        Dim datatemp() As String
        Dim keys1 As String
        Dim keys2 As String
        Dim keys3 As String
        Dim key1 As String
        Dim key2 As String
        Dim strread1 As String
        Dim strread2 As String
        Dim strread3 As String
        Dim regkey As String
        RegistrySettings2012 = False

        IsCombo = False
        If Len(datatoread) > 0 Then
            datatemp = Split(datatoread, "-")
            strread1 = getScramblekeyNew6(Trim(datatemp(0)), 7, 2506)
            strread2 = getScramblekeyNew6(Trim(datatemp(1)), 1, 198)
            ' All three scramble calls here use fixed constants, so the file's user count plays no
            ' part in this key.
            strread3 = getScramblekeyNew6(Trim(datatemp(2)), 2, 4)
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            keys1 = (datatemp(0))
            keys2 = (datatemp(1))
            keys3 = (datatemp(2))


            regkey = generatingKey6(keys1, strread1)
            key1 = generatingKey6(keys2, strread2)
            key2 = generatingKey6(keys3, strread3)

            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            ' The same case-insensitive, trimmed, three-position comparison used by the other
            ' functions decides the result.
            If UCase(Trim(regkey)) = UCase(Trim(datatemp(0))) And UCase(Trim(key1)) = UCase(Trim(datatemp(1))) And UCase(Trim(key2)) = UCase(Trim(datatemp(2))) Then
                RegistrySettings2012 = True
            Else
                RegistrySettings2012 = False
            End If
        End If
        f.Close()
        fso = Nothing
        Exit Function
PROC_EXIT:
        Exit Function
    End Function
    ''' <summary>
    ''' Same steps as RegistrySettings2012, applied to regGQSettingsTFBS.ini, with its own constants
    ''' and no fallback.
    ''' </summary>
    Private Function RegistrySettings2013(ByVal TDSPath As String) As Boolean
        On Error GoTo PROC_EXIT
        Dim fso As New Scripting.FileSystemObject
        Dim f As StreamReader
        Dim tdsname1 As String
        ' The file is looked for only directly under TDSPath.
        tdsname1 = TDSPath & "\regGQSettingsTFBS.ini"
        If fso.FileExists(tdsname1) = True Then
            f = New StreamReader(tdsname1)
        Else
            Exit Function
        End If
        Dim datatoread As String
        datatoread = f.ReadLine()
        Dim datatemp() As String
        Dim keys1 As String
        Dim keys2 As String
        Dim keys3 As String
        Dim key1 As String
        Dim key2 As String
        Dim strread1 As String
        Dim strread2 As String
        Dim strread3 As String
        Dim regkey As String
        RegistrySettings2013 = False

        IsCombo = False
        If Len(datatoread) > 0 Then
            datatemp = Split(datatoread, "-")
            strread1 = getScramblekeyNew6(Trim(datatemp(0)), 8, 2507)
            strread2 = getScramblekeyNew6(Trim(datatemp(1)), 2, 199)
            ' The third scramble uses fixed constants, so no shared value affects this check.
            strread3 = getScramblekeyNew6(Trim(datatemp(2)), 3, 5)
            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            keys1 = (datatemp(0))
            keys2 = (datatemp(1))
            keys3 = (datatemp(2))


            regkey = generatingKey6(keys1, strread1)
            key1 = generatingKey6(keys2, strread2)
            key2 = generatingKey6(keys3, strread3)

            datatoread = (f.ReadLine())
            datatemp = Split(datatoread, "-")
            ' True only when all three computed keys match the third line of the file.
            If UCase(Trim(regkey)) = UCase(Trim(datatemp(0))) And UCase(Trim(key1)) = UCase(Trim(datatemp(1))) And UCase(Trim(key2)) = UCase(Trim(datatemp(2))) Then
                RegistrySettings2013 = True
            Else
                RegistrySettings2013 = False
            End If
        End If
        f.Close()
        fso = Nothing
        Exit Function
' Returning here leaves the result as last assigned, which is False whenever the error occurs
' before the final comparison.
PROC_EXIT:
        Exit Function
    End Function
End Module
