' Holds a second set of per-company properties, mostly String, with no logic; CompanyCode is
' Single here as in Companymaster, so whole codes above 16,777,216 lose exactness.
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices

Public Class Companymasterextdto
    Public Property Id As Object

    Public Property CompanyCode As Single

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

    ''' <summary>
    ''' These last three members are Object-typed, so a value of any type, or Nothing, can be
    ''' assigned.
    ''' </summary>
    Public Property Company_GSTN As Object

    Public Property Specified_Bank As Object

    Public Property Banking As Object
End Class
