' Checks whether this machine holds a valid combo registration by reading a four-line settings
' file kept under a MySQL Server 5.0 Settings folder and recomputing its keys. Each
' RegistrySettingsMU…Combo function first works out the file location from TDSPath. It then reads
' the user count into the shared NoofUser field, unscrambles the first line, combines it with the
' second line through a key generator, and compares the results with the third line. A successful
' check returns True and also sets IsCombo. The 2012 and 2013 versions use getScramblekeyNew6 and
' generatingKey6Combo with their own constants and file names, while the 2018 and 2019 versions
' use the _2018 functions and log the resolved folder.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types
Partial Module mdlregistrationcheck
    ''' <summary>
    ''' Holds the text form of Val applied to the fourth settings line, so a non-numeric line
    ''' becomes "0". Whichever check last opened a file overwrites it, and the value is then passed
    ''' as the second scramble argument for the third field.
    ''' </summary>
    Public NoofUser As String
    ''' <summary>
    ''' Returns the getHashType result from the BasicAuth type in ExtExpress when FExpress.dll sits
    ''' beside the executable, otherwise from Express when ExpressDisk.dll does. It returns an empty
    ''' string when neither file exists, and any exception from either library is swallowed, leaving
    ''' the value empty.
    ''' </summary>
    Private Function getRegistrationno() As String
        Dim MotherboardSerialno As String = ""
        If System.IO.File.Exists(Application.StartupPath & "\FExpress.dll") Then
            Try

                ' FExpress.dll is checked first, so when both DLLs are present the ExtExpress
                ' library is the one used.
                Dim keyPhrase As New ExtExpress.BasicAuth(New String() {"YOUR_KEY_PHRASE"})
                MotherboardSerialno = keyPhrase.getHashType()

            Catch ex As Exception
            End Try
        ElseIf System.IO.File.Exists(Application.StartupPath & "\ExpressDisk.dll") Then
            Try

                Dim keyPhrase As New Express.BasicAuth(New String() {"YOUR_KEY_PHRASE"})
                MotherboardSerialno = keyPhrase.getHashType()

            Catch ex As Exception
            End Try
        Else
            MotherboardSerialno = ""
        End If
        ' A blank or whitespace-only first result triggers exactly one more attempt with the same
        ' DLL preference; if that also yields nothing, the empty string is returned.
        If (MotherboardSerialno.Trim.Length = 0) Then
            If System.IO.File.Exists(Application.StartupPath & "\FExpress.dll") Then
                Try

                    Dim keyPhrase As New ExtExpress.BasicAuth(New String() {"YOUR_KEY_PHRASE"})
                    MotherboardSerialno = keyPhrase.getHashType()

                Catch ex As Exception
                End Try
            ElseIf System.IO.File.Exists(Application.StartupPath & "\ExpressDisk.dll") Then
                Try
                    Dim keyPhrase As New Express.BasicAuth(New String() {"YOUR_KEY_PHRASE"})
                    MotherboardSerialno = keyPhrase.getHashType()
                Catch ex As Exception
                End Try
            End If
        End If
        Return MotherboardSerialno
    End Function



    ''' <summary>
    ''' Validates regGQSettingsTTBM.ini and returns True only when all three recomputed keys match
    ''' the stored ones. Any runtime error jumps to Err_Change and returns False, such as a line
    ''' that is missing or has fewer than three dash-separated fields.
    ''' </summary>
    Private Function RegistrySettingsMU2012Combo(TDSPath As String) As Boolean
        ''---- Verifsettings into reg file//


        On Error GoTo Err_Change
        Dim fso As Scripting.FileSystemObject
        Dim ts As StreamReader
        Dim genKey2 As String
        Dim xtraRegtext As String
        Dim intGenScramkey2 As String
        Dim getcomputerserialno As String
        Dim ReadTextFileMnuid2 As String
        Dim ReadTextFileMnuid3 As String
        Dim RegistPath As String

        fso = New Scripting.FileSystemObject
        ' Replace removes every "Settings" in TDSPath, so "D:\App\Settings" is probed as "D:\App\"
        ' plus "\Config\MySqlPathDrive.xml". When that file exists, the drive letter comes from
        ' Getcombodrivename instead of the Windows drive.
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            RegistPath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' Left(...,2) keeps only the drive of the Windows folder, for example "C:" from
            ' "C:\Windows".
            RegistPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path, 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        ' The folder is created before knowing whether the file exists; a failure to create it
        ' goes to Err_Change.
        If fso.FolderExists(RegistPath) = False Then
            fso.CreateFolder(RegistPath)

        End If
        RegistPath = RegistPath & "\regGQSettingsTTBM.ini"
        ' When the file is not in the resolved folder, the same file name on the Windows drive is
        ' tried before the check gives up.
        If fso.FileExists(RegistPath) = False Then
            RegistPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path, 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsTTBM.ini"
        End If
        If fso.FileExists(RegistPath) Then

            ' Two readers open the same file. str skips three lines to read the user count on line
            ' four, while ts still starts at line one for the key lines. The expected layout is
            ' therefore: scrambled values, plain values, expected keys, user count.
            ts = New StreamReader(RegistPath)
            Dim str As StreamReader
            str = New StreamReader(RegistPath)
            str.ReadLine()
            str.ReadLine()
            str.ReadLine()
            NoofUser = Val(str.ReadLine)

            str.Close()
            str.Dispose()

        Else
            ' No file in either location means the check fails; IsCombo is left as it was.
            RegistrySettingsMU2012Combo = False
            Exit Function
        End If

        Dim getstoredKey As String
        'split text file
        Dim storedKey As String
        getstoredKey = ts.ReadLine
        ' An empty first line skips the comparison entirely, so the function returns the Boolean
        ' default False.
        If Len(getstoredKey) > 0 Then
            Dim getstoredKey2 As String
            Dim getstoredKeysplit As Object
            Dim getcomputerserialnostored As String
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            ' Each of the three dash-separated fields is unscrambled with its own pair of
            ' constants. The third field uses NoofUser, so a changed user count changes the
            ' expected key.
            getstoredKey2 = getScramblekeyNew6(getstoredKeysplit(0), 5, 6345)  'decript day
            ReadTextFileMnuid2 = getScramblekeyNew6(getstoredKeysplit(1), 8, 150) 'decript key2
            ReadTextFileMnuid3 = getScramblekeyNew6(getstoredKeysplit(2), NoofUser, 23) 'decript serial no
            ' The second line supplies three inputs that are paired position by position with the
            ' unscrambled values.
            getstoredKey = ts.ReadLine
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            getcomputerserialnostored = getstoredKeysplit(0)
            intGenScramkey2 = getstoredKeysplit(1)
            getcomputerserialno = getstoredKeysplit(2)
            Dim intgenscramkey1 As String


            ' Each plain value is combined with its unscrambled counterpart, and the three results
            ' are what the third line must contain.
            intgenscramkey1 = generatingKey6Combo(getcomputerserialnostored, getstoredKey2)
            genKey2 = generatingKey6Combo(intGenScramkey2, ReadTextFileMnuid2)
            xtraRegtext = generatingKey6Combo(getcomputerserialno, ReadTextFileMnuid3)


            storedKey = ts.ReadLine()
            getstoredKeysplit = Split(storedKey, "-", -1, CompareMethod.Text)
            ' The comparison ignores surrounding spaces and letter case, and And evaluates all
            ' three parts; any single mismatch gives False.
            If UCase(Trim(intgenscramkey1)) = UCase(Trim(getstoredKeysplit(0))) And UCase(Trim(genKey2)) = UCase(Trim(getstoredKeysplit(1))) And UCase(Trim(xtraRegtext)) = UCase(Trim(getstoredKeysplit(2))) Then
                RegistrySettingsMU2012Combo = True
                ' This function only ever sets IsCombo to True; a failed check leaves it
                ' unchanged.
                IsCombo = True
            Else
                RegistrySettingsMU2012Combo = False

            End If

        End If
        ts.Close()
        fso = Nothing


        Exit Function

