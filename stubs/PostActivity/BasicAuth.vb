' Stand-in for the maker's ExtExpress.BasicAuth and Express.BasicAuth (not to be had): the hardware hash used
' as a registration number, here a SHA-256 of the machine name and the keys passed.
Imports System.Security.Cryptography
Imports System.Text

Namespace ExtExpress
    Public Class BasicAuth
        Private ReadOnly keys As String()

        Public Sub New(keys As String())
            Me.keys = keys
        End Sub

        Public Function getHashType() As String
            Return MachineHash.Compute(keys)
        End Function
    End Class

    Friend Module MachineHash
        Friend Function Compute(keys As String()) As String
            Dim text As String = Environment.MachineName & "|" & String.Join("|", keys)
            Using sha As SHA256 = SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(text))).Replace("-", "")
            End Using
        End Function
    End Module
End Namespace

Namespace Express
    Public Class BasicAuth
        Private ReadOnly keys As String()

        Public Sub New(keys As String())
            Me.keys = keys
        End Sub

        Public Function getHashType() As String
            Return ExtExpress.MachineHash.Compute(keys)
        End Function
    End Class
End Namespace
