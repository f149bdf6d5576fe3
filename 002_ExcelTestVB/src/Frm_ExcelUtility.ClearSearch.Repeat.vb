' Handles form events: clicking the spreadsheet makes its active worksheet visible, and the
' clear-search button passes control to ClearDeducteeFilter.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Data.OleDb
Imports unvell.ReoGrid
Imports System.Exception
Imports System.ComponentModel


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Sub groupBox2_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles groupBox2.Enter

    End Sub
    Private Sub SpreadsheetControl1_Click(sender As Object, e As EventArgs) Handles SpreadsheetControl1.Click
        ' This runs on every click, so a worksheet hidden elsewhere becomes visible again once the
        ' control is clicked.
        SpreadsheetControl1.ActiveWorksheet.VisibilityType = DevExpress.Spreadsheet.WorksheetVisibilityType.Visible
    End Sub

    Private Sub BtnClearSearch_Click(sender As Object, e As EventArgs) Handles BtnClearSearch.Click
        ' The button only delegates, so all clearing behaviour lives in ClearDeducteeFilter.
        ClearDeducteeFilter()
    End Sub
End Class
