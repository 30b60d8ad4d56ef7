' Caches directory listings of the served library folders and keeps a bounded, newest-first list
' of new files, saved across runs in text files beside the application. One FileSystemWatcher per
' library feeds its events into AddNewFile and RemoveNewFile. These keep four collections in step:
' the flat NewFiles list, the per-path hash, the per-directory lists and the unsaved queue. Each
' event also drops the touched directory's cached listing, so GetFiles and GetDirectories rebuild
' it on the next request. The constructor replays the saved entries before it turns events on, and
' Dispose releases the watchers before it writes what is still unsaved.
Namespace HTTPServer
Public Class ServerFiles
    Implements IDisposable

    ''' <summary>
    ''' When a save file's length passes this many bytes after a line is written, SaveNewFiles puts
    ''' the following lines into a fresh file.
    ''' </summary>
    Protected Const MAX_NEWFILES_SIZE As Integer = 1000000
    ''' <summary>
    ''' Sits between the full path and the date, in whole seconds, on each saved line, as in
    ''' path|seconds.
    ''' </summary>
    Protected Const NEWFILES_SEPARATOR As String = "|"

    ''' <summary>
    ''' Per-directory cache entry stored in DirItems under the lower-cased full path; a field left
    ''' as Nothing means that part has not been built yet.
    ''' </summary>
    Protected Class DirItem
        Public Path As ServerPathD = Nothing
        Public Directories As ServerPathD() = Nothing
        Public Sub New()
            _Files = Nothing
            _Files_LastWriteTime = DateTime.Now
        End Sub

        Protected _Files As ServerPathF()
        Protected _Files_LastWriteTime As DateTime
        ''' <summary>
        ''' The setter stamps the time, so GetFiles_LastWriteTime tells when the listing was last
        ''' rebuilt; a fresh DirItem carries its creation time instead.
        ''' </summary>
        Public Property Files As ServerPathF()
            Get
                Return _Files
            End Get
            Set(ByVal value As ServerPathF())
                _Files = value
                _Files_LastWriteTime = DateTime.Now
            End Set
        End Property
        Public ReadOnly Property Files_LastWriteTime As DateTime
            Get
                Return _Files_LastWriteTime
            End Get
        End Property
    End Class

    Protected Server As Server
    Protected Libraries As Server.Library()
    ''' <summary>
    ''' DirItem entries by lower-cased directory path; watcher events remove a directory's entry so
    ''' its next listing is read from disk again.
    ''' </summary>
    Protected DirItems As New HashTableExpire(3600 * 1000 * 24, 3600 * 1000, 0)
    ''' <summary>
    ''' Maps each watcher to its library, so AddNewFile can build a ServerPathF against the right
    ''' library.
    ''' </summary>
    Protected LibrariesHashByWatcher As New Hashtable
    ''' <summary>
    ''' Keyed by the lower-cased watched folder; GetWatcher and GetWatcherParentDirectories search
    ''' these keys for the root that holds a path.
    ''' </summary>
    Protected WatchersByPath As New Hashtable
    Public Sub New(ByVal targetServer As Server, ByVal targetLibraries As Server.Library())
        Me.Server = targetServer
        Me.Libraries = targetLibraries
        Dim item As Server.Library
        For Each item In targetLibraries
            ' A failure for one library, such as a folder the watcher can't open or a second
            ' library with the same folder, is swallowed and leaves that library unwatched.
            Try
                Dim watcher As New IO.FileSystemWatcher(item.FolderPath)
                ' The property is still False here, so no event fires until the saved list has
                ' been loaded.
                watcher.EnableRaisingEvents = Me.EnableRaisingEvents
                watcher.IncludeSubdirectories = True
                ' Writes to file content are not in this filter, so Changed fires only for
                ' attribute or creation-time changes.
                watcher.NotifyFilter = IO.NotifyFilters.FileName Or IO.NotifyFilters.DirectoryName Or IO.NotifyFilters.Attributes Or IO.NotifyFilters.CreationTime
                AddHandler watcher.Created, AddressOf FileSystemWatcher_Created
                AddHandler watcher.Deleted, AddressOf FileSystemWatcher_Deleted
                AddHandler watcher.Renamed, AddressOf FileSystemWatcher_Renamed
                AddHandler watcher.Changed, AddressOf FileSystemWatcher_Changed
                Me.WatchersByPath.Add(watcher.Path.ToLower, watcher)
                Me.LibrariesHashByWatcher.Add(watcher, item)
            Catch ex As Exception

            End Try
        Next
        ' Loading runs before events are switched on, so replayed entries never race with live
        ' events and need no lock.
        Me.LoadNewFiles()
        Me.EnableRaisingEvents = True
    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' A second call does nothing, and with disposing False only the flag is set.
        If Not Me.disposedValue Then
            If disposing Then
                ' The watchers are let go first, so no new event reaches the lists.
                For Each watcher As IO.FileSystemWatcher In Me.WatchersByPath.Values
                    watcher.Dispose()
                Next
                ' Takes the same lock as the event handlers, which may be saving at the same
                ' moment.
                SyncLock Me.NewFilesHashByFilePath
                    Me.SaveNewFiles()
                End SyncLock
            End If
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' このコードは、破棄可能なパターンを正しくインプリメントできるように Visual Basic によって追加されました。
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


