' Chooses which parsed template renders a request and hands the rendering to ViewerWriterItem. The
' constructor loads two built-in templates, desktop and mobile, once as fallbacks, and indexes the
' configured viewer settings by lowercased folder path. Write decides between mobile and desktop
' from the user agent. It then finds a template path, either by searching the requested folder and
' its configured ancestors or from an explicit file. GetViewerByViewPath turns that path into a
' Viewer through an expiring cache, falling back to the built-in template.
Namespace HTTPServer

    Public Class ViewerWriter

        Public Server As Server
        Protected DefaultViewer As Viewer
        Protected DefaultViewerM As Viewer
        ''' <summary>
        ''' Keyed by lowercased folder path, with "" for a setting that has none; GetViewerPath
        ''' looks up keys with the same lowercasing.
        ''' </summary>
        Protected ViewerSettings As New Hashtable
        Protected ViewersCache As New HashTableExpire(1000 * 60 * 60, 1000 * 60 * 10, 1000 * 60 * 10)

        Public Sub New(iServer As Server, config As Conf.Configuration)
            Me.Server = iServer

            Dim readerDefault As New System.IO.StreamReader(Server.OpenInnerFile(Server.DEFAULT_VIEWER))
            DefaultViewer = New Viewer(readerDefault)
            readerDefault.Close()

            Dim readerDefaultM As New System.IO.StreamReader(Server.OpenInnerFile(Server.DEFAULT_VIEWER_M))
            DefaultViewerM = New Viewer(readerDefaultM)
            readerDefaultM.Close()

            Dim folderPath As String
            For Each v As Conf.ViewerSetting In config.Viewers
                If v.FolderPath Is Nothing Then
                    folderPath = ""
                Else
                    folderPath = v.FolderPath.ToLower
                End If
                ' Hashtable.Add throws on a repeated key, so two settings for the same folder,
                ' even if they differ only in case, stop construction.
                ViewerSettings.Add(folderPath, v)
            Next v
        End Sub

        ''' <summary>
        ''' With an explicit file, that file's template is used and rendering is rooted at the
        ''' file's directory. Otherwise the template is searched for from context.FullName, which is
        ''' also the rendering root.
        ''' </summary>
        Public Function Write(context As ServerContext, Optional ByVal ViewerFilePath As System.IO.FileInfo = Nothing) As Boolean
            Dim isMobile As Boolean = False
            Dim userAgent As String = If(context.Req.UserAgent, "").ToLower
            ' The agent is lowercased; Server.Run lowercases the entries. A request without one
            ' gets the desktop page.
            For Each mobileAgent As String In Server.MobileUserAgents
                If userAgent.IndexOf(mobileAgent) <> -1 Then isMobile = True : Exit For
            Next

            If ViewerFilePath Is Nothing Then
                Dim Viewer As Viewer = GetViewer(context.FullName, isMobile)
                Dim writerItem As New ViewerWriterItem(Server, context, Viewer)
                Return writerItem.Write(context.FullName)
            Else
                Dim Viewer As Viewer = GetViewerByViewPath(ViewerFilePath.FullName, isMobile)
                Dim writerItem As New ViewerWriterItem(Server, context, Viewer)
                Return writerItem.Write(ViewerFilePath.DirectoryName)
            End If
        End Function

        ''' <summary>
        ''' Search order: an index viewer file inside dirPath itself; then a setting for dirPath
        ''' whose range is not SubFolders; then each ancestor, nearest first, with a setting whose
        ''' range is not This; finally the "" setting with a range other than This. Do ... Loop
        ''' While False runs once and only serves to allow Exit Do. With no dirPath, only the ""
        ''' setting is tried, skipping a SubFolders range. A Nothing result makes
        ''' GetViewerByViewPath use the built-in template.
        ''' </summary>
        Protected Function GetViewer(dirPath As String, isMobile As Boolean) As Viewer
            Dim viewPath As String = Nothing
            If dirPath IsNot Nothing Then
                Dim parent As String = dirPath
                Do
                    Dim viewerFilePath As String
                    If isMobile Then
                        viewerFilePath = parent & MyPath.Sep & Server.INDEX_FILENAME_VIEWER_M
                    Else
                        viewerFilePath = parent & MyPath.Sep & Server.INDEX_FILENAME_VIEWER
                    End If

                    Dim info As New IO.FileInfo(viewerFilePath)
                    If info.Exists Then
                        viewPath = viewerFilePath : Exit Do
                    Else
                        viewPath = GetViewerPath(parent, Conf.ViewerSetting.Ranges.SubFolders, isMobile)
                        If viewPath Is Nothing Then
                            Dim index As Integer = parent.Length
                            Do
                                ' Example, with a backslash as separator: for "C:\music\jazz" the
                                ' ancestors tried are "C:\music" and then "C:". The loop stops
                                ' when no separator remains before index, or when the separator
                                ' sits at position 0.
                                index = parent.LastIndexOf(MyPath.Sep, index - 1)
                                If index <= 0 Then Exit Do
                                Dim ancestor As String = parent.Substring(0, index)
                                viewPath = GetViewerPath(ancestor, Conf.ViewerSetting.Ranges.This, isMobile)
                                If viewPath IsNot Nothing Then Exit Do
                            Loop
                        End If
                    End If
                Loop While False
                If viewPath Is Nothing Then viewPath = GetViewerPath("", Conf.ViewerSetting.Ranges.This, isMobile)
            Else
                viewPath = GetViewerPath("", Conf.ViewerSetting.Ranges.SubFolders, isMobile)
            End If
            Return GetViewerByViewPath(viewPath, isMobile)
        End Function

        Protected Function GetViewerByViewPath(viewPath As String, isMobile As Boolean) As Viewer
            Dim viewer As Viewer = Nothing
            If viewPath IsNot Nothing Then
                Try
                    ' The key is lowercased so that paths differing only in case share one cache
                    ' entry.
                    Dim key As String = viewPath.ToLower

                    viewer = CType(ViewersCache.Item(key, True), Viewer)
                    If viewer Is Nothing Then
                        Using reader As New System.IO.StreamReader(viewPath)
                            If reader IsNot Nothing Then
                                viewer = New Viewer(reader)
                                ViewersCache.Item(key, False) = viewer
                            End If
                        End Using
                    End If
                Catch ex As Exception

                End Try
            End If

            ' viewer is Nothing here when viewPath was Nothing or any step above threw. Failures
            ' are not cached, so the file is read again next time.
            If viewer Is Nothing Then
                If isMobile Then
                    viewer = DefaultViewerM
                Else
                    viewer = DefaultViewer
                End If
            End If

            Return viewer
        End Function

        ''' <summary>
        ''' Returns the mobile or desktop template path of the setting stored for folderPath. It
        ''' returns Nothing when no setting exists or when the setting's Range equals ignoreRange,
        ''' which is the range to exclude, not the one to require.
        ''' </summary>
        Protected Function GetViewerPath(folderPath As String, ignoreRange As Conf.ViewerSetting.Ranges, isMobile As Boolean) As String
            Dim setting As Conf.ViewerSetting

            setting = CType(ViewerSettings.Item(folderPath.ToLower), Conf.ViewerSetting)
            If setting IsNot Nothing Then
                If setting.Range <> ignoreRange Then
                    If isMobile Then
                        Return setting.ViewerPathM
                    Else
                        Return setting.ViewerPath
                    End If
                End If
            End If

            Return Nothing
        End Function

    End Class

End Namespace
