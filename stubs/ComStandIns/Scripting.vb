' Stand-in for the COM "Microsoft Scripting Runtime" (namespace Scripting), which Mono can't load:
' FileSystemObject over System.IO, Folder, TextStream and SpecialFolderConst, only as the program calls them.
' File, CompareMethod and Tristate are left out on purpose: files that import Scripting also use
' System.IO.File and VB's CompareMethod and TriState unqualified.

Namespace Scripting

    Public Enum SpecialFolderConst
        WindowsFolder = 0
    End Enum

    ' Found by CreateObject("Scripting.FileSystemObject") as well as made with New.
    <System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function FileExists(FileSpec As String) As Boolean
            Return File.Exists(FileSpec)
        End Function

        Public Function FolderExists(FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        ' Like the COM object, it makes one folder only: an existing folder or a missing parent is an error.
        Public Function CreateFolder(Path As String) As Folder
            If Directory.Exists(Path) OrElse File.Exists(Path) Then
                Throw New IOException("File already exists: " & Path)
            End If
            Dim parent As String = ParentOf(Path)
            If parent <> "" AndAlso Not Directory.Exists(parent) Then
                Throw New DirectoryNotFoundException("Path not found: " & parent)
            End If
            Directory.CreateDirectory(Path)
            Return New Folder(Path)
        End Function

        ' The Windows folder; where there is none (Linux), the root folder.
        Public Function GetSpecialFolder(SpecialFolder As SpecialFolderConst) As Folder
            Dim windowsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            If windowsPath = "" Then
                windowsPath = "/"
            End If
            Return New Folder(windowsPath)
        End Function

        Public Sub CopyFile(Source As String, Destination As String, Optional OverWriteFiles As Boolean = True)
            File.Copy(Source, Destination, OverWriteFiles)
        End Sub

        ' The part of a path before its last separator, "\" or "/"; "" when there is none.
        Private Shared Function ParentOf(path As String) As String
            Dim trimmed As String = path.TrimEnd("\"c, "/"c)
            Dim cut As Integer = trimmed.LastIndexOfAny(New Char() {"\"c, "/"c})
            If cut < 0 Then
                Return ""
            End If
            If cut = 0 Then
                Return trimmed.Substring(0, 1)
            End If
            Return trimmed.Substring(0, cut)
        End Function
    End Class

    ' A folder; like the COM object's default property, it turns into its Path where a String is expected.
    Public Class Folder
        Private ReadOnly folderPath As String

        Public Sub New(path As String)
            folderPath = path
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return folderPath
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return folderPath
        End Function

        Public Shared Widening Operator CType(value As Folder) As String
            If value Is Nothing Then
                Return Nothing
            End If
            Return value.Path
        End Operator
    End Class

    ' Declared by the program, never used: the type only.
    Public Interface TextStream
    End Interface

End Namespace
