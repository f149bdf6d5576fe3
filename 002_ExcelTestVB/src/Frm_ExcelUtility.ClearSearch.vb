Imports System.ComponentModel
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraSpreadsheet.Commands.Internal
Imports DevExpress.XtraSpreadsheet.Services.Implementation
Imports System.Threading

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblAssessName As System.Windows.Forms.Label
    Public WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents BtnImportDeductor As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label

    ''' <summary>
    ''' Bound to groupBox2's Enter event by its Handles clause, but the body is empty, so focus
    ''' entering that group box triggers no action.
    ''' </summary>
    Private Sub groupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles groupBox2.Enter

    End Sub

    ''' <summary>
    ''' Every click on the grid, not just the first, sets the active worksheet's visibility to
    ''' Visible, so a Hidden or VeryHidden state applied to that sheet elsewhere is undone as soon
    ''' as the user clicks.
    ''' </summary>
    Private Sub SpreadsheetControl1_Click(sender As Object, e As EventArgs) Handles SpreadsheetControl1.Click
        SpreadsheetControl1.ActiveWorksheet.VisibilityType = (DevExpress.Spreadsheet.WorksheetVisibilityType.Visible)

    End Sub


    ''' <summary>
    ''' The reset itself lives in ClearDeducteeFilter, and this handler only forwards the click, so
    ''' any other caller of that method gets the same reset.
    ''' </summary>
    Private Sub BtnClearSearch_Click(sender As Object, e As EventArgs) Handles BtnClearSearch.Click
        ClearDeducteeFilter()
    End Sub

End Class
