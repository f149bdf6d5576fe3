' Stand-in for the maker's Web.Ziper library (not to be had): a zip archive check over DotNetZip.
Imports System.IO

Namespace Web.Ziper.Zip
    Public Class WebZipFile
        Private ReadOnly path As String

        Public Sub New(path As String)
            Me.path = path
        End Sub

        ' True when the archive reads; with testData every entry is also extracted to nowhere, which checks its CRC.
        Public Function TestArchive(testData As Boolean) As Boolean
            Try
                Using archive As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(path)
                    If testData Then
                        For Each entry As Ionic.Zip.ZipEntry In archive
                            If Not entry.IsDirectory Then entry.Extract(Stream.Null)
                        Next
                    End If
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
