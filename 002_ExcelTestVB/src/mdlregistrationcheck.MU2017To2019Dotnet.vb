' Checks whether a registration settings file for one of three product generations holds a
' consistent key set, returning True only when it does. Each function finds the first existing
' .ini file from a fixed list of locations and opens two readers on it. One reader skips three
' lines and stores the fourth, through Val, in the shared NoofUser. The other reads three
' dash-separated lines: the first is transformed with getScramblekeyNew6, then combined with the
' second through generatingKey6, and the results must equal the third line's parts. The shared
' IsCombo is reset on each parse, and the 2018 and 2019 checks also set ServerDotnet.
Imports System.IO

Partial Module mdlregistrationcheck
    ''' <summary>
    ''' Set to True only when RegistrySettingsMU2018Dotnet or RegistrySettingsMU2019Dotnet finds
    ''' matching keys. It is reset to False once a file is found, but keeps its earlier value if no
    ''' file exists, because those functions return before the reset.
    ''' </summary>
    Public ServerDotnet As Boolean

#Region "TDS server registry details"
    ''' <summary>
    ''' Looks for regGQSettingsSEBM.ini in TDSPath, then in one fixed folder on the Windows drive.
    ''' Unlike the later checks, it passes NoofUser as the count argument for the third key part.
    ''' </summary>
    Private Function RegistrySettingsMU2017(ByVal TDSPath As String) As Boolean
        ' Any runtime error jumps to the handler and yields False. Examples are a line with fewer
        ' than three dash parts or a file that cannot be opened.
        On Error GoTo ErrRegistrySettings
        Dim objFso As New Scripting.FileSystemObject
        Dim objFile As StreamReader
        Dim instMu As String
        Dim slno As String
        Dim deno As String
        Dim IsCentPath As String
        IsCentPath = TDSPath + "\regGQSettingsSEBM.ini"
        If Not objFso.FileExists(IsCentPath) Then
            ' Left(..., 2) keeps only the drive, so a Windows folder of "C:\Windows" gives "C:"
            ' and the fallback path is rooted on that drive.
            IsCentPath = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\MySQL\MySQL Server 5.0\Settings\regGQSettingsSEBM.ini"
        End If
        If objFso.FileExists(IsCentPath) Then
            ' objFile and newline are separate readers on the same file, so reading four lines
            ' through newline does not move objFile, which still starts at the first line.
            objFile = New StreamReader(IsCentPath)
            Dim newline As StreamReader = New StreamReader(IsCentPath)
            newline.ReadLine()
            newline.ReadLine()
            newline.ReadLine()
            ' Val takes the leading number of the fourth line, so "12 users" gives 12. A
            ' non-numeric or missing line gives 0. NoofUser is updated whether or not the keys
            ' later match.
            NoofUser = Val(newline.ReadLine())
            newline.Close()
            newline.Dispose()
        Else
            Return False
        End If
        Dim strLine As String
        strLine = objFile.ReadLine()
        ' IsCombo is cleared before parsing, so a failed or empty file never leaves it set from an
        ' earlier call.
        IsCombo = False
        ' If the first line is empty, nothing is compared and the function ends with its default
        ' result of False. objFile is still closed below.
        If Len(strLine) > 0 Then
            Dim strIN As Object

            ' Split with a limit of -1 keeps every dash-separated part. The code below reads
            ' indexes 0 to 2, so a line with only two parts raises an error and goes to the
            ' handler.
            strIN = Split(strLine, "-", -1, CompareMethod.Text)

            ' Each part of the first line is passed to getScramblekeyNew6 with its own pair of
            ' fixed arguments. The results feed generatingKey6 below.
            instMu = getScramblekeyNew6(strIN(0), 4, 6576)
            slno = getScramblekeyNew6(strIN(1), 6, 589)
            deno = getScramblekeyNew6(strIN(2), NoofUser, 5)

            strLine = objFile.ReadLine()
            strIN = Split(strLine, "-", -1, CompareMethod.Text)

            Dim strIN0 As String = strIN(0)
            Dim strIN1 As String = strIN(1)
            Dim strIN2111 As String = strIN(2)

            ' Each part of the second line is combined with the matching scrambled part from the
            ' first line. Position matters: part 0 pairs with part 0, and so on.
            Dim instMu1 As String = generatingKey6(strIN0, instMu)
            Dim slno1 As String = generatingKey6(strIN1, slno)
            Dim deno1 As String = generatingKey6(strIN2111, deno)

            strLine = objFile.ReadLine()
            strIN = Split(strLine, "-", -1, CompareMethod.Text)
            ' The comparison trims and upper-cases both sides, so " ab1" matches "AB1". All three
            ' parts must match. Because And is not short-circuiting, all three comparisons are
            ' evaluated.
            If UCase(Trim(instMu1)) = UCase(Trim(strIN(0))) And UCase(Trim(slno1)) = UCase(Trim(strIN(1))) And UCase(Trim(deno1)) = UCase(Trim(strIN(2))) Then
                RegistrySettingsMU2017 = True
            Else
                RegistrySettingsMU2017 = False
            End If
        End If
        ' Only objFile is closed here; the newline reader was already closed after NoofUser was
        ' read.
        objFile.Close()
        objFso = Nothing
        Exit Function
' Reached through On Error from any failing step, so the result is False.
ErrRegistrySettings:
        Return False
    End Function

    ''' <summary>
    ''' Finds regGQSettingsENBM.ini in up to eight candidate folders, validates it the same way as
    ''' the 2017 check, and sets ServerDotnet to match the result.
    ''' </summary>
    Private Function RegistrySettingsMU2018Dotnet(ByVal TDSPath As String) As Boolean
        On Error GoTo ErrRegistrySettings
        Dim objFso As New Scripting.FileSystemObject
        Dim objFile As StreamReader
        Dim instMu As String
        Dim slno As String
        Dim deno As String
        Dim k As Integer
        Dim IsCentPath, IsCentPath1, LClWndowx86, LClWndowx64, LClWndowx6486, LClWndowx8664, GClWndowx6486, GClWndowx8664 As String

        ' Replace removes every occurrence of "Settings" from TDSPath, so "D:\App\Settings"
        ' becomes "D:\App\" before "\Config\MySqlPathDrive.xml" is appended. Only when that file
        ' exists are the drive-specific and extra candidate folders built.
        If objFso.FileExists(Replace(TDSPath, "Settings", "") + "\Config\MySqlPathDrive.xml") Then

            ' The value returned by Getcombodrivename is followed by ":", so it serves as the
            ' drive letter for the first two and last two candidates.
            IsCentPath = Getcombodrivename(TDSPath) + ":\Program Files\Brasatia\Web-E-TDSServer\Settings"
            IsCentPath1 = Getcombodrivename(TDSPath) + ":\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
            GClWndowx6486 = Getcombodrivename(TDSPath) + ":\Program Files (x86)\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
            GClWndowx8664 = Getcombodrivename(TDSPath) + ":\Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"

            ' These four candidates are built on the drive of the Windows folder, taken with
            ' Left(..., 2) as in the 2017 check.
            LClWndowx64 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\Brasatia\Web-E-TDSServer\Settings"
            LClWndowx6486 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
            LClWndowx8664 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files (x86)\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
            LClWndowx86 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
        Else
            ' Without the config file, only the two Windows-drive folders are set as candidates.
            IsCentPath = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\Brasatia\Web-E-TDSServer\Settings"
            IsCentPath1 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
        End If

        ' The same file name is appended to every candidate, so the candidates differ only in
        ' folder.
        IsCentPath += "\regGQSettingsENBM.ini"
        IsCentPath1 += "\regGQSettingsENBM.ini"
        LClWndowx64 += "\regGQSettingsENBM.ini"
        LClWndowx6486 += "\regGQSettingsENBM.ini"
        LClWndowx8664 += "\regGQSettingsENBM.ini"
        LClWndowx86 += "\regGQSettingsENBM.ini"
        GClWndowx6486 += "\regGQSettingsENBM.ini"
        GClWndowx8664 += "\regGQSettingsENBM.ini"


        ' Candidates are tried in a fixed order, and the first existing one wins: IsCentPath,
        ' IsCentPath1, the four LClWndow paths, then the two GClWndow paths. Each branch reads
        ' NoofUser from the fourth line in the same way.
        If objFso.FileExists(IsCentPath) Then
            objFile = New StreamReader(IsCentPath)
            Dim newline As StreamReader = New StreamReader(IsCentPath)
            newline.ReadLine()
            newline.ReadLine()
            newline.ReadLine()
            NoofUser = Val(newline.ReadLine())
            newline.Close()
            newline.Dispose()
        Else
            If objFso.FileExists(IsCentPath1) Then
                objFile = New StreamReader(IsCentPath1)
                Dim newline As StreamReader = New StreamReader(IsCentPath1)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx64) Then
                objFile = New StreamReader(LClWndowx64)
                Dim newline As StreamReader = New StreamReader(LClWndowx64)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx6486) Then
                objFile = New StreamReader(LClWndowx6486)
                Dim newline As StreamReader = New StreamReader(LClWndowx6486)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx8664) Then
                objFile = New StreamReader(LClWndowx8664)
                Dim newline As StreamReader = New StreamReader(LClWndowx8664)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx86) Then
                objFile = New StreamReader(LClWndowx86)
                Dim newline As StreamReader = New StreamReader(LClWndowx86)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(GClWndowx6486) Then
                objFile = New StreamReader(GClWndowx6486)
                Dim newline As StreamReader = New StreamReader(GClWndowx6486)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(GClWndowx8664) Then
                objFile = New StreamReader(GClWndowx8664)
                Dim newline As StreamReader = New StreamReader(GClWndowx8664)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            Else
                ' When no candidate exists, the function returns False before IsCombo and
                ' ServerDotnet are touched.
                Return False
            End If
        End If
        Dim strLine As String
        strLine = objFile.ReadLine()
        IsCombo = False
        ' ServerDotnet is reset here, so any file that is found but empty, fails to match, or
        ' raises an error after this line leaves it False.
        ServerDotnet = False
        If Len(strLine) > 0 Then
            Dim strIN As Object

            strIN = Split(strLine, "-", -1, CompareMethod.Text)

            ' These scramble arguments differ from the 2017 check's arguments, so a file generated
            ' for one version does not match the other's expected values.
            instMu = getScramblekeyNew6(strIN(0), 4, 6589)
            slno = getScramblekeyNew6(strIN(1), 6, 555)
            ' The count argument here is the local k rather than NoofUser as in the 2017 check.
            deno = getScramblekeyNew6(strIN(2), k, 5)

            strLine = objFile.ReadLine()
            strIN = Split(strLine, "-", -1, CompareMethod.Text)

            Dim strIN0 As String = strIN(0)
            Dim strIN1 As String = strIN(1)
            Dim strIN2111 As String = strIN(2)

            Dim instMu1 As String = generatingKey6(strIN0, instMu)
            Dim slno1 As String = generatingKey6(strIN1, slno)
            Dim deno1 As String = generatingKey6(strIN2111, deno)

            strLine = objFile.ReadLine()
            strIN = Split(strLine, "-", -1, CompareMethod.Text)
            ' A full match on all three trimmed, case-insensitive parts sets both the result and
            ' ServerDotnet to True.
            If UCase(Trim(instMu1)) = UCase(Trim(strIN(0))) And UCase(Trim(slno1)) = UCase(Trim(strIN(1))) And UCase(Trim(deno1)) = UCase(Trim(strIN(2))) Then
                RegistrySettingsMU2018Dotnet = True
                ServerDotnet = True
            Else
                RegistrySettingsMU2018Dotnet = False
                ServerDotnet = False
            End If
        End If
        ' Closes the key reader on the normal path; the error path returns without reaching this.
        objFile.Close()
        objFso = Nothing
        Exit Function
ErrRegistrySettings:
        Return False
    End Function

    ''' <summary>
    ''' Same search order, parsing and scramble arguments as RegistrySettingsMU2018Dotnet, but the
    ''' candidate file name is regGQSettingsNTBM.ini.
    ''' </summary>
    Private Function RegistrySettingsMU2019Dotnet(ByVal TDSPath As String) As Boolean
        On Error GoTo ErrRegistrySettings
        Dim objFso As New Scripting.FileSystemObject
        Dim objFile As StreamReader
        Dim instMu As String
        Dim slno As String
        Dim deno As String
        Dim k As Integer
        Dim IsCentPath, IsCentPath1, LClWndowx86, LClWndowx64, LClWndowx6486, LClWndowx8664, GClWndowx6486, GClWndowx8664 As String

        ' As in the 2018 check, the extra drive-specific candidates exist only when the config
        ' file is found after "Settings" is removed from TDSPath.
        If objFso.FileExists(Replace(TDSPath, "Settings", "") + "\Config\MySqlPathDrive.xml") Then

            IsCentPath = Getcombodrivename(TDSPath) + ":\Program Files\Brasatia\Web-E-TDSServer\Settings"
            IsCentPath1 = Getcombodrivename(TDSPath) + ":\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
            GClWndowx6486 = Getcombodrivename(TDSPath) + ":\Program Files (x86)\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
            GClWndowx8664 = Getcombodrivename(TDSPath) + ":\Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"

            LClWndowx64 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\Brasatia\Web-E-TDSServer\Settings"
            LClWndowx6486 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
            LClWndowx8664 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files (x86)\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
            LClWndowx86 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\Brasatia Galretec Pvt. Ltd\web E-TDS GoldQuarterly\Settings"
        Else
            IsCentPath = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files\Brasatia\Web-E-TDSServer\Settings"
            IsCentPath1 = Left(objFso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder), 2) + "\Program Files (x86)\Brasatia\Web-E-TDSServer\Settings"
        End If
        ' Only this file name separates the 2019 check from the 2018 one.
        IsCentPath += "\regGQSettingsNTBM.ini"
        IsCentPath1 += "\regGQSettingsNTBM.ini"
        LClWndowx64 += "\regGQSettingsNTBM.ini"
        LClWndowx6486 += "\regGQSettingsNTBM.ini"
        LClWndowx8664 += "\regGQSettingsNTBM.ini"
        LClWndowx86 += "\regGQSettingsNTBM.ini"
        GClWndowx6486 += "\regGQSettingsNTBM.ini"
        GClWndowx8664 += "\regGQSettingsNTBM.ini"

        ' First existing candidate wins, in the same order as the 2018 check. NoofUser comes from
        ' the fourth line.
        If objFso.FileExists(IsCentPath) Then
            objFile = New StreamReader(IsCentPath)
            Dim newline As StreamReader = New StreamReader(IsCentPath)
            newline.ReadLine()
            newline.ReadLine()
            newline.ReadLine()
            NoofUser = Val(newline.ReadLine())
            newline.Close()
            newline.Dispose()
        Else
            If objFso.FileExists(IsCentPath1) Then
                objFile = New StreamReader(IsCentPath1)
                Dim newline As StreamReader = New StreamReader(IsCentPath1)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx64) Then
                objFile = New StreamReader(LClWndowx64)
                Dim newline As StreamReader = New StreamReader(LClWndowx64)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx6486) Then
                objFile = New StreamReader(LClWndowx6486)
                Dim newline As StreamReader = New StreamReader(LClWndowx6486)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx8664) Then
                objFile = New StreamReader(LClWndowx8664)
                Dim newline As StreamReader = New StreamReader(LClWndowx8664)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(LClWndowx86) Then
                objFile = New StreamReader(LClWndowx86)
                Dim newline As StreamReader = New StreamReader(LClWndowx86)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(GClWndowx6486) Then
                objFile = New StreamReader(GClWndowx6486)
                Dim newline As StreamReader = New StreamReader(GClWndowx6486)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            ElseIf objFso.FileExists(GClWndowx8664) Then
                objFile = New StreamReader(GClWndowx8664)
                Dim newline As StreamReader = New StreamReader(GClWndowx8664)
                newline.ReadLine()
                newline.ReadLine()
                newline.ReadLine()
                NoofUser = Val(newline.ReadLine())
                newline.Close()
                newline.Dispose()
            Else
                Return False
            End If
        End If
        Dim strLine As String
        strLine = objFile.ReadLine()
        IsCombo = False
        ' IsCombo and ServerDotnet are cleared only after a file has been found.
        ServerDotnet = False
        If Len(strLine) > 0 Then
            Dim strIN As Object
            strIN = Split(strLine, "-", -1, CompareMethod.Text)

            ' These arguments are identical to the 2018 check's, so both versions derive the same
            ' expected values from the same key lines.
            instMu = getScramblekeyNew6(strIN(0), 4, 6589)
            slno = getScramblekeyNew6(strIN(1), 6, 555)
            deno = getScramblekeyNew6(strIN(2), k, 5)

            strLine = objFile.ReadLine()
            strIN = Split(strLine, "-", -1, CompareMethod.Text)

            Dim strIN0 As String = strIN(0)
            Dim strIN1 As String = strIN(1)
            Dim strIN2111 As String = strIN(2)

            Dim instMu1 As String = generatingKey6(strIN0, instMu)
            Dim slno1 As String = generatingKey6(strIN1, slno)
            Dim deno1 As String = generatingKey6(strIN2111, deno)

            strLine = objFile.ReadLine()
            strIN = Split(strLine, "-", -1, CompareMethod.Text)
            ' Both the function result and ServerDotnet follow this three-part comparison.
            If UCase(Trim(instMu1)) = UCase(Trim(strIN(0))) And UCase(Trim(slno1)) = UCase(Trim(strIN(1))) And UCase(Trim(deno1)) = UCase(Trim(strIN(2))) Then
                RegistrySettingsMU2019Dotnet = True
                ServerDotnet = True
            Else
                RegistrySettingsMU2019Dotnet = False
                ServerDotnet = False
            End If
        End If
        objFile.Close()
        objFso = Nothing
        Exit Function
' Any error from opening, reading or indexing a missing part ends here with False.
ErrRegistrySettings:
        Return False
    End Function
#End Region

End Module
