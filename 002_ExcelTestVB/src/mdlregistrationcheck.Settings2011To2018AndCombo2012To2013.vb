''' <summary>
''' Validates registration files by reading three dash-separated lines. Keys are derived from the
''' first line's segments with getScramblekeyNew6, combined with the second line's segments through
''' generatingKey6 or generatingKey6Combo, and the results must match the third line's segments,
''' ignoring case and surrounding spaces. Each function checks one file name with its own constant
''' pairs and returns True only when all three segments match. The two combo checks look for their
''' file under a MySQL settings folder instead of TDSPath. All checks share the IsCombo and
''' IsComboSingleUser flags, which a check overwrites once it has read its file, so the flags
''' reflect whichever check ran last.
''' </summary>
Module mdlregistrationcheck

    ''' <summary>
    ''' Set to False by the single-file checks and to True by the combo checks as soon as the first
    ''' line is read. A combo check that reaches its comparison then resets it to match its result.
    ''' </summary>
    Public IsCombo As Boolean
    ''' <summary>
    ''' Only the combo checks write this: True on a full match and False on a mismatch. An early
    ''' exit or an error leaves it unchanged.
    ''' </summary>
    Public IsComboSingleUser As Boolean


    ''' <summary>
    ''' Checks one of three candidate files in TDSPath and passes the raw first and second lines
    ''' back through CDNo and RegNo, even when the check fails. Returns False when no candidate
    ''' exists, the first line is empty, a needed segment is missing, or any error occurs.
    ''' </summary>
    Private Function RegistrySettings2018(ByVal TDSPath As String, ByRef RegNo As String, ByRef CDNo As String) As Boolean
        Dim fsoOBJ As New Scripting.FileSystemObject
        Dim Versionsstring As String
        Dim objStreamReader As System.IO.StreamReader

        Dim Regstring1718 As String
        Dim Regstring1819 As String
        Dim Regstring1920 As String
        Dim Regstring2021 As String
        Dim Regstring2122 As String
        Dim Regstring2223 As String
        Dim Regstring20182019 As String
        Dim Info1Array() As String
        Dim Info2Array() As String
        Dim InfoK1Array() As String
        Dim InfoK2Array() As String
        Dim Key2 As String
        Dim Key1 As String
        Dim KeyK1 As String
        Dim KeyK2 As String

        Dim VersionChecking As String

        ' Any runtime error below, such as indexing a segment that a short line lacks or a failed
        ' open, jumps to EndProc, so the function returns False instead of throwing.
        On Error GoTo EndProc


        Regstring1819 = TDSPath & "\regGQSettings1819BS.ini"
        Regstring2122 = TDSPath & "\regGQSettingsENBS.ini"
        Regstring2223 = TDSPath & "\regGQSettings2223BS.ini"


        ' Only one file is read, chosen by priority: the 2223 file when present, then the 1819
        ' file, then the EN file. A lower-priority file is never tried, even if the chosen one
        ' fails validation.
        If fsoOBJ.FileExists(Regstring2223) = True Then
            objStreamReader = New System.IO.StreamReader(Regstring2223)
        Else
            If fsoOBJ.FileExists(Regstring1819) = True Then
                objStreamReader = New System.IO.StreamReader(Regstring1819)
            ElseIf fsoOBJ.FileExists(Regstring2122) = True Then
                objStreamReader = New System.IO.StreamReader(Regstring2122)
            Else
                Return False
            End If
        End If



        Versionsstring = objStreamReader.ReadLine
        ' CDNo is assigned before the empty check, so the caller receives the first line even when
        ' the function returns early.
        CDNo = Versionsstring
        IsCombo = False
        ' ReadLine returns Nothing at end of file and Len(Nothing) is 0, so an empty file or a
        ' blank first line takes this exit. Exit Function returns the Boolean default, False.
        If Len(Versionsstring) <= 0 Then
            Exit Function
        End If
        ' Split with limit -1 keeps every segment. A line such as AB-CD yields only two entries,
        ' so reading index 2 raises an error and control lands at EndProc.
        InfoK1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        ' Each segment position uses its own constant pair, and the pairs differ from function to
        ' function. Changing a pair changes which files this check accepts.
        KeyK1 = getScramblekeyNew6(InfoK1Array(0), 7, 2504)
        KeyK2 = getScramblekeyNew6(InfoK1Array(1), 1, 205)
        VersionChecking = getScramblekeyNew6(InfoK1Array(2), 4, 7)



        Versionsstring = objStreamReader.ReadLine

        ' RegNo receives the raw second line before it is validated.
        RegNo = Versionsstring
        InfoK2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        Key1 = InfoK2Array(0)
        Key2 = InfoK2Array(1)
        Dim Info1 As String = InfoK2Array(2)

        Dim Key11 As String
        ' Each second-line segment is combined with the key from the same position of the first
        ' line: segment 0 with KeyK1, segment 1 with KeyK2, and segment 2 with VersionChecking.
        Key11 = generatingKey6(Key1, KeyK1)
        Dim Key22 As String
        Key22 = generatingKey6(Key2, KeyK2)
        Dim Key111 As String
        Key111 = generatingKey6(Info1, VersionChecking)


        Versionsstring = objStreamReader.ReadLine
        Info2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)

        ' All three derived values must equal the third line's segments position by position.
        ' UCase and Trim make the match case-insensitive and ignore surrounding spaces, so ' ab1 '
        ' matches 'AB1'. Segments beyond index 2 on any line are ignored.
        If UCase(Trim(Key11)) = UCase(Trim(Info2Array(0))) And _
           UCase(Trim(Key22)) = UCase(Trim(Info2Array(1))) And _
           UCase(Trim(Key111)) = UCase(Trim(Info2Array(2))) Then
            Return True
        Else
            Return False
        End If

' Reached only through On Error, because every normal path above returns before this label.
EndProc:

        Return False
    End Function
    ''' <summary>
    ''' Same three-line check as RegistrySettings2018, but against the single file
    ''' regGQSettingsFSBS.ini, with its own constant pairs and without returning the lines to the
    ''' caller.
    ''' </summary>
    Private Function RegistrySettings2015(ByVal TDSPath As String) As Boolean
        Dim fsoOBJ As New Scripting.FileSystemObject
        Dim Versionsstring As String
        Dim objStreamReader As System.IO.StreamReader

        Dim Regstring20182019 As String
        Dim Info1Array() As String
        Dim Info2Array() As String
        Dim Key2 As String
        Dim Key1 As String

        Dim Keyword1 As String
        Dim Keyword2 As String
        Dim Keyword3 As String
        On Error GoTo EndProc
        Regstring20182019 = TDSPath & "\regGQSettingsFSBS.ini"

        If fsoOBJ.FileExists(Regstring20182019) = True Then
            objStreamReader = New System.IO.StreamReader(Regstring20182019)
        Else
            Return False
        End If

        Versionsstring = objStreamReader.ReadLine
        ' Cleared whenever the file exists and its first line has been read, even if the check
        ' then fails.
        IsCombo = False
        If Len(Versionsstring) <= 0 Then
            Exit Function
        End If
        Dim InfoK1Array() As String
        Dim InfoK2Array() As String
        Dim KeyK1 As String
        Dim KeyK2 As String
        Dim VersionChecking As String
        ' The third segment's key uses the same constants as in RegistrySettings2018, while the
        ' first two use pairs of their own.
        InfoK1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        KeyK1 = getScramblekeyNew6(InfoK1Array(0), 9, 2509)
        KeyK2 = getScramblekeyNew6(InfoK1Array(1), 3, 201)
        VersionChecking = getScramblekeyNew6(InfoK1Array(2), 4, 7)


        Versionsstring = objStreamReader.ReadLine
        InfoK2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        Keyword1 = InfoK2Array(0)
        Keyword2 = InfoK2Array(1)
        Keyword3 = InfoK2Array(2)


        Dim KeyK11 As String
        KeyK11 = generatingKey6(Keyword1, KeyK1)
        Dim KeyK22 As String
        KeyK22 = generatingKey6(Keyword2, KeyK2)
        Dim KeyK111 As String
        KeyK111 = generatingKey6(Keyword3, VersionChecking)

        Versionsstring = objStreamReader.ReadLine
        Info1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)

        ' Compares with the third line position by position, ignoring case and spaces, as in
        ' RegistrySettings2018.
        If UCase(Trim(KeyK11)) = UCase(Trim(Info1Array(0))) And _
           UCase(Trim(KeyK22)) = UCase(Trim(Info1Array(1))) And _
           UCase(Trim(KeyK111)) = UCase(Trim(Info1Array(2))) Then
            Return True
        Else
            Return False
        End If

