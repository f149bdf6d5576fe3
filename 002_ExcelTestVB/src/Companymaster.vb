' Holds a flat set of settable properties with no logic of its own. Most String and Object members
' carry address, contact and identifier text, while Date, Single and Integer members cover the
' rest. Value-typed members hold their defaults when never assigned, while Object-typed members
' stay Nothing or take a value of any type.
Imports Newtonsoft.Json

Public Class Companymaster
    Public Property Id As Object

    Public Property AssesseeCode As Object

    ''' <summary>
    ''' A Date that is never assigned holds Date.MinValue, so an unset value cannot be told apart
    ''' from that date by its value alone.
    ''' </summary>
    Public Property AYearFrom As Date

    Public Property AYearTo As Date

    Public Property Company_Flat_Door As String

    Public Property Company_Building As String

    Public Property Responsible_ChangeAddress As Object

    Public Property DisplayName As String

    Public Property Company_Email As String

    Public Property Company_SubDivi As Object

    Public Property Company_PostOffice As Object

    Public Property Company_FaxNo As Object

    ''' <summary>
    ''' Single keeps about seven significant digits, so whole numbers up to 16,777,216 are exact,
    ''' but 16,777,217 is stored as 16,777,216 and two such codes would compare equal.
    ''' </summary>
    Public Property CompanyCode As Single

    Public Property CompanyName As Object

    Public Property CompanyType As String

    Public Property Comapny_PAN As String

    Public Property Company_PANWardNo As Object

    Public Property Password As Object

    Public Property Pincode As String

    Public Property Company_Road_Street As String

    Public Property Resp_Flat As String

    Public Property Responsible_Building As String

    Public Property Resp_Road As String

    Public Property Responsible_Area_Locality As String

    Public Property Responsible_Town_City As String

    Public Property Responsible_Designation As String

    Public Property Responsible_FatherName As Object

    Public Property Responsible_FaxNo As Object

    Public Property Responsible_Name As String

    Public Property Responsible_Email As Object

    Public Property Responsible_Pincode As String

    Public Property Responsible_State As String

    Public Property Responsible_TelePhone As String

    Public Property Company_State As String

    Public Property Comapny_Status As Object

    Public Property Company_Area_Locality As String

    Public Property Company_TANNo As String

    Public Property Company_TANWard As Object

    Public Property Comapny_TelePhone As String

    Public Property Company_Town_City As String

    Public Property User_Name As Object

    Public Property WhetherTDSAss As Object

    Public Property ResponsiblePan As String

    Public Property Company_Branch As String

    Public Property Comapny_ChangeAddress As Object

    ''' <summary>
    ''' This is also Single, so the same exactness limit applies to whole numbers above 16,777,216.
    ''' </summary>
    Public Property Company_FinancialYear As Single

    Public Property FYearText As Object

    Public Property ITDPassword As Object

    Public Property strUser_Name As Object

    Public Property str_Password As Object

    ''' <summary>
    ''' The Enable_ members are Integer rather than Boolean, so any Int32 value can be stored, and
    ''' an unassigned one reads 0.
    ''' </summary>
    Public Property Enable_option As Integer

    Public Property Enable_MultipleHeadOption As Integer

    Public Property Enable_ImportPanOption As Integer

    Public Property Enable_LogInCredentialOption As Integer

    Public Property Enable_EnableSalaryTaxOption As Integer

    Public Property BankingStatus As Object

    Public Property IsEditRequired As Integer
End Class
