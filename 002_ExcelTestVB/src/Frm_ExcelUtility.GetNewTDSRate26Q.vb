Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math
Imports System.Data
Imports unvell.ReoGrid
Imports unvell.ReoGrid.DataFormat

Imports System.Xml.XPath
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports BrasatiaPostActivity.PostActivity
Imports BrasatiaDownload.Ext

Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.JsonSerializationException
Imports WebControlCS

Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Model
Imports DevExpress.XtraSpreadsheet.API.Native

Imports unvell.ReoGrid.CellMerge

Imports Font = System.Drawing.Font
Imports DataTable = System.Data.DataTable
Imports DevExpress.Data
Imports System.IO.Compression


Imports System.Security.Cryptography.X509Certificates


Imports Newtonsoft.Json.JsonTextReader
Imports WatiN.Core
Imports System.Data.SqlClient


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the rate is below the minimum this chain sets for the section, and True
    ''' otherwise. Most branches test the section and the rate together, so a rate that passes for a
    ''' section falls through the ElseIf chain instead of stopping. For example, section 193 with
    ''' rate 15 matches no condition and leaves Flag True.
    ''' </summary>
    Private Function CheckNewTDSRate26QBefore14May20(section As String, rate As String) As Boolean
        CheckNewTDSRate26QBefore14May20 = True
        ' Flag starts True, so a section the chain does not name, or a rate that meets its
        ' minimum, is reported as acceptable.
        Dim Flag As Boolean = True
        ' Trimming and upper-casing lets an entry such as " 194a " match the "194A" branches.
        section = section.Trim.ToUpper

        ' Val reads only the leading number and uses a period as the decimal point, so "0.75%"
        ' gives 0.75 and non-numeric text gives 0, which fails every minimum above zero.
        If section = "193" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "196D" And Val(rate) < 20 Then
            Flag = False
        ElseIf section = "196B" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "196C" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194T" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "196D(1A)" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194A" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194D" Then
            ' The minimum for 194D depends on AccYear. For example, with AccYear 2025 a rate of
            ' 1.5 fails because 1.5 < 2, and with AccYear 2023 a rate of 3 fails because 3 < 5.
            If (Val(AccYear) > 2024 And Val(rate) < 2) Then
                Flag = False
            ElseIf (Val(AccYear) < 2025 And Val(rate) < 5) Then
                Flag = False
            End If
        ElseIf section = "194M" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194O" Then
            ' 194O uses a 0.1 minimum for AccYear above 2024. For example, with AccYear 2025 a
            ' rate of 0.05 fails and a rate of 0.1 passes.
            If (Val(AccYear) > 2024 And Val(rate) < 0.1) Then
                Flag = False
            ElseIf (Val(AccYear) < 2024 And Val(rate) < 1) Then
                Flag = False
            End If
        ElseIf section = "194Q" And Val(rate) < 0.1 Then
            Flag = False
        ElseIf section = "194DA" Then
            If (Val(AccYear) > 2024 And Val(rate) < 2) Then
                Flag = False
            ElseIf (Val(AccYear) < 2025 And Val(rate) < 5) Then
                Flag = False
            End If
        ElseIf section = "194EE" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194F" And Val(rate) < 20 Then
            Flag = False
        ElseIf section = "194G" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194LC1" Or section = "LC1" Then
            ' The long and short forms of the LC codes share one minimum, and this branch is
            ' entered on the section alone.
            If Val(rate) < 4 Then Flag = False
        ElseIf section = "194LC2" Or section = "LC2" Then
            If Val(rate) < 9 Then Flag = False
        ElseIf section = "194LC3" Or section = "LC3" Then
            If Val(rate) < 5 Then Flag = False
        ElseIf section = "194H" Then

            ' As with 194D, AccYear selects the minimum. For example, with AccYear 2025 a rate of
            ' 2 passes, while with AccYear 2023 the same rate fails because 2 < 5.
            If (Val(AccYear) >= 2024 And Val(rate) < 2) Then
                Flag = False
            ElseIf (Val(AccYear) < 2024 And Val(rate) < 5) Then
                Flag = False
            End If
        ElseIf section = "194IC" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194E" And Val(rate) < 20 Then
            Flag = False
        ElseIf section = "194K" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LA" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBA" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBB" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBA-A" And Val(rate) < 10 And FormName = "26Q" Then
            Flag = False
        ElseIf section = "194LBA-A" And Val(rate) < 5 And FormName = "27Q" Then
            Flag = False
        ElseIf section = "194LBA-B" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBA-C" And Val(rate) < 30 And FormName = "27Q" Then
            Flag = False
        ElseIf section = "194LBC" Then
            ' This branch is entered on the section alone and passes any rate of 25 or more, so
            ' 24.9 fails while 25 and 30 pass.
            If Val(rate) >= 25 Or Val(rate) >= 30 Then
                Flag = True
            Else
                Flag = False
            End If
        ElseIf section = "196D(1A)" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194A" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194D" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194M" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194O" And Val(rate) < 1 Then
            Flag = False
        ElseIf section = "194Q" And Val(rate) < 0.1 Then
            Flag = False
        ElseIf section = "194DA" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194EE" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194F" And Val(rate) < 20 Then
            Flag = False
        ElseIf section = "194G" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194H" And Val(rate) < 5 Then
            Flag = False
        ElseIf section = "194IC" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194K" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LA" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBA" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBB" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBA(A)" And Val(rate) < 10 And FormName = "26Q" Then
            Flag = False
        ElseIf section = "194LBA(A)" And Val(rate) < 5 And FormName = "27Q" Then
            Flag = False
        ElseIf section = "194LBA(B)" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194LBA(C)" And Val(rate) < 30 And FormName = "27Q" Then
            Flag = False
        ElseIf section = "194LBC" Then
            If Val(rate) >= 25 Or Val(rate) >= 30 Then
                Flag = True
            Else
                Flag = False
            End If
        ElseIf section = "194J" Then
            ' The effective minimum for 194J is 2, because a rate of 10 or more also satisfies the
            ' first test. So 1.5 fails and 2 passes.
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                Flag = True
            Else
                Flag = False
            End If
        ElseIf section = "194A" And Val(rate) < 10 Then
            Flag = False
        ElseIf section = "194IA" Then
            ' 194IA passes at 1 or more, so 0.75 fails.
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                Flag = True
            Else
                Flag = False
            End If
        ElseIf section = "194IB" Then
            ' 194IB passes at 5 or more, so 4 fails and 5 passes.
            If Val(rate) >= 10 Or Val(rate) >= 5 Then
                Flag = True
            Else
                Flag = False
            End If
        ElseIf section = "194C" Then
            ' 194C passes at 1 or more, so 0.5 fails and 1 passes.
            If Val(rate) >= 2 Or Val(rate) >= 1 Then
                Flag = True
            Else
                Flag = False
            End If
        ElseIf section = "194I" Then
            ' 194I passes at 2 or more, so 1.5 fails.
            If Val(rate) >= 2 Or Val(rate) >= 10 Then
                Flag = True
            Else
                Flag = False
            End If
        End If
        CheckNewTDSRate26QBefore14May20 = Flag
    End Function

    ''' <summary>
    ''' Returns the rate that applies to the section on TdsDate, picking one of two rate sets on
    ''' either side of a single cutoff date. Section 194D uses its own cutoff, and any other section
    ''' not named in either set returns the passed Rate.
    ''' </summary>
    Private Function GetNewTDSRate26Q(section As String, Rate As Double, TdsDate As Date) As Double
        GetNewTDSRate26Q = 0.0
        Dim TDSrate As Double = 0.0
        section = section.Trim.ToUpper
        ' TdsDate is compared with a Date built from year, month and day, so the cutoff does not
        ' depend on the current culture. The two date branches apply only to the sections they name.
        If TdsDate < New Date(2024, 10, 1) And (section = "194DA" Or section = "194G" Or section = "194H" Or section = "194IB" Or section = "194M" Or section = "194O" Or section = "194F") Then
            ' Before the cutoff these five sections share a rate of 5.0. For example, 194H
            ' deducted before the cutoff returns 5.0, while on or after it the next branch returns
            ' 2.0.
            If section = "194DA" Or section = "194G" Or section = "194H" Or section = "194IB" Or section = "194M" Then
                TDSrate = 5.0
            ElseIf section = "194O" Then
                TDSrate = 1.0
            ElseIf section = "194F" Then
                TDSrate = 20.0
            End If
        ElseIf TdsDate >= New Date(2024, 10, 1) And (section = "194DA" Or section = "194G" Or section = "194H" Or section = "194IB" Or section = "194M" Or section = "194O" Or section = "194F") Then
            If section = "194DA" Or section = "194G" Or section = "194H" Or section = "194IB" Or section = "194M" Then
                TDSrate = 2.0
            ElseIf section = "194O" Then
                ' 194O drops from 1.0 to 0.1 across the cutoff, while 194F stays at 20.0 in both
                ' branches.
                TDSrate = 0.1
            ElseIf section = "194F" Then
                TDSrate = 20.0
            End If
        ElseIf section = "194D" And TdsDate < New Date(2025, 4, 1) Then
            TDSrate = 5.0
        ElseIf section = "194D" And TdsDate >= New Date(2025, 4, 1) Then
            TDSrate = 2.0
        Else
            TDSrate = Rate
        End If
        ' The caller receives TDSrate as set by whichever branch ran.
        GetNewTDSRate26Q = TDSrate
    End Function
End Class