EndProc:

        Return False
    End Function
    ''' <summary>
    ''' Same check against regGQSettingsFFBS.ini. Each of its three constant pairs differs from the
    ''' matching pair in RegistrySettings2015.
    ''' </summary>
    Private Function RegistrySettings2014(ByVal TDSPath As String) As Boolean
        Dim fsoOBJ As New Scripting.FileSystemObject
        Dim Versionsstring As String
        Dim objStreamReader As System.IO.StreamReader

        Dim Regstring20182019 As String
        Dim Info1Array() As String
        Dim Info2Array() As String
        Dim Key2 As String
        Dim Key1 As String

        Dim Keyword1 As String
        Dim Keyword2 As String
        Dim Keyword3 As String
        On Error GoTo EndProc
        Regstring20182019 = TDSPath & "\regGQSettingsFFBS.ini"

        If fsoOBJ.FileExists(Regstring20182019) = True Then
            objStreamReader = New System.IO.StreamReader(Regstring20182019)
        Else
            Return False
        End If

        Versionsstring = objStreamReader.ReadLine
        IsCombo = False
        ' An empty first line returns False here, after IsCombo has already been cleared.
        If Len(Versionsstring) <= 0 Then
            Exit Function
        End If
        Dim InfoK1Array() As String
        Dim InfoK2Array() As String
        Dim KeyK1 As String
        Dim KeyK2 As String
        Dim VersionChecking As String
        InfoK1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        KeyK1 = getScramblekeyNew6(InfoK1Array(0), 9, 2508)
        KeyK2 = getScramblekeyNew6(InfoK1Array(1), 3, 200)
        VersionChecking = getScramblekeyNew6(InfoK1Array(2), 4, 6)


        Versionsstring = objStreamReader.ReadLine
        InfoK2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        Keyword1 = InfoK2Array(0)
        Keyword2 = InfoK2Array(1)
        Keyword3 = InfoK2Array(2)


        Dim KeyK11 As String
        KeyK11 = generatingKey6(Keyword1, KeyK1)
        Dim KeyK22 As String
        KeyK22 = generatingKey6(Keyword2, KeyK2)
        Dim KeyK111 As String
        KeyK111 = generatingKey6(Keyword3, VersionChecking)

        ' The third line holds the expected values. If it is missing, ReadLine yields Nothing,
        ' which Split turns into a single empty element, so index 1 raises an error and the result
        ' is False.
        Versionsstring = objStreamReader.ReadLine
        Info1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)

        If UCase(Trim(KeyK11)) = UCase(Trim(Info1Array(0))) And _
           UCase(Trim(KeyK22)) = UCase(Trim(Info1Array(1))) And _
           UCase(Trim(KeyK111)) = UCase(Trim(Info1Array(2))) Then
            Return True
        Else
            Return False
        End If

