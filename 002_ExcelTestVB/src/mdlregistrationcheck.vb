' Works out which TDS financial years the current installation may open and records the answer in
' module-level boolPermit flags that other code reads afterwards. SetLoginYearPrecedence first
' clears most of those flags and reads the starting year of the return from a fixed cell on
' sheetDeductor. It then asks MultiuserRegCheck, falling back to the TYPE entry from readfromfile,
' whether the install is multi-user. Otherwise it walks a fixed chain of registration checks from
' newest to oldest, and the first check that passes decides which flags are set. For the newer
' checks the activated year comes from RectifyActivatedYear; when that yields no year, it comes
' from whether the first file in a per-year data folder under the startup path can be opened.
' Along the way it writes the shared globals Glb_TDSType, Global_RegNo, Global_CDKey, GetCDKey and
' Global_FYear.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports ExcelTestVB.MdlMain
Imports Microsoft.Win32
Imports WatiN.Core
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Formula
Imports Express.ExpressDBLib
Imports System.Data.SqlClient
Imports System.Security.Principal

Partial Module mdlregistrationcheck

    ''' <summary>
    ''' The flags are the main output; the Boolean result is False when every check fails and True
    ''' from the passing branches that assign it. TDSPath is handed unchanged to each registration
    ''' check and to readfromfile. Call it only after sheetDeductor holds the deductor rows, because
    ''' the year is read from that sheet, and before any code tests the boolPermit flags.
    ''' </summary>
    Public Function SetLoginYearPrecedence(ByVal TDSPath As String) As Boolean

        ' Each call starts from a cleared state for these flags, so a year granted on an earlier
        ' call does not carry over. The flags for 2022-2023 and for 2024-2025 onward are not in
        ' this list and keep whatever value they had until a branch below sets them.
        boolPermit20052006 = False 'TDS 2005 - 2006
        boolPermit20062007 = False ' TDS 2006 - 2007
        boolPermit20072008 = False ' TDS 2007 - 2008
        boolPermit20082009 = False ' TDS 2008 - 2009
        boolPermit20092010 = False ' TDS 2009 - 2010
        boolPermit20102011 = False ' TDS 2010 - 2011
        boolPermit20112012 = False ' TDS 2011 - 2012
        boolPermit20122013 = False ' TDS 2012 - 2013
        boolPermit20132014 = False ' TDS 2013 - 2014
        boolPermit20142015 = False ' TDS 2014 - 2015
        boolPermit20152016 = False ' TDS 2015 - 2016
        boolPermit20162017 = False ' TDS 2016 - 2017
        boolPermit20172018 = False ' TDS 2017 - 2018
        boolPermit20182019 = False ' TDS 2018 - 2019
        boolPermit20192020 = False ' TDS 2019 - 2020
        boolPermit20202021 = False 'TDS 2020 - 2021
        boolPermit20212022 = False 'TDS 2021 - 2022
        boolPermit20232024 = False 'TDS 2023 - 2024
        ' FYear is the starting year of the return as shown on the sheet. For example, display
        ' text "2023-24" gives Strings.Left(..., 4) = "2023", and Val turns that into 2023. Text
        ' that does not begin with digits gives 0, which matches none of the year branches below,
        ' so only RectifyActivatedYear can then supply a year.
        Dim FYear As Integer

        ' The year cell sits on a different row per form, always in column index 1: row index 30
        ' (written as 28 + 2) for 24Q, 29 for 26Q, and 28 for any other FormName.
        If FormName = "24Q" Then
            FYear = Val(Strings.Left((sheetDeductor.Cells(28 + 2, 1).DisplayText.ToString()), 4))
        ElseIf FormName = "26Q" Then
            FYear = Val(Strings.Left((sheetDeductor.Cells(29, 1).DisplayText.ToString()), 4))
        Else
            FYear = Val(Strings.Left((sheetDeductor.Cells(28, 1).DisplayText.ToString()), 4))
        End If

        ' MultiuserRegCheck is asked first. Only when its answer is blank or whitespace does the
        ' TYPE value read by readfromfile from TDSPath take over, so a non-blank answer from
        ' MultiuserRegCheck always wins.
        Glb_TDSType = MultiuserRegCheck(TDSPath)

        If Len(Trim(Glb_TDSType)) <= 0 Then
            Glb_TDSType = readfromfile("TYPE", TDSPath)
        End If
        CreateLog("Step 10 A", "SetLoginYearPrecedence :" & Glb_TDSType, "SetLoginYearPrecedence")
        ' Only the exact text MULTIUSER selects this path; any other value goes on to the
        ' registration checks. A multi-user install gets every year from 2005-2006 through
        ' 2021-2022 without any registration or year lookup. It sets none of the flags from
        ' 2022-2023 onward, so 2023-2024 stays False from the reset above.
        If Glb_TDSType = "MULTIUSER" Then
            boolPermit20052006 = True
            boolPermit20062007 = True
            boolPermit20072008 = True
            boolPermit20082009 = True
            boolPermit20092010 = True
            boolPermit20102011 = True
            boolPermit20112012 = True
            boolPermit20122013 = True
            boolPermit20132014 = True
            boolPermit20142015 = True
            boolPermit20152016 = True
            boolPermit20162017 = True
            boolPermit20172018 = True
            boolPermit20182019 = True
            boolPermit20192020 = True
            boolPermit20202021 = True
            boolPermit20212022 = True
            SetLoginYearPrecedence = True

        Else

            ' RegNo and CDNo are used only by RegistrySettings2017 near the end of the chain; all
            ' other checks receive the module globals Global_RegNo and Global_CDKey.
            Dim RegNo As String = ""
            Dim CDNo As String = ""
            ' The ElseIf chain tries the combo checks from 2022 down to 2011, then, in the final
            ' Else, the plain checks from 2022Dotnet down to 2010. Evaluation stops at the first
            ' check that returns True, so if more than one would pass, only the earliest in this
            ' order decides the flags. A new check must be placed with that in mind.
            If RegistrySettingsCombo2022(TDSPath, Global_RegNo, Global_CDKey) Then 'TDS 2022 - 2023
                ' GetCDKey takes Global_CDKey as it stands once RegistrySettingsCombo2022 has
                ' returned.
                GetCDKey = Global_CDKey

                CreateLog("Step A", "before getRegistrationno", "SetLoginYearPrecedence")

                ' Global_RegNo, just passed to the check, is replaced here by the result of
                ' getRegistrationno before RectifyActivatedYear sees it. The year is therefore
                ' resolved against this number, not whatever the global held after the check.
                Global_RegNo = getRegistrationno()
                CreateLog("Step B", "getRegistrationno - RegistrySettingsCombo2018", "RegNo :" & Global_RegNo)
                ' Global_FYear is passed to RectifyActivatedYear first, and the code below reads
                ' it straight after. A value of zero or less is treated as "no activated year" and
                ' triggers the folder fallback.
                RectifyActivatedYear(Global_FYear, Global_CDKey, Global_RegNo)
                CreateLog("Step C", "RectifyActivatedYear -RegistrySettingsCombo2018", "FYear :" & Global_FYear)
                ' When no activated year was found, the sheet year picks a data folder named
                ' "<year>-<year+1>" under Application.StartupPath. The year is granted only if the
                ' first file in that folder opens through openConnectionSingleuser. For example,
                ' FYear 2024 tries the first file of "\2024-2025": success sets Global_FYear to
                ' 2024 and failure sets it to 0. Sheet years outside 2020 to 2026 skip the lookup
                ' and leave Global_FYear unchanged.
                If Val(Global_FYear) <= 0 Then
                    If FYear = 2026 Then
                        CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                        ' Directory.GetFiles throws when the folder does not exist, and this
                        ' method has no Try block. A missing "2026-2027" folder therefore ends the
                        ' call with an exception instead of reaching Global_FYear = 0.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2026-2027")
                        Dim Dbnamepath As String = ""
                        ' The loop only picks the first path GetFiles returns and leaves at once.
                        ' With an empty folder the body never runs, so Dbnamepath keeps its
                        ' initial value when it is handed to openConnectionSingleuser.
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        ' The year counts only when the database opens; a failed open sets
                        ' Global_FYear to 0, which grants nothing in the cascade below.
                        If openConnectionSingleuser(Dbnamepath) = True Then
                            Global_FYear = 2026
                        Else
                            Global_FYear = 0
                        End If
                    ElseIf FYear = 2025 Then
                        CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                        ' Same lookup for a 2025 sheet year, using the "2025-2026" folder; success
                        ' grants 2025.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2025-2026")
                        Dim Dbnamepath As String = ""
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        If openConnectionSingleuser(Dbnamepath) = True Then
                            Global_FYear = 2025
                        Else
                            Global_FYear = 0
                        End If
                    ElseIf FYear = 2024 Then
                        CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                        ' Same lookup for a 2024 sheet year, using the "2024-2025" folder.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2024-2025")
                        Dim Dbnamepath As String = ""
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        If openConnectionSingleuser(Dbnamepath) = True Then
                            Global_FYear = 2024
                        Else
                            Global_FYear = 0
                        End If
                    ElseIf FYear = 2023 Then
                        CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                        ' Same lookup for a 2023 sheet year. The open result is kept in istrue so
                        ' the log line after it can record both the path and the outcome.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2023-2024")
                        Dim Dbnamepath As String = ""
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        Dim istrue = openConnectionSingleuser(Dbnamepath)
                        If istrue = True Then
                            Global_FYear = 2023
                        Else
                            Global_FYear = 0
                        End If
                        CreateLog("Step D1", "Dbnamepath :" & Dbnamepath & ", openConnectionSingleuser : " & istrue, "SetLoginYearPrecedence")
                    ElseIf FYear = 2022 Then
                        ' Same lookup for a 2022 sheet year, using the "2022-2023" folder; the
                        ' outcome is kept in issucc for the Step E log.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2022-2023")
                        Dim Dbnamepath As String = ""
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        Dim issucc = openConnectionSingleuser(Dbnamepath)
                        If issucc = True Then
                            Global_FYear = 2022
                        Else
                            Global_FYear = 0
                        End If
                        CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")
                    ElseIf FYear = 2021 Then
                        ' Same lookup for a 2021 sheet year, using the "2021-2022" folder.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2021-2022")
                        Dim Dbnamepath As String = ""
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        Dim issucc = openConnectionSingleuser(Dbnamepath)
                        If issucc = True Then
                            Global_FYear = 2021
                        Else
                            Global_FYear = 0
                        End If

                        CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                    ElseIf FYear = 2020 Then
                        ' Here Dbnamepath is declared without an initializer. If the "2020-2021"
                        ' folder is empty, the loop never assigns it, and it reaches
                        ' openConnectionSingleuser as Nothing.
                        Dim Dbnamepath As String
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2020-2021")
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        Dim issucc = openConnectionSingleuser(Dbnamepath)
                        If issucc = True Then
                            Global_FYear = 2020
                        Else
                            Global_FYear = 0
                        End If
                        CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                    End If
                End If
                ' Every registration that reaches this point gets 2005-2006 through 2019-2020
                ' whatever year was found. Only the flags from 2020-2021 upward depend on
                ' Global_FYear.
                boolPermit20052006 = True
                boolPermit20062007 = True
                boolPermit20072008 = True
                boolPermit20082009 = True
                boolPermit20092010 = True
                boolPermit20102011 = True
                boolPermit20112012 = True
                boolPermit20122013 = True
                boolPermit20132014 = True
                boolPermit20142015 = True
                boolPermit20152016 = True
                boolPermit20162017 = True
                boolPermit20172018 = True
                boolPermit20182019 = True
                boolPermit20192020 = True

                ' A resolved year grants its own season and every season back to 2020-2021, one If
                ' branch per year. For example, Global_FYear 2023 sets 2023-2024, 2022-2023,
                ' 2021-2022 and 2020-2021, and leaves 2024-2025 onward as they were. A year of 0,
                ' or any value outside 2020 to 2026, adds nothing here.
                If Global_FYear = 2026 Then
                    boolPermit20262027 = True ' TDS 2026 - 2027
                    boolPermit20252026 = True ' TDS 2025 - 2026
                    boolPermit20242025 = True ' TDS 2024 - 2025
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2025 Then
                    boolPermit20252026 = True ' TDS 2025 - 2026
                    boolPermit20242025 = True ' TDS 2024 - 2025
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2024 Then
                    boolPermit20242025 = True ' TDS 2024 - 2025
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2023 Then
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2022 Then
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2021 Then
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2020 Then
                    boolPermit20202021 = True ' TDS 2020 - 2021
                End If

                ' This branch reports success even when no year was resolved; in that case only
                ' the 2005-2006 to 2019-2020 range is open.
                SetLoginYearPrecedence = True
            ElseIf RegistrySettingsCombo2018(TDSPath, Global_RegNo, Global_CDKey) Then
                ' RegistrySettingsCombo2018 uses the same registration number and year resolution
                ' as the Combo2022 branch, but with a narrower folder fallback below.
                GetCDKey = Global_CDKey

                CreateLog("Step A", "before getRegistrationno", "SetLoginYearPrecedence")

                Global_RegNo = getRegistrationno()
                CreateLog("Step B", "getRegistrationno - RegistrySettingsCombo2018", "RegNo :" & Global_RegNo)
                RectifyActivatedYear(Global_FYear, Global_CDKey, Global_RegNo)
                CreateLog("Step C", "RectifyActivatedYear -RegistrySettingsCombo2018", "FYear :" & Global_FYear)
                ' The test here is an exact = 0, not Val(...) <= 0, so a negative year skips the
                ' folder lookup and then matches no cascade branch. Only sheet years 2021 and 2020
                ' have a fallback here; any other sheet year keeps the zero and gets only the base
                ' range.
                If Global_FYear = 0 Then
                    If FYear = 2021 Then
                        ' Finds the first file in "2021-2022" and grants 2021 if it opens. A
                        ' missing folder throws from GetFiles as in the branches above.
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2021-2022")
                        Dim Dbnamepath As String = ""
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        Dim issucc = openConnectionSingleuser(Dbnamepath)
                        If issucc = True Then
                            Global_FYear = 2021
                        Else
                            Global_FYear = 0
                        End If

                        CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                    ElseIf FYear = 2020 Then
                        ' As in the other 2020 branches, Dbnamepath has no initializer, so an
                        ' empty "2020-2021" folder passes Nothing to openConnectionSingleuser.
                        Dim Dbnamepath As String
                        Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2020-2021")
                        For Each Dbnamepath In Datapath
                            Exit For ' to break for loop
                        Next
                        CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                        Dim issucc = openConnectionSingleuser(Dbnamepath)
                        If issucc = True Then
                            Global_FYear = 2020
                        Else
                            Global_FYear = 0
                        End If
                        CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")
                    End If
                End If
                ' Same fixed base range as the Combo2022 branch: 2005-2006 through 2019-2020
                ' whatever the year.
                boolPermit20052006 = True
                boolPermit20062007 = True
                boolPermit20072008 = True
                boolPermit20082009 = True
                boolPermit20092010 = True
                boolPermit20102011 = True
                boolPermit20112012 = True
                boolPermit20122013 = True
                boolPermit20132014 = True
                boolPermit20142015 = True
                boolPermit20152016 = True
                boolPermit20162017 = True
                boolPermit20172018 = True
                boolPermit20182019 = True
                boolPermit20192020 = True
                ' Same cascade as above: the resolved year and every season down to 2020-2021.
                ' Years 2022 to 2026 can reach here only through RectifyActivatedYear, because
                ' this branch's fallback sets only 2021, 2020 or 0.
                If Global_FYear = 2026 Then
                    boolPermit20262027 = True ' TDS 2026 - 2027
                    boolPermit20252026 = True ' TDS 2025 - 2026
                    boolPermit20242025 = True ' TDS 2024 - 2025
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2025 Then
                    boolPermit20252026 = True ' TDS 2025 - 2026
                    boolPermit20242025 = True ' TDS 2024 - 2025
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2024 Then
                    boolPermit20242025 = True ' TDS 2024 - 2025
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2023 Then
                    boolPermit20232024 = True ' TDS 2023 - 2024
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2022 Then
                    boolPermit20222023 = True ' TDS 2022 - 2023
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2021 Then
                    boolPermit20212022 = True ' TDS 2021 - 2022
                    boolPermit20202021 = True ' TDS 2020 - 2021
                ElseIf Global_FYear = 2020 Then
                    boolPermit20202021 = True ' TDS 2020 - 2021
                End If
                SetLoginYearPrecedence = True

            ElseIf RegistrySettingsCombo2017(TDSPath) Then

                ' RegistrySettingsCombo2017 and the older combo checks below grant a fixed range
                ' with no registration number or year lookup; each range ends one season later
                ' than its predecessor's. This one opens 2005-2006 through 2017-2018 and touches
                ' nothing from 2018-2019 on.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                boolPermit20122013 = True ' TDS 2012 - 2013
                boolPermit20132014 = True ' TDS 2013 - 2014
                boolPermit20142015 = True ' TDS 2014 - 2015
                boolPermit20152016 = True ' TDS 2015 - 2016
                boolPermit20162017 = True ' TDS 2016 - 2017
                boolPermit20172018 = True ' TDS 2017 - 2018

                SetLoginYearPrecedence = True


            ElseIf RegistrySettingsCombo2016(TDSPath) Then

                ' RegistrySettingsCombo2016 opens 2005-2006 through 2016-2017.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                boolPermit20122013 = True ' TDS 2012 - 2013
                boolPermit20132014 = True ' TDS 2013 - 2014
                boolPermit20142015 = True ' TDS 2014 - 2015
                boolPermit20152016 = True ' TDS 2015 - 2016
                boolPermit20162017 = True ' TDS 2016 - 2017
                SetLoginYearPrecedence = True

            ElseIf RegistrySettingsCombo2015(TDSPath) Then

                ' RegistrySettingsCombo2015 opens 2005-2006 through 2015-2016.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                boolPermit20122013 = True ' TDS 2012 - 2013
                boolPermit20132014 = True ' TDS 2013 - 2014
                boolPermit20142015 = True ' TDS 2014 - 2015
                boolPermit20152016 = True ' TDS 2015 - 2016
                SetLoginYearPrecedence = True

            ElseIf RegistrySettingsCombo2014(TDSPath) Then

                ' RegistrySettingsCombo2014 opens 2005-2006 through 2014-2015.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                boolPermit20122013 = True ' TDS 2012 - 2013
                boolPermit20132014 = True ' TDS 2013 - 2014
                boolPermit20142015 = True ' TDS 2014 - 2015
                SetLoginYearPrecedence = True

            ElseIf RegistrySettingsCombo2013(TDSPath) Then

                ' RegistrySettingsCombo2013 opens 2005-2006 through 2013-2014.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                boolPermit20122013 = True ' TDS 2012 - 2013
                boolPermit20132014 = True ' TDS 2013 - 2014
                SetLoginYearPrecedence = True

            ElseIf RegistrySettingsCombo2012(TDSPath) Then

                ' RegistrySettingsCombo2012 opens 2005-2006 through 2012-2013.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                boolPermit20122013 = True ' TDS 2012 - 2013
                SetLoginYearPrecedence = True

            ElseIf RegistrySettingsCombo2011(TDSPath) Then

                ' RegistrySettingsCombo2011 is the oldest combo check and opens 2005-2006 through
                ' 2011-2012.
                boolPermit20052006 = True ' TDS 2005 - 2006
                boolPermit20062007 = True ' TDS 2006 - 2007
                boolPermit20072008 = True ' TDS 2007 - 2008
                boolPermit20082009 = True ' TDS 2008 - 2009
                boolPermit20092010 = True ' TDS 2009 - 2010
                boolPermit20102011 = True ' TDS 2010 - 2011
                boolPermit20112012 = True ' TDS 2011 - 2012
                SetLoginYearPrecedence = True

            Else

                ' Reached only when every combo check has failed. The plain checks follow the same
                ' newest-to-oldest order, starting with RegistrySettings2022Dotnet, and again the
                ' first that passes decides the flags.
                If RegistrySettings2022Dotnet(TDSPath, Global_RegNo, Global_CDKey) Then

                    CreateLog("Step A", "before getRegistrationno", "SetLoginYearPrecedence")
                    ' In this branch getRegistrationno runs first and GetCDKey is copied from
                    ' Global_CDKey afterwards; RectifyActivatedYear then uses the new registration
                    ' number.
                    Global_RegNo = getRegistrationno()
                    GetCDKey = Global_CDKey
                    CreateLog("Step B", "getRegistrationno - RegistrySettings2022Dotnet", "RegNo :" & Global_RegNo)
                    RectifyActivatedYear(Global_FYear, Global_CDKey, Global_RegNo)
                    CreateLog("Step C", "RectifyActivatedYear - RegistrySettings2022Dotnet", "FYear :" & Val(Global_FYear))

                    ' This branch grants 2005-2006 through 2020-2021 before the year is known, so
                    ' 2020-2021 is open here even when no year is resolved.
                    boolPermit20052006 = True
                    boolPermit20062007 = True
                    boolPermit20072008 = True
                    boolPermit20082009 = True
                    boolPermit20092010 = True
                    boolPermit20102011 = True
                    boolPermit20112012 = True
                    boolPermit20122013 = True
                    boolPermit20132014 = True
                    boolPermit20142015 = True
                    boolPermit20152016 = True
                    boolPermit20162017 = True
                    boolPermit20172018 = True
                    boolPermit20182019 = True
                    boolPermit20192020 = True
                    boolPermit20202021 = True
                    ' 2022-2023 is cleared here because the reset at the top does not cover it. It
                    ' comes back only through the cascade below, when Global_FYear is 2022 or
                    ' later.
                    boolPermit20222023 = False

                    ' Same folder fallback as the Combo2022 branch: it runs when the resolved year
                    ' is zero or less and handles sheet years 2020 to 2026.
                    If Val(Global_FYear) <= 0 Then
                        If FYear = 2026 Then
                            CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                            ' As before, a missing "2026-2027" folder makes GetFiles throw; no
                            ' handler in this method catches it.
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2026-2027")
                            Dim Dbnamepath As String = ""
                            ' Takes only the first file GetFiles lists; an empty folder leaves
                            ' Dbnamepath at its initial value.
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            If openConnectionSingleuser(Dbnamepath) = True Then
                                Global_FYear = 2026
                            Else
                                Global_FYear = 0
                            End If
                        ElseIf FYear = 2025 Then
                            CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                            ' Same lookup for a 2025 sheet year in "2025-2026".
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2025-2026")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            If openConnectionSingleuser(Dbnamepath) = True Then
                                Global_FYear = 2025
                            Else
                                Global_FYear = 0
                            End If
                        ElseIf FYear = 2024 Then
                            CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                            ' Same lookup for a 2024 sheet year in "2024-2025".
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2024-2025")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            If openConnectionSingleuser(Dbnamepath) = True Then
                                Global_FYear = 2024
                            Else
                                Global_FYear = 0
                            End If
                        ElseIf FYear = 2023 Then
                            CreateLog("Step D A", "before Datapath ", "SetLoginYearPrecedence")
                            ' Same lookup for a 2023 sheet year in "2023-2024"; istrue is logged
                            ' with the path afterwards.
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2023-2024")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim istrue = openConnectionSingleuser(Dbnamepath)
                            If istrue = True Then
                                Global_FYear = 2023
                            Else
                                Global_FYear = 0
                            End If
                            CreateLog("Step D1", "Dbnamepath :" & Dbnamepath & ", openConnectionSingleuser : " & istrue, "SetLoginYearPrecedence")
                        ElseIf FYear = 2022 Then
                            ' Same lookup for a 2022 sheet year in "2022-2023".
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2022-2023")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2022
                            Else
                                Global_FYear = 0
                            End If
                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                        ElseIf FYear = 2021 Then
                            ' Same lookup for a 2021 sheet year in "2021-2022".
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2021-2022")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2021
                            Else
                                Global_FYear = 0
                            End If

                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                        ElseIf FYear = 2020 Then
                            ' Same lookup for a 2020 sheet year. Here Dbnamepath starts
                            ' initialised, unlike the 2020 branches elsewhere in this method.
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2020-2021")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2020
                            Else
                                Global_FYear = 0
                            End If
                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                        End If
                    End If
                    ' Logs the year the cascade will use, after RectifyActivatedYear and any
                    ' fallback have run.
                    CreateLog("Step D", "Before boolpermit - RegistrySettings2022Dotnet", "FYear :" & Global_FYear)
                    ' Same cascade: the year and every season down to 2020-2021. Setting 2020-2021
                    ' again is harmless because it was already granted above.
                    If Global_FYear = 2026 Then
                        boolPermit20262027 = True ' TDS 2026 - 2027
                        boolPermit20252026 = True ' TDS 2025 - 2026
                        boolPermit20242025 = True ' TDS 2024 - 2025
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2025 Then
                        boolPermit20252026 = True ' TDS 2025 - 2026
                        boolPermit20242025 = True ' TDS 2024 - 2025
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2024 Then
                        boolPermit20242025 = True ' TDS 2024 - 2025
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2023 Then
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2022 Then
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                        ' For a 2022 year, the three flags just set are written to the log one by
                        ' one.
                        CreateLog("Step E", "after boolpermit - boolPermit20222023 :" & boolPermit20222023, "FYear :" & Global_FYear)
                        CreateLog("Step E", "after boolpermit - boolPermit20212022 :" & boolPermit20212022, "FYear :" & Global_FYear)
                        CreateLog("Step E", "after boolpermit - boolPermit20202021 :" & boolPermit20202021, "FYear :" & Global_FYear)
                    ElseIf Global_FYear = 2021 Then
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2020 Then
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    End If

                ElseIf RegistrySettings2018Dotnet(TDSPath, Global_RegNo, Global_CDKey) Then

                    ' RegistrySettings2018Dotnet follows the Combo2018 flow: it takes a fresh
                    ' registration number, resolves the year, and has a fallback for 2021 and 2020
                    ' only.
                    CreateLog("Step A", "before getRegistrationno", "SetLoginYearPrecedence")
                    Global_RegNo = getRegistrationno()
                    GetCDKey = Global_CDKey
                    CreateLog("Step B", "getRegistrationno - RegistrySettings2018Dotnet", "RegNo :" & Global_RegNo)
                    RectifyActivatedYear(Global_FYear, Global_CDKey, Global_RegNo)
                    CreateLog("Step C", "RectifyActivatedYear - RegistrySettings2018Dotnet", "FYear :" & Global_FYear)

                    ' Fixed base range, 2005-2006 through 2019-2020, granted before the year is
                    ' checked.
                    boolPermit20052006 = True
                    boolPermit20062007 = True
                    boolPermit20072008 = True
                    boolPermit20082009 = True
                    boolPermit20092010 = True
                    boolPermit20102011 = True
                    boolPermit20112012 = True
                    boolPermit20122013 = True
                    boolPermit20132014 = True
                    boolPermit20142015 = True
                    boolPermit20152016 = True
                    boolPermit20162017 = True
                    boolPermit20172018 = True
                    boolPermit20182019 = True
                    boolPermit20192020 = True

                    ' Exact = 0 test, as in the Combo2018 branch; a negative year skips the
                    ' fallback. Sheet years other than 2021 and 2020 do not look in any folder.
                    If Global_FYear = 0 Then
                        If FYear = 2021 Then
                            ' First file of "2021-2022" decides whether 2021 is granted; an open
                            ' failure gives 0.
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2021-2022")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2021
                            Else
                                Global_FYear = 0
                            End If

                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                        ElseIf FYear = 2020 Then
                            ' First file of "2020-2021" decides whether 2020 is granted;
                            ' Dbnamepath starts initialised here.
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2020-2021")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2020
                            Else
                                Global_FYear = 0
                            End If
                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")
                        End If
                    End If
                    ' Full cascade from 2026 down to 2020. Years above 2021 can come only from
                    ' RectifyActivatedYear, since the fallback above sets only 2021, 2020 or 0.
                    If Global_FYear = 2026 Then
                        boolPermit20262027 = True ' TDS 2026 - 2027
                        boolPermit20252026 = True ' TDS 2025 - 2026
                        boolPermit20242025 = True ' TDS 2024 - 2025
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2025 Then
                        boolPermit20252026 = True ' TDS 2025 - 2026
                        boolPermit20242025 = True ' TDS 2024 - 2025
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2024 Then
                        boolPermit20242025 = True ' TDS 2024 - 2025
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2023 Then
                        boolPermit20232024 = True ' TDS 2023 - 2024
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2022 Then
                        boolPermit20222023 = True ' TDS 2022 - 2023
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2021 Then
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2020 Then
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    End If

                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2017Dotnet(TDSPath) Then

                    ' RegistrySettings2017Dotnet grants the fixed range 2005-2006 through
                    ' 2017-2018, with no registration number or year lookup.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    boolPermit20132014 = True ' TDS 2013 - 2014
                    boolPermit20142015 = True ' TDS 2014 - 2015
                    boolPermit20152016 = True ' TDS 2015 - 2016
                    boolPermit20162017 = True ' TDS 2016 - 2017
                    boolPermit20172018 = True ' TDS 2017 - 2018

                    SetLoginYearPrecedence = True


                ElseIf RegistrySettings2018(TDSPath, Global_RegNo, Global_CDKey) Then

                    ' RegistrySettings2018 logs under "Step 11" labels, then resolves the
                    ' registration number and year like the other 2018 branches.
                    CreateLog("Step 11", " RegistrySettings2018", "Generatefile")
                    CreateLog("Step 11 a", "before getRegistrationno", "SetLoginYearPrecedence")
                    Global_RegNo = getRegistrationno()
                    CreateLog("Step 11 b", "After getRegistrationno", "RegNo :" & Global_RegNo)
                    RectifyActivatedYear(Global_FYear, Global_CDKey, Global_RegNo)
                    CreateLog("Step 11 C", "RectifyActivatedYear", "FYear :" & Global_FYear)
                    ' Fallback for a zero year, limited to sheet years 2021 and 2020.
                    If Global_FYear = 0 Then
                        If FYear = 2021 Then
                            ' Opens the first file of "2021-2022"; a missing folder throws, and an
                            ' empty one leaves Dbnamepath at its initial value.
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2021-2022")
                            Dim Dbnamepath As String = ""
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2021
                            Else
                                Global_FYear = 0
                            End If

                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")

                        ElseIf FYear = 2020 Then
                            ' Declared without an initializer, so an empty "2020-2021" folder
                            ' passes Nothing to openConnectionSingleuser.
                            Dim Dbnamepath As String
                            Dim Datapath As String() = Directory.GetFiles(Application.StartupPath + "\2020-2021")
                            For Each Dbnamepath In Datapath
                                Exit For ' to break for loop
                            Next
                            CreateLog("Step D", "before openConnectionSingleuser ,Dbnamepath :" & Dbnamepath, "SetLoginYearPrecedence")
                            Dim issucc = openConnectionSingleuser(Dbnamepath)
                            If issucc = True Then
                                Global_FYear = 2020
                            Else
                                Global_FYear = 0
                            End If
                            CreateLog("Step E", "After openConnectionSingleuser , issuceed :" & issucc, "SetLoginYearPrecedence")
                        End If
                    End If

                    ' Fixed base range, 2005-2006 through 2019-2020, granted after the year lookup
                    ' here rather than before it; the result is the same.
                    boolPermit20052006 = True
                    boolPermit20062007 = True
                    boolPermit20072008 = True
                    boolPermit20082009 = True
                    boolPermit20092010 = True
                    boolPermit20102011 = True
                    boolPermit20112012 = True
                    boolPermit20122013 = True
                    boolPermit20132014 = True
                    boolPermit20142015 = True
                    boolPermit20152016 = True
                    boolPermit20162017 = True
                    boolPermit20172018 = True
                    boolPermit20182019 = True
                    boolPermit20192020 = True

                    ' In this branch only 2021 and 2020 extend the range. A Global_FYear of 2022
                    ' or later from RectifyActivatedYear adds no flag beyond 2019-2020 here.
                    If Global_FYear = 2021 Then
                        boolPermit20212022 = True ' TDS 2021 - 2022
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    ElseIf Global_FYear = 2020 Then
                        boolPermit20202021 = True ' TDS 2020 - 2021
                    End If

                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2017(TDSPath, RegNo, CDNo) Then

                    ' RegistrySettings2017 is the only check given the local RegNo and CDNo
                    ' instead of the globals, so nothing it receives through them reaches
                    ' Global_RegNo, Global_CDKey or GetCDKey. It grants 2005-2006 through
                    ' 2017-2018.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    boolPermit20132014 = True ' TDS 2013 - 2014
                    boolPermit20142015 = True ' TDS 2014 - 2015
                    boolPermit20152016 = True ' TDS 2015 - 2016
                    boolPermit20162017 = True ' TDS 2016 - 2017
                    boolPermit20172018 = True ' TDS 2017 - 2018

                    SetLoginYearPrecedence = True


                ElseIf RegistrySettings2016(TDSPath) Then

                    ' RegistrySettings2016 opens 2005-2006 through 2016-2017.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    boolPermit20132014 = True ' TDS 2013 - 2014
                    boolPermit20142015 = True ' TDS 2014 - 2015
                    boolPermit20152016 = True ' TDS 2015 - 2016
                    boolPermit20162017 = True ' TDS 2016 - 2017
                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2015(TDSPath) Then

                    ' RegistrySettings2015 opens 2005-2006 through 2015-2016.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    boolPermit20132014 = True ' TDS 2013 - 2014
                    boolPermit20142015 = True ' TDS 2014 - 2015
                    boolPermit20152016 = True ' TDS 2015 - 2016
                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2014(TDSPath) Then

                    ' RegistrySettings2014 opens 2005-2006 through 2014-2015.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    boolPermit20132014 = True ' TDS 2013 - 2014
                    boolPermit20142015 = True ' TDS 2014 - 2015
                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2013(TDSPath) Then

                    ' RegistrySettings2013 opens 2005-2006 through 2013-2014.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    boolPermit20132014 = True ' TDS 2013 - 2014
                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2012(TDSPath) Then

                    ' RegistrySettings2012 opens 2005-2006 through 2012-2013.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    boolPermit20122013 = True ' TDS 2012 - 2013
                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2011(TDSPath) Then

                    ' RegistrySettings2011 opens 2005-2006 through 2011-2012.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    boolPermit20112012 = True ' TDS 2011 - 2012
                    SetLoginYearPrecedence = True

                ElseIf RegistrySettings2010(TDSPath) Then

                    ' RegistrySettings2010 is the last check in the chain and opens the narrowest
                    ' range, 2005-2006 through 2010-2011.
                    boolPermit20052006 = True ' TDS 2005 - 2006
                    boolPermit20062007 = True ' TDS 2006 - 2007
                    boolPermit20072008 = True ' TDS 2007 - 2008
                    boolPermit20082009 = True ' TDS 2008 - 2009
                    boolPermit20092010 = True ' TDS 2009 - 2010
                    boolPermit20102011 = True ' TDS 2010 - 2011
                    SetLoginYearPrecedence = True

                Else

                    ' Every check failed, so the flags cleared at the top stay False. Those the
                    ' reset does not cover keep their earlier values, and the caller receives
                    ' False.
                    SetLoginYearPrecedence = False

                End If

            End If
        End If

    End Function

End Module
