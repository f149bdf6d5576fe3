Option Strict Off
Option Explicit On
Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports WebControlCS
Imports Newtonsoft.Json
Imports System.Net.Http
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports unvell.ReoGrid
Imports WatiN.Core
Imports Express
Imports BrasatiaPostActivity
Imports RegistrationCommn
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ExtExpress
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears only the element at SalaryRows; SalaryInf must already be sized to include that
    ''' index.
    ''' </summary>
    Sub InitiateSalaryType()
        ' SalaryRows is read again on every line, so every assignment targets the same element; if
        ' SalaryRows is outside SalaryInf's bounds, this first assignment throws and no field is
        ' reset.
        SalaryInf(SalaryRows).EmpSerial = 0
        ' With Option Strict Off, any String field here receives "0".
        SalaryInf(SalaryRows).EmpPAN = 0
        SalaryInf(SalaryRows).PANRef = 0
        SalaryInf(SalaryRows).EmpName = 0
        SalaryInf(SalaryRows).EmpCategory = 0
        SalaryInf(SalaryRows).EmpFrom = 0
        SalaryInf(SalaryRows).EmpTo = 0
        ' The totals from here down are all set to 0, so an element reused for a new row carries
        ' no amounts left over from an earlier one.
        SalaryInf(SalaryRows).TotalSalary = 0
        SalaryInf(SalaryRows).Total16Deduction = 0
        SalaryInf(SalaryRows).TaxableSalary = 0
        SalaryInf(SalaryRows).OtherIncome = 0
        SalaryInf(SalaryRows).GrossTotalIncome = 0
        SalaryInf(SalaryRows).Ded80CCE = 0
        SalaryInf(SalaryRows).OtherDeduction = 0
        SalaryInf(SalaryRows).TotalDeduction = 0
        SalaryInf(SalaryRows).TotalTax = 0
        SalaryInf(SalaryRows).IncomeTax = 0
        SalaryInf(SalaryRows).Surcharge = 0
        SalaryInf(SalaryRows).Cess = 0
        SalaryInf(SalaryRows).Reliefus89 = 0
        SalaryInf(SalaryRows).NetIncomeTax = 0
        SalaryInf(SalaryRows).TotalTaxDeposited = 0
        ' Shortfall is the last field reset; any field of the element not named in this method
        ' keeps whatever value it already held.
        SalaryInf(SalaryRows).Shortfall = 0
    End Sub

End Class