EndProc:

        Return False
    End Function
    ''' <summary>
    ''' Same check against regGQSettingsETBS.ini, with its own constant pairs for all three
    ''' segments.
    ''' </summary>
    Private Function RegistrySettings2011(ByVal TDSPath As String) As Boolean
        Dim fsoOBJ As New Scripting.FileSystemObject
        Dim Versionsstring As String
        Dim objStreamReader As System.IO.StreamReader

        Dim Regstring20182019 As String
        Dim Info1Array() As String
        Dim Info2Array() As String
        Dim Key2 As String
        Dim Key1 As String

        Dim Keyword1 As String
        Dim Keyword2 As String
        Dim Keyword3 As String
        On Error GoTo EndProc
        Regstring20182019 = TDSPath & "\regGQSettingsETBS.ini"

        If fsoOBJ.FileExists(Regstring20182019) = True Then
            objStreamReader = New System.IO.StreamReader(Regstring20182019)
        Else
            Return False
        End If

        Versionsstring = objStreamReader.ReadLine
        IsCombo = False
        If Len(Versionsstring) <= 0 Then
            Exit Function
        End If
        Dim InfoK1Array() As String
        Dim InfoK2Array() As String
        Dim KeyK1 As String
        Dim KeyK2 As String
        Dim VersionChecking As String
        InfoK1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        KeyK1 = getScramblekeyNew6(InfoK1Array(0), 7, 2506)
        KeyK2 = getScramblekeyNew6(InfoK1Array(1), 1, 198)
        ' The third key's pair here differs from the one that RegistrySettings2018 and
        ' RegistrySettings2015 share.
        VersionChecking = getScramblekeyNew6(InfoK1Array(2), 2, 4)


        Versionsstring = objStreamReader.ReadLine
        InfoK2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        Keyword1 = InfoK2Array(0)
        Keyword2 = InfoK2Array(1)
        Keyword3 = InfoK2Array(2)


        Dim KeyK11 As String
        KeyK11 = generatingKey6(Keyword1, KeyK1)
        Dim KeyK22 As String
        KeyK22 = generatingKey6(Keyword2, KeyK2)
        Dim KeyK111 As String
        KeyK111 = generatingKey6(Keyword3, VersionChecking)

        Versionsstring = objStreamReader.ReadLine
        Info1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)

        If UCase(Trim(KeyK11)) = UCase(Trim(Info1Array(0))) And _
           UCase(Trim(KeyK22)) = UCase(Trim(Info1Array(1))) And _
           UCase(Trim(KeyK111)) = UCase(Trim(Info1Array(2))) Then
            Return True
        Else
            Return False
        End If

