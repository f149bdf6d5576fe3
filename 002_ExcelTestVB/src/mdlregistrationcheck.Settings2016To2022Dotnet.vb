Imports System.IO

Partial Module mdlregistrationcheck
    ''' <summary>
    ''' Checks the registration file regGQSettingsSSBS.ini under TDSPath and returns True only when
    ''' it holds a consistent three-line set. Line one gives three scramble seeds, line two gives
    ''' three values, and line three gives the expected keys. Every early exit and every runtime
    ''' error returns the default False.
    ''' </summary>
    Private Function RegistrySettings2016(ByVal TDSPath As String) As Boolean
        ' Any runtime error jumps to ErrHand at the end, so the function returns False. This
        ' covers a line with fewer than three dash-separated parts (index out of range) and an
        ' unreadable file.
        On Error GoTo ErrHand
        Dim objFSO As New Scripting.FileSystemObject
        Dim strFileName As String = TDSPath + "\regGQSettingsSSBS" + ".ini"
        Dim objStreamFile As StreamReader
        ' A missing file leaves IsCombo untouched and returns False. IsCombo is only reset once a
        ' file has actually been opened.
        If objFSO.FileExists(strFileName) Then
            objStreamFile = New StreamReader(strFileName)
        Else
            Exit Function
        End If

        Dim txtRead As String = objStreamFile.ReadLine()

        IsCombo = False

        ' Len of a Nothing line, as at end of file, is 0. So an empty file and an empty first line
        ' both end here with False.
        If (Len(txtRead) <= 0) Then
            Exit Function
        End If

        Dim arrData() As String

        ' Each of the three lines must split on "-" into at least three parts. Extra parts are
        ' ignored, and fewer parts raise an error that lands in ErrHand.
        arrData = Split(txtRead, "-")
        Dim scramkey1, scramkey2, scramkey3 As String

        ' Each seed part goes through getScramblekeyNew6 with its own pair of integer arguments.
        ' The resulting scramble key is paired by position with the value of the same index on
        ' line two.
        scramkey1 = getScramblekeyNew6(Trim(arrData(0)), 8, 2508)
        scramkey2 = getScramblekeyNew6(Trim(arrData(1)), 2, 203)
        scramkey3 = getScramblekeyNew6(Trim(arrData(2)), 3, 6)

        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        Dim CDValue1, CDValue2, CDValue3 As String
        CDValue1 = Trim(arrData(0))
        CDValue2 = Trim(arrData(1))
        CDValue3 = Trim(arrData(2))
        Dim key1, key3, key2 As String


        ' Each value from line two is combined with the scramble key at the same position. This
        ' gives the key expected on line three.
        key1 = generatingKey6(CDValue1, scramkey1)
        key2 = generatingKey6(CDValue2, scramkey2)
        key3 = generatingKey6(CDValue3, scramkey3)


        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        ' All three positions must match after trimming and upper-casing, so the comparison is
        ' case-insensitive. And evaluates all three comparisons; there is no short-circuit.
        If UCase(Trim((key1))) = UCase(Trim(arrData(0))) And UCase(Trim(key2)) = UCase(Trim(arrData(1))) And UCase(Trim(key3)) = UCase(Trim(arrData(2))) Then

            Return True
        Else

            Return False
        End If

        Exit Function
