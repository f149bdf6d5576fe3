' Fills the deductor worksheet from downloaded organisation data and starts the import of challans
' from the tax portal. The click handler reads the financial year and TAN from fixed cells of
' sheetDeductor and resolves the TDS data path and database name. It then loads the challans into
' Frm_ChallanDetails and calls SendChallan once that dialog closes. FillDeductor writes each
' DataTable row into the sheet and builds an INSERT into mstCompany. It then posts the queries to
' a web service when webapp.ini exists, or runs one locally otherwise. Limit50TextLength wraps
' long address lines, passing leftover words between calls through a ByRef string.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.Office.History
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraSpreadsheet.Forms
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports unvell.ReoGrid


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Sub BtnImportChallanfromITPortal_Click(sender As Object, e As EventArgs) Handles BtnImportChallanfromITPortal.Click
        Obj_ChallanDetails = New Frm_ChallanDetails
        ' The row holding the year depends on the form type: 30 for 24Q, 29 for 26Q, 28 for any
        ' other. Only its first four characters are read, so a cell showing "2024-25" gives
        ' Global_FYear 2024.
        If FormName = "24Q" Then
            Global_FYear = Val(Microsoft.VisualBasic.Left(sheetDeductor.Cells.Item(30, 1).DisplayText.ToString(), 4))
        ElseIf FormName = "26Q" Then
            Global_FYear = Val(Microsoft.VisualBasic.Left(sheetDeductor.Cells.Item(29, 1).DisplayText.ToString(), 4))
        Else
            Global_FYear = Val(Microsoft.VisualBasic.Left(sheetDeductor.Cells.Item(28, 1).DisplayText.ToString(), 4))
        End If
        Dim FirstDate As New Date(Global_FYear, 4, 1)
        ' The search range runs from 1 April of that year to 30 April of the next, so for 2024 it
        ' spans 01-Apr-2024 to 30-Apr-2025, one month past the year's end.
        Dim LastDate As New Date(Global_FYear + 1, 4, 30)

        Obj_ChallanDetails.SendOption((FirstDate), (LastDate))
        Global_TAN = sheetDeductor.Cells.Item(0, 1).DisplayText
        Global_TANNo = sheetDeductor.Cells.Item(0, 1).DisplayText
        ospath = SearchOSDrivePath()
        Glb_TDSType = MultiuserRegCheck(ospath)
        ' Keeps the first three characters of the system drive root, for example "C:\", so the
        ' settings files are looked up at the drive root.
        T_ospath = Microsoft.VisualBasic.Left(System.IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar), 3)
        ' Only the first line of TdsPath.txt is used, and TdsPath.ini is read only when the .txt
        ' file is absent. If neither exists, TdsFilePath keeps its earlier value.
        If System.IO.File.Exists(T_ospath & "TdsPath.txt") Then
            SR = New IO.StreamReader(T_ospath + "TdsPath.txt")
            TdsFilePath = SR.ReadLine()
            SR.Close()
            SR.Dispose()
        ElseIf System.IO.File.Exists(T_ospath & "TdsPath.ini") Then
            SR = New IO.StreamReader(T_ospath + "TdsPath.ini")
            TdsFilePath = SR.ReadLine()
            SR.Close()
            SR.Dispose()
        End If
        ' The multi-user setup uses a database named without an extension, while the single-user
        ' one uses the .mdb file name.
        If Glb_TDSType = "MULTIUSER" Then
            DatabaseComp_Main = "TDSMain"
        Else
            DatabaseComp_Main = "TDSMain.mdb"
        End If
        Obj_ChallanDetails.ChallenListdetails()
        ' CheckChallan is read right after ChallenListdetails runs. When it is True the dialog
        ' opens modally and SendChallan runs only after the user closes it. Otherwise the message
        ' names the year range, for example "2024-2025".
        If CheckChallan = True Then
            Obj_ChallanDetails.ShowDialog()
            SendChallan()
        Else
            MsgBox("No Record found in this financial year  " & Global_FYear & "-" & Global_FYear + 1 & "", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Returns a first line of fewer than 50 characters and passes the remaining words back through
    ''' restText. Any restText left from the previous call is put in front of InputText and then
    ''' cleared, so the next call continues from those words. Input of 49 characters or fewer is
    ''' returned whole.
    ''' </summary>
    Public Function Limit50TextLength(ByVal InputText As String, ByRef restText As String) As String
        Dim TextVAlue As String
        Try
            If restText.Length > 0 Then
                InputText = restText & " " & InputText
                restText = ""
            End If
            TextVAlue = ""
            Dim subText() As String
            If InputText.Length > 49 Then
                ' Spaces become "~" before the split, so a tilde already in the text is also a
                ' split point and comes back as a space when the words are joined.
                subText = InputText.ToString().Replace(" ", "~").Split("~")
                For j = 0 To subText.Length - 1
                    Dim stringSplitText As String = subText(j)
                    ' Words are taken greedily, and the joining space is not counted in the test.
                    ' A word that does not fit goes to restText, yet a later shorter word can
                    ' still join the first line, so word order can change. Example: a 45-character
                    ' word, "BB", then "CCCCCCC" (56 characters in all). 45+2=47 is under 50, so
                    ' the line is 48 characters; 48+7=55 is not, so "CCCCCCC" becomes restText.
                    If (TextVAlue.Length + stringSplitText.ToString.Length) < 50 Then
                        If TextVAlue.Length = 0 Then
                            TextVAlue = stringSplitText
                        Else
                            TextVAlue = TextVAlue & " " & stringSplitText
                        End If
                    Else
                        If restText.Length = 0 Then
                            restText = stringSplitText
                        Else
                            restText = restText & " " & stringSplitText
                        End If
                    End If
                Next
            Else
                TextVAlue = InputText
            End If
        Catch ex As Exception
            ' On an exception the error is logged and whatever was built so far is returned.
            CreateLog(ex.Message, Name, "Limit50TextLength")
        End Try
        Return TextVAlue
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal, for example O'NEIL
    ''' becomes O''NEIL. Nothing is treated as an empty string.
    ''' </summary>
    Private Function EscapeSqlLiteral(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    Public Sub FillDeductor(ByRef DT As DataTable, Pwd As String)
        Try
            workbook = SpreadsheetControl1.Document
            ' Each exit path below calls EndUpdate to match this BeginUpdate: the normal end, the
            ' early exit for a short webapp.ini, and the Catch.
            workbook.BeginUpdate()
            Dim builder11 As String = ""
            Dim ds As New DataSet
            ' The column index i is set to 1 here and not changed in the loop, so every row writes
            ' column 1 of the sheet.
            Dim i As Integer = 1
            Dim s As String = ""
            Dim arl As New List(Of ChallanUpdate)
            For Each row As DataRow In DT.Rows
                ' Rows 0 to 13 hold the organisation details. Rows 16 and 18 to 27 hold the
                ' responsible person's name and address. Some values go to the fixed column 2: row
                ' 14's flag, the contact PAN in row 16 and the landline in row 25.
                sheetDeductor.Cells(0, i).SetValue(row("TAN"))
                sheetDeductor.Cells(1, i).SetValue(NullCheckString(row("PAN")).Trim.ToUpper())
                sheetDeductor.Cells(2, i).SetValue(NullCheckString(row("orgName")).Trim.ToUpper())
                sheetDeductor.Cells(3, i).SetValue("NA")
                sheetDeductor.Cells(4, i).SetValue(NullCheckString(row("addrLine1Txt")).Trim.ToUpper())
                Dim addrLine2Txt As String
                Dim addrLine3Txt As String
                If Glb_TDSType = "SINGLEUSER" Then
                    addrLine2Txt = Limit50TextLength(row("addrLine2Txt").ToString.Trim.ToUpper(), s)
                    addrLine3Txt = Limit50TextLength(row("addrLine3Txt").ToString.Trim.ToUpper(), s)
                    s = ""
                Else
                    addrLine2Txt = row("addrLine2Txt").ToString.Trim.ToUpper()
                    addrLine3Txt = row("addrLine3Txt").ToString.Trim.ToUpper()
                End If
                sheetDeductor.Cells(5, i).SetValue(addrLine2Txt)
                ' Only the sheet cell is cut to 25 characters. The SQL below uses the full
                ' addrLine3Txt.
                sheetDeductor.Cells(6, i).SetValue(Microsoft.VisualBasic.Left(addrLine3Txt, 25))
                sheetDeductor.Cells(7, i).SetValue(NullCheckString(row("addrLine4Txt")).Trim.ToUpper())
                sheetDeductor.Cells(8, i).SetValue(NullCheckString(row("addrLine5Txt")).Trim.ToUpper())
                sheetDeductor.Cells(9, i).SetValue(NullCheckString(row("StateName")))
                sheetDeductor.Cells(10, i).SetValue(NullCheckString(row("pinCd")))
                sheetDeductor.Cells(11, i).SetValue(NullCheckString(row("stdCd")))
                sheetDeductor.Cells(12, i).SetValue(NullCheckString(row("landlineNo")))
                sheetDeductor.Cells(13, i).SetValue(NullCheckString(row("priEmailId")))
                sheetDeductor.Cells(14, i).SetValue("N")
                sheetDeductor.Cells(14, 2).SetValue("N")
                sheetDeductor.Cells(16, i).SetValue(NullCheckString(row("contactFirstName")).Trim.ToUpper() & " " & NullCheckString(row("contactLastName")).Trim.ToUpper())
                ' The responsible person's name is read back from the cell's display text and used
                ' later as RespName in the INSERT.
                Dim _PanName = sheetDeductor.Cells(16, i).DisplayText
                sheetDeductor.Cells(16, 2).SetValue(NullCheckString(row("contanctPanNo")))
                Dim _PanNumber = sheetDeductor.Cells(16, 2).DisplayText
                sheetDeductor.Cells(18, i).SetValue(NullCheckString(row("addrLine1Txt")).Trim.ToUpper())
                Dim addrLine2Txt16 As String
                Dim addrLine3Txt16 As String
                If Glb_TDSType = "SINGLEUSER" Then
                    addrLine2Txt16 = Limit50TextLength(row("addrLine2Txt").ToString.Trim.ToUpper(), s)
                    addrLine3Txt16 = Limit50TextLength(row("addrLine3Txt").ToString.Trim.ToUpper(), s)
                    s = ""
                Else
                    addrLine2Txt16 = row("addrLine2Txt").ToString.Trim.ToUpper()
                    addrLine3Txt16 = row("addrLine3Txt").ToString.Trim.ToUpper()
                End If
                sheetDeductor.Cells(19, i).SetValue(addrLine2Txt16)
                sheetDeductor.Cells(20, i).SetValue(addrLine3Txt16)
                sheetDeductor.Cells(21, i).SetValue(NullCheckString(row("addrLine4Txt")).Trim.ToUpper())
                sheetDeductor.Cells(22, i).SetValue(NullCheckString(row("addrLine5Txt")).Trim.ToUpper())
                sheetDeductor.Cells(23, i).SetValue(NullCheckString(row("StateName")).Trim.ToUpper())
                sheetDeductor.Cells(24, i).SetValue(NullCheckString(row("pinCd")))
                sheetDeductor.Cells(25, i).SetValue(NullCheckString(row("stdCd")))
                sheetDeductor.Cells(25, 2).SetValue(NullCheckString(row("landlineNo")))
                sheetDeductor.Cells(26, i).SetValue(NullCheckString(row("priMobileNum")))
                sheetDeductor.Cells(27, i).SetValue(NullCheckString(row("priEmailId")))
                ' AccYear is set to 2024 for every row and becomes the FinancialYear column.
                ' AYearFrom and AYearTo are fixed to 1-Apr-2025 and 31-Mar-2026 whatever the
                ' imported data is.
                AccYear = 2024
                Dim DataSetflds As String
                ' In single-user mode the Password column is written in brackets so the Access SQL
                ' reads it as a column name.
                If Glb_TDSType = "MULTIUSER" Then
                    DataSetflds = "Password"
                Else
                    DataSetflds = "[Password]"
                End If
                builder11 = ""
                ' In web mode each row's statement is stored in its own ChallanUpdate object and
                ' collected in arl, so the queries for all rows are sent together after the loop.
                If System.IO.File.Exists(Windows.Forms.Application.StartupPath & "\webapp.ini") Then
                    Dim ChallanUpdate As New ChallanUpdate()
                    builder11 = "INSERT INTO mstCompany (id,OrgCode,OrgName,DisplayName,Block1,Build2,PostOffice3,SubDivi4,Town,State,Pincode,Email,OrgType,AYearFrom,AYearTo,PANNo,TANNo,chkOrgAddChange,RespName,RespAddress1,RespAddress2,RespAddress3,RespAddress4,RespAddress5,RespState,RespPincode,chkRespAddChange,UserName," & DataSetflds & ",TelePhone,RespTelePhone,FinancialYear,IsCompDel,ResPan,ITDPassword)"
                    builder11 = builder11 & "VALUES(1,'1','" & EscapeSqlLiteral(NullCheckString(row("orgName")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("orgName")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine1Txt")).Trim.ToUpper().Replace(",", "")) & "','" & EscapeSqlLiteral(addrLine2Txt) & "','" & EscapeSqlLiteral(addrLine3Txt) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine4Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine5Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("StateName")).Trim.ToUpper()) & "',"
                    builder11 = builder11 & "'" & EscapeSqlLiteral(NullCheckString(row("pinCd")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("priEmailId")).Trim) & "','Company'," & StrDateFormtQuery(DateSerial(2025, 4, 1)) & "," & StrDateFormtQuery(DateSerial(2026, 3, 31)) & ",'" & EscapeSqlLiteral(NullCheckString(row("pan")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("tan")).Trim.ToUpper()) & "','N','" & EscapeSqlLiteral(_PanName) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine1Txt")).Trim().Replace(",", "")) & "','" & EscapeSqlLiteral(addrLine2Txt16) & "','" & EscapeSqlLiteral(addrLine3Txt16) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine4Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine5Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("StateName")).Trim.ToUpper()) & "',"
                    ' UserName is fixed to 'admin' and the password column to an empty string. The
                    ' Pwd argument goes to ITDPassword, escaped like the other values.
                    ChallanUpdate.Querystr = builder11 & "'" & EscapeSqlLiteral(NullCheckString(row("pinCd")).Trim.ToUpper()) & "','N','admin','','" & EscapeSqlLiteral(NullCheckString(row("landlineNo")).Trim()) & "','" & EscapeSqlLiteral(NullCheckString(row("priMobileNum")).Trim()) & "'," & Val(AccYear) & ",0,'" & EscapeSqlLiteral(NullCheckString(row("contanctPanNo")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(Pwd) & "')"
                    arl.Add(ChallanUpdate)
                Else
                    ' In local mode builder11 is overwritten on every row, so only the statement
                    ' built for the last row is executed after the loop. With an empty DataTable,
                    ' builder11 stays "".
                    builder11 = "INSERT INTO mstCompany (id,OrgCode,OrgName,DisplayName,Block1,Build2,PostOffice3,SubDivi4,Town,State,Pincode,Email,OrgType,AYearFrom,AYearTo,PANNo,TANNo,chkOrgAddChange,RespName,RespAddress1,RespAddress2,RespAddress3,RespAddress4,RespAddress5,RespState,RespPincode,chkRespAddChange,UserName," & DataSetflds & ",TelePhone,RespTelePhone,FinancialYear,IsCompDel,ResPan,ITDPassword)"
                    builder11 = builder11 & "VALUES(1,'1','" & EscapeSqlLiteral(NullCheckString(row("orgName")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("orgName")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine1Txt")).Trim.ToUpper().Replace(",", "")) & "','" & EscapeSqlLiteral(addrLine2Txt) & "','" & EscapeSqlLiteral(addrLine3Txt) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine4Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine5Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("StateName")).Trim.ToUpper()) & "',"
                    builder11 = builder11 & "'" & EscapeSqlLiteral(NullCheckString(row("pinCd")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("priEmailId")).Trim) & "','Company'," & StrDateFormtQuery(DateSerial(2025, 4, 1)) & "," & StrDateFormtQuery(DateSerial(2026, 3, 31)) & ",'" & EscapeSqlLiteral(NullCheckString(row("pan")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("tan")).Trim.ToUpper()) & "','N','" & EscapeSqlLiteral(_PanName) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine1Txt")).Trim().Replace(",", "")) & "','" & EscapeSqlLiteral(addrLine2Txt16) & "','" & EscapeSqlLiteral(addrLine3Txt16) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine4Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("addrLine5Txt")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(NullCheckString(row("StateName")).Trim.ToUpper()) & "',"
                    builder11 = builder11 & "'" & EscapeSqlLiteral(NullCheckString(row("pinCd")).Trim.ToUpper()) & "','N','admin','','" & EscapeSqlLiteral(NullCheckString(row("landlineNo")).Trim()) & "','" & EscapeSqlLiteral(NullCheckString(row("priMobileNum")).Trim()) & "'," & Val(AccYear) & ",0,'" & EscapeSqlLiteral(NullCheckString(row("contanctPanNo")).Trim.ToUpper()) & "','" & EscapeSqlLiteral(Pwd) & "')"
                End If
            Next
            If System.IO.File.Exists(Windows.Forms.Application.StartupPath & "\webapp.ini") Then
                Dim lines() As String
                lines = File.ReadAllLines(Windows.Forms.Application.StartupPath & "\webapp.ini")
                ' webapp.ini must hold at least three lines: URL, user name and password. When
                ' webencrypt.ini exists they are used as written; otherwise each line is passed
                ' through EncryptionHelper.Decrypt.
                If lines.Length >= 3 Then
                    If System.IO.File.Exists(Windows.Forms.Application.StartupPath & "\webencrypt.ini") Then
                        str_Url = lines(0)
                        username = lines(1)
                        password = lines(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(lines(0))
                        username = EncryptionHelper.Decrypt(lines(1))
                        password = EncryptionHelper.Decrypt(lines(2))
                    End If
                Else
                    ' With fewer than three lines the update is ended before leaving, so the
                    ' workbook does not stay in update mode.
                    MessageBox.Show("webapp.ini does not have enough values.")
                    workbook.EndUpdate()
                    Exit Sub
                End If

                PremUnconsumedAmt = False
                ' Reading .Result blocks the UI thread until the upload task finishes.
                ' PremUnconsumedAmt is reset just before the call.
                Dim jResults = UpdateDowloadedChallanLisT(str_Url, username, password, Global_TAN, Global_FYear, arl).Result
            Else
                ExecuteNonQuery(builder11, DatabaseComp_Main, TdsFilePath)
            End If
            workbook.EndUpdate()
            ' DefaultDesktopOnly shows the message on the active desktop rather than as a child of
            ' this form.
            MessageBox.Show("File Imported Successfully.", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            ' Ends the workbook update opened at the start and logs the error. The user gets no
            ' message on failure.
            workbook.EndUpdate()
            CreateLog(ex.Message, Name, "FillDeductor")
        End Try
    End Sub


End Class