EndProc:

        Return False
    End Function
    ''' <summary>
    ''' Combo check that looks for regGQSettingsTTBS.ini under a MySQL Server 5.0 Settings folder on
    ''' a chosen drive. It derives a key from each of the first line's three segments, combines them
    ''' with the second line through generatingKey6Combo, and compares the results with the third
    ''' line. Success sets both combo flags True, and a mismatch clears both.
    ''' </summary>
    Private Function RegistrySettingsCombo2012(ByVal TDSPath As String) As Boolean
        Dim fsoOBJ As New Scripting.FileSystemObject
        Dim Versionsstring As String
        Dim objStreamReader As System.IO.StreamReader

        Dim Regstring1617 As String
        Dim Regstring1718 As String
        Dim Regstring1819 As String
        Dim Regstring1920 As String
        Dim Regstring20182019 As String
        Dim Info1Array() As String
        Dim Info2Array() As String
        Dim Key2 As String
        Dim Key1 As String
        Dim Key3 As String
        Dim Keyword1 As String
        Dim Keyword2 As String
        Dim Keyword3 As String

        Dim Drivename As String
        On Error GoTo EndProc

        ' Replace removes every occurrence of Settings from TDSPath, so when TDSPath ends in
        ' Settings the lookup targets the Config folder beside it. When MySqlPathDrive.xml exists
        ' there, Getcombodrivename supplies the drive, and a colon is appended to it.
        If fsoOBJ.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            Drivename = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' Otherwise the drive comes from the Windows folder: Left of C:\Windows with length 2
            ' is C:, which gives C:\Program Files\MySQL\MySQL Server 5.0\Settings.
            Drivename = Left(fsoOBJ.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        ' The folder is created when absent, so this check can leave a new empty folder behind
        ' even when it then returns False. CreateFolder raises an error if a parent folder is
        ' missing, and that error ends at EndProc.
        If fsoOBJ.FolderExists(Drivename) = False Then
            fsoOBJ.CreateFolder(Drivename)
        End If

        Drivename = Drivename & "\regGQSettingsTTBS.ini"

        If fsoOBJ.FileExists(Drivename) = True Then
            objStreamReader = New System.IO.StreamReader(Drivename)
        Else
            Return False
        End If

        Versionsstring = objStreamReader.ReadLine
        ' IsCombo is set True before validation. If an error later jumps to EndProc, IsCombo stays
        ' True while the function returns False, and IsComboSingleUser keeps its previous value.
        IsCombo = True
        If Len(Versionsstring) <= 0 Then
            Exit Function
        End If
        Dim InfoK1Array() As String
        Dim InfoK2Array() As String
        Dim KeyK1 As String
        Dim KeyK2 As String
        Dim KeyK3 As String
        Dim VersionChecking As String
        InfoK1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        ' All three segments get keys of their own here. Unlike the single-file checks, the third
        ' segment does not use a separate version-check pair.
        KeyK1 = getScramblekeyNew6(InfoK1Array(0), 3, 6834)
        KeyK2 = getScramblekeyNew6(InfoK1Array(1), 6, 754)
        KeyK3 = getScramblekeyNew6(InfoK1Array(2), 9, 21)


        Versionsstring = objStreamReader.ReadLine
        InfoK2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        Keyword1 = InfoK2Array(0)
        Keyword2 = InfoK2Array(1)
        Keyword3 = InfoK2Array(2)


        Dim KeyK11 As String
        ' generatingKey6Combo replaces generatingKey6 at all three positions.
        KeyK11 = generatingKey6Combo(Keyword1, KeyK1)
        Dim KeyK22 As String
        KeyK22 = generatingKey6Combo(Keyword2, KeyK2)
        Dim KeyK33 As String
        KeyK33 = generatingKey6Combo(Keyword3, KeyK3)

        Versionsstring = objStreamReader.ReadLine
        Info1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)

        ' A match sets both module flags True and a mismatch clears both, so after a completed
        ' comparison the flags agree with the returned value.
        If UCase(Trim(KeyK11)) = UCase(Trim(Info1Array(0))) And _
           UCase(Trim(KeyK22)) = UCase(Trim(Info1Array(1))) And _
           UCase(Trim(KeyK33)) = UCase(Trim(Info1Array(2))) Then
            RegistrySettingsCombo2012 = True
            IsCombo = True
            IsComboSingleUser = True
            Exit Function
        Else
            RegistrySettingsCombo2012 = False
            IsCombo = False
            IsComboSingleUser = False
            Exit Function
        End If


