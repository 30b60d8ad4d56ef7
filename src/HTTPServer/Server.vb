' Runs an HTTP listener server on a background thread and decides, per request, whether Basic or
' anonymous authentication applies, from a protection mode and each library's restriction type.
' Start reloads the configuration and launches Run on a new thread. Abort tears down Files, the
' listener and the thread. Libraries tie folder paths to user lists, and GetLibrary maps a file
' path back to its library. Login instance keys are random hex strings checked against an expiring
' table.
Imports System, System.IO
Imports System.Threading
Imports System.Web
Imports System.Net
Imports VoxFileServer.HTTPServer.Conf

Namespace HTTPServer

Partial Public Class Server
  Implements IDisposable
  '定数
  Public Const LISTENER_MAX_COUNT As Integer = 20
  ''' <summary>
  ''' 100 * 1024 = 102,400 bytes.
  ''' </summary>
  Public Const RESPONSE_BUFFER_BYTE_LENGTH As Integer = 100 * 1024
  '公有メソッド
  Public Event Started()
  Public Event Aborted()
  '非公開メソッド
  Protected ThreadServer As System.Threading.Thread
  Protected Listener As HttpListener = Nothing
  '解放
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
  If Not Me.disposedValue Then
      If disposing Then
          Me.Abort()
      End If
  End If
  ' Set even on repeated calls, so Abort runs only on the first Dispose(True).
  Me.disposedValue = True
  End Sub
#Region " IDisposable Support "
  ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
  Dim disposedValue As Boolean = False        ' 重複する呼び出しを検出するには
  ' IDisposable
  Public Overloads Sub Dispose() Implements IDisposable.Dispose
  ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
  Dispose(True)
  GC.SuppressFinalize(Me)
  End Sub
#End Region
  '鍵
  Public ReadOnly DocumentRoot As String = Application.StartupPath + MyPath.Sep + "DocumentRoot"
  Public Const INDEX_FILENAME As String = "index.html"
  Public Const INDEX_FILENAME_VIEWER As String = "index.vhtml"
  Public Const INDEX_FILENAME_VIEWER_M As String = "index_m.vhtml"
  Public Files As ServerFiles
  Public ViewerWriter As ViewerWriter
  Public Const DEFAULT_VIEWER As String = "viewer.vhtml"
  Public Const DEFAULT_VIEWER_M As String = "viewer.vhtml"
  Public Const FOLDER_ICON_EXTENSION As String = "folder"
  '許可キー情報
  Public Class InstanceKeyInfo
    Public IP As String
    Public LoginIDKey As String
    Public Sub New(ByVal ip As String, ByVal loginIDKey As String)
      Me.IP = ip
      Me.LoginIDKey = loginIDKey
    End Sub
  End Class
  ''' <summary>
  ''' 1000 * 60 * 60 = 3,600,000 for survival, and 1000 * 60 = 60,000 for wait and skip, passed
  ''' straight to the HashTableExpire constructor.
  ''' </summary>
  Protected Const INSTANCE_KEY_SurvivalTime As Integer = 1000 * 60 * 60
  Protected Const INSTANCE_KEY_WaitTime As Integer = 1000 * 60
  Protected Const INSTANCE_KEY_SkipTime As Integer = 1000 * 60
  Public InstanceKeys As New HashTableExpire(INSTANCE_KEY_SurvivalTime, _
                                             INSTANCE_KEY_WaitTime, _
                                             INSTANCE_KEY_SkipTime)
  Public InstanceKeyRandom As New Random
  ''' <summary>
  ''' Produces a key not currently in InstanceKeys, but does not insert it, so the caller must add
  ''' it before another call can pick the same value.
  ''' </summary>
  Public Function CreateInstanceKey() As String
  Dim key As String
  Dim bytes(3) As Byte
    Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider
      Do
        rng.GetBytes(bytes)
        ' The mask clears the sign bit, so the value is 0 to 2147483647 in unpadded lowercase hex;
        ' for example, bytes FF FF FF FF give -1, which masks to 7FFFFFFF and yields "7fffffff".
        key = (BitConverter.ToInt32(bytes, 0) And Integer.MaxValue).ToString("x")
        If Not InstanceKeys.ContainsKey(key) Then Exit Do
      Loop
    End Using
    Return key
  End Function
  Public Const COOKIE_INSTANCE_KEY As String = "LOGIN_INSTANCE_KEY"
  '設定、コンストラクタ
  Public Config As VoxFileServer.HTTPServer.Conf.Configuration
  Public MobileUserAgents() As String
  Public ContentTypes As Hashtable
  Public Libraries() As Library
  Public LibrariesUrlHash As Hashtable
  Public LibrariesHash As Hashtable
  Public HomeLinks() As ServerPathD
  Public Users As Hashtable
  '保護
  Public Class Library
    Public ReadOnly FolderPath As String
    Public ReadOnly Users() As String
    Public ReadOnly RestrictionType As RestrictionTypes
    Public ReadOnly Name As String = ""
    Public ReadOnly IsProtected As Boolean
    Public ReadOnly ServerPathD As ServerPathD
    Public Sub New(ByVal server As Server, ByVal folderPath As String, ByVal users() As String, ByVal restrictionType As RestrictionTypes)
      Me.FolderPath = folderPath
      Me.Users = users
      Me.RestrictionType = restrictionType
      ' The exact, case-sensitive match with the document root leaves Name as the empty string.
      If server.DocumentRoot = folderPath Then
      Else
        Me.Name = (New DirectoryInfo(folderPath)).Name
      End If
      ' Fixed at construction from the server's current ProtectionType, so that mode must be set
      ' before libraries are built.
      Me.IsProtected = server.IsProtected(restrictionType)
      Me.ServerPathD = New ServerPathD(Me, New DirectoryInfo(folderPath), Date.MinValue)
    End Sub
    Private UsersHash As Hashtable = Nothing
    Public Function ContainsUser(ByVal userID As String) As Boolean
      If userID Is Nothing Then Return False
      ' The lowercased user set is built lazily on first lookup, making matches case-insensitive;
      ' names differing only in case make Hashtable.Add throw.
      If Me.UsersHash Is Nothing Then
      Dim user As String
        Me.UsersHash = New Hashtable
        For Each user In Me.Users
          Me.UsersHash.Add(user.ToLower, Nothing)
        Next 'user
      End If
      Return Me.UsersHash.ContainsKey(userID.ToLower)
    End Function
  End Class 'Library
  Public Enum ProtectionTypes
    None
    All
    Individual
  End Enum 'ProtectionTypes
  Public ProtectionType As ProtectionTypes
  Public OtherIsProtected As Boolean
  Public OtherRestrictionType As RestrictionTypes
  '管理情報
  Public DocumentRootLibrary As Library
  Public Shared ReadOnly EnUsCulture As Globalization.CultureInfo
  Public Shared ReadOnly UnixTime As DateTime
  '手続
  '起動・停止
  Public Sub Start()
  '停止している場合
    Me.Abort()
    ' Abort runs first so an existing server is stopped, and the configuration is loaded before
    ' the thread starts so Run sees it.
    Me.Config = Configuration.Load
    Me.ThreadServer = New Thread(AddressOf Run)
    ' A background thread does not keep the process alive on exit.
    ThreadServer.IsBackground = True
    Me.ThreadServer.Start()
  'イベント・発生
    RaiseEvent Started()
  End Sub
  Public Sub Abort()
    ' Each teardown step has its own Try, so a null Files or Listener, or an already stopped
    ' listener, does not skip the later steps.
    Try
      Me.Files.Dispose()
    Catch ex As Exception
    End Try
    Me.Files = Nothing
    Try
      Me.Listener.Stop()
    Catch ex As Exception
    End Try
    Try
      Me.Listener.Abort()
    Catch ex As Exception
    End Try
    Try
      Me.Listener.Close()
    Catch ex As Exception
    End Try
    Me.Listener = Nothing
    Try
      Me.ThreadServer.Abort()
    Catch ex As Exception
    End Try
    Me.ThreadServer = Nothing
    'イベント・発生
    RaiseEvent Aborted()
  End Sub
  '状態
  Public ReadOnly Property IsRunning() As Boolean
    Get
      Try
        ' With no thread, the result is False.
        If Not Me.ThreadServer Is Nothing Then Return Me.ThreadServer.IsAlive
      Catch ex As Exception
      End Try
      Return False
    End Get
  End Property
  '管理
  Public Function GetAuthenticationSchemes(ByVal req As HttpListenerRequest) As AuthenticationSchemes
  '管理なし
    If Me.ProtectionType = ProtectionTypes.None Then Return AuthenticationSchemes.Anonymous
  ' The URL is decoded before the split, so an encoded %3F also acts as the query separator.
  Dim rawUrl As String = HttpUtility.UrlDecode(req.RawUrl)
    '拡張指定を切る
  Dim query As String = ""
  Dim firstIndex As Integer = rawUrl.IndexOf("?"c, 0)
    If firstIndex <> -1 Then
      query = rawUrl.Substring(firstIndex + 1)
      rawUrl = rawUrl.Substring(0, firstIndex)
    End If
    ' "/i/abc/x" is anonymous because a slash follows index 3, while "/i/abc" falls through to the
    ' checks below.
    If rawUrl.StartsWith("/i/") AndAlso rawUrl.IndexOf("/"c, 3) <> -1 Then Return AuthenticationSchemes.Anonymous
    ' When other content is protected, every path not exempted above requires Basic.
    If Me.OtherIsProtected Then Return AuthenticationSchemes.Basic
    '管理ログイン
    If rawUrl = "/" Then
      If String.Compare(query, "login", True) = 0 Then Return AuthenticationSchemes.Basic
      If req.Cookies(COOKIE_INSTANCE_KEY) IsNot Nothing Then
        Return AuthenticationSchemes.Basic
      End If
    End If 'rawUrl = "/"
    '保護分類
    If rawUrl.StartsWith("/") Then
    Dim secondIndex As Integer = rawUrl.IndexOf("/"c, 1)
      If secondIndex <> -1 Then
      ' For "/Music/a.mp3", this gives "Music", which is looked up lowercased in LibrariesUrlHash;
      ' "/Music" with no second slash skips the lookup and ends as Anonymous.
      Dim secondFolderName As String = rawUrl.Substring(1, secondIndex - 1)
        If secondFolderName.Length > 0 Then
        Dim library As Library = CType(Me.LibrariesUrlHash(secondFolderName.ToLower), Library)
          If Not library Is Nothing Then
            If library.RestrictionType = RestrictionTypes.Anonymous Then
              Return AuthenticationSchemes.Anonymous
            Else 'library.RestrictionType <> RestrictionTypes.Anonymous
              Return AuthenticationSchemes.Basic
            End If
          End If 'Library
        End If 'secondFolderName.Length > 0
      End If 'secondIndex <> -1
    End If 'rawUrl.StartsWith("/")
    Return AuthenticationSchemes.Anonymous
  End Function 'GetAuthenticationSchemes
  Public Function GetLibrary(ByVal iPath As String) As Library
    If iPath Is Nothing Then Return Nothing
  ' An exact lowercased path hit is tried first; otherwise the first library in array order whose
  ' folder is a case-insensitive prefix wins, and Nothing is returned when none matches.
  Dim library As Library = Me.LibrariesHash(iPath.ToLower)
    If library Is Nothing Then
    Dim libraryItem As Library
    Dim libraryFolderPath As String
      For Each libraryItem In Me.Libraries
        libraryFolderPath = libraryItem.FolderPath
        ' The trailing separator keeps a path under a "Music2" folder from matching a library at
        ' "Music".
        If Not libraryFolderPath.EndsWith(MyPath.Sep) Then libraryFolderPath &= MyPath.Sep
        If iPath.StartsWith(libraryFolderPath, True, Nothing) Then
        '登録あり
          library = libraryItem
          Exit For
        End If 'iPath.StartsWith(libraryFolderPath, True, Nothing)
      Next 'libraryItem
    End If 'library Is Nothing
    Return library
  End Function 'GetLibrary
  '管理
  Public Function IsProtected(ByVal iRes As RestrictionTypes)
    ' None gives False and All gives True; under Individual, Anonymous gives False while AllUsers
    ' and Users give True, and any other case falls back to OtherIsProtected.
    Select Case Me.ProtectionType
      Case ProtectionTypes.None
      Return False
      Case ProtectionTypes.All
      Return True
      Case ProtectionTypes.Individual
      Select Case iRes
        Case RestrictionTypes.Anonymous
        Return False
        Case RestrictionTypes.AllUsers
        Return True
        Case RestrictionTypes.Users
        Return True
      End Select
    End Select
    Return Me.OtherIsProtected
  End Function 'IsProtected
  Public Shared Function OpenInnerFile(ByVal iFilePath As String) As Stream
    Try
    Dim asm As System.Reflection.Assembly = _
      System.Reflection.Assembly.GetExecutingAssembly()
      ' The resource name is the assembly name, a dot, then the path, such as
      ' "<assembly>.index.html"; a missing resource yields Nothing, and so does any exception.
      Return asm.GetManifestResourceStream(asm.GetName.Name & "." & iFilePath)
    Catch ex As Exception
      Return Nothing
    End Try
  End Function 'OpenInnerFile

End Class 'Server
End Namespace
