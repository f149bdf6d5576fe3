' Adds to the form's partial class a private helper that takes one string argument and returns
' Nothing, whatever the argument holds.
Imports System.Data.OleDb
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.Dialog
Imports unvell.ReoGrid.View
Imports unvell.ReoGrid.Formula
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    Private Function dateformatstring(d As String) As String

        Dim c As String = Nothing
        ' Callers get Nothing rather than an empty string, so they must check for Nothing before
        ' calling string members.
        Return c
    End Function

End Class
