' Validates a registration file kept in a MySQL settings folder, with one function per product
' year that differ in file names, drive lookup and scramble parameters. Each builds the folder
' path (on the drive from Getcombodrivename when a Config\MySqlPathDrive.xml exists beside
' TDSPath, else on the system drive), creates the folder if absent, and opens an .ini file with
' one fallback name. The file's fourth line sets the shared NoofUser. Its first line selects
' scramble keys by serial range, its second line is encoded with those keys, and the result must
' match its third line. On a match the function returns True and sets the shared IsCombo; any
' error returns False.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO
Imports System.Xml
Partial Module mdlregistrationcheck

    Private Function RegistrySettingsMU2017Combo(ByVal TDSPath As String) As Boolean
        ' Any runtime error below, such as a failed CreateFolder or a line with fewer than three
        ' dash-separated fields, jumps to labelerr and yields False.
        On Error GoTo labelerr
        Dim strString As String, strNoofUser As String, strKey As String
        Dim fso As Scripting.FileSystemObject, SystemPath As String
        fso = New Scripting.FileSystemObject
        ' TDSPath with "Settings" removed is taken as the install root, e.g. "D:\App\Settings"
        ' becomes "D:\App\", and only when its Config\MySqlPathDrive.xml exists is the drive
        ' letter taken from Getcombodrivename.
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            SystemPath = Getcombodrivename(TDSPath) & ":" & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' The system drive is the first two characters of the root of the system directory,
            ' e.g. "C:\Windows\system32\" has root "C:\", giving "C:".
            SystemPath = Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        If fso.FolderExists(SystemPath) = False Then
            fso.CreateFolder(SystemPath)
        End If
        ' Default result, kept when the first line is empty or when no comparison is made.
        RegistrySettingsMU2017Combo = False
        'open file
        Dim file As System.IO.StreamReader
        Dim strKeyphp As String
        Dim strNoofUserphp As String
        SystemPath = SystemPath & "\regGQSettingsSEBM.ini"
        If fso.FileExists(SystemPath) = False Then
            ' Falls back to regGQSettingsSSBM.ini on the Windows drive, the same name
            ' RegistrySettingsMU2016Combo reads first.
            SystemPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsSSBM.ini"
        End If
        If fso.FileExists(SystemPath) = True Then
            file = New System.IO.StreamReader(SystemPath)
            Dim file1 As System.IO.StreamReader
            ' A second reader on the same file skips three lines so that line four can be read
            ' while the main reader still starts at line one; both readers only read, so opening
            ' the file twice succeeds.
            file1 = New System.IO.StreamReader(SystemPath)
            file1.ReadLine()
            file1.ReadLine()
            file1.ReadLine()
            ' NoofUser is set from line four before any check, so it changes even when validation
            ' later fails. Val gives 0 when the line is missing or not numeric, and the value also
            ' feeds the third scramble key.
            NoofUser = Val(file1.ReadLine)
            file1.Close()
            file1.Dispose()
        Else
            RegistrySettingsMU2017Combo = False
            Exit Function
        End If

        'read single line from file
        strString = file.ReadLine()
        ' Len of a missing line is 0, so an empty file skips validation and returns False.
        If Len(strString) > 0 Then
            Dim arrStr As Object, strInst As String, strAlias As String
            Dim strTrialPeriod As String
            ' Line one holds three dash-separated parts: a serial whose numeric value selects the
            ' scramble parameters, and two further parts that become the second and third keys.
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            ' Only serials from 880800 up to but not including 881900 get keys here, e.g.
            ' "881000-..." qualifies while "881900-..." does not.
            If Val(arrStr(0)) >= 880800 And Val(arrStr(0)) < 881900 Then

                strKey = getScramblekeyNew6(arrStr(0), 3, 8561)
                strKeyphp = getScramblekeyNew6(arrStr(1), 9, 592)
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 75)
            End If
            strString = file.ReadLine()
            ' Line two holds the three values to encode, each paired with the key derived from the
            ' matching part of line one.
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            strInst = arrStr(0)
            strAlias = arrStr(1)
            strTrialPeriod = arrStr(2)
            Dim strKeychk As String
            strKeychk = generatingKey6Combo(strInst, strKey)
            Dim strAliaschk As String
            strAliaschk = generatingKey6Combo(strAlias, strKeyphp)
            Dim strUsrchk As String
            strUsrchk = generatingKey6Combo(strTrialPeriod, strNoofUserphp)
            strString = file.ReadLine()
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            ' All three encoded values must equal the matching dash-separated parts of line three,
            ' compared after trimming and upper-casing; And evaluates every comparison rather than
            ' stopping at the first mismatch.
            If UCase(Trim(strKeychk)) = UCase(Trim(arrStr(0))) And UCase(Trim(strAliaschk)) = UCase(Trim(arrStr(1))) And UCase(Trim(strUsrchk)) = UCase(Trim(arrStr(2))) Then
                RegistrySettingsMU2017Combo = True
                ' IsCombo is only ever set to True here and never cleared, so a True from an
                ' earlier check survives a failed one.
                IsCombo = True
            Else
                RegistrySettingsMU2017Combo = False
            End If
        End If
        file.Close()