EndProc:

        Return False

    End Function
    ''' <summary>
    ''' Same as RegistrySettingsCombo2012, but reads regGQSettingsTFBS.ini from the same folder and
    ''' uses its own constant pairs.
    ''' </summary>
    Private Function RegistrySettingsCombo2013(ByVal TDSPath As String) As Boolean
        Dim fsoOBJ As New Scripting.FileSystemObject
        Dim Versionsstring As String
        Dim objStreamReader As System.IO.StreamReader

        Dim Regstring1617 As String
        Dim Regstring1718 As String
        Dim Regstring1819 As String
        Dim Regstring1920 As String
        Dim Regstring20182019 As String
        Dim Info1Array() As String
        Dim Info2Array() As String
        Dim Key2 As String
        Dim Key1 As String
        Dim Key3 As String
        Dim Keyword1 As String
        Dim Keyword2 As String
        Dim Keyword3 As String

        Dim Drivename As String
        On Error GoTo EndProc

        ' Drive selection and folder creation repeat RegistrySettingsCombo2012 exactly. A change
        ' to the folder rule must be made in both functions for them to keep looking in the same
        ' place.
        If fsoOBJ.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") = True Then
            Drivename = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            Drivename = Left(fsoOBJ.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        If fsoOBJ.FolderExists(Drivename) = False Then
            fsoOBJ.CreateFolder(Drivename)
        End If

        Drivename = Drivename & "\regGQSettingsTFBS.ini"

        If fsoOBJ.FileExists(Drivename) = True Then
            objStreamReader = New System.IO.StreamReader(Drivename)
        Else
            Return False
        End If

        Versionsstring = objStreamReader.ReadLine
        ' Set before validation, as in RegistrySettingsCombo2012, so an error after this point
        ' leaves it True.
        IsCombo = True
        If Len(Versionsstring) <= 0 Then
            Exit Function
        End If
        Dim InfoK1Array() As String
        Dim InfoK2Array() As String
        Dim KeyK1 As String
        Dim KeyK2 As String
        Dim KeyK3 As String
        Dim VersionChecking As String
        InfoK1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        KeyK1 = getScramblekeyNew6(InfoK1Array(0), 4, 6994)
        KeyK2 = getScramblekeyNew6(InfoK1Array(1), 5, 794)
        KeyK3 = getScramblekeyNew6(InfoK1Array(2), 7, 29)


        Versionsstring = objStreamReader.ReadLine
        InfoK2Array = Split(Versionsstring, "-", -1, CompareMethod.Text)
        Keyword1 = InfoK2Array(0)
        Keyword2 = InfoK2Array(1)
        Keyword3 = InfoK2Array(2)


        Dim KeyK11 As String
        KeyK11 = generatingKey6Combo(Keyword1, KeyK1)
        Dim KeyK22 As String
        KeyK22 = generatingKey6Combo(Keyword2, KeyK2)
        Dim KeyK33 As String
        KeyK33 = generatingKey6Combo(Keyword3, KeyK3)

        Versionsstring = objStreamReader.ReadLine
        Info1Array = Split(Versionsstring, "-", -1, CompareMethod.Text)

        ' The comparison is the same as in RegistrySettingsCombo2012, and it drives both flags
        ' together with the returned value.
        If UCase(Trim(KeyK11)) = UCase(Trim(Info1Array(0))) And _
           UCase(Trim(KeyK22)) = UCase(Trim(Info1Array(1))) And _
           UCase(Trim(KeyK33)) = UCase(Trim(Info1Array(2))) Then
            RegistrySettingsCombo2013 = True
            IsCombo = True
            IsComboSingleUser = True
            Exit Function
        Else
            RegistrySettingsCombo2013 = False
            IsCombo = False
            IsComboSingleUser = False
            Exit Function
        End If


' The error exit returns False without touching IsComboSingleUser.
EndProc:

        Return False

    End Function

End Module
