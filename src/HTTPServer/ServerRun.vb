Imports System.IO
Imports System.Net
Imports System.Web
Imports VoxFileServer.HTTPServer.Conf

Namespace HTTPServer

Partial Public Class Server
  ''' <summary>
  ''' Built once before any Server member is used: an en-US culture and the 1970-01-01 epoch, kept
  ''' in shared fields for every instance.
  ''' </summary>
  Shared Sub New()
    EnUsCulture = New System.Globalization.CultureInfo("en-US")
    UnixTime = New DateTime(1970, 1, 1)
  End Sub
  '待受
  Protected Sub Run()
    '設定
    Me.MobileUserAgents = Config.MobileUserAgent.ToLower.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
    ' The configured types take priority over the registry's.
    Me.ContentTypes = New Hashtable(HTTPContentType.ItemsByRegistry)
    ' The keys get a leading dot and lower case, so a configured "MP3" overwrites the registry's
    ' ".mp3" entry copied just above.
    For Each item As ContentType In Config.ContentTypes
      Me.ContentTypes("." & item.Extension.ToLower) = item.Type
    Next
    '保護
    If Not Config.EnableBasicAuthentication Then
      ' With Basic authentication off, nothing is protected, whatever the per-folder setting says.
      Me.ProtectionType = ProtectionTypes.None
    ElseIf Config.EnableIndividualFolderRestriction Then
      Me.ProtectionType = ProtectionTypes.Individual
    Else
      Me.ProtectionType = ProtectionTypes.All
    End If
    ' Only under All do requests outside every library (the root page and the document root) need
    ' a login, and the document-root library then takes AllUsers.
    Me.OtherIsProtected = (Me.ProtectionType = ProtectionTypes.All)
    Me.OtherRestrictionType = If(Me.OtherIsProtected, RestrictionTypes.AllUsers, RestrictionTypes.Anonymous)
    Me.Users = New Hashtable
    For Each user As User In Config.Users
      ' Keyed by lower-case ID, so a login as "BOB" finds the user "bob"; the password is still
      ' compared exactly.
      Me.Users(user.ID.ToLower) = user
    Next
    'ライブラリ
    Dim list As New ArrayList
    Me.LibrariesHash = New Hashtable
    Me.LibrariesUrlHash = New Hashtable
    ' Each library is found two ways: by lower-case folder path and by lower-case name, the name
    ' being the first URL segment. When two share a key, the later one replaces the earlier in
    ' that table, though both stay in the array.
    For Each item As Conf.Library In Config.Libraries
      Dim library As New Library(Me, item.FolderPath, item.Users, item.RestrictionType)
      list.Add(library)
      Me.LibrariesHash(library.FolderPath.ToLower) = library
      Me.LibrariesUrlHash(library.Name.ToLower) = library
    Next
    Me.Libraries = CType(list.ToArray(GetType(Library)), Library())
    ' Serves URLs whose first segment names no library. It lists no users and is open or closed to
    ' match OtherRestrictionType.
    Me.DocumentRootLibrary = New Library(Me, DocumentRoot, New String() {}, Me.OtherRestrictionType)
    list = New ArrayList
    For Each link As CPath In Config.HomeLinks
      Dim library As Library = Me.GetLibrary(link.FullName)
      ' A link outside every library has no URL.
      If library Is Nothing Then Continue For
      ' ServerContext.SetPath compares each request's folder with these links to set IsHome.
      list.Add(New ServerPathD(library, New DirectoryInfo(link.FullName)))
    Next
    Me.HomeLinks = CType(list.ToArray(GetType(ServerPathD)), ServerPathD())
    Me.Files = New ServerFiles(Me, Me.Libraries)
    Me.ViewerWriter = New ViewerWriter(Me, Config)
    '開始
    Dim listener As New HttpListener
    listener.Prefixes.Add("http://+:" & Config.Port & "/")
    listener.AuthenticationSchemeSelectorDelegate = AddressOf GetAuthenticationSchemes
    Me.Listener = listener
    ' Caps requests in progress at LISTENER_MAX_COUNT: the loop waits for a free slot before it
    ' accepts the next connection, and each worker gives its slot back when Response returns.
    Dim slots As New Threading.Semaphore(LISTENER_MAX_COUNT, LISTENER_MAX_COUNT)
    Try
      listener.Start()
      Do
        slots.WaitOne()
        ' Blocks until a request arrives. Stopping the listener makes this throw, which leaves the
        ' loop.
        Dim context As HttpListenerContext = listener.GetContext()
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                  Response(context)
                                                  slots.Release()
                                                End Sub)
      Loop
    Catch ex As Exception
      ' The listener was stopped, or could not start.
    End Try
  End Sub
  '応答
  Protected Sub Response(ByVal listenerContext As HttpListenerContext)
    Try
      Dim context As New ServerContext(Me, listenerContext)
      ' The whole URL is decoded before it is split at the first "?", so "/Music/a%20b.mp3?x"
      ' becomes the path "/Music/a b.mp3" with the query "x".
      Dim rawUrl As String = HttpUtility.UrlDecode(context.Req.RawUrl)
      Dim query As String = ""
      Dim firstIndex As Integer = rawUrl.IndexOf("?"c)
      If firstIndex <> -1 Then
        query = rawUrl.Substring(firstIndex + 1)
        rawUrl = rawUrl.Substring(0, firstIndex)
      End If
      'ログイン
      If listenerContext.User IsNot Nothing Then
        Dim identity As HttpListenerBasicIdentity = CType(listenerContext.User.Identity, HttpListenerBasicIdentity)
        Dim user As User = CType(Me.Users(identity.Name.ToLower), User)
        If user Is Nothing OrElse user.Pass <> identity.Password Then
          SendStatus(context, 401) : Return
        End If
        context.LoginIDKey = user.ID
      End If
      '許可キー
      Dim instanceKeyPath As String = ""
      ' Matches the "/i/<key>/..." form. For "/i/ab12/Music/a.mp3", keyEnd is 7 and the key is
      ' "ab12". A URL with no slash after the key is treated as an ordinary path.
      Dim keyEnd As Integer = If(rawUrl.StartsWith("/i/"), rawUrl.IndexOf("/"c, 3), -1)
      If keyEnd <> -1 Then
        Dim info As InstanceKeyInfo = CType(Me.InstanceKeys(rawUrl.Substring(3, keyEnd - 3), True), InstanceKeyInfo)
        ' The key must exist and must have been issued to this remote address; its login then
        ' stands in for any Basic login.
        If info Is Nothing OrElse info.IP <> context.RemoteIP Then
          SendStatus(context, 403) : Return
        End If
        context.LoginIDKey = info.LoginIDKey
        ' Kept as "i/ab12/", so playlist entries for protected libraries can carry the key.
        instanceKeyPath = rawUrl.Substring(1, keyEnd)
        rawUrl = rawUrl.Substring(keyEnd)
      End If
      '場所
      If rawUrl <> "/" Then
        ' For "/Music/Live/", secondIndex is 6, "music" selects the library, and the sub-path
        ' "\Live\" is trimmed by SetPath to "Live". A path with no second slash, or an unknown
        ' first segment, falls to the document root whole. "/" sets no path, so FullName stays
        ' Nothing.
        Dim secondIndex As Integer = rawUrl.IndexOf("/"c, 1)
        Dim library As Library = Nothing
        If secondIndex <> -1 Then library = CType(Me.LibrariesUrlHash(rawUrl.Substring(1, secondIndex - 1).ToLower), Library)
        If library Is Nothing Then
          context.SetPath(ServerContext.RootTypes.DocumentRoot, Me.DocumentRootLibrary, rawUrl.Replace("/"c, MyPath.Sep))
        Else
          context.SetPath(ServerContext.RootTypes.Library, library, rawUrl.Substring(secondIndex).Replace("/"c, MyPath.Sep))
        End If
      End If
      ' A missing login gives 401, so the client prompts for a password. A login that the library
      ' does not list gives 403.
      If (context.Library IsNot Nothing AndAlso Not context(context.Library)) OrElse (Me.OtherIsProtected AndAlso context.LoginIDKey Is Nothing) Then
        SendStatus(context, If(context.LoginIDKey Is Nothing, 401, 403)) : Return
      End If
      ' Only the root page reaches here. "?icon=<ext>" returns an icon, and anything else is
      ' rendered by ViewerWriter, with 404 when it writes nothing.
      If context.FullName Is Nothing Then
        If query.StartsWith("icon=") Then
          Dim extension As String = query.Substring(5)
          SendData(context, If(extension = FOLDER_ICON_EXTENSION, ServerIcon.DefaultFolderIcon, ServerIcon.GetIconData(extension)))
        ElseIf Not Me.ViewerWriter.Write(context) Then
          SendStatus(context, 404)
        End If
      ElseIf Directory.Exists(context.FullName) Then
        ' An INDEX_FILENAME file in the folder is sent as it is, in place of a generated listing.
        Dim index As New FileInfo(context.FullName & MyPath.Sep & INDEX_FILENAME)
        If index.Exists Then
          SendData(context, New ResponseData(Me, index))
        ElseIf Not Me.ViewerWriter.Write(context) Then
          SendStatus(context, 404)
        End If
      ElseIf File.Exists(context.FullName) Then
        Dim info As New FileInfo(context.FullName)
        If String.Compare(info.Extension, ".vhtml", True) = 0 Then
          ' The page lists the folder that holds the viewer.
          context.SetPath(context.RootType, context.Library, context.SubPath.Substring(0, Math.Max(context.SubPath.LastIndexOf(MyPath.Sep), 0)))
          If Not Me.ViewerWriter.Write(context, info) Then SendStatus(context, 404)
        Else
          SendData(context, New ResponseData(Me, info))
        End If
      ElseIf Not WritePlaylist(context, instanceKeyPath) Then
        SendStatus(context, 404)
      End If
      context.Res.Close()
    Catch ex As Exception
      ' Any failure aborts the connection instead of sending a partial response.
      listenerContext.Response.Abort()
    End Try
  End Sub
  Protected Sub SendStatus(ByVal context As ServerContext, ByVal statusCode As Integer)
    context.Res.StatusCode = statusCode
    ' The challenge makes clients ask for Basic credentials.
    If statusCode = 401 Then context.Res.AddHeader("WWW-Authenticate", "Basic")
    context.Res.Close()
  End Sub
  Protected Sub SendData(ByVal context As ServerContext, ByVal data As ResponseData)
    With context.Res
      If data.ContentType IsNot Nothing Then .ContentType = data.ContentType
      .AddHeader("Last-Modified", data.ResHeader_LastModified)
      If data.ETag IsNot Nothing Then
        .AddHeader("ETag", data.ETag)
        ' The tags are compared as whole strings. On a match the status is 304 and no body is
        ' written.
        If context.Req.Headers("If-None-Match") = data.ETag Then
          .StatusCode = 304
          Return
        End If
      End If
      ' A body held in memory is written in one call; otherwise the file is streamed in
      ' RESPONSE_BUFFER_BYTE_LENGTH chunks. The caller closes the response.
      .ContentLength64 = data.Length
      If data.Body IsNot Nothing Then
        .OutputStream.Write(data.Body, 0, data.Body.Length)
        Return
      End If
      Using stream As FileStream = data.Info.OpenRead
        Dim buffer(RESPONSE_BUFFER_BYTE_LENGTH - 1) As Byte
        Dim length As Integer = stream.Read(buffer, 0, buffer.Length)
        Do While length > 0
          .OutputStream.Write(buffer, 0, length)
          length = stream.Read(buffer, 0, buffer.Length)
        Loop
      End Using
    End With
  End Sub
  'プレイリスト
  Protected Function WritePlaylist(ByVal context As ServerContext, ByVal instanceKeyPath As String) As Boolean
    ' For "...\Music\all.m3u", name is "all.m3u" and dirPath is the Music folder. Only the four
    ' names below count, and only when that folder exists.
    Dim index As Integer = context.FullName.LastIndexOf(MyPath.Sep)
    Dim name As String = context.FullName.Substring(index + 1).ToLower
    Dim dirPath As String = context.FullName.Substring(0, index)
    Dim dirInfo As New DirectoryInfo(dirPath)
    If Array.IndexOf(New String() {"all.m3u", "new.m3u", "all.wpl", "new.wpl"}, name) = -1 OrElse Not dirInfo.Exists Then Return False
    Dim items As ServerPathF()
    If name.StartsWith("all") Then
      items = Me.Files.GetFiles(context.Library, dirInfo)
    Else
      items = Me.Files.GetNewFiles(dirPath)
    End If
    Dim isM3U As Boolean = name.EndsWith(".m3u")
    Dim playlist As New System.Text.StringBuilder
    If isM3U Then
      playlist.Append("#EXTM3U" & vbCrLf)
    Else
      playlist.Append("<?wpl version=""1.0""?>" & vbCrLf & "<smil><head><title>" & WebUtility.HtmlEncode(dirInfo.Name) & "</title></head><body><seq>" & vbCrLf)
    End If
    For Each item As ServerPathF In items
      ' Built from the request's Host header. Entries in protected libraries get the key prefix,
      ' so they open without a password from the same address.
      Dim url As String = "http://" & context.Req.UserHostName & "/" & If(item.Library.IsProtected, instanceKeyPath, "") & item.HRef
      If isM3U Then
        playlist.Append(url & vbCrLf)
      Else
        playlist.Append("<media src=""" & WebUtility.HtmlEncode(url) & """/>" & vbCrLf)
      End If
    Next
    If Not isM3U Then playlist.Append("</seq></body></smil>" & vbCrLf)
    ' name.Substring(3) gives ".m3u" or ".wpl" as the content-type key, and Date.Now stands as the
    ' modification time.
    SendData(context, New ResponseData(System.Text.Encoding.UTF8.GetBytes(playlist.ToString), Date.Now, CStr(Me.ContentTypes(name.Substring(3)))))
    Return True
  End Function

End Class 'Server
End Namespace