Err_Change:

        RegistrySettingsMU2012Combo = False
    End Function

    ''' <summary>
    ''' Follows the same procedure as the 2012 check, but reads regGQSettingsTFBM.ini and
    ''' unscrambles with 6399, 950 and 28 in place of 6345, 150 and 23.
    ''' </summary>
    Private Function RegistrySettingsMU2013Combo(TDSPath As String) As Boolean
        ''---- Verifsettings into reg file//


        On Error GoTo Err_Change
        Dim fso As Scripting.FileSystemObject
        Dim ts As StreamReader
        Dim genKey2 As String
        Dim xtraRegtext As String
        Dim intGenScramkey2 As String
        Dim getcomputerserialno As String
        Dim ReadTextFileMnuid2 As String
        Dim ReadTextFileMnuid3 As String
        Dim RegistPath As String

        fso = New Scripting.FileSystemObject
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            RegistPath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            RegistPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path, 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        If fso.FolderExists(RegistPath) = False Then
            fso.CreateFolder(RegistPath)

        End If
        RegistPath = RegistPath & "\regGQSettingsTFBM.ini"
        If fso.FileExists(RegistPath) = False Then
            RegistPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path, 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsTFBM.ini"
        End If
        If fso.FileExists(RegistPath) Then

            ts = New StreamReader(RegistPath)
            Dim str As StreamReader
            str = New StreamReader(RegistPath)
            str.ReadLine()
            str.ReadLine()
            str.ReadLine()
            NoofUser = Val(str.ReadLine)

            str.Close()
            str.Dispose()

        Else
            RegistrySettingsMU2013Combo = False
            Exit Function
        End If

        Dim getstoredKey As String
        'split text file
        Dim storedKey As String
        getstoredKey = ts.ReadLine
        If Len(getstoredKey) > 0 Then
            Dim getstoredKey2 As String
            Dim getstoredKeysplit As Object
            Dim getcomputerserialnostored As String
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            getstoredKey2 = getScramblekeyNew6(getstoredKeysplit(0), 5, 6399)  'decript day
            ReadTextFileMnuid2 = getScramblekeyNew6(getstoredKeysplit(1), 8, 950) 'decript key2
            ReadTextFileMnuid3 = getScramblekeyNew6(getstoredKeysplit(2), NoofUser, 28) 'decript serial no
            getstoredKey = ts.ReadLine
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            getcomputerserialnostored = getstoredKeysplit(0)
            intGenScramkey2 = getstoredKeysplit(1)
            getcomputerserialno = getstoredKeysplit(2)
            Dim intgenscramkey1 As String


            intgenscramkey1 = generatingKey6Combo(getcomputerserialnostored, getstoredKey2)
            genKey2 = generatingKey6Combo(intGenScramkey2, ReadTextFileMnuid2)
            xtraRegtext = generatingKey6Combo(getcomputerserialno, ReadTextFileMnuid3)


            storedKey = ts.ReadLine()
            getstoredKeysplit = Split(storedKey, "-", -1, CompareMethod.Text)
            If UCase(Trim(intgenscramkey1)) = UCase(Trim(getstoredKeysplit(0))) And UCase(Trim(genKey2)) = UCase(Trim(getstoredKeysplit(1))) And UCase(Trim(xtraRegtext)) = UCase(Trim(getstoredKeysplit(2))) Then
                RegistrySettingsMU2013Combo = True
                IsCombo = True
            Else
                RegistrySettingsMU2013Combo = False

            End If

        End If
        ts.Close()
        fso = Nothing


        Exit Function