#Region "Directories & Files"
    ''' <summary>
    ''' Builds the subdirectory list once per DirItem and returns that array until a watcher event
    ''' drops the entry. If enumeration throws partway, whatever was gathered is still sorted and
    ''' cached. Hidden and system folders fall out because CreateDirPath returns Nothing for them.
    ''' </summary>
    Public Function GetDirectories(ByVal library As Server.Library, ByVal dirInfo As System.IO.DirectoryInfo) As ServerPathD()
        Dim item As DirItem = Me.GetDirItem(dirInfo.FullName)
        If item.Directories Is Nothing Then
            Dim arr As New ArrayList
            Try
                Dim info As System.IO.DirectoryInfo
                For Each info In dirInfo.GetDirectories()
                    Dim path As ServerPathD = Me.CreateDirPath(library, info)
                    If path IsNot Nothing Then arr.Add(path)
                Next
            Catch ex As Exception

            End Try
            ' Natural order from NameComparer, e.g. "dir2" before "dir10".
            arr.Sort(ServerPath.DefaultNameComparer)
            item.Directories = CType(arr.ToArray(GetType(ServerPathD)), ServerPathD())
            arr = Nothing
        End If
        Return item.Directories
    End Function
    Public Function GetFiles(ByVal library As Server.Library, ByVal dirInfo As IO.DirectoryInfo) As ServerPathF()
        Dim item As DirItem = Me.GetDirItem(dirInfo.FullName)
        If item.Files Is Nothing Then
            Dim arr As New ArrayList
            Try
                Dim info As System.IO.FileInfo
                For Each info In dirInfo.GetFiles()
                    ' A file already on the new-files list reuses that ServerPathF, so the listing
                    ' shows the NewDate recorded when the event came in.
                    Dim path As ServerPathF = CType(Me.NewFilesHashByFilePath(info.FullName.ToLower), ServerPathF)
                    ' Otherwise NewDate comes from the file's own timestamps; Nothing here means a
                    ' hidden, system or .vhtml file, which is skipped.
                    If path Is Nothing Then path = Me.CreateFilePath(library, info)
                    If path Is Nothing Then Continue For
                    arr.Add(path)
                Next
            Catch ex As Exception

            End Try
            arr.Sort(ServerPath.DefaultNameComparer)
            item.Files = CType(arr.ToArray(GetType(ServerPathF)), ServerPathF())
            arr = Nothing
        End If
        Return item.Files
    End Function
    ''' <summary>
    ''' GetDirItem creates an entry when none exists, so an unknown directory reports the current
    ''' time.
    ''' </summary>
    Public Function GetFiles_LastWriteTime(ByVal dirPath As String) As DateTime
        Dim item As DirItem = Me.GetDirItem(dirPath)
        Return item.Files_LastWriteTime
    End Function
    Public Function CreateDirPath(ByVal library As Server.Library, ByVal path As String) As ServerPathD
        Return Me.CreateDirPath(library, New System.IO.DirectoryInfo(path))
    End Function
    ''' <summary>
    ''' The ServerPathD is cached in the directory's own DirItem, so later calls return the same
    ''' object and the library passed then is not used.
    ''' </summary>
    Public Function CreateDirPath(ByVal library As Server.Library, ByVal info As IO.DirectoryInfo) As ServerPathD
        If Me.IsAttributeNG(info) Then Return Nothing
        Dim item As DirItem = Me.GetDirItem(info.FullName())
        If item.Path Is Nothing Then item.Path = New ServerPathD(library, info)
        Return item.Path
    End Function
    ''' <summary>
    ''' The default date equals Nothing for DateTime, which makes ServerPath take the date from the
    ''' file's timestamps.
    ''' </summary>
    Public Function CreateFilePath(ByVal library As Server.Library, ByVal info As IO.FileInfo, Optional ByVal newDate As DateTime = #12:00:00 AM#) As ServerPathF
        If Me.IsAttributeNG(info) Then Return Nothing
        ' The comparison ignores case, so ".VHTML" files are also never listed or recorded as new.
        If String.Compare(info.Extension, ".vhtml", True) = 0 Then Return Nothing
        Return New ServerPathF(library, info, newDate)
    End Function

    ''' <summary>
    ''' Lower-casing makes paths that differ only in case share one entry.
    ''' </summary>
    Protected Function GetDirItem(ByVal path As String) As DirItem
        Dim lowerPath As String = path.ToLower()
        Dim item As DirItem = CType(Me.DirItems.Item(lowerPath, True), DirItem)
        If item Is Nothing Then
            item = New DirItem()
            Me.DirItems.Item(lowerPath, True) = item
        End If
        Return item
    End Function
    ''' <summary>
    ''' System files are always refused; Hidden joins the mask only when Config.FileAttribute_Hidden
    ''' is False. With that setting True the mask is System alone and a hidden file passes; with
    ''' False, a file marked Hidden returns True.
    ''' </summary>
    Protected Function IsAttributeNG(ByVal info As System.IO.FileSystemInfo) As Boolean
        Dim noAttributes As IO.FileAttributes = CInt(IO.FileAttributes.System + IIf(Me.Server.Config.FileAttribute_Hidden, 0, IO.FileAttributes.Hidden))
        Return Not ((info.Attributes And noAttributes) = 0)
    End Function
#End Region

#Region "Event"
    Protected pEnableRaisingEvents As Boolean = False
    ''' <summary>
    ''' The setter pushes the value to every watcher in WatchersByPath.
    ''' </summary>
    Protected Property EnableRaisingEvents() As Boolean
        Get
            Return Me.pEnableRaisingEvents
        End Get
        Set(ByVal value As Boolean)
            Dim watcher As IO.FileSystemWatcher
            For Each watcher In Me.WatchersByPath.Values
                watcher.EnableRaisingEvents = value
            Next
            Me.pEnableRaisingEvents = value
        End Set
    End Property
