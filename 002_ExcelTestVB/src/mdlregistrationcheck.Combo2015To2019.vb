' Verifies registration for several combo editions by reading a three-line settings file from a
' MySQL Settings folder on a chosen drive. Each function picks the drive, makes sure the folder
' exists and opens its edition's file. It then derives three scramble keys from the
' hyphen-separated parts of the first line, runs the three parts of the second line through the
' matching key generator, and compares the results with the three parts of the third line. On a
' match the shared module flags IsCombo and IsComboSingleUser are set True and True is returned;
' on a mismatch both flags are cleared and False is returned. The 2015 and 2017 checks use
' getScramblekeyNew6 and generatingKey6Combo, while 2018 and 2019 use the _2018 variants with one
' shared parameter set.
Imports System.Math
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports System.IO

Partial Module mdlregistrationcheck

    ''' <summary>
    ''' Checks the 2015 file regGQSettingsFSBS.ini. Any runtime error jumps to Err_Renamed, and
    ''' falling off the end there returns the default value False.
    ''' </summary>
    Private Function RegistrySettingsCombo2015(ByVal TDSPath As String) As Boolean
        On Error GoTo Err_Renamed
        Dim RegisteredForGDN As Boolean

        Dim fso As Scripting.FileSystemObject
        fso = New Scripting.FileSystemObject

        Dim strFilePath As String
        Dim RegNo As String
        Dim CdNo As String
        Dim RegSeries As String
        Dim cdscrmKey As String
        Dim regscrmkey As String
        Dim seriesscrmkey As String
        Dim MySR As StreamReader
        ' Replace removes every "Settings" from TDSPath before the Config path is appended, so
        ' "D:\App\Settings" gives "D:\App\\Config\MySqlPathDrive.xml". When that file exists, the
        ' drive letter comes from Getcombodrivename; otherwise it comes from the Windows folder.
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            strFilePath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            ' Left(..., 2) keeps only the drive letter and colon, so "C:\Windows" gives "C:".
            strFilePath = Left(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If
        ' Only the folder is created when it is missing; the settings file itself is never written
        ' here.
        If fso.FolderExists(strFilePath) = False Then
            fso.CreateFolder(strFilePath)
        End If
        strFilePath = strFilePath & "\regGQSettingsFSBS.ini"

        If fso.FileExists(strFilePath) = True Then
            MySR = New StreamReader(strFilePath)
        Else
            ' A missing file means unregistered, and the shared flags are left untouched.
            Return False
        End If

        Dim MystrResult As String = MySR.ReadLine()
        ' IsCombo is set True before any key is checked. It stays True if the first line is empty,
        ' in which case the code falls through to the label and returns False.
        IsCombo = True
        If Len(MystrResult) > 0 Then
            ' Val of the first part selects the parameter set for all three scramble keys. Values
            ' in the gaps (for example 830000 to 830749) or outside 808750 to 874999 match no
            ' branch, so the scramble keys stay unassigned.
            Dim MyParts As Object = Split(MystrResult, "-", -1, CompareMethod.Text)
            If Val(MyParts(0)) >= 808750 And Val(MyParts(0)) < 830000 Then
                cdscrmKey = getScramblekeyNew6(MyParts(0), 8, 8756)
                regscrmkey = getScramblekeyNew6(MyParts(1), 6, 489)
                seriesscrmkey = getScramblekeyNew6(MyParts(2), 7, 67)
            ElseIf Val(MyParts(0)) >= 830750 And Val(MyParts(0)) < 855000 Then
                cdscrmKey = getScramblekeyNew6(MyParts(0), 6, 7985)
                regscrmkey = getScramblekeyNew6(MyParts(1), 3, 941)
                seriesscrmkey = getScramblekeyNew6(MyParts(2), 8, 88)
            ElseIf Val(MyParts(0)) >= 855750 And Val(MyParts(0)) < 875000 Then
                cdscrmKey = getScramblekeyNew6(MyParts(0), 3, 9145)
                regscrmkey = getScramblekeyNew6(MyParts(1), 8, 734)
                seriesscrmkey = getScramblekeyNew6(MyParts(2), 4, 71)

            End If
            MystrResult = MySR.ReadLine()
            MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
            RegNo = MyParts(0)
            RegSeries = MyParts(1)
            CdNo = MyParts(2)

            Dim cdkey As String
            Dim seriesKey As String
            Dim regkey As String
            cdkey = generatingKey6Combo(RegNo, cdscrmKey)
            seriesKey = generatingKey6Combo(RegSeries, regscrmkey)
            regkey = generatingKey6Combo(CdNo, seriesscrmkey)

            ' The third line holds the expected keys. Both sides are trimmed and upper-cased, and
            ' all three must match; And does not short-circuit, so every comparison runs.
            MystrResult = MySR.ReadLine()
            MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
            If UCase(Trim(cdkey)) = UCase(Trim(MyParts(0))) And UCase(Trim(seriesKey)) = UCase(Trim(MyParts(1))) And UCase(Trim(regkey)) = UCase(Trim(MyParts(2))) Then
                RegisteredForGDN = True
                IsCombo = True
                IsComboSingleUser = True
                Return RegisteredForGDN

            Else
                RegisteredForGDN = False
                IsCombo = False
                IsComboSingleUser = False
                Return RegisteredForGDN

            End If
        End If
Err_Renamed:

    End Function


#Region "Combo 2018"

    ''' <summary>
    ''' Checks the 2018 edition. It prefers regGQSettings2223BS.ini and falls back to
    ''' regGQSettingsENBS.ini. The raw first and second lines are handed back through CDNo and
    ''' RegNo, and any exception is logged and gives False.
    ''' </summary>
    Private Function RegistrySettingsCombo2018(ByVal TDSPath As String, ByRef RegNo As String, ByRef CDNo As String) As Boolean
        Try

            Dim RegisteredForGDN As Boolean

            Dim fso As Scripting.FileSystemObject
            fso = New Scripting.FileSystemObject

            Dim strFilePath As String
            Dim cdNoPart As String
            Dim RegSeries As String
            Dim regNoPart As String
            Dim cdscrmKey As String
            Dim regscrmkey As String
            Dim seriesscrmkey As String

            If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
                strFilePath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
            Else
                ' GetPathRoot on the system directory plus a separator yields a root such as
                ' "C:\", and Left(..., 2) keeps "C:".
                strFilePath = Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
            End If

            If fso.FolderExists(strFilePath) = False Then
                fso.CreateFolder(strFilePath)
            End If
            Dim strFilePath1 As String = strFilePath & "\regGQSettingsENBS.ini"
            strFilePath = strFilePath & "\regGQSettings2223BS.ini"
            CreateLog("Step 11", "RegistrySettingsCombo2018 ,strFilePath : " & strFilePath, "Generatefile")
            Dim MySR As StreamReader
            If fso.FileExists(strFilePath) = True Then
                MySR = New StreamReader(strFilePath)
            ElseIf fso.FileExists(strFilePath1) = True Then
                MySR = New StreamReader(strFilePath1)
            Else
                RegisteredForGDN = False
                ' The jump to L skips the Return, so the function ends with the default False and
                ' leaves CDNo and RegNo unchanged.
                GoTo L
            End If
            ' The log always shows the primary path, even when the fallback file was the one
            ' opened.
            CreateLog("Step 12", "RegistrySettingsCombo2018 ,strFilePath : " & strFilePath, "Generatefile")
            Dim MystrResult As String = MySR.ReadLine()
            ' CDNo receives the whole first line, not a single part of it.
            CDNo = MystrResult
            IsCombo = True
            If Len(MystrResult) > 0 Then
                Dim MyParts As Object = Split(MystrResult, "-", -1, CompareMethod.Text)
                ' Only 811700 to 829999 produces scramble keys. Outside that range
                ' RegisteredForGDN is set False, but the remaining lines are still read and
                ' compared, and that comparison decides the result.
                If Val(MyParts(0)) >= 811700 And Val(MyParts(0)) < 830000 Then
                    cdscrmKey = getScramblekeyNew_2018(MyParts(0), 6, 7382)
                    regscrmkey = getScramblekeyNew_2018(MyParts(1), 9, 198)
                    seriesscrmkey = getScramblekeyNew_2018(MyParts(2), 8, 47)
                Else
                    RegisteredForGDN = False
                End If
                MystrResult = MySR.ReadLine()
                ' RegNo receives the whole second line before it is split.
                RegNo = MystrResult
                MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
                cdNoPart = MyParts(0)
                RegSeries = MyParts(1)
                regNoPart = MyParts(2)

                Dim cdkey As String
                Dim seriesKey As String
                Dim regkey As String
                cdkey = generatingKey6Combo_2018(cdNoPart, cdscrmKey)
                seriesKey = generatingKey6Combo_2018(RegSeries, regscrmkey)
                regkey = generatingKey6Combo_2018(regNoPart, seriesscrmkey)

                MystrResult = MySR.ReadLine()
                MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
                If UCase(Trim(cdkey)) = UCase(Trim(MyParts(0))) And UCase(Trim(seriesKey)) = UCase(Trim(MyParts(1))) And UCase(Trim(regkey)) = UCase(Trim(MyParts(2))) Then
                    RegisteredForGDN = True
                    IsCombo = True
                    IsComboSingleUser = True

                Else
                    RegisteredForGDN = False
                    IsCombo = False
                    IsComboSingleUser = False

                End If
            End If
            CreateLog("Step 13", "RegistrySettingsCombo2018 : " & RegisteredForGDN, "Generatefile")
            Return RegisteredForGDN
L:
        Catch ex As Exception
            ' Assigning to the function name sets the return value. The shared flags keep whatever
            ' they held when the exception occurred.
            RegistrySettingsCombo2018 = False
            CreateLog(ex, "RegistrySettingsCombo2018", "RegistrySettingsCombo2018 = False")
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Checks the 2019 file regGQSettingsNTBS.ini with the same range, parameters and key
    ''' generators as the 2018 check. It has no ByRef outputs and no logging on the normal path.
    ''' </summary>
    Private Function RegistrySettingsCombo2019(ByVal TDSPath As String) As Boolean
        Try
            Dim RegisteredForGDN As Boolean

            Dim fso As Scripting.FileSystemObject
            fso = New Scripting.FileSystemObject

            Dim strFilePath As String
            Dim CdNo As String
            Dim RegSeries As String
            Dim regNo As String

            Dim cdscrmKey As String
            Dim regscrmkey As String
            Dim seriesscrmkey As String

            If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
                strFilePath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
            Else
                strFilePath = Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
            End If

            If fso.FolderExists(strFilePath) = False Then
                fso.CreateFolder(strFilePath)
            End If

            strFilePath = strFilePath & "\regGQSettingsNTBS.ini"
            Dim MySR As StreamReader

            If fso.FileExists(strFilePath) = True Then
                MySR = New StreamReader(strFilePath)

            Else
                RegisteredForGDN = False
                ' Exit Function returns the default False without touching the flags.
                Exit Function

            End If

            Dim MystrResult As String = MySR.ReadLine()
            IsCombo = True
            If Len(MystrResult) > 0 Then
                Dim MyParts As Object = Split(MystrResult, "-", -1, CompareMethod.Text)
                If Val(MyParts(0)) >= 811700 And Val(MyParts(0)) < 830000 Then
                    cdscrmKey = getScramblekeyNew_2018(MyParts(0), 6, 7382)
                    regscrmkey = getScramblekeyNew_2018(MyParts(1), 9, 198)
                    seriesscrmkey = getScramblekeyNew_2018(MyParts(2), 8, 47)

                Else
                    RegisteredForGDN = False


                End If
                MystrResult = MySR.ReadLine()

                MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
                CdNo = MyParts(0)
                RegSeries = MyParts(1)
                regNo = MyParts(2)

                Dim cdkey As String
                Dim seriesKey As String
                Dim regkey As String
                cdkey = generatingKey6Combo_2018(CdNo, cdscrmKey)
                seriesKey = generatingKey6Combo_2018(RegSeries, regscrmkey)
                regkey = generatingKey6Combo_2018(regNo, seriesscrmkey)

                MystrResult = MySR.ReadLine()
                MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
                If UCase(Trim(cdkey)) = UCase(Trim(MyParts(0))) And UCase(Trim(seriesKey)) = UCase(Trim(MyParts(1))) And UCase(Trim(regkey)) = UCase(Trim(MyParts(2))) Then
                    RegisteredForGDN = True
                    IsCombo = True
                    IsComboSingleUser = True

                Else
                    RegisteredForGDN = False
                    IsCombo = False
                    IsComboSingleUser = False

                End If

            End If
            ' RegisteredForGDN can be True only when all three generated keys matched the third
            ' line.
            Return RegisteredForGDN

        Catch ex As Exception
            RegistrySettingsCombo2019 = False
            CreateLog(ex, "RegistrySettingsCombo2019", "RegistrySettingsCombo2019 = False")
        End Try
        ' Reached only after the Catch block, so the result stays False.
        RegistrySettingsCombo2019 = False
    End Function

    ''' <summary>
    ''' Checks the 2017 file regGQSettingsSEBS.ini using getScramblekeyNew6 with its own parameter
    ''' set. Error handling and early returns follow the 2015 check.
    ''' </summary>
    Private Function RegistrySettingsCombo2017(ByVal TDSPath As String) As Boolean
        On Error GoTo Err_Renamed
        Dim RegisteredForGDN As Boolean

        Dim fso As Scripting.FileSystemObject
        fso = New Scripting.FileSystemObject

        Dim strFilePath As String
        Dim RegNo As String
        Dim CdNo As String
        Dim RegSeries As String
        Dim cdscrmKey As String
        Dim regscrmkey As String
        Dim seriesscrmkey As String
        Dim MySR As StreamReader
        If fso.FileExists(Replace(TDSPath, "Settings", "") & "\Config\MySqlPathDrive.xml") Then
            strFilePath = Getcombodrivename(TDSPath) & ":\Program Files\MySQL\MySQL Server 5.0\Settings"
        Else
            strFilePath = Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 2) & "\Program Files\MySQL\MySQL Server 5.0\Settings"
        End If
        If fso.FolderExists(strFilePath) = False Then
            fso.CreateFolder(strFilePath)
        End If
        strFilePath = strFilePath & "\regGQSettingsSEBS.ini"

        If fso.FileExists(strFilePath) = True Then
            MySR = New StreamReader(strFilePath)
        Else
            Return False
        End If

        Dim MystrResult As String = MySR.ReadLine()
        IsCombo = True
        If Len(MystrResult) > 0 Then
            Dim MyParts As Object = Split(MystrResult, "-", -1, CompareMethod.Text)
            ' This range, 810300 to 811699, lies just below the one accepted by the 2018 and 2019
            ' checks. Any other value leaves the scramble keys unassigned while the later lines
            ' are still compared.
            If Val(MyParts(0)) >= 810300 And Val(MyParts(0)) < 811700 Then
                cdscrmKey = getScramblekeyNew6(MyParts(0), 7, 8563)
                regscrmkey = getScramblekeyNew6(MyParts(1), 4, 951)
                seriesscrmkey = getScramblekeyNew6(MyParts(2), 6, 98)
            Else
                RegisteredForGDN = False
            End If
            MystrResult = MySR.ReadLine()
            MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
            RegNo = MyParts(0)
            RegSeries = MyParts(1)
            CdNo = MyParts(2)

            Dim cdkey As String
            Dim seriesKey As String
            Dim regkey As String
            ' As in the 2015 check, the first part of the second line goes with the first scramble
            ' key, the second with the second, and the third with the third.
            cdkey = generatingKey6Combo(RegNo, cdscrmKey)
            seriesKey = generatingKey6Combo(RegSeries, regscrmkey)
            regkey = generatingKey6Combo(CdNo, seriesscrmkey)

            MystrResult = MySR.ReadLine()
            MyParts = Split(MystrResult, "-", -1, CompareMethod.Text)
            If UCase(Trim(cdkey)) = UCase(Trim(MyParts(0))) And UCase(Trim(seriesKey)) = UCase(Trim(MyParts(1))) And UCase(Trim(regkey)) = UCase(Trim(MyParts(2))) Then
                RegisteredForGDN = True
                IsCombo = True
                IsComboSingleUser = True
                Return RegisteredForGDN

            Else
                RegisteredForGDN = False
                IsCombo = False
                IsComboSingleUser = False
                Return RegisteredForGDN

            End If
        End If
Err_Renamed:
    End Function
End Module