Err_Change:

        RegistrySettingsMU2013Combo = False
    End Function

    ''' <summary>
    ''' Uses the same file layout as the earlier checks but reads regGQSettingsENBM.ini. It falls
    ''' back to regGQSettingsSSBM.ini on the Windows drive and uses the _2018 scramble and key
    ''' functions.
    ''' </summary>
    Private Function RegistrySettingsMU2018Combo(TDSPath As String) As Boolean
        ''---- Verifsettings into reg file//


        On Error GoTo Err_Change
        Dim fso As Scripting.FileSystemObject
        Dim ts As StreamReader
        Dim genKey2 As String
        Dim xtraRegtext As String
        Dim intGenScramkey2 As String
        Dim getcomputerserialno As String
        Dim ReadTextFileMnuid2 As String
        Dim ReadTextFileMnuid3 As String
        Dim RegistPath As String

        fso = New Scripting.FileSystemObject

        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            RegistPath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' The default drive comes from the system directory root: for example
            ' "C:\Windows\system32\" gives root "C:\" and then "C:".
            RegistPath = Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        ' Logs the folder before the file name is appended, so the log shows the folder rather
        ' than the file actually read.
        CreateLog("Act.File path :" & RegistPath, "Excel 24Q", "RegistrySettingsMU2018Combo")
        CreateLog("Step 3", "Step 3", "Generatefile -Act.File path - RegistrySettingsMU2018Combo :" & RegistPath)

        If fso.FolderExists(RegistPath) = False Then
            fso.CreateFolder(RegistPath)

        End If
        RegistPath = RegistPath & "\regGQSettingsENBM.ini"
        If fso.FileExists(RegistPath) = False Then
            RegistPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path, 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsSSBM.ini"
        End If
        If fso.FileExists(RegistPath) Then

            ts = New StreamReader(RegistPath)
            Dim str As StreamReader
            str = New StreamReader(RegistPath)
            str.ReadLine()
            str.ReadLine()
            str.ReadLine()
            NoofUser = Val(str.ReadLine)

            str.Close()
            str.Dispose()

        Else
            RegistrySettingsMU2018Combo = False
            Exit Function
        End If

        Dim getstoredKey As String
        'split text file
        Dim storedKey As String
        getstoredKey = ts.ReadLine
        If Len(getstoredKey) > 0 Then
            Dim getstoredKey2 As String
            Dim getstoredKeysplit As Object
            Dim getcomputerserialnostored As String
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            ' Unscrambling runs only when the numeric value of the first field lies in the range
            ' from 881900 up to but not including 883400: 882000 qualifies, while 881899 and
            ' 883400 do not. Outside that range the three decoded variables are never assigned and
            ' stay Nothing when passed to generatingKey6Combo_2018.
            If Val(getstoredKeysplit(0)) >= 881900 And Val(getstoredKeysplit(0)) < 883400 Then
                getstoredKey2 = getScramblekeyNew_2018(getstoredKeysplit(0), 9, 5791)  'decript day
                ReadTextFileMnuid2 = getScramblekeyNew_2018(getstoredKeysplit(1), 7, 412) 'decript key2
                ReadTextFileMnuid3 = getScramblekeyNew_2018(getstoredKeysplit(2), NoofUser, 32) 'decript serial no
            End If

            getstoredKey = ts.ReadLine
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            getcomputerserialnostored = getstoredKeysplit(0)
            intGenScramkey2 = getstoredKeysplit(1)
            getcomputerserialno = getstoredKeysplit(2)
            Dim intgenscramkey1 As String


            intgenscramkey1 = generatingKey6Combo_2018(getcomputerserialnostored, getstoredKey2)
            genKey2 = generatingKey6Combo_2018(intGenScramkey2, ReadTextFileMnuid2)
            xtraRegtext = generatingKey6Combo_2018(getcomputerserialno, ReadTextFileMnuid3)


            storedKey = ts.ReadLine()
            getstoredKeysplit = Split(storedKey, "-", -1, CompareMethod.Text)
            If UCase(Trim(intgenscramkey1)) = UCase(Trim(getstoredKeysplit(0))) And UCase(Trim(genKey2)) = UCase(Trim(getstoredKeysplit(1))) And UCase(Trim(xtraRegtext)) = UCase(Trim(getstoredKeysplit(2))) Then
                RegistrySettingsMU2018Combo = True
                IsCombo = True
            Else
                RegistrySettingsMU2018Combo = False

            End If

        End If
        ts.Close()
        fso = Nothing


        Exit Function

Err_Change:

        RegistrySettingsMU2018Combo = False
    End Function
    ''' <summary>
    ''' Identical to the 2018 check, including its constants and range test, except that the primary
    ''' file is regGQSettingsNTBM.ini and the log text differs.
    ''' </summary>
    Private Function RegistrySettingsMU2019Combo(TDSPath As String) As Boolean
        ''---- Verifsettings into reg file//


        On Error GoTo Err_Change
        Dim fso As Scripting.FileSystemObject
        Dim ts As StreamReader
        Dim genKey2 As String
        Dim xtraRegtext As String
        Dim intGenScramkey2 As String
        Dim getcomputerserialno As String
        Dim ReadTextFileMnuid2 As String
        Dim ReadTextFileMnuid3 As String
        Dim RegistPath As String

        fso = New Scripting.FileSystemObject

        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            RegistPath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            RegistPath = Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If

        CreateLog("Act.File path :" & RegistPath, "Excel 24Q", "RegistrySettingsMU2019Combo")
        CreateLog("Step 2", "Step 2", "Generatefile -Act.File path -RegistrySettingsMU2018Combo :" & RegistPath)


        If fso.FolderExists(RegistPath) = False Then
            fso.CreateFolder(RegistPath)

        End If
        RegistPath = RegistPath & "\regGQSettingsNTBM.ini"
        ' As in the 2018 check, the fallback is regGQSettingsSSBM.ini on the Windows drive, not
        ' the NTBM file name.
        If fso.FileExists(RegistPath) = False Then
            RegistPath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path, 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsSSBM.ini"
        End If
        If fso.FileExists(RegistPath) Then

            ts = New StreamReader(RegistPath)
            Dim str As StreamReader
            str = New StreamReader(RegistPath)
            str.ReadLine()
            str.ReadLine()
            str.ReadLine()
            NoofUser = Val(str.ReadLine)

            str.Close()
            str.Dispose()

        Else
            RegistrySettingsMU2019Combo = False
            Exit Function
        End If

        Dim getstoredKey As String
        'split text file
        Dim storedKey As String
        getstoredKey = ts.ReadLine
        If Len(getstoredKey) > 0 Then
            Dim getstoredKey2 As String
            Dim getstoredKeysplit As Object
            Dim getcomputerserialnostored As String
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            If Val(getstoredKeysplit(0)) >= 881900 And Val(getstoredKeysplit(0)) < 883400 Then
                getstoredKey2 = getScramblekeyNew_2018(getstoredKeysplit(0), 9, 5791)  'decript day
                ReadTextFileMnuid2 = getScramblekeyNew_2018(getstoredKeysplit(1), 7, 412) 'decript key2
                ReadTextFileMnuid3 = getScramblekeyNew_2018(getstoredKeysplit(2), NoofUser, 32) 'decript serial no
            End If

            getstoredKey = ts.ReadLine
            getstoredKeysplit = Split(getstoredKey, "-", -1, CompareMethod.Text)
            getcomputerserialnostored = getstoredKeysplit(0)
            intGenScramkey2 = getstoredKeysplit(1)
            getcomputerserialno = getstoredKeysplit(2)
            Dim intgenscramkey1 As String


            intgenscramkey1 = generatingKey6Combo_2018(getcomputerserialnostored, getstoredKey2)
            genKey2 = generatingKey6Combo_2018(intGenScramkey2, ReadTextFileMnuid2)
            xtraRegtext = generatingKey6Combo_2018(getcomputerserialno, ReadTextFileMnuid3)


            storedKey = ts.ReadLine()
            getstoredKeysplit = Split(storedKey, "-", -1, CompareMethod.Text)
            ' The 2018 and 2019 checks share all constants and functions, so the same file
            ' contents give the same result under either one.
            If UCase(Trim(intgenscramkey1)) = UCase(Trim(getstoredKeysplit(0))) And UCase(Trim(genKey2)) = UCase(Trim(getstoredKeysplit(1))) And UCase(Trim(xtraRegtext)) = UCase(Trim(getstoredKeysplit(2))) Then
                RegistrySettingsMU2019Combo = True
                IsCombo = True
            Else
                RegistrySettingsMU2019Combo = False

            End If

        End If
        ts.Close()
        fso = Nothing


        Exit Function

Err_Change:

        ' Errors anywhere above end here with False, including a failure to open the file or
        ' indexing past a short split result.
        RegistrySettingsMU2019Combo = False
    End Function

End Module
