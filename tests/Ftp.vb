Imports System.IO
Imports System.Net.Sockets

' Debian's pyftpdlib on 127.0.0.1:21 (the port the program always dials) with a root folder, user
' and password of the tests' own, SETUP.ini beside the test host pointing at it, and the work
' folders where the program looks for them.
Public Class FtpServer
    Implements IDisposable

    Public Const User As String = "tester"
    Public Const Password As String = "secret"
    Public Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "filebackup-ftp-root")
    Public Shared ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "filebackup-local")
    Public Shared ReadOnly Ini As String = Path.Combine(Application.StartupPath, "SETUP.ini")
    Private ReadOnly server As Process

    Public Sub New()
        Directory.CreateDirectory(Root)
        If Listening() Then Throw New InvalidOperationException("another server listens on 127.0.0.1:21")
        ' pyftpdlib's server with the tests' user and, for settings that hold no password, read-only
        ' anonymous logins. The server's own log is dropped.
        Dim script As String = "import sys;from pyftpdlib import authorizers,handlers,servers;a=authorizers.DummyAuthorizer();a.add_user(*sys.argv[1:4],perm=sys.argv[4]);a.add_anonymous(sys.argv[3]);handlers.FTPHandler.authorizer=a;servers.FTPServer((sys.argv[5],21),handlers.FTPHandler).serve_forever()"
        server = Process.Start(New ProcessStartInfo("/bin/sh", String.Format("-c ""exec /usr/bin/python3 -c '{0}' {1} {2} {3} elradfmwMT 127.0.0.1 2>/dev/null""", script, User, Password, Root)) With {.UseShellExecute = False})
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not Listening()
            If DateTime.Now > until OrElse server.HasExited Then Throw New InvalidOperationException("pyftpdlib did not start on 127.0.0.1:21")
            Threading.Thread.Sleep(200)
        End While
    End Sub

    Private Shared Function Listening() As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", 21)
            End Using
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ' Empties the server's root, the local work folder and the program's log, log_dl and TMP
    ' folders, and writes SETUP.ini with the server's settings (the password encrypted as SET_UP
    ' does), SETUP=1 and the given start folder.
    Public Shared Sub Reset(Optional ByVal start As String = "/")
        For Each folder As String In {Root, Work, Local("log"), Local("log_dl"), Local("TMP")}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        File.WriteAllText(Ini, String.Format("[SETUP]{0}SETUP=1{0}[BACKUP_PLACE]{0}BACKUP_PLACE=127.0.0.1{0}[USER]{0}USER={1}{0}[PASSWORD]{0}PASSWORD={2}{0}[PATH]{0}PATH={3}{0}",
                                             vbCrLf, User, FILE_BACKUP.SET_UP.EncryptString(Password, "YOUR_ENCRYPTION_KEY"), start))
    End Sub

    Public Shared Function IniText() As String
        Return File.ReadAllText(Ini)
    End Function

    ' Writes a key of SETUP.ini through the program's own IniFileHandler.
    Public Shared Sub Seed(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim ini As New FILE_BACKUP.IniFileHandler("SETUP.ini")
        ini.SetProfileString(section, key, value)
    End Sub

    ' A folder under the program's current directory, where it keeps log, log_dl and TMP.
    Public Shared Function Local(ByVal name As String) As String
        Return Path.Combine(Directory.GetCurrentDirectory(), name)
    End Function

    ' Makes a file (and its folders) under the server's root or any other folder.
    Public Shared Function Put(ByVal folder As String, ByVal name As String, Optional ByVal text As String = "data") As String
        Dim full As String = Path.Combine(folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        File.WriteAllText(full, text)
        Return full
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
        File.Delete(Ini)
    End Sub
End Class

<CollectionDefinition("ftp", DisableParallelization:=True)>
Public Class FtpCollection
    Implements ICollectionFixture(Of FtpServer)
End Class
