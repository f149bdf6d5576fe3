' Shows recently used Excel files in a checkable list and sends the chosen one to the main Excel
' utility form. On load, rows from the detail table become numbered list entries. The order in
' which sub-items are added fixes the column indexes that the open button reads later. Opening
' sets a shared flag, passes the file path and return type on, and closes this window.
Imports System.Data.OleDb
Imports System.Data.DataSet
Imports System.Windows
Public Class RecentFileList
    Private Sub RecentFileList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsget As New DataSet
        Dim iSlno As Integer = 0
        LvwRecentFile.Items.Clear()
        Dim gstemppath As String = SearchOSDrivePath()
        ' The shared Glb_TDSType value decides which database name the query below is run against.
        Glb_TDSType = MultiuserRegCheck(gstemppath)
        If Glb_TDSType = "MULTIUSER" Then
            dsget = GetDataSet("SELECT * FROM TDSRegularExcelDetail ", "TDSRegularExcelMain", gstemppath)
            ' An empty result leaves the list cleared and blank.
            If dsget.Tables(0).Rows.Count > 0 Then
                iSlno = 0
                For Each DataRow As DataRow In dsget.Tables(0).Rows
                    iSlno = iSlno + 1
                    With LvwRecentFile
                        Dim lstItm As ListViewItem
                        ' The first column is a running serial number, so the third row shows 3.
                        ' The sub-items after it land at FileName=1 through Filepath=7, with
                        ' ReturnType at 6.
                        lstItm = .Items.Add(iSlno)
                        lstItm.SubItems.Add(DBNullToStr(DataRow("FileName").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("CompanyName").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("TAN").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("Finyear").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("Quarter").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("ReturnType").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("Filepath").ToString))
                        lstItm.SubItems.Add(DBNullToStr(DataRow("ModifiedDate").ToString))
                    End With
                Next
            End If
        Else
            ' In this branch only the row count is read, and no list entries are added.
            dsget = GetDataSet("SELECT * FROM TDSRegularExcelDetail ", "TDSRegularExcelMain.mdb", gstemppath)
            Dim desc = dsget.Tables(0).Rows.Count

        End If
    End Sub
    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub cmdOpenfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenfile.Click
        Dim lckresult As Boolean = False
        Dim i As Integer
        Dim Filepath As String = ""
        Dim ReturnType As String = ""
        ' Only the first checked entry is used, and any later checked entries are ignored.
        For i = 0 To LvwRecentFile.Items.Count - 1
            If LvwRecentFile.Items(i).Checked = True Then
                ' Indexes 7 and 6 depend on the sub-item order built in the load handler.
                Filepath = LvwRecentFile.Items(i).SubItems(7).Text
                ReturnType = LvwRecentFile.Items(i).SubItems(6).Text
                lckresult = True
                Exit For
            End If
        Next
        If lckresult = False Then
            MsgBox("Please select one record !")
        Else
            ' The flag is set before the hand-off call and is not reset here.
            IsOpenfromRecentfile = True
            Frm_ExcelUtility.OpenRecentfile(Filepath, ReturnType)
            Me.Close()
        End If
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


End Class