#End Region

#Region "NewFiles"
    Public Const FILENAME_NewFiles As String = "NewFiles"
    ''' <summary>
    ''' Entries added since the last save, oldest first, so SaveNewFiles appends them in time order.
    ''' </summary>
    Protected UnSavedNewFiles As New ArrayList
    ''' <summary>
    ''' Newest first; trimming always takes from the end so the count stays at NewFiles_KeepCount.
    ''' </summary>
    Protected NewFiles As New ArrayList
    Protected NewFilesHashByDirPath As New Hashtable ' Key=DirPathLower, Value=ArrayList(Of ServerPath)
    ' Watcher events arrive on several threads at once, and requests read the lists meanwhile, so
    ' each event, each read of the lists and each save holds the lock on NewFilesHashByFilePath.
    Protected NewFilesHashByFilePath As New Hashtable ' Key=FilePathLower, Value=ServerPath
    ''' <summary>
    ''' Returns False if reading the save files throws, leaving NewFiles empty. Each file's lines,
    ''' written oldest first, are inserted at one fixed index, which reverses them, and older files
    ''' go after newer ones. So lines A,B,C in the newest file and D,E in the one before give
    ''' C,B,A,E,D.
    ''' </summary>
    Protected Function LoadNewFiles() As Boolean
        If Me.Server.Config.NewFiles_KeepCount = 0 Then Return True
        Me.NewFiles = New ArrayList
        Dim items As New ArrayList
        Dim watchers As New ArrayList
        Try
            Dim files As IO.FileInfo() = Me.GetSaveNewFiles
            ' GetSaveNewFiles returns the files sorted by name, so the last index is the newest
            ' file.
            For index As Integer = files.Count - 1 To 0 Step -1
                Dim reader As New IO.StreamReader(files(index).OpenRead)
                Dim insertIndex As Integer = items.Count
                Dim line As String = reader.ReadLine
                Do Until line Is Nothing
                    ' Lines whose path lies under no watched library are dropped.
                    Dim watcher As IO.FileSystemWatcher = Me.GetWatcher(line)
                    If watcher IsNot Nothing Then
                        items.Insert(insertIndex, line)
                        watchers.Insert(insertIndex, watcher)
                    End If
                    line = reader.ReadLine
                Loop
                reader.Close()
                ' Older files are not read once enough entries have been gathered.
                If items.Count >= Me.Server.Config.NewFiles_KeepCount Then Exit For
            Next
        Catch ex As Exception
            Return False
        End Try

        ' Only the newest KeepCount entries are replayed, oldest first, because AddNewFile inserts
        ' at the front; the newest ends at index 0.
        For index As Integer = Math.Min(items.Count, Me.Server.Config.NewFiles_KeepCount) - 1 To 0 Step -1
            Try
                Dim item As String = CStr(items(index))
                Dim data As String() = item.Split(CChar(NEWFILES_SEPARATOR))
                Dim info As New IO.FileInfo(data(0))
                ' The stored value is whole seconds, e.g. 100 becomes 100 × 10,000,000 ticks.
                Dim longDate As Long = Long.Parse(data(1)) * TimeSpan.TicksPerSecond
                Me.AddNewFile(info, CType(watchers(index), IO.FileSystemWatcher), New DateTime(longDate))
            Catch ex As Exception

            End Try
        Next
        ' The replayed entries are already on disk, so they are taken off the queue rather than
        ' written twice.
        Me.UnSavedNewFiles.Clear()
        Return True
    End Function
    ''' <summary>
    ''' Each entry leaves the queue only after its line is written, so if this throws, the remaining
    ''' entries stay queued for the next save.
    ''' </summary>
    Protected Function SaveNewFiles() As Boolean
        If Me.Server.Config.NewFiles_KeepCount = 0 Then Return True
        If Me.UnSavedNewFiles.Count = 0 Then Return True
        Dim file As IO.FileInfo = Nothing
        Dim writer As IO.StreamWriter = Nothing
        Try
            Dim files As IO.FileInfo() = Me.GetSaveNewFiles
            If files.Count > 0 Then file = files(files.Count - 1)
            Do While Me.UnSavedNewFiles.Count > 0
                If file Is Nothing Then
                    If writer IsNot Nothing Then
                        writer.Close()
                        writer = Nothing
                    End If
                    file = Me.CreateSaveNewFile()
                End If
                If writer Is Nothing Then
                    writer = New IO.StreamWriter(file.OpenWrite)
                    ' OpenWrite does not truncate, so moving to the end makes each write append.
                    writer.BaseStream.Position = writer.BaseStream.Length
                End If
                Dim path As ServerPathF = CType(Me.UnSavedNewFiles(0), ServerPathF)
                ' The division gives a Double and CLng rounds it to the nearest second.
                Dim longDate As String = CLng(path.NewDate.Ticks / TimeSpan.TicksPerSecond).ToString
                writer.WriteLine(path.Info.FullName & NEWFILES_SEPARATOR & longDate)
                Me.UnSavedNewFiles.RemoveAt(0)
                writer.Flush()
                ' The check follows the flush so the length includes the new line; clearing file
                ' makes the next pass close this writer and start a new file.
                If writer.BaseStream.Length > MAX_NEWFILES_SIZE Then
                    file = Nothing
                End If
            Loop
            writer.Close()
        Catch ex As Exception
            ' The file is let go, so that later saves can open it again.
            Try : writer.Close() : Catch : End Try
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The name carries the current time in whole seconds; if that name is taken, it waits a second
    ''' and tries again, so every save file gets its own name. The file itself is first created when
    ''' SaveNewFiles opens it.
    ''' </summary>
    Protected Function CreateSaveNewFile() As IO.FileInfo
        Dim info As IO.FileInfo
        Do
            info = New System.IO.FileInfo(Application.StartupPath & MyPath.Sep & FILENAME_NewFiles & "_" & CLng(Date.Now.Ticks / TimeSpan.TicksPerSecond).ToString & ".txt")
            If info.Exists = False Then Exit Do
            System.Threading.Thread.Sleep(1000)
        Loop
        Return info
    End Function
    Protected Function GetSaveNewFiles() As IO.FileInfo()
        Dim dir As New IO.DirectoryInfo(Application.StartupPath)
        Dim files As IO.FileInfo() = dir.GetFiles(FILENAME_NewFiles & "_*.txt")
        Dim list As New ArrayList
        For Each file As IO.FileInfo In files
            list.Add(file.Name)
        Next
        ' The names act as sort keys and the FileInfo array is reordered to match them.
        Array.Sort(list.ToArray(GetType(String)), files)
        list = Nothing
        Return files
    End Function
    ''' <summary>
    ''' Nothing returns the whole list, newest first; a directory path returns the files anywhere
    ''' below it. An unknown directory gives an empty array, never Nothing, and each result is a new
    ''' array the caller can walk after the lock is released.
    ''' </summary>
    Public Function GetNewFiles(ByVal path As String) As ServerPathF()
        SyncLock Me.NewFilesHashByFilePath
            If path Is Nothing Then
                Return CType(Me.NewFiles.ToArray(GetType(ServerPathF)), ServerPathF())
            Else
                Dim list As ArrayList = CType(Me.NewFilesHashByDirPath(path.ToLower), ArrayList)
                If list Is Nothing Then Return New ServerPathF() {}
                Return CType(list.ToArray(GetType(ServerPathF)), ServerPathF())
            End If
        End SyncLock
    End Function
    Protected Sub AddNewFile(ByVal info As IO.FileInfo, ByVal watcher As System.IO.FileSystemWatcher, Optional ByVal newDate As DateTime = #12:00:00 AM#)
        If Me.Server.Config.NewFiles_KeepCount = 0 Then Return
        ' A directory is not recorded, but the list is still trimmed.
        If (info.Attributes And IO.FileAttributes.Directory) <> 0 Then
            Do Until Me.NewFiles.Count <= Me.Server.Config.NewFiles_KeepCount
                Dim removePath As ServerPathF = CType(Me.NewFiles(Me.NewFiles.Count - 1), ServerPathF)
                Me.RemoveNewFile(removePath.Info, Nothing)
            Loop
            Return
        End If
        Dim path As ServerPathF = Me.CreateFilePath(CType(Me.LibrariesHashByWatcher.Item(watcher), Server.Library), info, newDate)
        If path Is Nothing Then Return
        ' Dropping any old entry first means a repeated event moves the file to the front instead
        ' of failing on a duplicate key in Add.
        Me.RemoveNewFile(info, watcher)
        Dim key As String = info.FullName.ToLower()
        Me.NewFilesHashByFilePath.Add(key, path)
        Me.NewFiles.Insert(0, path)
        Dim dirPath As String
        ' The file goes under the watched root and every directory down to its parent, e.g.
        ' c:\lib\a\b\x.txt under root c:\lib lands in c:\lib, c:\lib\a and c:\lib\a\b.
        For Each dirPath In Me.GetWatcherParentDirectories(key, watcher)
            If Not Me.NewFilesHashByDirPath.ContainsKey(dirPath) Then
                Me.NewFilesHashByDirPath.Item(dirPath) = New ArrayList
            End If
            CType(Me.NewFilesHashByDirPath.Item(dirPath), ArrayList).Insert(0, path)
        Next
        Me.UnSavedNewFiles.Add(path)
        ' Removal passes no watcher, so GetWatcherParentDirectories finds the root by searching
        ' the keys.
        Do Until Me.NewFiles.Count <= Me.Server.Config.NewFiles_KeepCount
            Dim removePath As ServerPathF = CType(Me.NewFiles(Me.NewFiles.Count - 1), ServerPathF)
            Me.RemoveNewFile(removePath.Info, Nothing)
        Loop
    End Sub
    ''' <summary>
    ''' A path that is not tracked is ignored. Directory lists that become empty are removed, so
    ''' GetNewFiles gives an empty array for them.
    ''' </summary>
    Protected Sub RemoveNewFile(ByVal info As IO.FileInfo, ByVal watcher As System.IO.FileSystemWatcher)
        If Me.Server.Config.NewFiles_KeepCount = 0 Then Return
        Dim key As String = info.FullName.ToLower()
        If Me.NewFilesHashByFilePath.ContainsKey(key) = False Then Return
        Dim path As ServerPathF = CType(Me.NewFilesHashByFilePath(key), ServerPathF)
        Me.NewFilesHashByFilePath.Remove(key)
        Me.NewFiles.Remove(path)
        Dim dirPath As String
        For Each dirPath In Me.GetWatcherParentDirectories(key, watcher)
            Dim list As ArrayList = CType(Me.NewFilesHashByDirPath(dirPath), ArrayList)
            If list Is Nothing Then Continue For
            list.Remove(path)
            If list.Count = 0 Then Me.NewFilesHashByDirPath.Remove(dirPath)
        Next
        ' An entry removed before it was saved is never written.
        Me.UnSavedNewFiles.Remove(path)
    End Sub
#End Region

#Region "FileSystemWatcher_Events"
    ''' <summary>
    ''' Records the file with the current time and drops its parent's cached listing. It saves once
    ''' the queue reaches a tenth of KeepCount: for 100 that is 10 entries, and for 25 it is 2.5, so
    ''' saving starts at 3.
    ''' </summary>
    Protected Sub FileSystemWatcher_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        Try
            Dim info As New IO.FileInfo(e.FullPath)
            SyncLock Me.NewFilesHashByFilePath
                Me.AddNewFile(info, CType(sender, IO.FileSystemWatcher), Date.Now)
                Me.DirItems.Remove(info.Directory.FullName.ToLower)
                If Me.UnSavedNewFiles.Count >= Me.Server.Config.NewFiles_KeepCount / 10 Then
                    Me.SaveNewFiles()
                End If
            End SyncLock
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The parent's listing is dropped even when the deleted file was not tracked.
    ''' </summary>
    Protected Sub FileSystemWatcher_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        Try
            Dim info As New IO.FileInfo(e.FullPath)
            SyncLock Me.NewFilesHashByFilePath
                Me.RemoveNewFile(info, CType(sender, IO.FileSystemWatcher))
                Me.DirItems.Remove(info.Directory.FullName.ToLower)
            End SyncLock
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The old and new names are relative to the watched folder, so both events are rebuilt from
    ''' watcher.Path; the renamed file gets the current time as its NewDate.
    ''' </summary>
    Protected Sub FileSystemWatcher_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs)
        Try
            Dim watcher As System.IO.FileSystemWatcher = CType(sender, IO.FileSystemWatcher)
            Me.FileSystemWatcher_Deleted(sender, New IO.FileSystemEventArgs(e.ChangeType, watcher.Path, e.OldName))
            Me.FileSystemWatcher_Created(sender, New IO.FileSystemEventArgs(e.ChangeType, watcher.Path, e.Name))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handled as a delete followed by a create, so the file moves to the front with the current
    ''' time; a file that became hidden or system drops off the list.
    ''' </summary>
    Private Sub FileSystemWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        Try
            Me.FileSystemWatcher_Deleted(sender, e)
            Me.FileSystemWatcher_Created(sender, e)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "PathUtility"
    ''' <summary>
    ''' Returns the watcher of the first key for which MyPath.Contains holds for the lower-cased
    ''' path, or Nothing.
    ''' </summary>
    Protected Function GetWatcher(ByVal path As String) As System.IO.FileSystemWatcher
        Dim lowerPath As String = path.ToLower()
        For Each key As String In WatchersByPath.Keys
            If MyPath.Contains(key, lowerPath) Then
                Return CType(WatchersByPath(key), IO.FileSystemWatcher)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Callers pass a lower-cased path. The result is the root plus each directory between it and
    ''' the last name, without the path itself; it is empty when no root matches.
    ''' </summary>
    Protected Function GetWatcherParentDirectories(ByVal path As String, Optional ByVal watcher As System.IO.FileSystemWatcher = Nothing) As String()
        Dim arr As New ArrayList
        Dim rootLength As Integer = -1
        If watcher IsNot Nothing AndAlso path.StartsWith(watcher.Path, True, Nothing) Then
            rootLength = watcher.Path.Length
        Else
            Dim lowerPath As String = path.ToLower()
            For Each key As String In WatchersByPath.Keys
                If MyPath.Contains(key, lowerPath) Then
                    rootLength = key.Length
                    Exit For
                End If
            Next
        End If
        If rootLength <> -1 Then
            ' The root is cut from path itself, so it keeps path's lower case and matches the keys
            ' in NewFilesHashByDirPath.
            Dim parentPath As String = path.Substring(0, rootLength)
            arr.Add(parentPath)
            ' Below a root such as c:\ the child path starts without a separator. The Trim drops
            ' the one that starts it elsewhere, and TrimEnd the one that ends the root.
            Dim childPath As String = path.Substring(rootLength)
            Dim childNames As String() = childPath.Trim(MyPath.Sep).Split(MyPath.Sep)
            Dim index As Integer
            ' Stopping at Length - 2 leaves out the last name; c:\lib\a\x.txt under c:\lib adds
            ' only c:\lib\a after the root.
            For index = 0 To childNames.Length - 2
                parentPath = parentPath.TrimEnd(MyPath.Sep) & MyPath.Sep & childNames(index)
                arr.Add(parentPath)
            Next
        End If
        Return CType(arr.ToArray(GetType(String)), String())
    End Function
#End Region
End Class
End Namespace
