' Turns a file extension into a PNG icon. For an extension not yet cached, it creates an empty
' placeholder file with that extension in a temp folder and takes the icon the system associates
' with it. It converts that icon to PNG and caches the bytes. The default folder and file icons
' are read once in the shared constructor, and the file icon is returned whenever extraction
' fails. Every lookup holds SyncRoot.
Imports System.Drawing.Imaging

Namespace HTTPServer
Public Class ServerIcon
    Public Const ContentType As String = "image/png"
    ''' <summary>
    ''' Placeholder files stay here between calls and are reused when they already exist.
    ''' </summary>
    Public Shared ReadOnly ExtIconCacheDirectory As New System.IO.DirectoryInfo(Application.StartupPath & MyPath.Sep & "Temp_ExtIconCache")
    Public Const DEFAULT_FOLDER_ICON_FILENAME As String = "folder.png"
    Public Const DEFAULT_FILE_ICON_FILENAME As String = "file.png"
    Public Shared DefaultFolderIcon As ResponseData
    Public Shared DefaultFileIcon As ResponseData

    Protected Shared ReadOnly IconFormat As ImageFormat = ImageFormat.Png
    Protected Shared IconCaches As New HashTableExpire(3600 * 1000, 60 * 1000, 60 * 1000)
#Region "Sync"
    Public Shared ReadOnly SyncRoot As New Object()
#End Region

    ''' <summary>
    ''' Runs once before first use and reads each inner file whole into a buffer sized to its stream
    ''' length.
    ''' </summary>
    Shared Sub New()
        Dim buffer As Byte()
        Dim stream As System.IO.Stream = Server.OpenInnerFile(DEFAULT_FOLDER_ICON_FILENAME)
        ReDim buffer(CInt(stream.Length - 1))
        stream.Read(buffer, 0, CInt(stream.Length))
        stream.Close()
        ServerIcon.DefaultFolderIcon = New ResponseData(buffer, Date.Now, ServerIcon.ContentType)
        stream = Server.OpenInnerFile(DEFAULT_FILE_ICON_FILENAME)
        ReDim buffer(CInt(stream.Length - 1))
        stream.Read(buffer, 0, CInt(stream.Length))
        stream.Close()
        ServerIcon.DefaultFileIcon = New ResponseData(buffer, Date.Now, ServerIcon.ContentType)
    End Sub
    Public Shared Function GetIconData(ByVal extension As String) As ResponseData
        SyncLock ServerIcon.SyncRoot
            Dim iconData As ResponseData = Nothing
            Try
                ' Lower-casing the key makes "TXT" and "txt" share one cache entry and one
                ' placeholder, "icon.txt"; an empty extension uses a file named "icon".
                Dim key As String = extension.ToLower()
                iconData = DirectCast(ServerIcon.IconCaches.Item(key, True), ResponseData)
                If iconData Is Nothing Then
                    If ExtIconCacheDirectory.Exists = False Then ExtIconCacheDirectory.Create()
                    Dim tempFile As New System.IO.FileInfo((ExtIconCacheDirectory.FullName & MyPath.Sep) + IIf(extension = "", "icon", "icon." & extension.ToLower))
                    ' Close releases the new file's handle before the icon is read from it.
                    If tempFile.Exists = False Then tempFile.Create().Close()
                    Dim tempIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(tempFile.FullName)
                    Dim tempImage As System.Drawing.Bitmap = tempIcon.ToBitmap
                    Dim stream As New System.IO.MemoryStream()
                    tempImage.Save(stream, ServerIcon.IconFormat)
                    tempImage.Dispose()
                    tempIcon.Dispose()
                    stream.Flush()
                    ' Trimming capacity to the length makes GetBuffer return an array holding
                    ' exactly the PNG bytes.
                    stream.Capacity = CInt(stream.Length)
                    Dim buffer As Byte() = stream.GetBuffer()
                    stream.Close()
                    iconData = New ResponseData(buffer, Date.Now, ServerIcon.ContentType)
                    ServerIcon.IconCaches.Item(key, False) = iconData
                End If
            Catch ex As Exception

            End Try
            ' A failure is not cached, so the next call for that extension tries again.
            If iconData Is Nothing Then iconData = DefaultFileIcon
            Return iconData
        End SyncLock
    End Function
End Class
End Namespace