' Normal completion falls through here to drop the FileSystemObject reference before exiting.
dbError:
        fso = Nothing
        Exit Function

labelerr:
        ' Any error, including index errors from short lines, returns False even if a result was
        ' set earlier.
        RegistrySettingsMU2017Combo = False
        Exit Function
    End Function
    ''' <summary>
    ''' Same flow as the 2017 check, except that the fallback drive comes from the Windows folder
    ''' and the files tried are regGQSettingsSSBM.ini, then regGQSettingsFSBM.ini.
    ''' </summary>
    Private Function RegistrySettingsMU2016Combo(ByVal TDSPath As String) As Boolean
        On Error GoTo labelerr
        Dim strString As String, strNoofUser As String, strKey As String
        Dim fso As Scripting.FileSystemObject, SystemPath As String
        fso = New Scripting.FileSystemObject
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            SystemPath = Getcombodrivename(TDSPath) & ":" & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' The drive is the first two characters of the Windows folder path, e.g. "C:\Windows"
            ' gives "C:".
            SystemPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        If fso.FolderExists(SystemPath) = False Then
            fso.CreateFolder(SystemPath)
        End If
        RegistrySettingsMU2016Combo = False
        'open file
        Dim file As System.IO.StreamReader
        Dim strKeyphp As String
        Dim strNoofUserphp As String
        SystemPath = SystemPath & "\regGQSettingsSSBM.ini"
        If fso.FileExists(SystemPath) = False Then
            SystemPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsFSBM.ini"
        End If
        If fso.FileExists(SystemPath) = True Then
            file = New System.IO.StreamReader(SystemPath)
            Dim file1 As System.IO.StreamReader
            file1 = New System.IO.StreamReader(SystemPath)
            file1.ReadLine()
            file1.ReadLine()
            file1.ReadLine()
            ' Line four is read the same way as in the 2017 check, so whichever function runs last
            ' leaves its file's value in NoofUser.
            NoofUser = Val(file1.ReadLine)
            file1.Close()
            file1.Dispose()
        Else
            RegistrySettingsMU2016Combo = False
            Exit Function
        End If

        'read single line from file
        strString = file.ReadLine()
        If Len(strString) > 0 Then
            Dim arrStr As Object, strInst As String, strAlias As String
            Dim strTrialPeriod As String
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            ' Three disjoint serial ranges each select their own parameters, e.g. 885000 falls in
            ' the second. Two of them overlap ranges in RegistrySettingsMU2015Combo, so one serial
            ' is checked under different parameters by each function.
            If Val(arrStr(0)) >= 879900 And Val(arrStr(0)) < 880800 Then
                strKey = getScramblekeyNew6(arrStr(0), 8, 4983)
                strKeyphp = getScramblekeyNew6(arrStr(1), 6, 738)
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 84)
            ElseIf Val(arrStr(0)) >= 884800 And Val(arrStr(0)) < 887000 Then
                strKey = getScramblekeyNew6(arrStr(0), 7, 9716)
                strKeyphp = getScramblekeyNew6(arrStr(1), 6, 884)
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 73)
            ElseIf Val(arrStr(0)) >= 887800 And Val(arrStr(0)) < 890000 Then
                strKey = getScramblekeyNew6(arrStr(0), 5, 8365)
                strKeyphp = getScramblekeyNew6(arrStr(1), 9, 857)
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 65)
            End If
            strString = file.ReadLine()
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            strInst = arrStr(0)
            strAlias = arrStr(1)
            strTrialPeriod = arrStr(2)
            Dim strKeychk As String
            strKeychk = generatingKey6Combo(strInst, strKey)
            Dim strAliaschk As String
            strAliaschk = generatingKey6Combo(strAlias, strKeyphp)
            Dim strUsrchk As String
            strUsrchk = generatingKey6Combo(strTrialPeriod, strNoofUserphp)
            strString = file.ReadLine()
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            If UCase(Trim(strKeychk)) = UCase(Trim(arrStr(0))) And UCase(Trim(strAliaschk)) = UCase(Trim(arrStr(1))) And UCase(Trim(strUsrchk)) = UCase(Trim(arrStr(2))) Then
                RegistrySettingsMU2016Combo = True
                ' Each year's check sets this same flag, so IsCombo alone does not show which year
                ' matched.
                IsCombo = True
            Else
                RegistrySettingsMU2016Combo = False
            End If
        End If
        file.Close()

