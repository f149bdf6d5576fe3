' Turns spreadsheet rows into delimited text lines, one per deductee row, for the single challan
' whose sequence number is passed in, and returns them joined with newlines. Rows with a positive
' column 8 are matched to that challan through column 18 and are built in the form-level fields
' DD1 to DD47. Rows whose column 8 is zero or less are built only in nil-challan mode, and each is
' also kept in the growing form-level array aNilChallan. Serial and line numbers start from the
' caller's values. The form-level dlDeducteeCount, dlDeducteeNo, iNilChallan and isChallanWithNil
' carry results out, and the form-level AccYear decides which fields are filled.
Imports System.Net.Http
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Text
Imports System.Data.SqlClient
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSpreadsheet.Utils


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the lines for the challan numbered iChallanSeqNo. intDeducteeNo seeds the serial in
    ''' DD5 and iLineCount seeds the number in DD1, and both rise by one per line written. BH3 and
    ''' CD4 are copied into every line as fields 3 and 4. bAbondon is only ever set True here,
    ''' otherwise keeping the caller's value. On any exception a message box is shown and the
    ''' function returns Nothing, because the result is assigned only after the loop.
    ''' </summary>
    Private Function setDeducteeInfo27QNew_OLD(ByVal intDeducteeNo As Double, ByVal iChallanSeqNo As Double, Optional ByVal BH3 As String = "", Optional ByVal CD4 As String = "", Optional ByVal iLineCount As Double = 0, Optional ByRef bAbondon As Boolean = False, Optional ByVal isNilChallan As Boolean = False) As String

        Dim bNilStarted As Boolean

        Try

            Dim int_CD4, intloopCount, intfirst As Integer
            int_CD4 = Val(Replace(CD4, "^", ""))


            intfirst = 0
            Dim str As String = ""
            Dim strPANVerified1 As String = ""
            Dim TextLine As New System.Text.StringBuilder()
            ' The 1 is overwritten at once, so the first serial is the caller's intDeducteeNo:
            ' passing 5 gives serials 5, 6 and 7 for three lines.
            Dim dlDDSlNo As Double = 1
            dlDDSlNo = intDeducteeNo
            Dim objStream As Scripting.FileSystemObject
            objStream = New Scripting.FileSystemObject()


            Dim iRowCount As Integer

            ' BottomRowIndex is the zero-based index of the last row of the used range, and the
            ' loop includes it. Starting at 2 means rows 0 and 1 are never read.
            iRowCount = sheet.GetDataRange.BottomRowIndex


            ' intloopCount only feeds the progress message, and it only advances on nil rows.
            intloopCount = iLineCount


            ' Cells(r, c) uses zero-based rows and columns, so column 8 here is the ninth column
            ' of the sheet.
            For r = 2 To iRowCount
                Dim str_Arr, strNatureOfPayment As String
                Dim sepratedStr As String()

                ' Column 8 decides the row kind: zero, negative, blank or non-numeric text (Val
                ' gives 0) makes a nil row. Appending an empty string turns a Nothing text into an
                ' empty one before Val sees it.
                If Val(sheet.Cells(r, 8).DisplayText & "") <= 0 Then
                    ' bNilStarted begins False and is set only inside this block. So nil rows
                    ' are gathered only when isNilChallan is True, up to the end of data.
                    If isNilChallan Or bNilStarted Then
                        ' A row with both column 0 and column 4 blank marks the end of the data
                        ' and stops the whole scan, not just the gathering of nil rows.
                        If ((sheet.Cells(r, 0).DisplayText.Trim = "") And (sheet.Cells(r, 4).DisplayText.Trim = "")) Then
                            Exit For
                        End If
                        ' isChallanWithNil is form-level and this method only sets it True, so
                        ' after the call it shows whether any nil line was written.
                        isChallanWithNil = True
                        bNilStarted = True


                        ' The message shows the count before it advances, so the first nil row
                        ' reports the caller's iLineCount.
                        StartWaiting("Line No :" & intloopCount)
                        intloopCount = intloopCount + 1


                        ' ReDim Preserve grows the form-level array to index iNilChallan and keeps
                        ' earlier entries. iNilChallan is not reset here, so entries from earlier
                        ' calls stay and new rows follow them.
                        ReDim Preserve aNilChallan(iNilChallan)
                        ' The entry's DD1 to DD47 mirror the form-level fields of the same names
                        ' used for regular rows, so both kinds of line share one column layout.
                        aNilChallan(iNilChallan).DD1 = CStr(iLineCount) & AddDelimiter()
                        aNilChallan(iNilChallan).DD2 = "DD" & AddDelimiter()
                        aNilChallan(iNilChallan).DD3 = BH3 & AddDelimiter()
                        aNilChallan(iNilChallan).DD4 = CD4
                        aNilChallan(iNilChallan).DD5 = CStr(dlDDSlNo) & AddDelimiter()
                        aNilChallan(iNilChallan).DD6 = "O" & AddDelimiter()
                        aNilChallan(iNilChallan).DD7 = AddDelimiter() & ""
                        ' Sheet text alternates with empty placeholders: DD7, DD9 and DD11 hold
                        ' only the delimiter.
                        aNilChallan(iNilChallan).DD8 = Trim((sheet.Cells(r, 1).DisplayText)) & AddDelimiter()
                        aNilChallan(iNilChallan).DD9 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD10 = Trim((sheet.Cells(r, 2).DisplayText)) & AddDelimiter()
                        aNilChallan(iNilChallan).DD11 = AddDelimiter() & ""
                        ' Column 3 goes through AddZero with the width argument 10 before its
                        ' delimiter.
                        aNilChallan(iNilChallan).DD12 = AddZero(Trim((sheet.Cells(r, 3).DisplayText)), 10) & AddDelimiter()

                        sepratedStr = Split(xplace(xplace(xplace(Trim((sheet.Cells(r, 4).DisplayText)), vbTab, ""), vbLf, ""), vbCr, ""), " ", -1, CompareMethod.Text)


                        str = ""
                        ' str keeps the column 2 text for the check against the three PAN literals
                        ' further down. The same column is also written to DD10.
                        str = DBNullToStr(sheet.Cells(r, 2).DisplayText)
                        strNatureOfPayment = ""
                        strNatureOfPayment = ReplaceSplChr(Trim(sheet.Cells(r, 4).DisplayText))
                        ' After ReplaceSplChr, tabs, line feeds and carriage returns are stripped
                        ' so the column 4 text cannot break the line apart.
                        aNilChallan(iNilChallan).DD13 = xplace(xplace(xplace(Trim(strNatureOfPayment), vbTab, ""), vbLf, ""), vbCr, "") & AddDelimiter()
                        ' FormatNumber with 2 digits, a leading zero, no parentheses and no
                        ' grouping turns "1234.5" into "1234.50" and ".5" into "0.50". Blank or
                        ' non-numeric text raises an exception and ends the call through the
                        ' Catch.
                        aNilChallan(iNilChallan).DD14 = FormatNumber(Trim((sheet.Cells(r, 10).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        aNilChallan(iNilChallan).DD15 = FormatNumber(Trim((sheet.Cells(r, 11).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        aNilChallan(iNilChallan).DD16 = FormatNumber(Trim((sheet.Cells(r, 12).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        aNilChallan(iNilChallan).DD17 = FormatNumber(Trim((sheet.Cells(r, 13).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        aNilChallan(iNilChallan).DD18 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD19 = FormatNumber(Trim((sheet.Cells(r, 15).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        aNilChallan(iNilChallan).DD20 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD21 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD22 = FormatNumber(Trim((sheet.Cells(r, 5).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                        Dim DI22 As String
                        ' The display text must parse as a date under the current culture. It is
                        ' rewritten as day, month and four-digit year with no separators.
                        DI22 = CDate(sheet.Cells(r, 6).DisplayText).ToString("ddMMyyyy")
                        aNilChallan(iNilChallan).DD23 = xplace(xplace(xplace(DI22, "/", ""), "\", ""), "-", "") & AddDelimiter()

                        ' On nil rows column 14 may be blank, which gives an empty field instead
                        ' of a date.
                        If sheet.Cells(r, 14).DisplayText.ToString <> "" Then
                            Dim DI24 As String
                            DI24 = CDate(sheet.Cells(r, 14).DisplayText).ToString("ddMMyyyy")
                            aNilChallan(iNilChallan).DD24 = xplace(xplace(xplace(DI24, "/", ""), "\", ""), "-", "") & AddDelimiter()
                        Else
                            aNilChallan(iNilChallan).DD24 = AddDelimiter() & ""
                        End If
                        aNilChallan(iNilChallan).DD25 = AddDelimiter() & ""
                        ' Val makes a blank column 8 come out as "0.0000". Four decimals are kept,
                        ' so "-1.5" becomes "-1.5000".
                        aNilChallan(iNilChallan).DD26 = FormatNumber(Val(sheet.Cells(r, 8).DisplayText), 4, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        aNilChallan(iNilChallan).DD27 = AddDelimiter() & ""


                        ' From AccYear 2013 on, column 7 is no longer written and DD28 stays
                        ' empty.
                        If AccYear > 2012 Then
                            aNilChallan(iNilChallan).DD28 = AddDelimiter() & ""
                        Else
                            aNilChallan(iNilChallan).DD28 = Trim((sheet.Cells(r, 7).DisplayText)) & AddDelimiter()
                        End If

                        aNilChallan(iNilChallan).DD29 = AddDelimiter() & ""
                        ' Column 19 goes to DD30 whatever the year.
                        aNilChallan(iNilChallan).DD30 = Trim((sheet.Cells(r, 19).DisplayText)) & AddDelimiter()
                        aNilChallan(iNilChallan).DD31 = AddDelimiter() & ""
                        aNilChallan(iNilChallan).DD32 = AddDelimiter() & ""
                        DD33 = ""
                        ' The entry's DD44 is cleared first so that only the branches below give
                        ' it a value.
                        aNilChallan(iNilChallan).DD44 = ""


                        ' After 2012, DD33 to DD38 come from column 0 and columns 20 to 24.
                        ' Columns 20, 21 and 23 are copied as they are, and columns 0, 22 and 24
                        ' are mapped through getSectionCode27, getRemittanceCode and
                        ' getCountryCode.
                        If AccYear > 2012 Then

                            aNilChallan(iNilChallan).DD33 = (Trim(getSectionCode27(sheet.Cells(r, 0).DisplayText)) & AddDelimiter()) 'Section Code
                            aNilChallan(iNilChallan).DD34 = (Trim((sheet.Cells(r, 20).DisplayText)) & AddDelimiter())
                            aNilChallan(iNilChallan).DD35 = (Trim((sheet.Cells(r, 21).DisplayText)) & AddDelimiter())
                            aNilChallan(iNilChallan).DD36 = (getRemittanceCode(Trim((sheet.Cells(r, 22).DisplayText))) & AddDelimiter())
                            aNilChallan(iNilChallan).DD37 = (Trim((sheet.Cells(r, 23).DisplayText)) & AddDelimiter())
                            aNilChallan(iNilChallan).DD38 = (getCountryCode(Trim((sheet.Cells(r, 24).DisplayText))) & AddDelimiter())

                            ' From 2016 the texts of columns 25 to 31 are joined into one value.
                            ' Years from 2013 to 2015 take the Else below, which leaves DD39 to
                            ' DD47 empty.
                            If AccYear >= 2016 Then
                                strPANVerified1 = ""
                                ' Each column is trimmed and upper-cased, and the join is trimmed
                                ' after every step, so blank columns add no spaces: "a", "" and
                                ' "c" with the rest blank give "A C".
                                strPANVerified1 = Trim(UCase(DBNullToStr(sheet.Cells(r, 25).DisplayText))) & ""
                                strPANVerified1 = Trim(strPANVerified1)
                                strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 26).DisplayText)))
                                strPANVerified1 = Trim(strPANVerified1)
                                strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 27).DisplayText)))
                                strPANVerified1 = Trim(strPANVerified1)
                                strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 28).DisplayText)))
                                strPANVerified1 = Trim(strPANVerified1)
                                strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 29).DisplayText)))
                                strPANVerified1 = Trim(strPANVerified1)
                                strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 30).DisplayText)))
                                strPANVerified1 = Trim(strPANVerified1)
                                strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 31).DisplayText)))
                                strPANVerified1 = Trim(strPANVerified1)


                                ' DD39 to DD42 are filled only when column 8 is below 20 and the
                                ' column 2 text is exactly one of the three literals. The AccYear
                                ' test repeats the enclosing one. Column 8 of a nil row is at most
                                ' 0, so here only the column 2 text decides.
                                If AccYear >= 2016 And Val(sheet.Cells(r, 8).DisplayText) < 20 And (Trim(str) = ("PANNOTAVBL") Or Trim(str) = ("PANINVALID") Or Trim(str) = ("PANAPPLIED")) Then
                                    aNilChallan(iNilChallan).DD39 = (Trim(UCase(DBNullToStr(sheet.Cells(r, 34).DisplayText))) & AddDelimiter())
                                    aNilChallan(iNilChallan).DD40 = (Trim(UCase(DBNullToStr(sheet.Cells(r, 35).DisplayText))) & AddDelimiter())
                                    aNilChallan(iNilChallan).DD41 = (strPANVerified1 & AddDelimiter())
                                    aNilChallan(iNilChallan).DD42 = (Trim(UCase(DBNullToStr(sheet.Cells(r, 36).DisplayText))) & AddDelimiter())
                                    aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                                Else
                                    aNilChallan(iNilChallan).DD39 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD40 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD41 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD42 = AddDelimiter() & ""
                                    ' Otherwise a row whose column 0 reads 194N writes column 37
                                    ' into DD43, or "0.00" when that cell is blank. Any other
                                    ' section leaves DD43 empty.
                                    If (sheet.Cells(r, 0).DisplayText.Trim) = "194N" Then
                                        If sheet.Cells(r, 37).DisplayText <> "" Then
                                            aNilChallan(iNilChallan).DD43 = (FormatNumber(Trim((sheet.Cells(r, 37).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
                                        Else
                                            aNilChallan(iNilChallan).DD43 = ("0.00" & AddDelimiter())
                                        End If

                                    Else
                                        aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                                    End If
                                    ' 194NF rows write columns 38 and 39 into DD44 and DD45, each
                                    ' also defaulting to "0.00". A 194N row leaves both empty, and
                                    ' a 194NF row leaves DD43 empty.
                                    If (sheet.Cells(r, 0).DisplayText.Trim) = "194NF" Then
                                        If sheet.Cells(r, 38).DisplayText <> "" Then
                                            aNilChallan(iNilChallan).DD44 = (FormatNumber(Trim((sheet.Cells(r, 38).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
                                        Else
                                            aNilChallan(iNilChallan).DD44 = ("0.00" & AddDelimiter())
                                        End If
                                    Else
                                        aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""

                                    End If

                                    If (sheet.Cells(r, 0).DisplayText.Trim) = "194NF" Then
                                        If sheet.Cells(r, 39).DisplayText <> "" Then
                                            aNilChallan(iNilChallan).DD45 = (FormatNumber(Trim((sheet.Cells(r, 39).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
                                        Else
                                            aNilChallan(iNilChallan).DD45 = ("0.00" & AddDelimiter())

                                        End If
                                    Else
                                        aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""

                                    End If


                                    aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                                    aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                                End If


                            Else
                                ' Years after 2012 but before 2016 write DD39 to DD47 as bare
                                ' delimiters.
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

                        ' Up to 2012 the 194N and 194NF amounts are built just as in the 2016 Else
                        ' branch, while DD33 to DD42 stay empty.
                        If AccYear < 2013 Then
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
                            If (sheet.Cells(r, 0).DisplayText.Trim) = "194N" Then
                                If sheet.Cells(r, 37).DisplayText <> "" Then
                                    aNilChallan(iNilChallan).DD43 = (FormatNumber(Trim((sheet.Cells(r, 37).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
                                Else
                                    aNilChallan(iNilChallan).DD43 = ("0.00" & AddDelimiter())
                                End If

                            Else
                                aNilChallan(iNilChallan).DD43 = AddDelimiter() & ""
                            End If
                            If (sheet.Cells(r, 0).DisplayText.Trim) = "194NF" Then
                                If sheet.Cells(r, 38).DisplayText <> "" Then
                                    aNilChallan(iNilChallan).DD44 = (FormatNumber(Trim((sheet.Cells(r, 38).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
                                Else
                                    aNilChallan(iNilChallan).DD44 = ("0.00" & AddDelimiter())
                                End If
                            Else
                                aNilChallan(iNilChallan).DD44 = AddDelimiter() & ""
                            End If

                            If (sheet.Cells(r, 0).DisplayText.Trim) = "194NF" Then
                                If sheet.Cells(r, 39).DisplayText <> "" Then
                                    aNilChallan(iNilChallan).DD45 = (FormatNumber(Trim((sheet.Cells(r, 39).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter())
                                Else
                                    aNilChallan(iNilChallan).DD45 = ("0.00" & AddDelimiter())
                                End If
                            Else
                                aNilChallan(iNilChallan).DD45 = AddDelimiter() & ""
                            End If

                            aNilChallan(iNilChallan).DD46 = AddDelimiter() & ""
                            aNilChallan(iNilChallan).DD47 = AddDelimiter() & ""
                        End If
                        ' The field order here fixes the column order of the line. Each field
                        ' carries its own trailing delimiter, and an empty field is just the
                        ' delimiter; DD4 relies on CD4 for its delimiter. Tabs and line breaks are
                        ' removed from the whole line before the newline is added.
                        str_Arr = aNilChallan(iNilChallan).DD1 & aNilChallan(iNilChallan).DD2 & aNilChallan(iNilChallan).DD3 & aNilChallan(iNilChallan).DD4 & aNilChallan(iNilChallan).DD5 & aNilChallan(iNilChallan).DD6 & aNilChallan(iNilChallan).DD7 & aNilChallan(iNilChallan).DD8 & aNilChallan(iNilChallan).DD9 & aNilChallan(iNilChallan).DD10 & aNilChallan(iNilChallan).DD11 & aNilChallan(iNilChallan).DD12 & aNilChallan(iNilChallan).DD13 & aNilChallan(iNilChallan).DD14 & aNilChallan(iNilChallan).DD15
                        str_Arr = str_Arr & aNilChallan(iNilChallan).DD16 & aNilChallan(iNilChallan).DD17 & aNilChallan(iNilChallan).DD18 & aNilChallan(iNilChallan).DD19 & aNilChallan(iNilChallan).DD20 & aNilChallan(iNilChallan).DD21 & aNilChallan(iNilChallan).DD22 & aNilChallan(iNilChallan).DD23 & aNilChallan(iNilChallan).DD24 & aNilChallan(iNilChallan).DD25 & aNilChallan(iNilChallan).DD26 & aNilChallan(iNilChallan).DD27 & aNilChallan(iNilChallan).DD28 & aNilChallan(iNilChallan).DD29 & aNilChallan(iNilChallan).DD30
                        str_Arr = xplace(xplace(xplace(str_Arr & aNilChallan(iNilChallan).DD31 & aNilChallan(iNilChallan).DD32 & aNilChallan(iNilChallan).DD33 & aNilChallan(iNilChallan).DD34 & aNilChallan(iNilChallan).DD35 & aNilChallan(iNilChallan).DD36 & aNilChallan(iNilChallan).DD37 & aNilChallan(iNilChallan).DD38 & aNilChallan(iNilChallan).DD39 & aNilChallan(iNilChallan).DD40 & aNilChallan(iNilChallan).DD41 & aNilChallan(iNilChallan).DD42 & aNilChallan(iNilChallan).DD43 & aNilChallan(iNilChallan).DD44 & aNilChallan(iNilChallan).DD45 & aNilChallan(iNilChallan).DD46 & aNilChallan(iNilChallan).DD47, vbTab, ""), vbLf, ""), vbCr, "") & Environment.NewLine

                        ' Nil lines go into the same builder as regular lines, in sheet order, so
                        ' both kinds interleave as they appear in the rows.
                        TextLine.Append(str_Arr)

                        ' iLineCount is a ByVal copy, so this numbers only the later lines of this
                        ' call and leaves the caller's variable unchanged.
                        iLineCount += 1
                        dlDDSlNo += 1
                        ' iNilChallan ends one past the last filled entry, ready for the next
                        ' ReDim.
                        iNilChallan = iNilChallan + 1
                    End If
                End If

                ' A positive column 8 with column 18 blank or zero means the row carries no
                ' challan sequence number. The flag reaches the caller through ByRef.
                If Val(sheet.Cells(r, 18).DisplayText & "") = 0 And Val(sheet.Cells(r, 8).DisplayText & "") > 0 Then
                    bAbondon = True
                End If

                ' The same end-of-data test also stops the scan when nil rows are not being
                ' gathered.
                If ((sheet.Cells(r, 0).DisplayText.Trim = "") And (sheet.Cells(r, 4).DisplayText.Trim = "")) Then
                    Exit For
                End If

                ' Only rows with a positive column 8 can become regular lines. A nil row fails
                ' this same test and skips the block.
                If Val(sheet.Cells(r, 8).DisplayText & "") > 0 Then
                    ' A positive row without a column 0 value also ends the scan, even if later
                    ' rows hold data.
                    If Trim(sheet.Cells(r, 0).DisplayText) = "" Then
                        Exit For
                    End If

                    ' Column 18 must equal iChallanSeqNo exactly. Rows with another number are
                    ' skipped without changing any counter.
                    If Val(sheet.Cells(r, 18).DisplayText & "") = iChallanSeqNo Then
                        ' These DD fields belong to the form, not to this method, so their values
                        ' outlive the call and are overwritten for each matching row.
                        DD1 = CStr(iLineCount) & AddDelimiter()
                        DD2 = "DD" & AddDelimiter()
                        DD3 = BH3 & AddDelimiter()
                        DD4 = CD4
                        DD5 = CStr(dlDDSlNo) & AddDelimiter()
                        DD6 = "O" & AddDelimiter()
                        DD7 = AddDelimiter() & ""
                        DD8 = Trim((sheet.Cells(r, 1).DisplayText)) & AddDelimiter()
                        DD9 = AddDelimiter() & ""
                        DD10 = Trim((sheet.Cells(r, 2).DisplayText)) & AddDelimiter()
                        DD11 = AddDelimiter() & ""
                        DD12 = AddZero(Trim((sheet.Cells(r, 3).DisplayText)), 10) & AddDelimiter()

                        sepratedStr = Split(xplace(xplace(xplace(Trim((sheet.Cells(r, 4).DisplayText)), vbTab, ""), vbLf, ""), vbCr, ""), " ", -1, CompareMethod.Text)

                        str = ""
                        str = DBNullToStr(sheet.Cells(r, 2).DisplayText)
                        strNatureOfPayment = ""
                        strNatureOfPayment = ReplaceSplChr(Trim(sheet.Cells(r, 4).DisplayText))
                        DD13 = xplace(xplace(xplace(Trim(strNatureOfPayment), vbTab, ""), vbLf, ""), vbCr, "") & AddDelimiter()
                        ' Uses the same two-decimal rule as the nil path, so blank or non-numeric
                        ' text here also raises an exception.
                        DD14 = FormatNumber(Trim((sheet.Cells(r, 10).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD15 = FormatNumber(Trim((sheet.Cells(r, 11).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD16 = FormatNumber(Trim((sheet.Cells(r, 12).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD17 = FormatNumber(Trim((sheet.Cells(r, 13).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD18 = AddDelimiter() & ""
                        DD19 = FormatNumber(Trim((sheet.Cells(r, 15).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD20 = AddDelimiter() & ""
                        DD21 = AddDelimiter() & ""
                        DD22 = FormatNumber(Trim((sheet.Cells(r, 5).DisplayText)), 2, TriState.True, TriState.False, TriState.False) & AddDelimiter()

                        Dim DI22 As String = CDate(sheet.Cells(r, 6).DisplayText).ToString("ddMMyyyy")
                        DD23 = xplace(xplace(xplace(DI22, "/", ""), "\", ""), "-", "") & AddDelimiter()

                        ' Unlike the nil path, column 14 has no blank check here, so a blank or
                        ' non-date cell raises an exception and the Catch ends the call.
                        Dim DI24 As String = CDate(sheet.Cells(r, 14).DisplayText).ToString("ddMMyyyy")
                        DD24 = xplace(xplace(xplace(DI24, "/", ""), "\", ""), "-", "") & AddDelimiter()
                        DD25 = AddDelimiter() & ""
                        ' Column 8 text goes to FormatNumber directly. It is known to be positive
                        ' here, so "25" becomes "25.0000".
                        DD26 = FormatNumber(Trim((sheet.Cells(r, 8).DisplayText)), 4, TriState.True, TriState.False, TriState.False) & AddDelimiter()
                        DD27 = AddDelimiter() & ""

                        If AccYear > 2012 Then
                            DD28 = AddDelimiter() & ""
                        Else
                            DD28 = Trim((sheet.Cells(r, 7).DisplayText)) & AddDelimiter()
                        End If

                        DD29 = AddDelimiter() & ""
                        DD30 = Trim((sheet.Cells(r, 19).DisplayText)) & AddDelimiter()
                        DD31 = AddDelimiter() & ""
                        DD32 = AddDelimiter() & ""
                        DD33 = ""

                        ' Up to 2012 DD33 to DD38 are empty. Later years fill them as the nil path
                        ' does.
                        If AccYear < 2013 Then
                            DD33 = AddDelimiter() & ""
                            DD34 = AddDelimiter() & ""
                            DD35 = AddDelimiter() & ""
                            DD36 = AddDelimiter() & ""
                            DD37 = AddDelimiter() & ""
                            DD38 = AddDelimiter() & ""
                        Else
                            DD33 = (Trim(getSectionCode27(sheet.Cells(r, 0).DisplayText)) & AddDelimiter()) 'Section Code
                            DD34 = (Trim((sheet.Cells(r, 20).DisplayText)) & AddDelimiter())
                            DD35 = (Trim((sheet.Cells(r, 21).DisplayText)) & AddDelimiter())
                            DD36 = (getRemittanceCode(Trim((sheet.Cells(r, 22).DisplayText))) & AddDelimiter())
                            DD37 = (Trim((sheet.Cells(r, 23).DisplayText)) & AddDelimiter())
                            DD38 = (getCountryCode(Trim((sheet.Cells(r, 24).DisplayText))) & AddDelimiter())
                        End If

                        ' DD39 to DD47 are assigned only from 2016 on. For earlier years this
                        ' method does not touch them, so the line carries whatever those
                        ' form-level fields last held.
                        If AccYear >= 2016 Then
                            strPANVerified1 = ""
                            strPANVerified1 = ""
                            strPANVerified1 = Trim(UCase(DBNullToStr(sheet.Cells(r, 25).DisplayText))) & ""
                            strPANVerified1 = Trim(strPANVerified1)
                            strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 26).DisplayText)))
                            strPANVerified1 = Trim(strPANVerified1)
                            strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 27).DisplayText)))
                            strPANVerified1 = Trim(strPANVerified1)
                            strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 28).DisplayText)))
                            strPANVerified1 = Trim(strPANVerified1)
                            strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 29).DisplayText)))
                            strPANVerified1 = Trim(strPANVerified1)
                            strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 30).DisplayText)))
                            strPANVerified1 = Trim(strPANVerified1)
                            strPANVerified1 = strPANVerified1 & " " & Trim(UCase(DBNullToStr(sheet.Cells(r, 31).DisplayText)))
                            strPANVerified1 = Trim(strPANVerified1)

                            ' Column 8 is positive here, so the extra fields need a value above 0
                            ' and below 20 together with one of the three column 2 literals: 15
                            ' with PANINVALID qualifies, but 25 does not. Regular rows never get
                            ' the 194N or 194NF amounts that nil rows carry.
                            If AccYear >= 2016 And Val(sheet.Cells(r, 8).DisplayText) < 20 And (Trim(str) = ("PANNOTAVBL") Or Trim(str) = ("PANINVALID") Or Trim(str) = ("PANAPPLIED")) Then
                                DD39 = (Trim(UCase(DBNullToStr(sheet.Cells(r, 34).DisplayText))) & AddDelimiter())
                                DD40 = (Trim(UCase(DBNullToStr(sheet.Cells(r, 35).DisplayText))) & AddDelimiter())
                                DD41 = (strPANVerified1 & AddDelimiter())
                                DD42 = (Trim(UCase(DBNullToStr(sheet.Cells(r, 36).DisplayText))) & AddDelimiter())
                                DD43 = AddDelimiter() & ""
                                DD44 = AddDelimiter() & ""
                                DD45 = AddDelimiter() & ""
                                DD46 = AddDelimiter() & ""
                                DD47 = AddDelimiter() & ""
                            Else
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

                        ' Uses the same field order and delimiter rules as the nil line. Tabs and
                        ' line breaks are stripped from the joined text before the newline is
                        ' added.
                        TextLine.Append(xplace(xplace(xplace(DD1 & DD2 & DD3 & DD4 & DD5 & DD6 & DD7 & DD8 & DD9 & DD10 & DD11 & DD12 & DD13 & DD14 & DD15 & DD16 & DD17 & DD18 & DD19 & DD20 & DD21 & DD22 & DD23 & DD24 & DD25 & DD26 & DD27 & DD28 & DD29 & DD30 & DD31 & DD32 & DD33 & DD34 & DD35 & DD36 & DD37 & DD38 & DD39 & DD40 & DD41 & DD42 & DD43 & DD44 & DD45 & DD46 & DD47, vbTab, ""), vbLf, ""), vbCr, "") & Environment.NewLine)

                        ' dlDeducteeNo is form-level. It advances once per matching line, only
                        ' after 2012 and only for the challan whose number is two less than
                        ' dlTotalNoChallan.
                        If AccYear > 2012 And iChallanSeqNo = dlTotalNoChallan - 2 Then
                            dlDeducteeNo += 1
                        End If

                        iLineCount += 1
                        dlDDSlNo += 1
                        ' dlDeducteeCount ends one past the last serial written: starting at 1
                        ' with two matching lines gives serials 1 and 2 and a count of 3. Nil
                        ' lines do not update it.
                        dlDeducteeCount = dlDDSlNo
                    End If
                End If

            Next

            ' Every line ends with Environment.NewLine, so a non-empty result ends with one too.
            ' With no lines written the result is an empty string.
            setDeducteeInfo27QNew_OLD = TextLine.ToString
        Catch ex As Exception
            ' Changes made before the failure stay in the form-level fields, aNilChallan and the
            ' flags. The lines built so far are dropped and the function returns Nothing.
            MsgBox(ex.Message.ToString)
        End Try

    End Function

End Class