ErrHand:
    End Function
    ''' <summary>
    ''' Uses the same three-line check as RegistrySettings2016, but reads regGQSettingsSEBS.ini with
    ''' different scramble arguments. It also hands the raw first and second lines back to the
    ''' caller through CDNo and RegNo.
    ''' </summary>
    Private Function RegistrySettings2017(ByVal TDSPath As String, ByRef RegNo As String, ByRef CDNo As String) As Boolean
        On Error GoTo ErrHand
        Dim objFSO As New Scripting.FileSystemObject
        Dim strFileName As String = TDSPath + "\regGQSettingsSEBS" + ".ini"
        Dim objStreamFile As StreamReader
        If objFSO.FileExists(strFileName) Then
            objStreamFile = New StreamReader(strFileName)
        Else
            Exit Function
        End If

        Dim txtRead As String = objStreamFile.ReadLine()
        ' CDNo is assigned before the empty-line check. A caller therefore receives the raw first
        ' line, possibly empty or Nothing, even when the function returns False.
        CDNo = txtRead
        IsCombo = False

        If (Len(txtRead) <= 0) Then
            Exit Function
        End If

        Dim arrData() As String

        arrData = Split(txtRead, "-")
        Dim scramkey1, scramkey2, scramkey3 As String

        ' The integer pairs differ from RegistrySettings2016. A file that is valid for one of the
        ' two functions is not assumed to pass the other.
        scramkey1 = getScramblekeyNew6(Trim(arrData(0)), 7, 2507)
        scramkey2 = getScramblekeyNew6(Trim(arrData(1)), 1, 204)
        scramkey3 = getScramblekeyNew6(Trim(arrData(2)), 4, 7)

        txtRead = objStreamFile.ReadLine()
        ' RegNo receives the untrimmed second line before it is split. An error later in the
        ' function still leaves RegNo set.
        RegNo = txtRead
        arrData = Split(txtRead, "-")

        Dim CDValue1, CDValue2, CDValue3 As String
        CDValue1 = Trim(arrData(0))
        CDValue2 = Trim(arrData(1))
        CDValue3 = Trim(arrData(2))
        Dim key1, key3, key2 As String


        key1 = generatingKey6(CDValue1, scramkey1)
        key2 = generatingKey6(CDValue2, scramkey2)
        key3 = generatingKey6(CDValue3, scramkey3)


        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        If UCase(Trim((key1))) = UCase(Trim(arrData(0))) And UCase(Trim(key2)) = UCase(Trim(arrData(1))) And UCase(Trim(key3)) = UCase(Trim(arrData(2))) Then

            Return True
        Else

            Return False
        End If

        Exit Function
ErrHand:
    End Function
    ''' <summary>
    ''' Probes four candidate files in a fixed order and validates the first one found. Errors are
    ''' handled with Try/Catch, and each stage is written to the log. The length of each line picks
    ''' between the GST_2018 and New6 routines.
    ''' </summary>
    Private Function RegistrySettings2022Dotnet(ByVal TDSPath As String, ByRef RegNo As String, ByRef CDNo As String) As Boolean
        Dim objFSO As New Scripting.FileSystemObject
        Try
            Dim strFileName2 As String = TDSPath + "\regGQSettings1819BS" + ".ini"
            Dim strFileName3 As String = TDSPath + "\regGQSettingsENBS" + ".ini"
            Dim strFileName4 As String = TDSPath + "\regGQSettings2223BS" + ".ini"
            Dim strFilePath As String = TDSPath + "\regGQSettingsTTTT" + ".ini"
            Dim objStreamFile As StreamReader
            ' Each CreateLog call passes a step label, a message and the caller name
            ' "SetLoginYearPrecedence". This lets a trace show how far the check got.
            CreateLog("Step A", "before strFilePath in RegistrySettings2022Dotnet :" + strFileName4, "SetLoginYearPrecedence")
            ' Precedence is 2223BS, then 1819BS, then TTTT, then ENBS. Only the first existing
            ' file is read, even if it later fails validation.
            If objFSO.FileExists(strFileName4) Then
                objStreamFile = New StreamReader(strFileName4)
                CreateLog("Step A", "after strFilePath true in RegistrySettings2022Dotnet :" + strFileName4, "SetLoginYearPrecedence")
            ElseIf objFSO.FileExists(strFileName2) Then
                objStreamFile = New StreamReader(strFileName2)
            ElseIf objFSO.FileExists(strFilePath) Then
                objStreamFile = New StreamReader(strFilePath)
            ElseIf objFSO.FileExists(strFileName3) Then
                objStreamFile = New StreamReader(strFileName3)
            Else

                ' With no candidate file present, the function logs and returns False. The ByRef
                ' outputs are left unchanged.
                RegistrySettings2022Dotnet = False
                CreateLog("Step A", "after strFilePath1 true RegistrySettings2022Dotnet :" & RegistrySettings2022Dotnet, "SetLoginYearPrecedence")
                Exit Function

            End If
            CreateLog("Step A", "before RegistrySettings2022Dotnet ", "SetLoginYearPrecedence")

            Dim txtRead As String = objStreamFile.ReadLine()
            CDNo = txtRead
            IsCombo = False

            ' An empty first line skips the whole check. The result then stays at its default
            ' False, and Step D still logs it.
            If (Len(txtRead) > 0) Then

                Dim arrData As Object

                ' Unlike the other functions, the parts are not trimmed before use. Surrounding
                ' spaces in the file therefore reach the scramble and key routines. arrData is
                ' typed Object, so indexing it is late-bound.
                arrData = Split(txtRead, "-", -1, CompareMethod.Text)
                Dim scramkey1, scramkey2, scramkey3 As String
                ' A length of exactly 23 selects the GST_2018 routine, for example three
                ' seven-character parts plus two dashes (7*3+2 = 23). Any other length uses
                ' getScramblekeyNew6 with the same integer arguments.
                If Len(txtRead) = 23 Then
                    scramkey1 = getScramblekeyGST_2018(arrData(0), 7, 2504)
                    scramkey2 = getScramblekeyGST_2018(arrData(1), 1, 205)
                    scramkey3 = getScramblekeyGST_2018(arrData(2), 4, 7)
                    CreateLog("Step B", "before RegistrySettings2022Dotnet,getScramblekey_2018 ", "SetLoginYearPrecedence")
                Else
                    scramkey1 = getScramblekeyNew6(arrData(0), 7, 2504)
                    scramkey2 = getScramblekeyNew6(arrData(1), 1, 205)
                    scramkey3 = getScramblekeyNew6(arrData(2), 4, 7)
                    CreateLog("Step B", "before RegistrySettings2022Dotnet ", "SetLoginYearPrecedence")
                End If


                txtRead = objStreamFile.ReadLine()
                RegNo = txtRead
                arrData = Split(txtRead, "-", -1, CompareMethod.Text)

                Dim CDValue1, CDValue2, CDValue3 As String
                CDValue1 = arrData(0)
                CDValue2 = arrData(1)
                CDValue3 = arrData(2)
                Dim key1, key3, key2 As String

                ' The key routine is chosen from the second line's own length, independently of
                ' the first line. A 23-character first line with a longer second line mixes
                ' GST_2018 scramble keys with generatingKey6.
                If Len(txtRead) = 23 Then
                    key1 = generatingKeyGST2018(CDValue1, scramkey1)
                    key2 = generatingKeyGST2018(CDValue2, scramkey2)
                    key3 = generatingKeyGST2018(CDValue3, scramkey3)
                    CreateLog("Step C", "before RegistrySettings2022Dotnet,generatingKeyGST2018 ", "SetLoginYearPrecedence")
                Else
                    key1 = generatingKey6(CDValue1, scramkey1)
                    key2 = generatingKey6(CDValue2, scramkey2)
                    key3 = generatingKey6(CDValue3, scramkey3)
                End If



                txtRead = objStreamFile.ReadLine()

                arrData = Split(txtRead, "-", -1, CompareMethod.Text)

                ' Comparison trims and upper-cases both sides. This offsets the untrimmed parts
                ' only on the comparison side, not inside key generation.
                If UCase(Trim((key1))) = UCase(Trim(arrData(0))) And UCase(Trim(key2)) = UCase(Trim(arrData(1))) And UCase(Trim(key3)) = UCase(Trim(arrData(2))) Then
                    RegistrySettings2022Dotnet = True

                Else
                    RegistrySettings2022Dotnet = False
                End If
            End If
            CreateLog("Step D", "After RegistrySettings2022Dotnet :" & RegistrySettings2022Dotnet, "SetLoginYearPrecedence")

        Catch ex As Exception
            RegistrySettings2022Dotnet = False

        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' Works like the non-23 branch of RegistrySettings2022Dotnet, with the same integer arguments
    ''' and trimmed parts. It probes three files in the order 2223BS, 1819BS, ENBS, without logging,
    ''' and always uses the New6 and key6 routines.
    ''' </summary>
    Private Function RegistrySettings2018Dotnet(ByVal TDSPath As String, ByRef RegNo As String, ByRef CDNo As String) As Boolean
        On Error GoTo ErrHand
        Dim objFSO As New Scripting.FileSystemObject
        Dim strFileName2 As String = TDSPath + "\regGQSettings1819BS" + ".ini"
        Dim strFileName3 As String = TDSPath + "\regGQSettingsENBS" + ".ini"
        Dim strFileName4 As String = TDSPath + "\regGQSettings2223BS" + ".ini"
        Dim objStreamFile As StreamReader
        ' The TTTT file is not among the candidates here. A directory holding only that file
        ' returns False.
        If objFSO.FileExists(strFileName4) Then
            objStreamFile = New StreamReader(strFileName4)
        ElseIf objFSO.FileExists(strFileName2) Then
            objStreamFile = New StreamReader(strFileName2)
        ElseIf objFSO.FileExists(strFileName3) Then
            objStreamFile = New StreamReader(strFileName3)
        Else
            Exit Function
        End If

        Dim txtRead As String = objStreamFile.ReadLine()
        ' As in RegistrySettings2017, CDNo and RegNo are set from the raw lines before validation
        ' finishes. Callers cannot treat them as validated unless the result is True.
        CDNo = txtRead
        IsCombo = False

        If (Len(txtRead) <= 0) Then
            Exit Function
        End If

        Dim arrData() As String

        arrData = Split(txtRead, "-")
        Dim scramkey1, scramkey2, scramkey3 As String

        scramkey1 = getScramblekeyNew6(Trim(arrData(0)), 7, 2504)
        scramkey2 = getScramblekeyNew6(Trim(arrData(1)), 1, 205)
        scramkey3 = getScramblekeyNew6(Trim(arrData(2)), 4, 7)

        txtRead = objStreamFile.ReadLine()
        RegNo = txtRead
        arrData = Split(txtRead, "-")

        Dim CDValue1, CDValue2, CDValue3 As String
        CDValue1 = Trim(arrData(0))
        CDValue2 = Trim(arrData(1))
        CDValue3 = Trim(arrData(2))
        Dim key1, key3, key2 As String


        key1 = generatingKey6(CDValue1, scramkey1)
        key2 = generatingKey6(CDValue2, scramkey2)
        key3 = generatingKey6(CDValue3, scramkey3)


        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        If UCase(Trim((key1))) = UCase(Trim(arrData(0))) And UCase(Trim(key2)) = UCase(Trim(arrData(1))) And UCase(Trim(key3)) = UCase(Trim(arrData(2))) Then
            Return True
        Else
            Return False
        End If

        Exit Function
ErrHand:
    End Function
    ''' <summary>
    ''' Checks 1819BS, then ENBS, with the same seeds and key routines as
    ''' RegistrySettings2018Dotnet. It returns only the Boolean result and reports no registration
    ''' lines.
    ''' </summary>
    Private Function RegistrySettings2019Dotnet(ByVal TDSPath As String) As Boolean
        On Error GoTo ErrHand
        Dim objFSO As New Scripting.FileSystemObject
        Dim strFileName As String = TDSPath + "\regGQSettings1819BS" + ".ini"
        Dim strFileName1 As String = TDSPath + "\regGQSettingsENBS" + ".ini"
        Dim objStreamFile As StreamReader
        ' When both files exist, 1819BS wins and ENBS is never consulted.
        If objFSO.FileExists(strFileName) Then
            objStreamFile = New StreamReader(strFileName)
        ElseIf objFSO.FileExists(strFileName1) Then
            objStreamFile = New StreamReader(strFileName1)
        Else
            Exit Function
        End If

        Dim txtRead As String = objStreamFile.ReadLine()


        IsCombo = False

        If (Len(txtRead) <= 0) Then
            Exit Function
        End If

        Dim arrData() As String

        arrData = Split(txtRead, "-")
        Dim scramkey1, scramkey2, scramkey3 As String

        ' These arguments match RegistrySettings2018Dotnet. A file accepted there passes here too,
        ' provided it is one of the two names probed.
        scramkey1 = getScramblekeyNew6(Trim(arrData(0)), 7, 2504)
        scramkey2 = getScramblekeyNew6(Trim(arrData(1)), 1, 205)
        scramkey3 = getScramblekeyNew6(Trim(arrData(2)), 4, 7)

        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        Dim CDValue1, CDValue2, CDValue3 As String
        CDValue1 = Trim(arrData(0))
        CDValue2 = Trim(arrData(1))
        CDValue3 = Trim(arrData(2))
        Dim key1, key3, key2 As String


        key1 = generatingKey6(CDValue1, scramkey1)
        key2 = generatingKey6(CDValue2, scramkey2)
        key3 = generatingKey6(CDValue3, scramkey3)


        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        If UCase(Trim((key1))) = UCase(Trim(arrData(0))) And UCase(Trim(key2)) = UCase(Trim(arrData(1))) And UCase(Trim(key3)) = UCase(Trim(arrData(2))) Then
            Return True
        Else

            Return False
        End If

        Exit Function
