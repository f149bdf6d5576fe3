' Stand-in for the maker's BrasatiaDownload library (not to be had): a background HTTP
' download through the process's default proxy that always ends in Completed or Error.
' Only the members that 001_Liveupdate calls. Segments are accepted but the file comes in one piece.
Imports System.IO
Imports System.Net
Imports System.Threading

Namespace BrasatiaDownload.Core.Extensions
    Public Interface IExtension
    End Interface
End Namespace

Namespace BrasatiaDownload.Extension.Protocols
    Public Class HttpFtpProtocolExtension
        Implements BrasatiaDownload.Core.Extensions.IExtension
    End Class
End Namespace

Namespace BrasatiaDownload.Core
    Public Enum DownloaderState As Byte
        NeedToPrepare = 0
        Working = 1
        Completed = 2
        [Error] = 3
    End Enum

    Public Class ResourceLocation
        Public Property URL As String
    End Class

    Public Class RemoteFileInfo
        Public Property FileSize As Long
    End Class

    Public Class Downloader
        Public Property State As DownloaderState = DownloaderState.NeedToPrepare
        Public Property RemoteFileInfo As RemoteFileInfo
        Public Property Transfered As Long
        Private ReadOnly resource As ResourceLocation
        Private ReadOnly localFile As String

        Friend Sub New(resource As ResourceLocation, localFile As String)
            Me.resource = resource
            Me.localFile = localFile
        End Sub

        Friend Sub Start()
            State = DownloaderState.Working
            Dim worker As New Thread(AddressOf Run)
            worker.IsBackground = True
            worker.Start()
        End Sub

        Private Sub Run()
            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(resource.URL), HttpWebRequest)
                request.Proxy = WebRequest.DefaultWebProxy
                Using response As WebResponse = request.GetResponse(), input As Stream = response.GetResponseStream(), output As New FileStream(localFile, FileMode.Create)
                    RemoteFileInfo = New RemoteFileInfo With {.FileSize = response.ContentLength}
                    Dim buffer(8191) As Byte
                    Dim read As Integer = input.Read(buffer, 0, buffer.Length)
                    While read > 0
                        output.Write(buffer, 0, read)
                        Transfered += read
                        read = input.Read(buffer, 0, buffer.Length)
                    End While
                End Using
                State = DownloaderState.Completed
            Catch ex As Exception
                State = DownloaderState.Error
            End Try
        End Sub
    End Class

    Public Class DownloadManager
        Public Shared ReadOnly Property Instance As New DownloadManager

        Public Function Add_BackGround(resource As ResourceLocation, mirrors As ResourceLocation(), localFile As String, segments As Integer, autoStart As Boolean) As Downloader
            Dim download As New Downloader(resource, localFile)
            If autoStart Then download.Start()
            Return download
        End Function
    End Class
End Namespace
