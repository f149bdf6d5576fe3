Imports System.IO
Partial Module mdlregistrationcheck

    ''' <summary>
    ''' Returns True only when the three keys built from the settings file match the three keys
    ''' stored in it. The file is read as four lines: three dash-separated seeds, then three values,
    ''' then the three expected keys, then the user count. On a match it also sets IsCombo to True.
    ''' Any runtime error returns False through the handler.
    ''' </summary>
    Private Function RegistrySettingsMU2014Combo(ByVal TDSPath As String) As Boolean
        ' Any runtime error jumps to the handler and returns False. A line with fewer than three
        ' dash-separated parts fails this way when its third part is indexed.
        On Error GoTo LabelErr
        Dim Fso As Scripting.FileSystemObject
        Fso = New Scripting.FileSystemObject

        Dim file1 As String
        ' "Settings" is removed from TDSPath wherever it occurs, with case-sensitive matching. For
        ' example, "D:\App\Settings" is checked as "D:\App\\Config\MySqlPathDrive.xml".
        If Fso.FileExists(Microsoft.VisualBasic.Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            ' The result of Getcombodrivename is used as a drive letter, because ":" is appended
            ' right after it.
            file1 = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' Keeps only the drive of the Windows folder, so "C:\Windows" gives "C:".
            file1 = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings")
        End If
        If Fso.FolderExists(file1) = False Then
            ' The folder is created even when the file is then not found, in which case the
            ' function returns False.
            Fso.CreateFolder(file1)
        End If
        file1 = file1 & "\regGQSettingsFFBM.ini"
        If Fso.FileExists(file1) = False Then
            ' If the file is not on the chosen drive, the Windows drive is tried instead.
            file1 = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsFFBM.ini")
        End If
        ' The check needs two readers on the same file. varFile walks the seed, value and key
        ' lines in order.
        Dim varFile As StreamReader
        If Fso.FileExists(file1) Then
            varFile = New StreamReader(file1)
            ' This second reader skips the first three lines to reach the user count on the
            ' fourth. The count is needed before the third scramble key is built, while varFile
            ' stays on the first line.
            Dim varFile1 As New StreamReader(file1)
            varFile1.ReadLine()
            varFile1.ReadLine()
            varFile1.ReadLine()
            ' Val takes only the leading number, so "5 users" gives 5. A line with no leading
            ' digits gives 0.
            NoofUser = Val(varFile1.ReadLine())
            varFile1.Close()
            varFile1.Dispose()
        Else
            Return False
        End If

        Dim strRecord As String
        strRecord = varFile.ReadLine()
        Dim strValues() As Object
        ' An empty first line skips the check, and the function returns its default of False.
        If Len(strRecord) > 0 Then
            Dim Val1, Val2, Val3 As String
            ' A first line such as "808123-4567-89" splits into three parts. Val of the first part
            ' is 808123, which falls in the first range below.
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' Three first-seed ranges are accepted, each 750 wide, for example 808000 to 808749.
            ' All three use the same constants.
            If Val(strValues(0)) >= 808000 And Val(strValues(0)) < 808750 Then
                Val1 = getScramblekeyNew6(strValues(0), 2, 2544)
                Val2 = getScramblekeyNew6(strValues(1), 9, 641)
                Val3 = getScramblekeyNew6(strValues(2), NoofUser, 93)
            ElseIf Val(strValues(0)) >= 830000 And Val(strValues(0)) < 830750 Then
                Val1 = getScramblekeyNew6(strValues(0), 2, 2544)
                Val2 = getScramblekeyNew6(strValues(1), 9, 641)
                Val3 = getScramblekeyNew6(strValues(2), NoofUser, 93)
            ElseIf Val(strValues(0)) >= 855000 And Val(strValues(0)) < 855750 Then
                Val1 = getScramblekeyNew6(strValues(0), 2, 2544)
                Val2 = getScramblekeyNew6(strValues(1), 9, 641)
                Val3 = getScramblekeyNew6(strValues(2), NoofUser, 93)
            End If
            ' The second line gives three values. Each is combined with the scramble key built
            ' from the seed in the same position.
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            Dim A, b, c As String
            A = strValues(0)
            b = strValues(1)
            c = strValues(2)
            Dim a1, b1, C1 As String
            a1 = generatingKey6Combo(A, Val1)
            b1 = generatingKey6Combo(b, Val2)
            C1 = generatingKey6Combo(c, Val3)
            ' The third line holds the expected keys, in the same order as the values.
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' The comparison trims spaces and ignores case, so " ab12 " matches "AB12". All three
            ' keys must match. Because And does not short-circuit, a third line with fewer than
            ' three parts raises an error and returns False, even when the first key already
            ' differs.
            If (UCase(Trim(a1)) = UCase(Trim(strValues(0))) And UCase(Trim(b1)) = UCase(Trim(strValues(1))) And UCase(Trim(C1)) = UCase(Trim(strValues(2)))) Then
                RegistrySettingsMU2014Combo = True
                ' IsCombo is set only on success. A failed check here leaves it as it was.
                IsCombo = True
            Else
                RegistrySettingsMU2014Combo = False
            End If
        End If
        ' The reader is closed only on the normal path, including when the first line is empty.
        varFile.Close()
        Fso = Nothing
        Exit Function
LabelErr:
        Return False
    End Function

    ''' <summary>
    ''' Same steps as the 2014 combo check, but it reads regGQSettingsETBM.ini, applies no range
    ''' test to the first seed, and uses its own constants.
    ''' </summary>
    Private Function RegistrySettingsMU2011Combo(ByVal TDSPath As String) As Boolean
        On Error GoTo LabelErr
        Dim Fso As Scripting.FileSystemObject
        Fso = New Scripting.FileSystemObject

        Dim file1 As String
        ' The drive is chosen the same way as in the 2014 combo check. If MySqlPathDrive.xml
        ' exists beside TDSPath with "Settings" removed, the combo drive is used; otherwise the
        ' Windows drive is used.
        If Fso.FileExists(Microsoft.VisualBasic.Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            file1 = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            file1 = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings")
        End If
        If Fso.FolderExists(file1) = False Then
            Fso.CreateFolder(file1)
        End If
        file1 = file1 & "\regGQSettingsETBM.ini"
        If Fso.FileExists(file1) = False Then
            file1 = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsETBM.ini")
        End If

        Dim varFile As StreamReader
        If Fso.FileExists(file1) Then
            varFile = New StreamReader(file1)
            ' As in the 2014 combo check, a second reader reads the fourth line for the user count
            ' before the keys are built.
            Dim varFile1 As New StreamReader(file1)
            varFile1.ReadLine()
            varFile1.ReadLine()
            varFile1.ReadLine()
            NoofUser = Val(varFile1.ReadLine())
            varFile1.Close()
            varFile1.Dispose()
        Else
            Return False
        End If

        Dim strRecord As String
        strRecord = varFile.ReadLine()

        Dim strValues() As Object
        If Len(strRecord) > 0 Then
            Dim Val1, Val2, Val3 As String
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' Any first seed is accepted here. The constants differ from the 2014 combo check, so
            ' the same file content gives different keys.
            Val1 = getScramblekeyNew6(strValues(0), 7, 1168)
            Val2 = getScramblekeyNew6(strValues(1), 1, 320)
            Val3 = getScramblekeyNew6(strValues(2), NoofUser, 79)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            Dim A, b, c As String
            A = strValues(0)
            b = strValues(1)
            c = strValues(2)
            Dim a1, b1, C1 As String
            a1 = generatingKey6Combo(A, Val1)
            b1 = generatingKey6Combo(b, Val2)
            C1 = generatingKey6Combo(c, Val3)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' Keys are compared trimmed and without regard to case. All three must match for the
            ' check to pass.
            If (UCase(Trim(a1)) = UCase(Trim(strValues(0))) And UCase(Trim(b1)) = UCase(Trim(strValues(1))) And UCase(Trim(C1)) = UCase(Trim(strValues(2)))) Then
                RegistrySettingsMU2011Combo = True
                ' IsCombo is set only on a match. A mismatch leaves it unchanged.
                IsCombo = True
            Else
                RegistrySettingsMU2011Combo = False
            End If
        End If
        varFile.Close()
        Fso = Nothing
        Exit Function
LabelErr:
        Return False
    End Function

    ''' <summary>
    ''' Looks for regGQSettingsTTBM.ini in TDSPath first, then on the Windows drive. It does not
    ''' read the user-count line itself, so NoofUser must already be set when this runs.
    ''' </summary>
    Private Function RegistrySettingsMU2012(ByVal TDSPath As String) As Boolean
        On Error GoTo LabelErr
        Dim Fso As Scripting.FileSystemObject
        Fso = New Scripting.FileSystemObject
        Dim file As String

        ' TDSPath is used as given, without removing "Settings" as the combo checks do.
        file = TDSPath + "\regGQSettingsTTBM.ini"

        If Fso.FileExists(file) = False Then
            file = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsTTBM.ini")
        End If

        ' No folder is created here, unlike in the combo checks. A file missing from both places
        ' simply returns False.
        If Fso.FileExists(file) = False Then
            Return False
        End If

        Dim varFile As System.IO.StreamReader
        Dim strRecord As String

        ' Open the program settings file
        varFile = New System.IO.StreamReader(file)
        ' Only the first three lines are read. The user count on the fourth line is never read in
        ' this function.
        strRecord = varFile.ReadLine()
        ' Reached only once the file is open, so a missing file leaves IsCombo as it was.
        IsCombo = False
        Dim strValues() As Object
        If Len(strRecord) > 0 Then
            Dim Val1, Val2, Val3 As String
            strValues = Split(strRecord, "-", , vbTextCompare)
            Val1 = getScramblekeyNew6(strValues(0), 7, 2506)
            Val2 = getScramblekeyNew6(strValues(1), 1, 198)
            ' The third key depends on NoofUser, which holds whatever value an earlier check left
            ' in it. If no check has set it, it is whatever it held when this function ran.
            Val3 = getScramblekeyNew6(strValues(2), NoofUser, 4)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            Dim A, b, c As String
            A = strValues(0)
            b = strValues(1)
            c = strValues(2)
            Dim a1, b1, C1 As String
            ' The non-combo checks build keys with generatingKey6 rather than generatingKey6Combo.
            a1 = generatingKey6(A, Val1)
            b1 = generatingKey6(b, Val2)
            C1 = generatingKey6(c, Val3)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' The match rule is the same as in the combo checks: trimmed, case-insensitive, all
            ' three keys equal. Only the key builder and constants differ.
            If (UCase(Trim(a1)) = UCase(Trim(strValues(0))) And UCase(Trim(b1)) = UCase(Trim(strValues(1))) And UCase(Trim(C1)) = UCase(Trim(strValues(2)))) Then
                RegistrySettingsMU2012 = True
            Else
                RegistrySettingsMU2012 = False
            End If
        End If
        varFile.Close()
        Fso = Nothing
        Exit Function
LabelErr:
        Return False
    End Function

    ''' <summary>
    ''' Reads the same regGQSettingsFFBM.ini as the 2014 combo check, but with different constants
    ''' and generatingKey6. It looks in TDSPath first, then on the Windows drive.
    ''' </summary>
    Private Function RegistrySettingsMU2014(ByVal TDSPath As String) As Boolean
        On Error GoTo LabelErr
        Dim Fso As Scripting.FileSystemObject
        Fso = New Scripting.FileSystemObject
        Dim file As String

        ' The file is looked for in TDSPath first, with no drive lookup through
        ' MySqlPathDrive.xml.
        file = TDSPath + "\regGQSettingsFFBM.ini"

        If Fso.FileExists(file) = False Then
            file = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsFFBM.ini")
        End If

        Dim varFile As StreamReader
        ' Open the program settings file
        If Fso.FileExists(file) Then
            varFile = New StreamReader(file)
            ' The user count is read from the fourth line before the keys are built, so NoofUser
            ' is set by this check itself.
            Dim varFile1 As New StreamReader(file)
            varFile1.ReadLine()
            varFile1.ReadLine()
            varFile1.ReadLine()
            NoofUser = Val(varFile1.ReadLine())
            varFile1.Close()
            varFile1.Dispose()
        Else
            Return False
        End If
        Dim strRecord As String
        strRecord = varFile.ReadLine()
        ' IsCombo is cleared once the file is open. This means a successful non-combo check always
        ' leaves it False.
        IsCombo = False
        Dim strValues() As Object
        If Len(strRecord) > 0 Then
            Dim Val1, Val2, Val3 As String
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' These constants differ from those in the 2014 combo check, so the same file can pass
            ' one check and fail the other.
            Val1 = getScramblekeyNew6(strValues(0), 9, 2596)
            Val2 = getScramblekeyNew6(strValues(1), 2, 399)
            Val3 = getScramblekeyNew6(strValues(2), NoofUser, 5)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            Dim A, b, c As String
            A = strValues(0)
            b = strValues(1)
            c = strValues(2)
            Dim a1, b1, C1 As String
            a1 = generatingKey6(A, Val1)
            b1 = generatingKey6(b, Val2)
            C1 = generatingKey6(c, Val3)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' The result is True only when all three keys match after trimming and without regard
            ' to case. An empty first line leaves the default of False.
            If (UCase(Trim(a1)) = UCase(Trim(strValues(0))) And UCase(Trim(b1)) = UCase(Trim(strValues(1))) And UCase(Trim(C1)) = UCase(Trim(strValues(2)))) Then
                RegistrySettingsMU2014 = True
            Else
                RegistrySettingsMU2014 = False
            End If
        End If
        varFile.Close()
        Fso = Nothing
        Exit Function
LabelErr:
        Return False
    End Function

    ''' <summary>
    ''' Checks regGQSettingsENBM.ini with the same steps as the 2014 non-combo check, using its own
    ''' constants. It looks in TDSPath first, then in the MySQL settings folder on the Windows
    ''' drive. It sets NoofUser from the file's fourth line and clears IsCombo once the file is
    ''' open.
    ''' </summary>
    Private Function RegistrySettingsMU2018(ByVal TDSPath As String) As Boolean
        On Error GoTo LabelErr
        Dim Fso As Scripting.FileSystemObject
        Fso = New Scripting.FileSystemObject
        Dim file As String

        file = TDSPath + "\regGQSettingsENBM.ini"

        If Fso.FileExists(file) = False Then
            file = (Microsoft.VisualBasic.Left(Fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsENBM.ini")
        End If

        Dim varFile As StreamReader
        ' Open the program settings file
        If Fso.FileExists(file) Then
            varFile = New StreamReader(file)
            ' A separate reader reaches the fourth line for the user count, while varFile stays at
            ' the first line.
            Dim varFile1 As New StreamReader(file)
            varFile1.ReadLine()
            varFile1.ReadLine()
            varFile1.ReadLine()
            NoofUser = Val(varFile1.ReadLine())
            varFile1.Close()
            varFile1.Dispose()
        Else
            Return False
        End If
        Dim strRecord As String
        strRecord = varFile.ReadLine()
        ' IsCombo is cleared here, whatever the check's result.
        IsCombo = False
        Dim strValues() As Object
        If Len(strRecord) > 0 Then
            Dim Val1, Val2, Val3 As String
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' The first two keys use fixed constants. The third key takes the user count just
            ' read, so changing that line changes the expected third key.
            Val1 = getScramblekeyNew6(strValues(0), 4, 6589)
            Val2 = getScramblekeyNew6(strValues(1), 6, 555)
            Val3 = getScramblekeyNew6(strValues(2), NoofUser, 5)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            Dim A, b, c As String
            A = strValues(0)
            b = strValues(1)
            c = strValues(2)
            Dim a1, b1, C1 As String
            a1 = generatingKey6(A, Val1)
            b1 = generatingKey6(b, Val2)
            C1 = generatingKey6(c, Val3)
            strRecord = varFile.ReadLine()
            strValues = Split(strRecord, "-", , vbTextCompare)
            ' The match is case-insensitive and ignores surrounding spaces. A third line with
            ' fewer than three parts raises an error, and the handler returns False.
            If (UCase(Trim(a1)) = UCase(Trim(strValues(0))) And UCase(Trim(b1)) = UCase(Trim(strValues(1))) And UCase(Trim(C1)) = UCase(Trim(strValues(2)))) Then
                RegistrySettingsMU2018 = True
            Else
                RegistrySettingsMU2018 = False
            End If
        End If
        ' The reader is closed on the normal path, whether or not the keys matched.
        varFile.Close()
        Fso = Nothing
        Exit Function
LabelErr:
        Return False
    End Function

End Module
