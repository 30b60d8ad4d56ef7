' Renders a directory-listing page for one HTTP request from a viewer template. Write first
' collects the data the template asks for into the protected arrays: child directories, files, the
' parent chain and recent new files. For logged-in users it also refreshes or issues an
' instance-key cookie. It then calls CreatePageToMemory, which walks the template's segment tree,
' writing literal bytes, encoded values and conditional or repeated child segments into a memory
' buffer. CreatePageToMemory reads only the fields Write sets, so Write must fill them first.
Imports System.IO
Imports VoxFileServer.HTTPServer.Conf

Namespace HTTPServer
  Public Class ViewerWriterItem
#Region " "
    Protected Server As Server
    Protected Context As ServerContext
    Protected Viewer As Viewer
    ''' <summary>
    ''' Stays Nothing on the root page, where no directory is opened, and NOT_CURRENT relies on
    ''' that.
    ''' </summary>
    Protected DirInfo As DirectoryInfo = Nothing
    ''' <summary>
    ''' These four arrays start empty, so the count conditions and list loops in CreatePageToMemory
    ''' still work when the viewer lacks a segment type and Write never fills the matching array.
    ''' </summary>
    Protected Parents() As ServerPathD = {}
    Protected Files() As ServerPathF = {}
    Protected Directories() As ServerPathD = {}
    Protected NewFiles() As ServerPathF = {}
    Protected HRefRoot As String
    ''' <summary>
    ''' Path of the current directory relative to HRefRoot, with no trailing slash; it stays empty
    ''' on the root page.
    ''' </summary>
    Protected DirHRef As String = ""
    Protected DirName As String = ""
    ''' <summary>
    ''' Becomes "i/", the key and a slash for logged-in requests, and stays Nothing otherwise; it is
    ''' inserted into links that point into protected libraries.
    ''' </summary>
    Protected InstanceKeyPath As String = Nothing
    ''' <summary>
    ''' Cutoff in ticks: an item counts as new only when its NewDate is strictly later than this.
    ''' </summary>
    Protected ExpiresTicks As Long
#End Region

    Public Sub New(ByVal server As Server, ByVal context As ServerContext, ByVal viewer As Viewer)
      Me.Server = server
      Me.Context = context
      Me.Viewer = viewer
    End Sub

    ''' <summary>
    ''' Returns False when the directory does not exist or when any step throws, and True once the
    ''' page has been written to the response.
    ''' </summary>
    Public Function Write(ByVal dirPath As String) As Boolean
      Try
        HRefRoot = "http://" & Context.Req.UserHostName & "/"
        ' NewFiles_Expires is subtracted from the current tick count, so it is read as a duration
        ' in ticks; 864000000000, for example, makes only items dated within the last day count as
        ' new.
        ExpiresTicks = Date.Now.Ticks - Server.Config.NewFiles_Expires
        With Context
          If Context.RootType = ServerContext.RootTypes.Root Then
            If Viewer.ContainsType(ViewerSegment.SegmentType.Directories) Then
              Dim list As New ArrayList
              ' On the root page only home links whose library the context's default property
              ' accepts are listed.
              For Each dirLink As ServerPathD In Server.HomeLinks
                If Context(dirLink.Library) Then
                  list.Add(dirLink)
                End If
              Next
              Directories = list.ToArray(GetType(ServerPathD))
              list = Nothing
            End If
          Else
            DirInfo = New DirectoryInfo(dirPath)
            ' A missing directory ends the request before anything is written to the response.
            If Not DirInfo.Exists Then Return False
            DirName = DirInfo.Name
            ' Under the document root the href is just the sub-path; in a library it is the
            ' library name, followed by the sub-path when there is one.
            If Context.RootType = ServerContext.RootTypes.DocumentRoot Then
              DirHRef = ServerPath.ToHRef(Context.SubPath)
            Else
              DirHRef = Context.Library.Name
              If Context.SubPath.Length > 0 Then DirHRef &= "/" & ServerPath.ToHRef(Context.SubPath)
            End If
            If Viewer.ContainsType(ViewerSegment.SegmentType.Directories) Then
              Directories = server.Files.GetDirectories(Context.Library, DirInfo)
            End If
            If Viewer.ContainsType(ViewerSegment.SegmentType.Files) Then
              Files = server.Files.GetFiles(Context.Library, DirInfo)
            End If
            If Viewer.ContainsType(ViewerSegment.SegmentType.Parents) Then
              Dim list As New ArrayList
              If Context.SubPath.Length > 0 Then
                ' The library's own entry heads the chain only below the library's top folder and
                ' only when more than one home link exists.
                If Context.RootType = ServerContext.RootTypes.Library AndAlso Server.HomeLinks.Count > 1 Then
                  list.Add(Context.Library.ServerPathD)
                End If
                ' With SubPath a/b/c, the loop adds FolderPath/a and then FolderPath/a/b, and
                ' stops before c, the current folder; a single name adds nothing.
                ' RemoveEmptyEntries drops leading, trailing and doubled separators.
                Dim folderNames() As String = Context.SubPath.Split(New Char() {MyPath.Sep}, StringSplitOptions.RemoveEmptyEntries)
                If folderNames.Count >= 2 Then
                  Dim i As Integer = 0
                  Dim parentPath As String = Context.Library.FolderPath & MyPath.Sep & folderNames(0)
                  While True
                    list.Add(Server.Files.CreateDirPath(Context.Library, parentPath))
                    i += 1
                    If i >= (folderNames.Count - 1) Then Exit While
                    parentPath &= MyPath.Sep & folderNames(i)
                  End While
                End If
              End If
              Parents = list.ToArray(GetType(ServerPathD))
              list = Nothing
            End If
          End If
          ' Items are taken in the order GetNewFiles returns them, and the loop stops after
          ' NewFiles_ViewCount accepted items. Skipped items do not count toward that limit, and a
          ' limit of 0 leaves the list empty.
          If Viewer.ContainsType(ViewerSegment.SegmentType.NewFiles) Then
            Dim list As New ArrayList
            Dim k As Integer = 0
            For Each newFile As ServerPathF In server.Files.GetNewFiles(dirPath)
              If k >= Server.Config.NewFiles_ViewCount Then Exit For
              ' Expired items are dropped only when the hide option is on; otherwise they stay
              ' listed, and IS_NEW later leaves out their new marker.
              If Server.Config.NewFiles_List_HideByExpires AndAlso _
                newFile.NewDate.Ticks <= ExpiresTicks Then Continue For
              If Context.RootType = ServerContext.RootTypes.Root AndAlso Not Context(newFile.Library) Then Continue For
              list.Add(newFile)
              k += 1
            Next
            NewFiles = list.ToArray(GetType(ServerPathF))
            list = Nothing
          End If
          ' Only logged-in requests get an instance key. The cookie's key is kept when the table
          ' knows it and the stored IP matches the remote IP; its expiry is then extended.
          If .LoginIDKey IsNot Nothing Then
            Dim InstanceKey As String = Nothing
            Dim InstanceItemInfo As HashTableExpire.ItemInfo = Nothing
            If .Req.Cookies(Server.COOKIE_INSTANCE_KEY) IsNot Nothing Then
              InstanceKey = .Req.Cookies(Server.COOKIE_INSTANCE_KEY).Value
              InstanceItemInfo = Server.InstanceKeys.GetItemInfo(InstanceKey, False)
              If InstanceItemInfo IsNot Nothing Then
                Dim InstanceInfo As Server.InstanceKeyInfo = DirectCast(InstanceItemInfo.Value, Server.InstanceKeyInfo)
                If String.Compare(InstanceInfo.IP, .RemoteIP) = 0 Then
                  ' A different login ID, compared case-insensitively, rebinds the stored entry to
                  ' the current ID.
                  If String.Compare(InstanceInfo.LoginIDKey, .LoginIDKey, True) <> 0 Then
                    InstanceInfo.LoginIDKey = .LoginIDKey
                  End If
                  Server.InstanceKeys.UpdateExpire(InstanceItemInfo)
                Else
                  ' An IP mismatch discards the cookie value, so a new key is created, sent and
                  ' registered.
                  InstanceKey = Nothing
                  InstanceItemInfo = Nothing
                End If
              End If
            End If
            ' A cookie key unknown to the table keeps its value and is only re-registered below. A
            ' fresh key and cookie are made only when no cookie arrived or the IP did not match.
            If InstanceKey Is Nothing Then
              InstanceKey = Server.CreateInstanceKey()
              .SetCookie(Server.COOKIE_INSTANCE_KEY, InstanceKey)
            End If
            ' Registers the key when the cookie was absent, unknown to the table or issued to
            ' another address.
            If InstanceItemInfo Is Nothing Then
              Dim InstanceInfo As New Server.InstanceKeyInfo(.RemoteIP, .LoginIDKey)
              Server.InstanceKeys.Add(InstanceKey, InstanceInfo)
            End If
            InstanceKeyPath = "i/" & InstanceKey & "/"
          End If
        End With

        ' The whole page is built in memory first so ContentLength64 can be set before any body
        ' bytes are sent.
        Dim memory As New MemoryStream
        CreatePageToMemory(memory, Viewer.Segments)
        With Context.Res
          .ContentType = "text/html"
          .ContentLength64 = memory.Length
          memory.WriteTo(.OutputStream)
        End With
        memory.Close()
        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function

    ''' <summary>
    ''' HTML-encodes the text, then converts it to the viewer's encoding. Literal bytes, charset,
    ''' title and dates bypass this and are written without escaping.
    ''' </summary>
    Private Function EncodeText(ByVal text As String) As Byte()
      Return Viewer.Encoding.GetBytes(System.Net.WebUtility.HtmlEncode(text))
    End Function

    ''' <summary>
    ''' Recursive template walker. ParentType is the type of the enclosing list or condition
    ''' segment, and SubItem is the current list element. A container segment keeps its child
    ''' segments in Data. Each segment either yields bytes in mb, which are written at the end of
    ''' the iteration, or recurses into its children.
    ''' </summary>
    Private Sub CreatePageToMemory( _
      ByVal memory As System.IO.MemoryStream, _
      ByVal Segments() As ViewerSegment, _
      Optional ByVal ParentType As ViewerSegment.SegmentType = ViewerSegment.SegmentType.None, _
      Optional ByVal SubItem As Object = Nothing)

      For Each Segment As ViewerSegment In Segments
        Dim mb As Byte() = Nothing
        Select Case Segment.Type
          Case ViewerSegment.SegmentType.ByteArray
            mb = DirectCast(Segment.Data, Byte())
          Case ViewerSegment.SegmentType.CHARSET
            ' Writes the encoding's web name, for example utf-8 for UTF-8.
            mb = Viewer.Encoding.GetBytes(Viewer.Encoding.WebName)
          Case ViewerSegment.SegmentType.TITLE
            mb = Viewer.Encoding.GetBytes(Server.Config.PageTitle)
          Case ViewerSegment.SegmentType.HREFROOT
            mb = EncodeText(HRefRoot)
          Case ViewerSegment.SegmentType.DIRECTORY_HREF
            mb = EncodeText(HRefRoot & DirHRef & "/")
          Case ViewerSegment.SegmentType.DIRECTORY_NAME
            mb = EncodeText(DirName)
          Case ViewerSegment.SegmentType.WPL
            ' Writes nothing on the root page, where there is no library. With DirHRef Music/a and
            ' key K, a protected library gives HRefRoot, then i/K/Music/a/all.wpl; an unprotected
            ' one omits the i/K part.
            If Context.Library Is Nothing Then
            ElseIf Context.Library.IsProtected Then
              mb = EncodeText(HRefRoot & InstanceKeyPath & DirHRef & "/all.wpl")
            Else
              mb = EncodeText(HRefRoot & DirHRef & "/all.wpl")
            End If
          Case ViewerSegment.SegmentType.WPL_NEW
            If Context.Library Is Nothing Then
            ElseIf Context.Library.IsProtected Then
              mb = EncodeText(HRefRoot & InstanceKeyPath & DirHRef & "/new.wpl")
            Else
              mb = EncodeText(HRefRoot & DirHRef & "/new.wpl")
            End If
          Case ViewerSegment.SegmentType.M3U
            If Context.Library Is Nothing Then
            ElseIf Context.Library.IsProtected Then
              mb = EncodeText(HRefRoot & InstanceKeyPath & DirHRef & "/all.m3u")
            Else
              mb = EncodeText(HRefRoot & DirHRef & "/all.m3u")
            End If
          Case ViewerSegment.SegmentType.M3U_NEW
            If Context.Library Is Nothing Then
            ElseIf Context.Library.IsProtected Then
              mb = EncodeText(HRefRoot & InstanceKeyPath & DirHRef & "/new.m3u")
            Else
              mb = EncodeText(HRefRoot & DirHRef & "/new.m3u")
            End If
          ' Condition segments recurse with their own type as ParentType and no SubItem, so their
          ' children are rendered as page-level segments.
          Case ViewerSegment.SegmentType.NEED_LOGIN
            If (Not Server.ProtectionType = Server.ProtectionTypes.None AndAlso _
                Context.LoginIDKey Is Nothing) Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.IS_ROOT
            If Context.RootType = ServerContext.RootTypes.Root Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.NOT_ROOT
            If Not Context.RootType = ServerContext.RootTypes.Root Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.IS_HOME
            If Context.IsHome Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.NOT_HOME
            If Not Context.IsHome Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.IS_ALLOWED
            If Context.LoginIDKey IsNot Nothing Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.NOT_ALLOWED
            If Context.LoginIDKey Is Nothing Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.FILES_IS_0
            ' When Write did not load Files because the viewer has no Files segment, the array is
            ' still empty, so FILES_IS_0 renders.
            If Files.Count = 0 Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.FILES_NOT_0
            If Files.Count > 0 Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.DIRECTORIES_IS_0
            If Directories.Count = 0 Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.DIRECTORIES_NOT_0
            If Directories.Count > 0 Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.NEWFILES_IS_0
            If NewFiles.Count = 0 Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
          Case ViewerSegment.SegmentType.NEWFILES_NOT_0
            If NewFiles.Count > 0 Then
              CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), Segment.Type)
            End If
        End Select

        ' A segment that produced no bytes is then treated as a list at page level, or as an item
        ' placeholder inside a list.
        If mb Is Nothing Then
          If SubItem Is Nothing Then
            Select Case Segment.Type
              Case ViewerSegment.SegmentType.Parents
                Dim ssegment() As ViewerSegment = CType(Segment.Data, ViewerSegment())
                ' Each list segment renders its children once per element, passing that element as
                ' SubItem; an empty array renders nothing.
                For i As Integer = 0 To Parents.Length - 1
                  CreatePageToMemory(memory, ssegment, Segment.Type, Parents(i))
                Next
              Case ViewerSegment.SegmentType.Files
                Dim ssegment() As ViewerSegment = CType(Segment.Data, ViewerSegment())
                For i As Integer = 0 To Files.Length - 1
                  CreatePageToMemory(memory, ssegment, Segment.Type, Files(i))
                Next
              Case ViewerSegment.SegmentType.Directories
                Dim ssegment() As ViewerSegment = CType(Segment.Data, ViewerSegment())
                For i As Integer = 0 To Directories.Length - 1
                  CreatePageToMemory(memory, ssegment, Segment.Type, Directories(i))
                Next
              Case ViewerSegment.SegmentType.NewFiles
                Dim ssegment() As ViewerSegment = CType(Segment.Data, ViewerSegment())
                For i As Integer = 0 To NewFiles.Length - 1
                  CreatePageToMemory(memory, ssegment, Segment.Type, NewFiles(i))
                Next
            End Select
          Else
            Select Case Segment.Type
              ' File links go through the instance-key path when their library is protected.
              ' Directory links are always plain and end with a slash.
              Case ViewerSegment.SegmentType.HREF
                Select Case ParentType
                  Case ViewerSegment.SegmentType.Files, ViewerSegment.SegmentType.NewFiles
                    Dim item As ServerPathF = CType(SubItem, ServerPathF)
                    Dim mstr As String
                    If item.Library.IsProtected Then
                      mstr = HRefRoot & InstanceKeyPath & item.HRef
                    Else
                      mstr = HRefRoot & item.HRef
                    End If
                    mb = EncodeText(mstr)
                  Case ViewerSegment.SegmentType.Parents, ViewerSegment.SegmentType.Directories
                    Dim item As ServerPathD = CType(SubItem, ServerPathD)
                    mb = EncodeText(HRefRoot & item.HRef & "/")
                End Select
              Case ViewerSegment.SegmentType.TEXT
                Select Case ParentType
                  Case ViewerSegment.SegmentType.Parents, _
                    ViewerSegment.SegmentType.Files, _
                    ViewerSegment.SegmentType.Directories, _
                    ViewerSegment.SegmentType.NewFiles
                    ' Works for both file and directory elements because both are read through the
                    ' common ServerPath type here.
                    Dim item As ServerPath = CType(SubItem, ServerPath)
                    mb = EncodeText(item.Name)
                End Select
              Case ViewerSegment.SegmentType.IMGSRC
                Select Case ParentType
                  Case ViewerSegment.SegmentType.Files, ViewerSegment.SegmentType.NewFiles
                    Dim item As ServerPathF = CType(SubItem, ServerPathF)
                    ' Icons are a query on the root URL: the file's lowercase extension, or
                    ' FOLDER_ICON_EXTENSION for folders.
                    mb = EncodeText(HRefRoot & "?icon=" & item.ExtensionLower)
                  Case ViewerSegment.SegmentType.Parents, ViewerSegment.SegmentType.Directories
                    mb = EncodeText(HRefRoot & "?icon=" & Server.FOLDER_ICON_EXTENSION)
                End Select
              ' The PARENT_ placeholders render only inside NewFiles and describe the folder that
              ' holds the file.
              Case ViewerSegment.SegmentType.PARENT_HREF
                Select Case ParentType
                  Case ViewerSegment.SegmentType.NewFiles
                    Dim Item As ServerPathF = CType(SubItem, ServerPathF)
                    mb = EncodeText(HRefRoot & Item.ParentHRef & "/")
                End Select
              Case ViewerSegment.SegmentType.PARENT_TEXT
                Select Case ParentType
                  Case ViewerSegment.SegmentType.NewFiles
                    Dim Item As ServerPathF = CType(SubItem, ServerPathF)
                    mb = EncodeText(Item.ParentName)
                End Select
              Case ViewerSegment.SegmentType.PARENT_IMGSRC
                Select Case ParentType
                  Case ViewerSegment.SegmentType.NewFiles
                    mb = EncodeText(HRefRoot & "?icon=" & Server.FOLDER_ICON_EXTENSION)
                End Select
              Case ViewerSegment.SegmentType.NOT_CURRENT
                Select Case ParentType
                  Case ViewerSegment.SegmentType.NewFiles
                    Dim item As ServerPathF = CType(SubItem, ServerPathF)
                    ' Renders its children, keeping the same item, only when the file's folder
                    ' differs from the listed one (compared case-insensitively). On the root page
                    ' DirInfo is Nothing, so it always renders.
                    If DirInfo Is Nothing OrElse String.Compare(DirInfo.FullName, item.Info.Directory.FullName, True) <> 0 Then
                      CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), ParentType, SubItem)
                    End If
                End Select
              Case ViewerSegment.SegmentType.NEW_DATE
                Select Case ParentType
                  Case ViewerSegment.SegmentType.Files, _
                  ViewerSegment.SegmentType.Directories, _
                  ViewerSegment.SegmentType.NewFiles
                    Dim item As ServerPath = CType(SubItem, ServerPath)
                    ' A Date compared with Nothing is tested against Date.MinValue, so undated
                    ' items print nothing. Otherwise "M/d" gives an unpadded month and day joined
                    ' by the culture's date separator, for example 3/5 for March 5.
                    If item.NewDate <> Nothing Then mb = Viewer.Encoding.GetBytes(item.NewDate.ToString("M/d"))
                End Select
              Case ViewerSegment.SegmentType.IS_NEW
                Select Case ParentType
                  Case ViewerSegment.SegmentType.Files, _
                  ViewerSegment.SegmentType.Directories, _
                  ViewerSegment.SegmentType.NewFiles
                    Dim item As ServerPath = CType(SubItem, ServerPath)
                    ' Uses the same strict cutoff as the expiry filter in Write.
                    If item.NewDate.Ticks > ExpiresTicks Then
                      CreatePageToMemory(memory, CType(Segment.Data, ViewerSegment()), ParentType, SubItem)
                    End If
                End Select
            End Select
          End If
        End If

        If mb IsNot Nothing Then
          memory.Write(mb, 0, mb.Length)
        End If
      Next
    End Sub

  End Class
End Namespace
