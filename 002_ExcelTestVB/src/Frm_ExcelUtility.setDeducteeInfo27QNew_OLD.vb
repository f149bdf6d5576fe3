Imports WatiN.Core
Imports MySql.Data.MySqlClient
Imports System.Text
Imports Newtonsoft.Json
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports ExcelTestVB.MdlMain
Imports ExcelTestVB.UtilityFunction
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the sheet rows from index 2 and returns the deductee lines as one string, one line per
    ''' emitted row. Rows whose column 8 amount is at or below zero become nil lines, which are also
    ''' stored in aNilChallan. Rows with a positive amount are emitted only when column 18 equals
    ''' iChallanSeqNo. iLineCount and intDeducteeNo seed the line number and serial. Both kinds of
    ''' line draw from the same running counters, so they interleave in sheet order. bAbondon is
    ''' only ever set to True here.
    ''' </summary>
    Private Function setDeducteeInfo27QNew_OLD(intDeducteeNo As Double, iChallanSeqNo As Double, Optional BH3 As String = "", Optional CD4 As String = "", Optional iLineCount As Double = 0, Optional ByRef bAbondon As Boolean = False, Optional isNilChallan As Boolean = False) As String

        ' Any exception, such as a blank or unparsable amount or date cell, goes to the Catch
        ' below, so no partial result is returned.
        Try
            Dim iDeducteeQty As Integer = Val(Replace(CD4, "^", ""))
            Dim iLastRow As Integer
            Dim iL As Integer = 0
            Dim DeducteePan As String = ""
            Dim strName As String
            Dim flag As Boolean

            Dim objfile As Scripting.FileSystemObject
            Dim sChallanLine As String
            Dim sData As String
            Dim searchrange As Integer
            Dim sText As String
            Dim s1 As Integer
            Dim temp As Integer
            Dim blnnillchallan As Boolean
            Dim rr As Integer
            Dim sLen As StringBuilder
            sLen = New StringBuilder
            Dim intsno As Double = 1.0
            Dim isNilChallanWithQ As Boolean = False

            ' intsno is the running serial written into field DD5. It starts at the caller's
            ' intDeducteeNo and rises by one per emitted line of either kind, e.g. intDeducteeNo 7
            ' with three lines gives serials 7, 8 and 9.
            intsno = intDeducteeNo

            objfile = New Scripting.FileSystemObject

            With sheet
                ' BottomRowIndex is zero-based, like Cells(row, column) below. The loop starts at
                ' row index 2, so a sheet with fewer than three used rows yields an empty string.
                iLastRow = .GetDataRange.BottomRowIndex
            End With

            ' iL only feeds the progress text, and it advances for nil lines alone.
            iL = iLineCount

            For r = 2 To iLastRow
                ' Val of a blank column 8 is 0, so empty amounts count as nil too. Nil lines are
                ' emitted only when the caller passes isNilChallan True; isNilChallanWithQ is only
                ' set inside this block.
                If Val(sheet.Cells(r, 8).DisplayText) <= 0 AndAlso (isNilChallan Or isNilChallanWithQ) Then


                    ' A row blank in both column 0 and column 4 marks the end of the data and
                    ' stops the loop before any nil line is built for it.
                    If sheet.Cells(r, 0).DisplayText.Trim = "" And sheet.Cells(r, 4).DisplayText.Trim = "" Then
                        Exit For

                    End If

                    ' isChallanWithNil is not local, so it stays True after this call; nothing
                    ' here resets it.
                    isChallanWithNil = True
                    isNilChallanWithQ = True

                    StartWaiting("Line No :" & iL)
                    iL = iL + 1
                    ' ReDim Preserve sets the upper bound to iNilChallan, so the element written
                    ' below exists. iNilChallan is shared state that this block advances
                    ' afterwards, so successive rows and calls append rather than overwrite.
                    ReDim Preserve aNilChallan(iNilChallan)

                    ' Fields DD1 to DD47 are joined in order at the end of the block. Each
                    ' normally ends with AddDelimiter, and empty fields are written as
                    ' AddDelimiter alone so the field count stays fixed.
                    aNilChallan(iNilChallan).DD1 = iLineCount & AddDelimiter()
                    aNilChallan(iNilChallan).DD2 = "DD" & AddDelimiter() 'DD2,DD3,DD4,DD5, for Nil Challan
                    aNilChallan(iNilChallan).DD3 = BH3 & AddDelimiter()  'PAN Of the Tanz
                    ' CD4 is appended as passed, without AddDelimiter, unlike its neighbours.
                    aNilChallan(iNilChallan).DD4 = CD4 'No of Challan And Deductee
                    aNilChallan(iNilChallan).DD5 = intsno & AddDelimiter() 'intsno
                    aNilChallan(iNilChallan).DD6 = "O" & AddDelimiter() 'Constant
                    aNilChallan(iNilChallan).DD7 = AddDelimiter() & "" 'DD7,DD8,DD9,DD10,DD11,Blank Deductee Reference No
                    aNilChallan(iNilChallan).DD8 = Trim(sheet.Cells(r, 1).DisplayText) & AddDelimiter() 'DD12
                    aNilChallan(iNilChallan).DD9 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD10 = Trim(sheet.Cells(r, 2).DisplayText) & AddDelimiter() 'DD13 ,DD14,DD15,16,17
                    aNilChallan(iNilChallan).DD11 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD12 = AddZero(Trim(sheet.Cells(r, 3).DisplayText), 10) & AddDelimiter()

                    Dim tempName As String
                    Dim NameArr() As String

                    tempName = Trim(sheet.Cells(r, 4).DisplayText)
                    NameArr = Split(xplace(xplace(xplace(tempName, vbTab, ""), vbLf, ""), vbCr, ""), " ", -1, CompareMethod.Text)

                    DeducteePan = ""


                    ' DeducteePan keeps the column 2 text for the PAN value check further down.
                    DeducteePan = DBNullToStr(sheet.Cells(r, 2).DisplayText)

                    strName = ""
                    strName = ReplaceSplChr(Trim(sheet.Cells(r, 4).DisplayText))


                    ' The column 4 name goes through ReplaceSplChr. Tab, line feed and carriage
                    ' return are then removed so the name cannot break the line.
                    aNilChallan(iNilChallan).DD13 = xplace(xplace(xplace(Trim(strName), vbTab, ""), vbLf, ""), vbCr, "") & AddDelimiter()


                    '*********************
                    aNilChallan(iNilChallan).DD14 = FormatNumber(Trim(sheet.Cells(r, 10).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    ' FormatNumber with 2 decimals, a leading zero, no parentheses and no grouping
                    ' turns "1234.5" into "1234.50" and ".5" into "0.50". A blank or non-numeric
                    ' cell throws and aborts the whole call.
                    aNilChallan(iNilChallan).DD15 = FormatNumber(Trim(sheet.Cells(r, 11).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    aNilChallan(iNilChallan).DD16 = FormatNumber(Trim(sheet.Cells(r, 12).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    aNilChallan(iNilChallan).DD17 = FormatNumber(Trim(sheet.Cells(r, 13).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    aNilChallan(iNilChallan).DD18 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD19 = FormatNumber(Trim(sheet.Cells(r, 15).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    aNilChallan(iNilChallan).DD20 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD21 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD22 = FormatNumber(Trim(sheet.Cells(r, 5).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    Dim DeducteeDeductionDate As String

                    ' CDate parses the display text with the current culture, and
                    ' ToString("ddMMyyyy") gives eight digits, e.g. 5 March 2021 becomes 05032021.
                    ' A blank column 6 throws.
                    DeducteeDeductionDate = (CDate(sheet.Cells(r, 6).DisplayText)).ToString("ddMMyyyy")

                    aNilChallan(iNilChallan).DD23 = xplace(xplace(xplace(DeducteeDeductionDate, "/", ""), "\", ""), "-", "") & AddDelimiter() 'DeducteeDeductionDate
                    ' The column 14 deposit date is optional for nil rows: a blank cell gives an
                    ' empty field instead of a CDate failure.
                    If (sheet.Cells(r, 14).DisplayText.ToString <> "") Then

                        Dim DDTDS As String

                        DDTDS = (CDate(sheet.Cells(r, 14).DisplayText)).ToString("ddMMyyyy")
                        aNilChallan(iNilChallan).DD24 = xplace(xplace(xplace(DDTDS, "/", ""), "\", ""), "-", "") & AddDelimiter() 'DeducteeDepositeDate
                    Else
                        aNilChallan(iNilChallan).DD24 = AddDelimiter() & ""
                    End If
                    aNilChallan(iNilChallan).DD25 = AddDelimiter() & ""
                    ' DD26 uses four decimals, e.g. 0 becomes 0.0000. Val lets a blank column 8,
                    ' which made the row a nil row, give 0.0000 too.
                    aNilChallan(iNilChallan).DD26 = FormatNumber(Val(sheet.Cells(r, 8).DisplayText), 4, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                    aNilChallan(iNilChallan).DD27 = AddDelimiter() & ""
                    ' Column 7 is written only for AccYear up to 2012; later years leave DD28
                    ' empty.
                    If (AccYear > 2012) Then
                        aNilChallan(iNilChallan).DD28 = AddDelimiter() & ""
                    Else
                        aNilChallan(iNilChallan).DD28 = Trim(sheet.Cells(r, 7).DisplayText) & AddDelimiter()
                    End If
                    aNilChallan(iNilChallan).DD29 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD30 = Trim(sheet.Cells(r, 19).DisplayText) & AddDelimiter()
                    aNilChallan(iNilChallan).DD31 = AddDelimiter() & ""
                    aNilChallan(iNilChallan).DD32 = AddDelimiter() & ""
                    DD33 = ""
                    aNilChallan(iNilChallan).DD44 = ""

                    ' After AccYear 2012, DD33 to DD38 come from columns 0 and 20 to 24. The
                    ' section, remittance and country text are mapped through their lookup
                    ' functions.
                    If (AccYear > 2012) Then
                        aNilChallan(iNilChallan).DD33 = Trim(getSectionCode27(sheet.Cells(r, 0).DisplayText)) & AddDelimiter()
                        aNilChallan(iNilChallan).DD34 = Trim(sheet.Cells(r, 20).DisplayText) & AddDelimiter()
                        aNilChallan(iNilChallan).DD35 = Trim(sheet.Cells(r, 21).DisplayText) & AddDelimiter()
                        aNilChallan(iNilChallan).DD36 = getRemittanceCode(Trim(sheet.Cells(r, 22).DisplayText)) & AddDelimiter()
                        aNilChallan(iNilChallan).DD37 = Trim(sheet.Cells(r, 23).DisplayText) & AddDelimiter()
                        aNilChallan(iNilChallan).DD38 = getCountryCode(Trim(sheet.Cells(r, 24).DisplayText)) & AddDelimiter()
ChIndividual:


                        ' Only from AccYear 2016 are DD39 to DD47 filled from the sheet in this
                        ' branch; for 2013 to 2015 they are written empty.
                        If AccYear >= 2016 Then

                            Dim ChallanID As String

                            ChallanID = ""

                            ' ChallanID joins columns 25 to 31, upper-cased, with single spaces.
                            ' Trimming after every step drops the gap a blank cell would leave, so
                            ' "ab", blank, "cd" gives "AB CD", and all blanks give an empty
                            ' string.
                            ChallanID = Trim(UCase(DBNullToStr(sheet.Cells(r, 25).DisplayText))) & ""
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 26).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 27).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 28).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 29).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 30).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 31).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ' On a nil row the amount is at or below zero, so it is always under
                            ' 20 and only the PAN test decides. When PAN is one of the three
                            ' listed values, columns 34 and 35, ChallanID and column 36 fill DD39
                            ' to DD42, and DD43 to DD47 stay empty.
                            If (AccYear >= 2016) And Val(sheet.Cells(r, 8).DisplayText) < 20 And (Trim(DeducteePan) = "PANNOTAVBL" Or Trim(DeducteePan) = "PANINVALID" Or Trim(DeducteePan) = "PANAPPLIED") Then
                                aNilChallan(iNilChallan).DD39 = Trim(UCase(DBNullToStr(sheet.Cells(r, 34).DisplayText))) & AddDelimiter()
                                aNilChallan(iNilChallan).DD40 = Trim(UCase(DBNullToStr(sheet.Cells(r, 35).DisplayText))) & AddDelimiter()
                                aNilChallan(iNilChallan).DD41 = ChallanID & AddDelimiter()
                                aNilChallan(iNilChallan).DD42 = Trim(UCase(DBNullToStr(sheet.Cells(r, 36).DisplayText))) & AddDelimiter()
                                aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                            Else
                                ' Any other row leaves DD39 to DD42 empty and fills the 194N and
                                ' 194NF amounts according to the section.
                                aNilChallan(iNilChallan).DD39 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD40 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD41 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD42 = AddDelimiter() & ""


                                ' A column 0 value of 194N puts column 37 in DD43, or 0.00 when
                                ' that cell is blank; any other section leaves DD43 empty. The
                                ' blank test avoids the FormatNumber failure on empty text.
                                If sheet.Cells(r, 0).DisplayText.Trim = "194N" Then
                                    If sheet.Cells(r, 37).DisplayText <> "" Then
                                        aNilChallan(iNilChallan).DD43 = FormatNumber(Trim(sheet.Cells(r, 37).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                                    Else
                                        aNilChallan(iNilChallan).DD43 = "0.00" & AddDelimiter()
                                    End If
                                Else
                                    aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                                End If

                                ' 194NF rows fill DD44 from column 38 and DD45 from column 39 the
                                ' same way; 194N rows leave both empty.
                                If sheet.Cells(r, 0).DisplayText.Trim = "194NF" Then
                                    If sheet.Cells(r, 38).DisplayText <> "" Then
                                        aNilChallan(iNilChallan).DD44 = FormatNumber(Trim(sheet.Cells(r, 38).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                                    Else
                                        aNilChallan(iNilChallan).DD44 = "0.00" & AddDelimiter()
                                    End If
                                Else
                                    aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""
                                End If

                                If sheet.Cells(r, 0).DisplayText.Trim = "194NF" Then
                                    If sheet.Cells(r, 39).DisplayText <> "" Then
                                        aNilChallan(iNilChallan).DD45 = FormatNumber(Trim(sheet.Cells(r, 39).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                                    Else
                                        aNilChallan(iNilChallan).DD45 = "0.00" & AddDelimiter()
                                    End If
                                Else
                                    aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""
                                End If

                                aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                                aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                            End If
                        Else
                            aNilChallan(iNilChallan).DD39 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD40 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD41 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD42 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                        End If
                    End If

                    ' Before AccYear 2013, DD33 to DD42 are empty. The 194N and 194NF amounts
                    ' follow the same rules as the 2016 path, so those checks have to be changed
                    ' in both places.
                    If (AccYear) < 2013 Then
                        aNilChallan(iNilChallan).DD33 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD34 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD35 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD36 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD37 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD38 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD39 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD40 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD41 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD42 = AddDelimiter() & ""
                        If sheet.Cells(r, 0).DisplayText.Trim = "194N" Then
                            If sheet.Cells(r, 37).DisplayText <> "" Then
                                aNilChallan(iNilChallan).DD43 = FormatNumber(Trim(sheet.Cells(r, 37).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            Else
                                aNilChallan(iNilChallan).DD43 = "0.00" & AddDelimiter()
                            End If
                        Else
                            aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                        End If

                        If sheet.Cells(r, 0).DisplayText.Trim = "194NF" Then
                            If sheet.Cells(r, 38).DisplayText <> "" Then
                                aNilChallan(iNilChallan).DD44 = FormatNumber(Trim(sheet.Cells(r, 38).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            Else
                                aNilChallan(iNilChallan).DD44 = "0.00" & AddDelimiter()
                            End If
                        Else
                            aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""
                        End If
                        If sheet.Cells(r, 0).DisplayText.Trim = "194NF" Then
                            If sheet.Cells(r, 39).DisplayText <> "" Then
                                aNilChallan(iNilChallan).DD45 = FormatNumber(Trim(sheet.Cells(r, 39).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                            Else
                                aNilChallan(iNilChallan).DD45 = "0.00" & AddDelimiter()
                            End If
                        Else
                            aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""
                        End If
                        aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                    End If
                    ' The nil line is joined from the stored element. As with the matched line
                    ' below, tabs and line breaks are removed from the whole line before the
                    ' newline is added.
                    sData = aNilChallan(iNilChallan).DD1 & aNilChallan(iNilChallan).DD2 & aNilChallan(iNilChallan).DD3 & aNilChallan(iNilChallan).DD4 & aNilChallan(iNilChallan).DD5 & aNilChallan(iNilChallan).DD6 & aNilChallan(iNilChallan).DD7 & aNilChallan(iNilChallan).DD8 & aNilChallan(iNilChallan).DD9 & aNilChallan(iNilChallan).DD10 & aNilChallan(iNilChallan).DD11 & aNilChallan(iNilChallan).DD12 & aNilChallan(iNilChallan).DD13 & aNilChallan(iNilChallan).DD14 & aNilChallan(iNilChallan).DD15
                    sData = sData & aNilChallan(iNilChallan).DD16 & aNilChallan(iNilChallan).DD17 & aNilChallan(iNilChallan).DD18 & aNilChallan(iNilChallan).DD19 & aNilChallan(iNilChallan).DD20 & aNilChallan(iNilChallan).DD21 & aNilChallan(iNilChallan).DD22 & aNilChallan(iNilChallan).DD23 & aNilChallan(iNilChallan).DD24 & aNilChallan(iNilChallan).DD25 & aNilChallan(iNilChallan).DD26 & aNilChallan(iNilChallan).DD27 & aNilChallan(iNilChallan).DD28 & aNilChallan(iNilChallan).DD29 & aNilChallan(iNilChallan).DD30
                    sData = xplace(xplace(xplace(sData & aNilChallan(iNilChallan).DD31 & aNilChallan(iNilChallan).DD32 & aNilChallan(iNilChallan).DD33 & aNilChallan(iNilChallan).DD34 & aNilChallan(iNilChallan).DD35 & aNilChallan(iNilChallan).DD36 & aNilChallan(iNilChallan).DD37 & aNilChallan(iNilChallan).DD38 & aNilChallan(iNilChallan).DD39 & aNilChallan(iNilChallan).DD40 & aNilChallan(iNilChallan).DD41 & aNilChallan(iNilChallan).DD42 & aNilChallan(iNilChallan).DD43 & aNilChallan(iNilChallan).DD44 & aNilChallan(iNilChallan).DD45 & aNilChallan(iNilChallan).DD46 & aNilChallan(iNilChallan).DD47, vbTab, ""), vbLf, ""), vbCr, "") & Environment.NewLine
                    sLen.Append(sData)

                    ' Both counters are shared with the matched branch, so the next line of either
                    ' kind continues the numbering.
                    iLineCount = iLineCount + 1
                    intsno = intsno + 1
                    ' iNilChallan moves past the element just stored.
                    iNilChallan = iNilChallan + 1
                End If


                ' This check runs for every row, whichever challan it belongs to. A positive
                ' amount with column 18 at 0 sets the ByRef bAbondon. Nothing here sets it back to
                ' False, so the caller sees the value it passed unless such a row appears before
                ' the loop stops.
                If Val(sheet.Cells(r, 18).DisplayText) = 0 And Val(sheet.Cells(r, 8).DisplayText) > 0 Then
                    bAbondon = True
                End If


                ' The end-of-data test is repeated for rows that skipped the nil block.
                If sheet.Cells(r, 0).DisplayText.Trim = "" And sheet.Cells(r, 4).DisplayText.Trim = "" Then
                    Exit For
                End If

                If (Val(sheet.Cells(r, 8).DisplayText)) > 0 Then


                    ' A positive-amount row with no section in column 0 also ends the loop, so
                    ' later rows are never read.
                    If (Trim(sheet.Cells(r, 0).DisplayText) = "") Then
                        Exit For
                    End If
                    ' Only rows assigned to the requested challan sequence are emitted. The
                    ' comparison is numeric, so "3" and "3.0" in column 18 both match 3.
                    If Val(sheet.Cells(r, 18).DisplayText) = iChallanSeqNo Then

                        ' Matched lines are built in DD fields that are not declared in this
                        ' method. Their values persist between rows and calls, rather than being
                        ' stored per row like nil lines.
                        DD1 = iLineCount & AddDelimiter()
                        DD2 = "DD" & AddDelimiter() 'DD2,DD3,DD4,DD5, for Nil Challan
                        DD3 = BH3 & AddDelimiter()  'PAN Of the Tanz
                        DD4 = CD4 'No of Challan And Deductee
                        DD5 = intsno & AddDelimiter() 'intsno
                        DD6 = "O" & AddDelimiter() 'Constant
                        DD7 = AddDelimiter() & "" 'DD7,DD8,DD9,DD10,DD11,Blank Deductee Reference No
                        DD8 = Trim(sheet.Cells(r, 1).DisplayText) & AddDelimiter() 'DD12
                        DD9 = AddDelimiter() & ""
                        DD10 = Trim(sheet.Cells(r, 2).DisplayText) & AddDelimiter() 'DD13 ,DD14,DD15,16,17
                        DD11 = AddDelimiter() & ""
                        DD12 = AddZero(Trim(sheet.Cells(r, 3).DisplayText), 10) & AddDelimiter()

                        Dim tempDedShortName As String
                        Dim strArr() As String
                        tempDedShortName = Trim(sheet.Cells(r, 4).DisplayText)
                        strArr = Split(xplace(xplace(xplace(tempDedShortName, vbTab, ""), vbLf, ""), vbCr, ""), " ", -1, CompareMethod.Text)

                        DeducteePan = ""


                        DeducteePan = DBNullToStr(sheet.Cells(r, 2).DisplayText)


                        strName = ""
                        strName = ReplaceSplChr(Trim(sheet.Cells(r, 4).DisplayText))

                        DD13 = xplace(xplace(xplace(Trim(strName), vbTab, ""), vbLf, ""), vbCr, "") & AddDelimiter()


                        '*********************
                        DD14 = FormatNumber(Trim(sheet.Cells(r, 10).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD15 = FormatNumber(Trim(sheet.Cells(r, 11).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD16 = FormatNumber(Trim(sheet.Cells(r, 12).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD17 = FormatNumber(Trim(sheet.Cells(r, 13).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD18 = AddDelimiter() & ""
                        DD19 = FormatNumber(Trim(sheet.Cells(r, 15).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD20 = AddDelimiter() & ""
                        DD21 = AddDelimiter() & ""
                        DD22 = FormatNumber(Trim(sheet.Cells(r, 5).DisplayText), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                        Dim DeducteeDeductionDate As String

                        ' Both the column 6 deduction date and the column 14 deposit date are
                        ' required here; a blank in either throws and the call ends in the Catch.
                        DeducteeDeductionDate = (CDate(sheet.Cells(r, 6).DisplayText)).ToString("ddMMyyyy")
                        DD23 = xplace(xplace(xplace(DeducteeDeductionDate, "/", ""), "\", ""), "-", "") & AddDelimiter() 'DeducteeDeductionDate

                        Dim DeducteeDPDate As String

                        DeducteeDPDate = (CDate(sheet.Cells(r, 14).DisplayText)).ToString("ddMMyyyy")
                        DD24 = xplace(xplace(xplace(DeducteeDPDate, "/", ""), "\", ""), "-", "") & AddDelimiter() 'DeducteeDepositeDate
                        DD25 = AddDelimiter() & ""
                        ' The amount is written with four decimals, e.g. 1500 becomes 1500.0000.
                        DD26 = FormatNumber(Trim(sheet.Cells(r, 8).DisplayText), 4, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD27 = AddDelimiter() & ""
                        If (AccYear > 2012) Then
                            DD28 = AddDelimiter() & ""
                        Else
                            DD28 = Trim(sheet.Cells(r, 7).DisplayText) & AddDelimiter()
                        End If
                        DD29 = AddDelimiter() & ""
                        DD30 = Trim(sheet.Cells(r, 19).DisplayText) & AddDelimiter()
                        DD31 = AddDelimiter() & ""
                        DD32 = AddDelimiter() & ""
                        DD33 = ""
                        ' AccYear before 2013 gives empty DD33 to DD38. Later years read the same
                        ' columns and lookups as the nil branch.
                        If (AccYear < 2013) Then
                            DD33 = AddDelimiter() & ""
                            DD34 = AddDelimiter() & ""
                            DD35 = AddDelimiter() & ""
                            DD36 = AddDelimiter() & ""
                            DD37 = AddDelimiter() & ""
                            DD38 = AddDelimiter() & ""
                        Else
                            DD33 = Trim(getSectionCode27(sheet.Cells(r, 0).DisplayText)) & AddDelimiter()
                            DD34 = Trim(sheet.Cells(r, 20).DisplayText) & AddDelimiter()
                            DD35 = Trim(sheet.Cells(r, 21).DisplayText) & AddDelimiter()
                            DD36 = getRemittanceCode(Trim(sheet.Cells(r, 22).DisplayText)) & AddDelimiter()
                            DD37 = Trim(sheet.Cells(r, 23).DisplayText) & AddDelimiter()
                            DD38 = getCountryCode(Trim(sheet.Cells(r, 24).DisplayText)) & AddDelimiter()
                        End If
Ch1:


                        ' Unlike the nil branch, AccYear 2013 to 2015 skips this block, so DD39 to
                        ' DD47 keep whatever the previous row or call left in them.
                        If AccYear >= 2016 Then

                            Dim ChallanID As String

                            ChallanID = ""
                            ChallanID = Trim(UCase(DBNullToStr(sheet.Cells(r, 25).DisplayText))) & ""
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 26).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 27).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 28).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 29).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 30).DisplayText)))
                            ChallanID = Trim(ChallanID)
                            ChallanID = ChallanID & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 31).DisplayText)))
                            ChallanID = Trim(ChallanID)


                            ' Here the amount is above zero, so DD39 to DD42 are filled only when
                            ' it is under 20 and the PAN matches, e.g. 19.99 qualifies and 20 does
                            ' not.
                            If (AccYear >= 2016) And Val(sheet.Cells(r, 8).DisplayText) < 20 And (Trim(DeducteePan) = "PANNOTAVBL" Or Trim(DeducteePan) = "PANINVALID" Or Trim(DeducteePan) = "PANAPPLIED") Then
                                DD39 = Trim(UCase(DBNullToStr(sheet.Cells(r, 34).DisplayText))) & AddDelimiter()
                                DD40 = Trim(UCase(DBNullToStr(sheet.Cells(r, 35).DisplayText))) & AddDelimiter()
                                DD41 = ChallanID & AddDelimiter()
                                DD42 = Trim(UCase(DBNullToStr(sheet.Cells(r, 36).DisplayText))) & AddDelimiter()
                                DD43 = AddDelimiter() & ""
                                DD44 = AddDelimiter() & ""
                                DD45 = AddDelimiter() & ""
                                DD46 = AddDelimiter() & ""
                                DD47 = AddDelimiter() & ""
                            Else
                                ' Unlike nil lines, matched lines always leave DD43 to DD47 empty,
                                ' whatever the section.
                                DD39 = AddDelimiter() & ""
                                DD40 = AddDelimiter() & ""
                                DD41 = AddDelimiter() & ""
                                DD42 = AddDelimiter() & ""

                                DD43 = AddDelimiter() & ""
                                DD44 = AddDelimiter() & ""
                                DD45 = AddDelimiter() & ""
                                DD46 = AddDelimiter() & ""
                                DD47 = AddDelimiter() & ""
                            End If

                        End If

                        ' The whole matched line has tabs, line feeds and carriage returns removed
                        ' before the newline is added, so a stray break in any cell cannot split
                        ' it.
                        sLen.Append(xplace(xplace(xplace(DD1 & DD2 & DD3 & DD4 & DD5 & DD6 & DD7 & DD8 & DD9 & DD10 & DD11 & DD12 & DD13 & DD14 & DD15 & DD16 & DD17 & DD18 & DD19 & DD20 & DD21 & DD22 & DD23 & DD24 & DD25 & DD26 & DD27 & DD28 & DD29 & DD30 & DD31 & DD32 & DD33 & DD34 & DD35 & DD36 & DD37 & DD38 & DD39 & DD40 & DD41 & DD42 & DD43 & DD44 & DD45 & DD46 & DD47, vbTab, ""), vbLf, ""), vbCr, "") & Environment.NewLine)
                        ' dlDeducteeNo counts emitted lines only for the challan whose sequence is
                        ' dlTotalNoChallan minus 2, and only after AccYear 2012. With
                        ' dlTotalNoChallan 5 that is sequence 3.
                        If AccYear > 2012 And iChallanSeqNo = dlTotalNoChallan - 2 Then
                            dlDeducteeNo = dlDeducteeNo + 1
                        End If

                        iLineCount = iLineCount + 1
                        intsno = intsno + 1
                        ' dlDeducteeCount holds the next serial, not the number of lines: starting
                        ' from 1 with three matched lines, it ends at 4. Nil lines do not update
                        ' it.
                        dlDeducteeCount = intsno

                    End If

                End If

            Next
            ' Returns the collected lines, each ending in Environment.NewLine, or an empty string
            ' when no row qualified.
            setDeducteeInfo27QNew_OLD = sLen.ToString

        Catch ex As Exception
            ' After an error the message is shown and the function returns Nothing. Changes
            ' already made to aNilChallan, iNilChallan, the DD fields and the shared counters stay
            ' in place.
            MsgBox(ex.Message.ToString)
        End Try

    End Function

End Class
