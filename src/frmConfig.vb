' Edits the server configuration in a settings window. The constructor loads a Configuration, puts
' its home links into the library list and its users into a DataTable shown by the user grid, and
' the handlers after that only set IsChanged. MergeToConfig is the one path back: when IsChanged
' is set it rebuilds HomeLinks in list order, reconciles Libraries, copies the authentication and
' user settings, saves, and restarts a running server. It runs on close, before the detail dialog
' and before a start, so each of these works on the saved settings. A timer polls the server and
' updates the status text whenever its running state flips.
Imports VoxFileServer.HTTPServer.Conf

Public Class frmConfig

#Region "Fields"

    ''' <summary>
    ''' サーバークラス。
    ''' </summary>
    Protected Server As HTTPServer.Server

    ''' <summary>
    ''' サーバーの現在の状態。
    ''' </summary>
    Protected ServerStatus As Boolean

    ''' <summary>
    ''' 設定。
    ''' </summary>
    Protected Config As HTTPServer.Conf.Configuration

    ''' <summary>
    ''' 現在のコンフィグファイルは使用者によって書き換えられていますか？
    ''' </summary>
    Protected IsChanged As Boolean = False

    ''' <summary>
    ''' コンフィグ画面上で編集するテーブル。
    ''' </summary>
    Protected tbUsers As DataTable

#End Region

#Region "Constructor"

    Public Sub New(ByVal iServer As HTTPServer.Server)
        MyBase.New()
        InitializeComponent()

        Server = iServer
        ' Config is the single shared object that every handler reads and MergeToConfig writes
        ' back into.
        Config = HTTPServer.Conf.Configuration.Load()

        ' ユーザデータテーブルの作成/設定
        tbUsers = New DataTable
        tbUsers.Columns.Add("ID").DefaultValue = ""
        tbUsers.Columns.Add("PASS").DefaultValue = ""
        ' With ID as primary key, a duplicate ID among the loaded users makes Rows.Add below
        ' throw, and LoadDataRow in MergeToConfig updates an existing row instead of adding a
        ' second one.
        tbUsers.PrimaryKey = New DataColumn() {tbUsers.Columns(0)}
        tbUsers.DefaultView.Sort = "ID ASC"
        viewUsers.DefaultCellStyle.NullValue = ""
        viewUsers.DefaultCellStyle.DataSourceNullValue = ""
        ' Mono's DataGridView cannot add rows to a bound list, so there the grid stays unbound and
        ' is copied from the table here and back into it in MergeToConfig.
        If Type.GetType("Mono.Runtime") Is Nothing Then viewUsers.DataSource = tbUsers

        For i As Integer = 0 To Config.HomeLinks.Count - 1
            lstLibrary.Items.Add(Config.HomeLinks(i).FullName)
        Next

        chkBasicAuthentication.Checked = Config.EnableBasicAuthentication
        ' The handler is called by hand because setting Checked raises no event when the value is
        ' already the same, and the grid's visibility must still match.
        chkBasicAuthentication_CheckedChanged(chkBasicAuthentication, EventArgs.Empty)

        For Each u As HTTPServer.Conf.User In Config.Users
            tbUsers.Rows.Add(u.ID, u.Pass)
        Next
        If viewUsers.DataSource Is Nothing Then
            For Each r As DataRowView In tbUsers.DefaultView
                viewUsers.Rows.Add(r.Item("ID"), r.Item("PASS"))
            Next
        End If
        ' Filling the checkbox and the grid runs handlers that set IsChanged, so it is cleared
        ' here; an untouched dialog then closes without saving.
        IsChanged = False
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Config.Exp holds ticks, so the expiry is compared against DateTime.Now.Ticks; once it
        ' has passed, the detail dialog can no longer be opened.
        lblExpires.Text = New Date(Config.Exp).ToString
        If DateTime.Now.Ticks > Config.Exp Then
            btnShowDetail.Enabled = False
        End If

        ' フォームロード完了後に、一旦現在のサーバ状態を逆にして、タイマーによる処理に合わせる。
        ServerStatus = Not Server.IsRunning
        ' Because ServerStatus starts as the opposite of the real state, the first tick always
        ' sees a difference and fills in the status text.
        Timer1.Start()
    End Sub

    Private Sub frmConfig_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' 設定を閉じた場合、データをコンフィグに流し込んでコンフィグファイルに書き込む。
        MergeToConfig()
    End Sub

    ''' <summary>
    ''' 現在のコンフィグをファイルに保存する。
    ''' </summary>
    Private Function Save() As Boolean
        Return HTTPServer.Conf.Configuration.Save(Config)
    End Function

    ''' <summary>
    ''' 設定をコンフィグファイルに書き込む。
    ''' </summary>
    Private Sub MergeToConfig()
        ' Without this guard, a close, a start or a detail visit with no edits would still save
        ' and restart the server.
        If Not IsChanged Then
            Exit Sub
        End If

        ' ライブラリに位置させたフォルダが相互にHomeLinks外リンクの関係にあるために発生する
        ' 相対パスのねじれを整理する。
        ' なお、ダイアログ上の記述が相互にHoemLinks内リンクである限りは、現在の整理アルゴリズムでよい。
        ' これは、Ver1.0では「ユーザがライブラリフォルダを追加した"すぐに"相対パス整理を行う」という仕様であるため、
        ' ユーザが意図的にねじれた相対パスを作ることはできないためである。
        ' （だから相互に含まれる関係が逆転するような相対パスを、既存パス整理アルゴリズムで整理した場合、
        '   おかしな事になるだけだろう）
        ' ⇒ライブラリの追加をする場合に、全てのライブラリを相互に内包関係にないように配置する
        '  （一度追加してみて、問題が起こるようなら外し、のフィルタリング）の機能を実装し、
        '  相対パスの整理アルゴリズムを、間にHomeLinkを挟むねじれた相対パスにも対応させた場合、
        '  ねじれた相対パスの現状整理パスを、より上位の相対パスが発生し得るものに上書きしてしまう事に注意。
        Dim IdealPath As New ArrayList
        With Config
            For i As Integer = 0 To lstLibrary.Items.Count - 1
                Dim PathStr As String = CStr(lstLibrary.Items(i))
                Dim pointer As Integer = PathStr.Length
                ' 他のパスとの相対関係を加味し、より近いルートパスを作成する。
                For Each comparepath As String In lstLibrary.Items
                    ' Finds the shortest other list entry that MyPath.Contains accepts for this
                    ' path; the entry itself is never picked, because its length is not below the
                    ' starting pointer.
                    If comparepath.Length < pointer AndAlso MyPath.Contains(comparepath, PathStr) Then
                        pointer = comparepath.Length
                    End If
                Next
                ' Example: with "C:\A" and "C:\A\B" listed, and Contains accepting "C:\A" for
                ' "C:\A\B", that entry gets pointer 4 and becomes CPath("C:\A", "\B"), while
                ' "C:\A" finds nothing shorter and keeps a Nothing remainder.
                If pointer = PathStr.Length Then
                    ' 自分より上位のパスが存在するフォルダであることを意味する。
                    IdealPath.Add(New CPath(PathStr, Nothing))
                Else
                    ' 同一階層、もしくはそれ以下の関係にパスを設定する。
                    IdealPath.Add(New CPath(PathStr.Substring(0, pointer), PathStr.Substring(pointer)))
                End If
            Next
            ' HomeLinks follow the order of the list, so the Up and Down buttons decide their
            ' order in the saved config.
            .HomeLinks = DirectCast(IdealPath.ToArray(GetType(CPath)), CPath())
            IdealPath = Nothing

            ' ライブラリ追加によりHomeLinksが変わることに関連して、
            ' Libraryを追加条件に登録しているHomeLinkがHomeLinks外にねじれたパスとなりライブラリ追加関係がなくなってしまうことで、
            ' ★Library追加条件情報が不正ルートをもたらすHomeLink情報を指定している。
            ' ★Library追加条件情報を持っていないHomeLinksが存在するので、これを追加しなければならない。
            ' ★★後者が原因で新しい設定ではサーバが起動しないため、想定ユーザ対応パスも更新できない状態になってしまう事に注意！

            ' 明示的な親子情報が失われるため、ライブラリで明示されていたフォルダまでもがユーザ定義化してしまう。
            ' それの解決のため、特に重要というわけではないが、ライブラリで明示されていたフォルダは親と同じ制限にできるなら行う、
            ' というようなロジックを追加してみる。
            ' ★ライブラリ情報にないHomeLinkに対する処理を行わないという制限が課せられている事に注意。
            ' ★HomeLinks内リンク関係では、子リンク関係にあるHomeLinkに対するLibrary制限優先度（上書きすること）が高い点に注意。
            ' ★Libraryの優先度を設けているので、一度HomeLinksに追加したパスに対するLibrary制限が新しく設定された場合に、
            '   それが優先される事に注意。（一度HomeLinksに追加されたら、その後リストから外されてもLibrary制限が掛かっている）
            MergeFolderRestrictionsByLibrary()

            ' セキュリティ設定を取り込む。
            .EnableBasicAuthentication = chkBasicAuthentication.Checked
            If Not .EnableBasicAuthentication Then
                ' Individual folder restriction is forced off whenever basic authentication is
                ' off.
                .EnableIndividualFolderRestriction = False
            End If

            ' ユーザ情報を取り込む。
            If viewUsers.DataSource Is Nothing Then
                ' Only the unbound (Mono) grid is copied back; a bound grid has already written
                ' its edits into tbUsers.
                tbUsers.Clear()
                For Each r As DataGridViewRow In viewUsers.Rows
                    ' Rows with an empty ID are skipped, and a repeated ID overwrites the earlier
                    ' row through the primary key, so only its last password is kept.
                    If Not r.IsNewRow AndAlso CStr(r.Cells(0).Value) <> "" Then tbUsers.LoadDataRow(New Object() {r.Cells(0).Value, r.Cells(1).Value}, True)
                Next
            End If
            Dim IdealUsers As New ArrayList
            For Each r As DataRow In tbUsers.Rows
                IdealUsers.Add(New User(CStr(r.Item("ID")), CStr(r.Item("PASS"))))
            Next
            .Users = DirectCast(IdealUsers.ToArray(GetType(User)), User())
            IdealUsers = Nothing
        End With

        ' The flag is cleared before saving, and the Boolean result of Save is not checked, so a
        ' failed save is not retried on the next call.
        IsChanged = False

        ' 設定を保存し、
        Save()
        ' サーバーが実行中である場合、再起動する。
        If Server.IsRunning Then
            ' A running server is stopped and started again so that it picks up the saved
            ' settings.
            Server.Abort()
            Server.Start()
        End If
    End Sub

    ''' <summary>
    ''' ライブラリに登録されているフォルダに、コンテンツフォルダ制限の動作が記述されていない場合、
    ''' ユーザが制限動作を記述できるようにする。
    ''' ただし、既に制限がある場合はライブラリフォルダ以下に対する制限が上書きされて書き換わる事に注意。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MergeFolderRestrictionsByLibrary()
        ' Works on a copy of Libraries and assigns the result back only at the end.
        Dim folders As New ArrayList(Config.Libraries)
        Dim homelinks As New ArrayList
        For Each p As CPath In Config.HomeLinks
            If p.IsRootFolder Then
                homelinks.Add(p.FullName)
            End If
        Next
        Dim i As Integer = 0
        ' Pass one keeps, in their original order, the libraries whose FolderPath equals a root
        ' home link (case-insensitive). Any other library is dropped. The index advances only when
        ' nothing is removed.
        While i < folders.Count
            Dim [lib] As Library = DirectCast(folders.Item(i), HTTPServer.Conf.Library)
            Dim RemoveFolder As Boolean = True
            For Each folder As String In homelinks
                If String.Compare([lib].FolderPath, folder, True) = 0 Then
                    RemoveFolder = False
                    Exit For
                End If
            Next
            If RemoveFolder Then
                folders.RemoveAt(i)
            Else
                i += 1
            End If
        End While
        ' Pass two appends a Library with "*" for every root home link that still has no library,
        ' so each root home link ends up with exactly one entry unless Libraries already held
        ' duplicates.
        For Each folder As String In homelinks
            Dim AddFolder As Boolean = True
            For Each [lib] As Library In folders
                If String.Compare(folder, [lib].FolderPath, True) = 0 Then
                    AddFolder = False
                    Exit For
                End If
            Next
            If AddFolder Then
                folders.Add(New HTTPServer.Conf.Library(folder, "*"))
            End If
        Next
        Config.Libraries = DirectCast(folders.ToArray(GetType(Library)), Library())
    End Sub
#End Region

#Region "btnShowDetail Events"

    Private Sub btnShowDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDetail.Click
        ' Merging first saves any pending edits, so the detail dialog starts from the saved
        ' Config.
        MergeToConfig()
        Dim frm As New frmConfigDetail(Config)
        frm.ShowDialog()
        If frm.IsConfigChanged Then
            ' Marks the form as changed so that the detail dialog's edits are merged and saved on
            ' close or on the next start.
            IsChanged = True
        End If
        frm.Dispose()
    End Sub

#End Region

#Region "btnLib* Events"

    Private Sub btnLibraryAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibraryAdd.Click
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim folder As New System.IO.DirectoryInfo(FolderBrowserDialog1.SelectedPath)
            ' ライブラリフォルダにiを含めないでください。
            If String.Compare(folder.Name, "i", True) = 0 Then
                MessageBox.Show("そのフォルダ名はシステムによって予約済みです！")
                Exit Sub
            End If

            For Each libraryPath As String In lstLibrary.Items
                Dim libraryFolder As New System.IO.DirectoryInfo(libraryPath)
                ' Leaf names must be unique without regard to case, so "D:\Music" is refused when
                ' "E:\music" is already listed, even though the parents differ.
                If String.Compare(folder.Name, libraryFolder.Name, True) = 0 Then
                    MessageBox.Show("既に同じ名前のフォルダがあります！")
                    Exit Sub
                End If
            Next
            lstLibrary.SelectedIndex = lstLibrary.Items.Add(folder.FullName)
            IsChanged = True
        End If
    End Sub

    Private Sub btnLibraryRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibraryRemove.Click
        If lstLibrary.SelectedIndex <> -1 Then
            Dim i As Integer = lstLibrary.SelectedIndex
            lstLibrary.Items.RemoveAt(i)
            ' After a removal the same index stays selected, or the new last item when the last
            ' one was removed; an empty list has no selection.
            If i < lstLibrary.Items.Count Then
                lstLibrary.SelectedIndex = i
            Else
                If lstLibrary.Items.Count > 0 Then
                    lstLibrary.SelectedIndex = lstLibrary.Items.Count - 1
                End If
            End If
            IsChanged = True
        End If
    End Sub

    Private Sub lstLibrary_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstLibrary.DrawItem
        If e.Index <> -1 Then
            Dim strCurrent As String = lstLibrary.Items.Item(e.Index).ToString
            Dim objBrush As New SolidBrush(e.ForeColor)
            e.DrawBackground()
            e.Graphics.DrawString(strCurrent, e.Font, objBrush, e.Bounds.X, e.Bounds.Y)
            e.DrawFocusRectangle()
            objBrush.Dispose()
            ' 水平スクロールバー設定処理（D&D）
            Dim width As Integer = CInt(e.Graphics.MeasureString(strCurrent, lstLibrary.Font).Width)
            ' The horizontal extent only grows, to the widest item drawn so far, so long paths can
            ' be scrolled into view.
            If width > lstLibrary.HorizontalExtent Then lstLibrary.HorizontalExtent = width
        End If
    End Sub

    Private Sub btnLibraryUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibraryUp.Click
        If lstLibrary.SelectedIndex <> -1 Then
            Dim i As Integer = lstLibrary.SelectedIndex
            If i > 0 Then
                Dim val As Object = lstLibrary.Items(i)
                lstLibrary.Items.RemoveAt(i)
                i -= 1
                ' Remove and insert at i-1 swaps the item with its upper neighbour and keeps it
                ' selected; Down below is the mirror image.
                lstLibrary.Items.Insert(i, val)
                lstLibrary.SelectedIndex = i
                IsChanged = True
            End If
        End If
    End Sub

    Private Sub btnLibraryDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibraryDown.Click
        If lstLibrary.SelectedIndex <> -1 Then
            Dim i As Integer = lstLibrary.SelectedIndex
            If i < lstLibrary.Items.Count - 1 Then
                Dim val As Object = lstLibrary.Items(i)
                lstLibrary.Items.RemoveAt(i)
                i += 1
                lstLibrary.Items.Insert(i, val)
                lstLibrary.SelectedIndex = i
                IsChanged = True
            End If
        End If
    End Sub

#End Region

#Region "viewUsers Events"

    Private Sub chkBasicAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBasicAuthentication.CheckedChanged
        viewUsers.Enabled = chkBasicAuthentication.Checked
        viewUsers.Visible = chkBasicAuthentication.Checked
        ' The constructor's direct call also lands here, which is why it resets IsChanged
        ' afterwards.
        IsChanged = True
    End Sub

    Private Sub viewUsers_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles viewUsers.CellValueChanged
        IsChanged = True
        ' The cell is read once the grid has left the row: under Mono a cell of the new row reads
        ' empty until then, and removing the row being left ends the program. Before the window
        ' exists the grid is only being filled.
        If Not IsHandleCreated Then Exit Sub
        ' The check is queued with BeginInvoke so it runs after the grid has finished the current
        ' edit.
        BeginInvoke(New MethodInvoker(Sub()
            Try
                Dim c As System.Windows.Forms.DataGridViewCell = viewUsers.Rows.Item(e.RowIndex).Cells(e.ColumnIndex)
                ' A VB string comparison treats Nothing as equal to "", so a null ID cell also
                ' removes the row; any failure, such as an index that is no longer valid, is
                ' swallowed.
                If e.ColumnIndex = 0 AndAlso c.Value = "" Then
                    viewUsers.Rows.RemoveAt(e.RowIndex)
                End If
            Catch ex As Exception
            End Try
        End Sub))
    End Sub

    Private Sub viewUsers_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles viewUsers.CellValidating
        Try
            Dim c As System.Windows.Forms.DataGridViewCell = viewUsers.Rows.Item(e.RowIndex).Cells(e.ColumnIndex)
            ' Accepts only printable ASCII from 0x21 to 0x7E, so spaces, control characters and
            ' non-ASCII text are rejected, while an empty value passes; "user 1" fails because of
            ' its space.
            If Not System.Text.RegularExpressions.Regex.Match(CStr(e.FormattedValue), "^[\x21-\x7E]*$").Success Then
                viewUsers.CancelEdit()
                ' CancelEdit restores the old value, and e.Cancel keeps focus in the cell.
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Having a handler here stops the grid from showing its default error dialog for data errors.
    ''' </summary>
    Private Sub viewUsers_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles viewUsers.DataError
        ' 無視
    End Sub