dbError:
        fso = Nothing
        Exit Function

labelerr:
        RegistrySettingsMU2016Combo = False
        Exit Function
    End Function

    ''' <summary>
    ''' Same flow as RegistrySettingsMU2016Combo, reading regGQSettingsFSBM.ini first.
    ''' </summary>
    Private Function RegistrySettingsMU2015Combo(ByVal TDSPath As String) As Boolean
        On Error GoTo labelerr
        Dim strString As String, strNoofUser As String, strKey As String
        Dim fso As Scripting.FileSystemObject, SystemPath As String
        fso = New Scripting.FileSystemObject
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            SystemPath = Getcombodrivename(TDSPath) & ":" & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            SystemPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        If fso.FolderExists(SystemPath) = False Then
            fso.CreateFolder(SystemPath)
        End If
        RegistrySettingsMU2015Combo = False
        'open file
        Dim file As System.IO.StreamReader
        Dim strKeyphp As String
        Dim strNoofUserphp As String
        SystemPath = SystemPath & "\regGQSettingsFSBM.ini"
        If fso.FileExists(SystemPath) = False Then
            ' The fallback keeps the file name and only switches to the Windows drive, so it
            ' reaches a different file only when the drive came from Getcombodrivename.
            SystemPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsFSBM.ini"
        End If

        If fso.FileExists(SystemPath) = True Then
            file = New System.IO.StreamReader(SystemPath)
            Dim file1 As System.IO.StreamReader
            file1 = New System.IO.StreamReader(SystemPath)
            file1.ReadLine()
            file1.ReadLine()
            file1.ReadLine()
            NoofUser = Val(file1.ReadLine)
            file1.Close()
            file1.Dispose()
        Else
            RegistrySettingsMU2015Combo = False
            Exit Function
        End If

        'read single line from file
        strString = file.ReadLine()
        If Len(strString) > 0 Then
            Dim arrStr As Object, strInst As String, strAlias As String
            Dim strTrialPeriod As String
            arrStr = Split(strString, "-", -1, CompareMethod.Text)

            ' The first range runs from 879250 up to but not including 879900, e.g. 879300
            ' qualifies; the later ranges start at 884200 and 887300.
            If Val(arrStr(0)) >= 879250 And Val(arrStr(0)) < 879900 Then
                strKey = getScramblekeyNew6(arrStr(0), 6, 2389)
                strKeyphp = getScramblekeyNew6(arrStr(1), 1, 359)
                ' NoofUser from line four is passed into the third key's derivation, alongside the
                ' third part of line one.
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 25)
            ElseIf Val(arrStr(0)) >= 884200 And Val(arrStr(0)) < 887000 Then
                strKey = getScramblekeyNew6(arrStr(0), 5, 6543)
                strKeyphp = getScramblekeyNew6(arrStr(1), 7, 279)
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 44)
            ElseIf Val(arrStr(0)) >= 887300 And Val(arrStr(0)) < 890000 Then
                strKey = getScramblekeyNew6(arrStr(0), 8, 6582)
                strKeyphp = getScramblekeyNew6(arrStr(1), 7, 368)
                strNoofUserphp = getScramblekeyNew6(arrStr(2), NoofUser, 37)
            End If
            strString = file.ReadLine()
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            strInst = arrStr(0)
            strAlias = arrStr(1)
            strTrialPeriod = arrStr(2)
            Dim strKeychk As String
            strKeychk = generatingKey6Combo(strInst, strKey)
            Dim strAliaschk As String
            strAliaschk = generatingKey6Combo(strAlias, strKeyphp)
            Dim strUsrchk As String
            strUsrchk = generatingKey6Combo(strTrialPeriod, strNoofUserphp)
            strString = file.ReadLine()
            arrStr = Split(strString, "-", -1, CompareMethod.Text)
            ' A trailing space or lower-case letter in line three still matches, since both sides
            ' are trimmed and upper-cased.
            If UCase(Trim(strKeychk)) = UCase(Trim(arrStr(0))) And UCase(Trim(strAliaschk)) = UCase(Trim(arrStr(1))) And UCase(Trim(strUsrchk)) = UCase(Trim(arrStr(2))) Then
                RegistrySettingsMU2015Combo = True
                IsCombo = True
            Else
                RegistrySettingsMU2015Combo = False
            End If
        End If
        file.Close()

dbError:
        fso = Nothing
        Exit Function

labelerr:
        ' Errors end here with False, leaving NoofUser as already set and IsCombo unchanged.
        RegistrySettingsMU2015Combo = False
        Exit Function
    End Function
End Module
