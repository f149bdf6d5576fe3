' Pairs a name string with a Single-typed code for one list entry.
Imports Newtonsoft.Json

Public Class Lststatesdto
    Public Property State_Name As String

    Public Property State_Code As Single
End Class