#End Region

#Region "btnServer* Events"

    Private Sub btnServerStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServerStart.Click
        MergeToConfig()
        ' The server starts only after MergeToConfig, so it reads the saved settings.
        Server.Start()
        If Server.IsRunning <> Config.Running Then
            ' サーバー状態とコンフィグ中の状態が異なっている場合、コンフィグ内の情報を書き直す。
            Config.Running = Server.IsRunning
            Save()
        End If
    End Sub

    Private Sub btnServerStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServerStop.Click
        ' Stopping does not merge pending edits; they are still saved later on close.
        Server.Abort()
        If Server.IsRunning <> Config.Running Then
            ' サーバー状態とコンフィグ中の状態が異なっている場合、コンフィグ内の情報を書き直す。
            Config.Running = Server.IsRunning
            Save()
        End If
    End Sub

    ''' <summary>
    ''' タイマーイベント。１秒単位でのサーバー状態チェック。
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The status text is rewritten only when the running state changes, not on every tick.
        If ServerStatus <> Server.IsRunning Then
            ServerStatus = Server.IsRunning
            If Server.IsRunning Then
                txtServerStatus.Text = "稼働中です"
            Else
                txtServerStatus.Text = "停止しています"
            End If
        End If
    End Sub

#End Region

End Class
