Option Strict Off

Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security
''' <summary>
''' Wraps the Win32 private-profile API for one INI file that sits next to the executable. Every
''' read and write goes straight to the file with no caching.
''' </summary>
Public Class IniFileHandler
    ' Iniファイルのパスを格納
    Protected m_sIniFilePath As String

    ''' <summary>
    ''' A Nothing value deletes the key, which DelertKey relies on. The nonzero or zero success
    ''' result is ignored by every caller here.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileString", CharSet:=CharSet.Auto, SetLastError:=True)> _
    <SuppressUnmanagedCodeSecurity()> _
    Private Shared Function WritePrivateProfileString( _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Copies the value, or lpDefault when the key is missing, into the buffer, truncating to nSize
    ''' - 1 characters. It returns the number of characters copied.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto, SetLastError:=True)> _
    <SuppressUnmanagedCodeSecurity()> _
    Private Shared Function GetPrivateProfileString( _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileInt", CharSet:=CharSet.Auto, SetLastError:=True)> _
    <SuppressUnmanagedCodeSecurity()> _
    Private Shared Function GetPrivateProfileInt( _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
        ByVal nDefault As Integer, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' ANSI entry point with a raw byte buffer. With a Nothing key name, it fills the buffer with
    ''' every key in the section, each ending in a null, plus one extra null at the end.
    ''' GetSectionName reads that list.
    ''' </summary>
    Declare _
        Function GetPrivateProfileStringByByteArray Lib "KERNEL32.DLL" _
        Alias "GetPrivateProfileStringA" ( _
            ByVal lpAppName As String, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As Byte(), _
            ByVal nSize As Integer, _
            ByVal lpFileName As String _
    ) As Integer

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sFileName">実行ファイルからの相対パス</param>
    Public Sub New(ByVal sFileName As String)
        ' The path is built from Application.StartupPath and not the working directory. The
        ' constructor throws when the file is absent, so no method ever runs against a missing
        ' file.
        m_sIniFilePath = Application.StartupPath + "\" + sFileName
        If Not System.IO.File.Exists(m_sIniFilePath) Then
            Throw New ApplicationException("'" & m_sIniFilePath & "' is not found.")
        End If
    End Sub

    ''' <summary>
    ''' iniファイルに書き込まれている文字列を取得する
    ''' </summary>
    Default Public ReadOnly Property GetProfileString(ByVal AppName As String, ByVal KeyName As String, _
                    ByVal DefaultValue As String) As String
        Get
            ' Values longer than 1023 characters come back truncated, because the API reserves one
            ' slot for the terminating null.
            Dim sRes As New StringBuilder(1024)
            GetPrivateProfileString(AppName, KeyName, DefaultValue, sRes, sRes.Capacity, m_sIniFilePath)
            Return sRes.ToString()
        End Get
    End Property

    ''' <summary>
    ''' int型としてiniファイルに書き込まれている値を取得する
    ''' </summary>
    Public ReadOnly Property GetProfileInt(ByVal AppName As String, ByVal KeyName As String, _
       ByVal DefaultValue As Integer) As Integer
        Get
            ' The API returns DefaultValue when the key is missing.
            Return GetPrivateProfileInt(AppName, KeyName, DefaultValue, m_sIniFilePath)
        End Get
    End Property

    ''' <summary>
    ''' bool型としてiniファイルに書き込まれている値を取得する
    ''' </summary>
    Public ReadOnly Property GetProfileBoolean(ByVal AppName As String, ByVal KeyName As String, _
        ByVal DefaultValue As Boolean) As Boolean
        Get
            Dim sRes As New StringBuilder(1024)
            ' 「FALSE」を設定しておけば何か問題がある時にはFALSE
            Dim sDef As String
            ' The default is passed as text, so a missing key goes through the same parsing below
            ' and yields DefaultValue.
            If DefaultValue Then
                sDef = "TRUE"
            Else
                sDef = "FALSE"
            End If
            GetPrivateProfileString(AppName, KeyName, sDef, sRes, sRes.Capacity, m_sIniFilePath)

            ' 「TRUE」,「1」,「YES」以外はすべてFALSE
            sDef = sRes.ToString().ToUpper()
            ' Case-insensitive, so "yes" and "True" give True. Anything else, such as "on" or "2",
            ' gives False.
            If sDef = "TRUE" Or sDef = "1" Or sDef = "YES" Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Color型としてiniファイルに書き込まれている値を取得する
    ''' </summary>
    Public ReadOnly Property GetProfileColor(ByVal AppName As String, ByVal KeyName As String, _
       ByVal DefaultValue As Color) As Color
        Get
            Dim ret As Color
            Dim strRes As New StringBuilder(1024)

            Try
                ' The default travels as HTML color text, for example Color.Red becomes "Red". A
                ' stored "#FF0000" then parses back through FromHtml.
                GetPrivateProfileString(AppName, KeyName, ( _
                    ColorTranslator.ToHtml(DefaultValue)), strRes, strRes.Capacity, m_sIniFilePath)

                ret = ColorTranslator.FromHtml(strRes.ToString)

            Catch ex As Exception

                Trace.WriteLine("IniFileHandler.GetProfileColor(), Invalid param. param=" + _
                                strRes.ToString)

                ' Unparseable text makes FromHtml throw, so the caller gets DefaultValue and a
                ' trace line instead of an exception.
                ret = DefaultValue

            End Try

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' 文字列をiniファイルに書き込む
    ''' </summary>
    Public Sub SetProfileString(ByVal AppName As String, ByVal KeyName As String, ByVal Value As String)
        WritePrivateProfileString(AppName, KeyName, Value, m_sIniFilePath)
    End Sub

    ''' <summary>
    ''' int値をiniファイルに書き込む
    ''' </summary>
    Public Sub SetProfileInt(ByVal AppName As String, ByVal KeyName As String, ByVal Value As Integer)
        Dim sValue As String
        ' Str adds a leading space for non-negative numbers, so 5 is written as " 5" and -5 as
        ' "-5".
        sValue = Str(Value)
        WritePrivateProfileString(AppName, KeyName, sValue, m_sIniFilePath)
    End Sub

    ''' <summary>
    ''' 指定セクションに書かれているキー名をすべて取得
    ''' </summary>
    Public Function GetSectionName(ByVal AppName As String) As String()
        ' Dim buff(1024) allocates 1025 bytes. Key lists longer than that are truncated by the
        ' API.
        Dim buff(1024) As Byte
        Dim num As Integer = GetPrivateProfileStringByByteArray(AppName, Nothing, "*", buff, buff.Length, Me.m_sIniFilePath)

        Try
            ' num excludes the final list terminator, and num - 1 also drops the last key's own
            ' null, so Split leaves no trailing empty item. For example, "A\0B\0\0" gives num = 4,
            ' takes the 3 bytes "A\0B", and returns {"A","B"}. When num is 0, the count -1 makes
            ' GetString throw and Nothing is returned.
            Dim t As String = System.Text.Encoding.Default.GetString(buff, 0, num - 1)
            Return t.Split(New Char() {Microsoft.VisualBasic.vbNullChar})
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 特定の項目の該当キーを削除する
    ''' </summary>
    Public Sub DelertKey(ByVal AppName As String, ByVal KeyName As String)

        ' Passing Nothing as the value removes the key itself rather than writing an empty value.
        WritePrivateProfileString(AppName, KeyName, Nothing, m_sIniFilePath)

    End Sub
End Class
