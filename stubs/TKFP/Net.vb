' Stand-in for the TKFP FTP library (namespace TKFP.Net): the client members the forms call,
' handing the protocol to the FluentFTP package.
Imports FluentFTP
Imports FluentFTP.Exceptions

Namespace TKFP.Net

    Public Enum ConnectionModes
        Passive
        Active
    End Enum

    Public Enum ListType
        Auto
        List
        Unix
        GetDirectories
    End Enum

    Public Class BasicFtpLogon
        Public ReadOnly User As String
        Public ReadOnly Password As String

        Public Sub New(ByVal user As String, ByVal password As String)
            Me.User = user
            Me.Password = password
        End Sub
    End Class

    Public Class MessageArgs
        Inherits EventArgs
        Public ReadOnly Message As String

        Public Sub New(ByVal message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class CertificateValidationArgs
        Inherits EventArgs
        Public Cancel As Boolean
    End Class

    Public Class FtpClient
        Friend ReadOnly Client As FluentFTP.FtpClient
        ' The forms leave some clients open. Under Mono, finalizing an open client that used active
        ' mode closes a socket of another client, so each stays referenced until Close.
        Private Shared ReadOnly connected As New HashSet(Of FtpClient)

        Public ListType As ListType
        ' This stand-in keeps no cache, so the cache intervals are kept only as given.
        Public ListCacheValidityInterval As Integer
        Public FileSystemCacheValidityInterval As Integer
        Public KeepAliveInterval As Integer

        Public Event MessageSend(ByVal sender As Object, ByVal e As MessageArgs)
        Public Event MessageReceive(ByVal sender As Object, ByVal e As MessageArgs)

        Public Sub New(ByVal logon As BasicFtpLogon, ByVal host As String, ByVal port As Integer)
            Client = New FluentFTP.FtpClient(host, port)
            Client.Credentials = New System.Net.NetworkCredential(logon.User, logon.Password)
            Client.Config.LogHost = True
            Client.Config.LogUserName = True
            Client.Config.LogPassword = True
            Client.LegacyLogger = AddressOf Log
        End Sub

        ' FluentFTP logs each command as "Command:  LINE" and a reply as lines "Response: LINE" (the
        ' last may end with its time in brackets); the events pass on each line as on the wire.
        Private Sub Log(ByVal level As FtpTraceLevel, ByVal entry As String)
            If entry.StartsWith("Command:") Then
                RaiseEvent MessageSend(Me, New MessageArgs(entry.Substring(8).Trim() & vbCrLf))
            ElseIf entry.StartsWith("Response:") Then
                For Each line As String In entry.Split(ControlChars.Lf)
                    line = Text.RegularExpressions.Regex.Replace(line.Substring(9).Trim(), " \[[^\]]*\]$", "")
                    RaiseEvent MessageReceive(Me, New MessageArgs(line & vbCrLf))
                Next
            End If
        End Sub

        Public WriteOnly Property ConnectionMode As ConnectionModes
            Set(ByVal value As ConnectionModes)
                Client.Config.DataConnectionType = If(value = ConnectionModes.Active, FtpDataConnectionType.PORT, FtpDataConnectionType.PASV)
            End Set
        End Property

        ' Any loader reads listings as Unix LIST output.
        Public WriteOnly Property ListDataLoader As TKFP.IO.UnixListDataLoader
            Set(ByVal value As TKFP.IO.UnixListDataLoader)
                Client.Config.ListingParser = FtpParser.Unix
            End Set
        End Property

        Public WriteOnly Property KeepAlive As Boolean
            Set(ByVal value As Boolean)
                Client.Config.SocketKeepAlive = value
            End Set
        End Property

        ' In seconds.
        Public WriteOnly Property TimeOutInterval As Integer
            Set(ByVal value As Integer)
                Client.Config.ConnectTimeout = value * 1000
                Client.Config.ReadTimeout = value * 1000
            End Set
        End Property

        Public ReadOnly Property IsEncrypted As Boolean
            Get
                Return Client.IsEncrypted
            End Get
        End Property

        ' True once logged in, False when the server refuses the login; an unreachable host throws.
        Public Function Connect() As Boolean
            Try
                Client.Connect()
                SyncLock connected
                    connected.Add(Me)
                End SyncLock
                Return True
            Catch ex As FtpAuthenticationException
                Return False
            End Try
        End Function

        Public Sub Close()
            Client.Disconnect()
            SyncLock connected
                connected.Remove(Me)
            End SyncLock
        End Sub
    End Class

End Namespace
