Imports ICSharpCode.SharpZipLib
Public Class utilcls
    Public Shared Function IsZipCorrepted(ByVal PhysicalPath As String) As Boolean
        ' Any path containing "Procedures" is reported as not corrupted, without being opened.
        If PhysicalPath.Contains("Procedures") Then
            Return False
        End If
        Dim Archive As Zip.ZipFile

        Try
            Archive = New Zip.ZipFile(PhysicalPath)
            ' Testing with True also checks entry data, so a failed test returns True (corrupted).
            Return Archive.TestArchive(True) = False
        Catch ex As Exception
            ' Any exception, such as an unreadable or non-zip file, counts as corrupted.
            Return True
        End Try


    End Function


End Class
