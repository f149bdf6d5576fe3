''' <summary>
''' Carries one query string, Querystr, and has no logic of its own.
''' </summary>
Public Class ChallanUpdate
    Public Property Querystr As String
End Class
