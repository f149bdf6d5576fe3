' Turns a date into digit-only text by converting it to a string and stripping slash and hyphen
' separators.
Imports System.Web.Services.Description
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.Pdf
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraSpreadsheet.Commands
Imports ExtExpress
Imports WatiN.Core
Imports WebControlCS

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Function DateToText(INDate As Date) As String
        Dim outDte As String = INDate
        ' The implicit Date-to-String conversion follows the current culture's date format, so
        ' digit order depends on the machine's regional settings.
        DateToText = Replace(Replace(INDate, "/", ""), "-", "")
    End Function

End Class
