''' <summary>
''' Plain data holder for a company record, with a numeric CompanyCode and text fields for codes,
''' registration numbers, contact details, GSTN and banking. Only Id is nullable, so an unset Id can
''' be told apart from zero, which CompanyCode cannot.
''' </summary>
Public Class CompanyMasterExtDto_

    Public Property Id As Double?
    Public Property CompanyCode As Double
    Public Property Ministry_Code As String
    Public Property PAO_Code As String
    Public Property DDO_Code As String
    Public Property PAO_RegiNo As String
    Public Property DDO_RegiNo As String
    Public Property Other1 As String
    Public Property MobileNo As String
    Public Property Responsible_Email As String
    Public Property Company_STD As String
    Public Property Responsible_STD As String
    Public Property AIN_No As String
    Public Property Company_GSTN As String
    Public Property Specified_Bank As String
    Public Property Banking As String
End Class