ErrHand:
    End Function
    ''' <summary>
    ''' Checks 1718BS, then SEBS, using the integer arguments of RegistrySettings2017 rather than
    ''' those of the 2018 and 2019 variants. It returns only the Boolean result.
    ''' </summary>
    Private Function RegistrySettings2017Dotnet(ByVal TDSPath As String) As Boolean
        On Error GoTo ErrHand
        Dim objFSO As New Scripting.FileSystemObject
        Dim strFileName As String = TDSPath + "\regGQSettings1718BS" + ".ini"
        Dim strFileName1 As String = TDSPath + "\regGQSettingsSEBS" + ".ini"
        Dim objStreamFile As StreamReader
        ' Because SEBS is the fallback name, a SEBS file alone gives the same verdict as
        ' RegistrySettings2017, which reads that file with identical arguments.
        If objFSO.FileExists(strFileName) Then
            objStreamFile = New StreamReader(strFileName)
        ElseIf objFSO.FileExists(strFileName1) Then
            objStreamFile = New StreamReader(strFileName1)
        Else
            Exit Function
        End If

        Dim txtRead As String = objStreamFile.ReadLine()


        IsCombo = False

        If (Len(txtRead) <= 0) Then
            Exit Function
        End If

        Dim arrData() As String

        arrData = Split(txtRead, "-")
        Dim scramkey1, scramkey2, scramkey3 As String

        scramkey1 = getScramblekeyNew6(Trim(arrData(0)), 7, 2507)
        scramkey2 = getScramblekeyNew6(Trim(arrData(1)), 1, 204)
        scramkey3 = getScramblekeyNew6(Trim(arrData(2)), 4, 7)

        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        Dim CDValue1, CDValue2, CDValue3 As String
        CDValue1 = Trim(arrData(0))
        CDValue2 = Trim(arrData(1))
        CDValue3 = Trim(arrData(2))
        Dim key1, key3, key2 As String


        key1 = generatingKey6(CDValue1, scramkey1)
        key2 = generatingKey6(CDValue2, scramkey2)
        key3 = generatingKey6(CDValue3, scramkey3)


        txtRead = objStreamFile.ReadLine()

        arrData = Split(txtRead, "-")

        ' Like every variant here, the file is accepted only when all three trimmed,
        ' case-insensitive key comparisons succeed.
        If UCase(Trim((key1))) = UCase(Trim(arrData(0))) And UCase(Trim(key2)) = UCase(Trim(arrData(1))) And UCase(Trim(key3)) = UCase(Trim(arrData(2))) Then
            Return True
        Else

            Return False
        End If

        Exit Function
ErrHand:
    End Function
End Module
