Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports unvell.ReoGrid
Imports Microsoft.VisualBasic.ErrObject
Imports Newtonsoft.Json
Imports WebtelDownload.Ext

Partial Module Mdl_ReportViewer
    ''' <summary>
    ''' Holds one report record as a value type, so assigning it copies every field. Apart from
    ''' count, every field is text.
    ''' </summary>
    Public Structure Report27A
        Public StrForm1 As String
        Public ACKNO As String
        Public count As Double
        Public StrRetForm As String
        ''' <summary>
        ''' The totals are stored as text, so they must be parsed before any arithmetic or numeric
        ''' comparison.
        ''' </summary>
        Public StrTotalAmountPaid As String
        Public StrTotalTax As String
        Public StrTotalEmp As String
        Public StrPeriodStart As String
        Public StrPeriodEnd As String
        Public StrPeriodic As String
        Public StrStatus As String
        Public DD12 As String 'Date Of recipt
        Public DD13 As String 'Time Of recipt
    End Structure

End Module
