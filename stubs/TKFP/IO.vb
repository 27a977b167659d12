' Stand-in for the TKFP FTP library (namespace TKFP.IO): remote folders and files over the
' FluentFTP package, named by absolute paths with "/" separators.
Imports FluentFTP

Namespace TKFP.IO

    Public Class UnixListDataLoader
    End Class

    Public Class Permission
        ' The rights text of the listing, such as "drwxr-xr-x".
        Public PermissionCode As String = ""
    End Class

    Public MustInherit Class FtpItem
        Public ReadOnly FtpClient As TKFP.Net.FtpClient
        Public ReadOnly FullName As String
        Public ReadOnly Permission As New Permission
        Public LastWriteTime As DateTime

        Protected Sub New(ByVal client As TKFP.Net.FtpClient, ByVal path As String)
            FtpClient = client
            FullName = Text.RegularExpressions.Regex.Replace(path, "/+", "/")
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return FullName.TrimEnd("/"c).Substring(FullName.TrimEnd("/"c).LastIndexOf("/"c) + 1)
            End Get
        End Property

        Protected ReadOnly Property Client As FluentFTP.FtpClient
            Get
                Return FtpClient.Client
            End Get
        End Property

        ' The folder that holds this item, ending with "/".
        Protected ReadOnly Property ParentPath As String
            Get
                Return FullName.Substring(0, FullName.TrimEnd("/"c).LastIndexOf("/"c) + 1)
            End Get
        End Property

        Friend Sub Fill(ByVal item As FtpListItem)
            LastWriteTime = item.Modified
            Permission.PermissionCode = item.RawPermissions
        End Sub
    End Class

    Public Class DirectoryInfo
        Inherits FtpItem

        Public Sub New(ByVal client As TKFP.Net.FtpClient, ByVal path As String)
            MyBase.New(client, path & "/")
        End Sub

        Public ReadOnly Property Exists As Boolean
            Get
                Return Client.DirectoryExists(FullName)
            End Get
        End Property

        Public ReadOnly Property Parent As DirectoryInfo
            Get
                Return New DirectoryInfo(FtpClient, ParentPath)
            End Get
        End Property

        ' The folder's listing; throws when the folder doesn't exist.
        Private Function Listing() As FtpListItem()
            If Not Exists Then Throw New System.IO.DirectoryNotFoundException(FullName)
            Return Client.GetListing(FullName, FtpListOption.ForceList)
        End Function

        Public Function GetDirectories() As DirectoryInfo()
            Dim result As New List(Of DirectoryInfo)
            For Each item As FtpListItem In Listing()
                If item.Type = FtpObjectType.Directory Then
                    Dim dir As New DirectoryInfo(FtpClient, FullName & item.Name)
                    dir.Fill(item)
                    result.Add(dir)
                End If
            Next
            Return result.ToArray()
        End Function

        Public Function GetFiles() As FileInfo()
            Dim result As New List(Of FileInfo)
            For Each item As FtpListItem In Listing()
                If item.Type = FtpObjectType.File Then
                    Dim file As New FileInfo(FtpClient, FullName & item.Name)
                    file.Fill(item)
                    file.Length = item.Size
                    result.Add(file)
                End If
            Next
            Return result.ToArray()
        End Function

        ' Throws when the name exists.
        Public Sub Create()
            If Exists OrElse Client.FileExists(FullName.TrimEnd("/"c)) Then
                Throw New System.IO.IOException(FullName & " exists")
            End If
            Client.CreateDirectory(FullName)
        End Sub

        Public Sub Delete(ByVal recursive As Boolean)
            If recursive Then
                Client.DeleteDirectory(FullName)
            Else
                Dim reply As FtpReply = Client.Execute("RMD " & FullName.TrimEnd("/"c))
                If Not reply.Success Then Throw New System.IO.IOException(reply.ErrorMessage)
            End If
        End Sub

        Public Sub ReName(ByVal newName As String)
            Client.Rename(FullName.TrimEnd("/"c), ParentPath & newName)
        End Sub

        ' Listings are read anew each time, so there is nothing cached to refresh.
        Public Sub Refresh()
        End Sub
    End Class

    Public Class FileInfo
        Inherits FtpItem
        Public Length As Long

        Public Sub New(ByVal client As TKFP.Net.FtpClient, ByVal path As String)
            MyBase.New(client, path)
        End Sub

        ' Downloads the file to localPath.
        Public Sub CopyTo(ByVal localPath As String, ByVal overwrite As Boolean)
            Dim status As FtpStatus = Client.DownloadFile(localPath, FullName, If(overwrite, FtpLocalExists.Overwrite, FtpLocalExists.Skip))
            If status = FtpStatus.Failed Then Throw New System.IO.IOException("download failed: " & FullName)
        End Sub

        ' Uploads localPath as this file.
        Public Sub ReadFrom(ByVal localPath As String)
            Dim status As FtpStatus = Client.UploadFile(localPath, FullName, FtpRemoteExists.Overwrite)
            If status = FtpStatus.Failed Then Throw New System.IO.IOException("upload failed: " & FullName)
        End Sub

        Public Sub Delete()
            Client.DeleteFile(FullName)
        End Sub

        Public Sub ReName(ByVal newName As String)
            Client.Rename(FullName, ParentPath & newName)
        End Sub
    End Class

End Namespace
