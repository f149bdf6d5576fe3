''' <summary>
''' Plain data holders with no logic: DSCRoot lists CertificateList entries with name, id, common
''' name and class text; TokenRoot lists strings; Header holds one untyped formName.
''' </summary>
Public Class CertificateList

#Region "Properties"
    Public Property certificateName() As String
    Public Property certificateId() As String
    Public Property commonName() As String
    Public Property certClass() As String
#End Region

End Class
Public Class DSCRoot

#Region "Properties"
    Public Property certificateList() As List(Of CertificateList)
#End Region

End Class
Public Class TokenRoot
    Public Property tokenList() As List(Of String)

End Class

Public Class Header
    Public Property formName() As Object
End Class
