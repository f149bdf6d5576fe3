' Fills a deductor sheet of a macro-enabled workbook from the first table of a supplied data set,
' turning numeric state codes into state names through a state-code table. The workbook is loaded
' into the form's spreadsheet control and kept in batch-update mode while cells are written. The
' update is ended once, either on success or in the error handler. The state table comes from an
' in-memory copy when an ini file sits beside the executable, and otherwise from a database query.
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions
Imports Newtonsoft.Json
Imports DevExpress.XtraSpreadsheet
Imports Controllar
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

#Region "SET OPTION  DATA"
    ''' <summary>
    ''' Loads FileName as xlsm before writing, so earlier content in the control is replaced. The
    ''' source table must contain every column read below, or Item raises and the catch reports it.
    ''' </summary>
    Public Sub SetOption(ByRef DS As DataSet)
        SpreadsheetControl1.Document.LoadDocument(FileName, DocumentFormat.Xlsm)
        workbook = SpreadsheetControl1.Document
        ' BeginUpdate suspends recalculation and repainting until EndUpdate, and updateOpen
        ' records whether that matching EndUpdate is still owed.
        workbook.BeginUpdate()
        Dim updateOpen As Boolean = True
        Try
            Dim DT As New DataSet()
            ' When the ini file is present, the tables of DS_statecode are copied, so the lookups
            ' below work on the copies rather than on that shared data set.
            If File.Exists(Application.StartupPath + "\webapp.ini") Then
                For Each Dtcopy As DataTable In DS_statecode.Tables
                    DT.Tables.Add(Dtcopy.Copy())
                Next
            Else
                DT = mdlData.GetDataSet("SELECT * FROM statecode", mdlData.DatabaseComp_Main, TdsFilePath)
            End If


            Dim j As Integer
            j = 1
            ' j is set once to 1, so each source row writes the same cells of column 1 and the
            ' last row's values remain. Rows 14, 16 and 25 also write into column 2.
            For Each row As DataRow In DS.Tables(0).Rows
                sheetDeductor.Cells(0, j).SetValue(row.Item("TANNo"))
                sheetDeductor.Cells(1, j).SetValue(NullCheckString(row.Item("PANNo")))
                sheetDeductor.Cells(2, j).SetValue(NullCheckString(row.Item("DisplayName")))
                sheetDeductor.Cells(3, j).SetValue(NullCheckString(row.Item("BSRDvision")))
                sheetDeductor.Cells(4, j).SetValue(NullCheckString(row.Item("Block1")))
                sheetDeductor.Cells(5, j).SetValue(NullCheckString(row.Item("Build2")))
                sheetDeductor.Cells(6, j).SetValue(NullCheckString(row.Item("PostOffice3")))
                sheetDeductor.Cells(7, j).SetValue(NullCheckString(row.Item("SubDivi4")))
                sheetDeductor.Cells(8, j).SetValue(NullCheckString(row.Item("Town")))
                ' Val turns the stored state into a number, with non-numeric text giving 0, so a
                ' state of "27" builds the filter "StateCode =27". The first match supplies the
                ' name, and no match writes an empty cell.
                Dim rows() As DataRow = DT.Tables(0).Select("StateCode =" & Val(NullCheckString(row.Item("State"))) & "")
                If rows.Length > 0 Then
                    sheetDeductor.Cells(9, j).SetValue(NullCheckString(rows(0).Item("StateName")))
                Else
                    sheetDeductor.Cells(9, j).SetValue("")
                End If
                sheetDeductor.Cells(10, j).SetValue(NullCheckString(row.Item("Pincode")))
                sheetDeductor.Cells(11, j).SetValue(NullCheckString(row.Item("STD")))
                sheetDeductor.Cells(12, j).SetValue(NullCheckString(row.Item("TelePhone")))
                sheetDeductor.Cells(13, j).SetValue(NullCheckString(row.Item("Email")))
                sheetDeductor.Cells(14, j).SetValue("N")
                sheetDeductor.Cells(14, 2).SetValue("N")
                sheetDeductor.Cells(15, j).SetValue(NullCheckString(row.Item("OrgType")))
                sheetDeductor.Cells(16, j).SetValue(NullCheckString(row.Item("RespName")))
                sheetDeductor.Cells(16, 2).SetValue(NullCheckString(row.Item("ResPan")))
                sheetDeductor.Cells(17, j).SetValue(NullCheckString(row.Item("RespDesignation")))
                sheetDeductor.Cells(18, j).SetValue(NullCheckString(row.Item("RespAddress1")))
                sheetDeductor.Cells(19, j).SetValue(NullCheckString(row.Item("RespAddress2")))
                sheetDeductor.Cells(20, j).SetValue(NullCheckString(row.Item("RespAddress3")))
                sheetDeductor.Cells(21, j).SetValue(NullCheckString(row.Item("RespAddress4")))
                sheetDeductor.Cells(22, j).SetValue(NullCheckString(row.Item("RespAddress5")))
                Dim rowss() As DataRow = DT.Tables(0).Select("StateCode =" & Val(NullCheckString(row.Item("RespState"))) & "")
                If rowss.Length > 0 Then
                    sheetDeductor.Cells(23, j).SetValue(NullCheckString(rowss(0).Item("StateName")))
                Else
                    sheetDeductor.Cells(23, j).SetValue("")
                End If
                sheetDeductor.Cells(24, j).SetValue(NullCheckString(row.Item("RespPincode")))
                sheetDeductor.Cells(25, j).SetValue(NullCheckString(row.Item("RespSTD")))
                sheetDeductor.Cells(25, 2).SetValue(NullCheckString(row.Item("RespTelePhone")))
                sheetDeductor.Cells(26, j).SetValue(NullCheckString(row.Item("Other2")))
                sheetDeductor.Cells(27, j).SetValue(NullCheckString(row.Item("Other3")))

                ' The comparison is made after trimming and upper-casing, so " state government"
                ' matches. Only these two types fill the PAOCode, DDOCode and Ainno cells at rows
                ' 38, 39 and 49; other types leave those cells as loaded.
                If NullCheckString(row.Item("OrgType")).Trim.ToUpper = UCase("Central Government") Or NullCheckString(row.Item("OrgType")).Trim.ToUpper = UCase("State Government") Then
                    sheetDeductor.Cells(38, j).SetValue(NullCheckString(row.Item("PAOCode")))
                    sheetDeductor.Cells(39, j).SetValue(NullCheckString(row.Item("DDOCode")))
                    sheetDeductor.Cells(49, j).SetValue(NullCheckString(row.Item("Ainno")))
                End If
            Next
            workbook.EndUpdate()
            ' Cleared right after EndUpdate, so a failure in the message box or in Close does not
            ' call EndUpdate a second time.
            updateOpen = False
            MessageBox.Show("File Imported Successfully." + Environment.NewLine + _
                            "Please restart revise excel application.", "Web-e-TDS", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Me.Close()
            lblAssessName.Refresh()
        Catch ex As Exception
            ' Balances BeginUpdate when the failure happened mid-write; the error text is shown
            ' and the form stays open.
            If updateOpen Then workbook.EndUpdate()
            MessageBox.Show(ex.Message, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

End Class
