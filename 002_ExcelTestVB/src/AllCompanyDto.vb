' Bundles a company record, its extension record and a list of state entries into one object; the
' other members are Object-typed and accept any value.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json

Public Class AllCompanyDto
    Public Property companyMaster As Companymaster

    Public Property tanRegistration As Object

    Public Property companyMasterExtDto As Companymasterextdto

    Public Property citAddressDto As Object

    Public Property lstStatesDto As List(Of Lststatesdto)

    Public Property lstCompanyTypeDto As Object

    Public Property lstMinistryDto As Object

    Public Property ForRevisedFrm As Object
End Class
