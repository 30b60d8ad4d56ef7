''' <summary>
''' Edits a HTTPServer.Conf.Configuration. The constructor builds two keyed DataTables, one for
''' content types and one for folder restrictions, and binds them to their grids. MergeFromConfig
''' then copies the configuration into the controls and clears IsChanged. Every edit handler sets
''' IsChanged, and on FormClosed MergeToConfig writes the controls back only when that flag is set,
''' then raises IsConfigChanged for the caller. Viewer settings live as viewer_Setting items in a
''' ListView, and selecting one rebinds the detail controls to that item, so edits flow into it
''' until ToConf converts it back.
''' </summary>
Public Class frmConfigDetail
    Protected Config As HTTPServer.Conf.Configuration

    ''' <summary>
    ''' Set only at the end of MergeToConfig and never cleared by this form, so the caller reads it
    ''' after the form closes to learn whether Config was written.
    ''' </summary>
    Public IsConfigChanged As Boolean = False '設定が変わってしまった場合に true になる
    ''' <summary>
    ''' MergeFromConfig fills controls whose change events set this flag, which is why it clears the
    ''' flag as its last step.
    ''' </summary>
    Protected IsChanged As Boolean = False 'ユーザビリティのために、設定が変わっていない場合には、反映ボタンを押せないようにする。

    ' 以下はコンテンツタイプの設定関連
    Protected tbContentTypes As DataTable
    ''' <summary>
    ''' Created on demand by CT_btnShowRegistryContentType_Click and closed in FormClosed; it stays
    ''' Nothing until first shown.
    ''' </summary>
    Protected FrmConfigRegistryContentType As frmConfigRegistryContentType
    ' 以下はファイルアクセスの設定関連
    Protected tbFolderRestrictions As DataTable

    ''' <summary>
    ''' Shown as the folder text of a viewer setting whose FolderPath is Nothing; IsRootFolder and
    ''' ToConf match it case-insensitively to map it back to Nothing.
    ''' </summary>
    Protected Const viewer_lstFolder_ROOTFOLDER As String = "_ルートフォルダ"
    Protected pFrmEditor As frmEditor 'テキストエディタ
    ''' <summary>
    ''' Returns a live editor, making a new one when none exists or the previous one is hidden, so a
    ''' closed editor window is replaced rather than reused.
    ''' </summary>
    Protected ReadOnly Property frmEditor() As frmEditor
        Get
            Try
                If pFrmEditor Is Nothing OrElse Not pFrmEditor.Visible Then
                    pFrmEditor = New frmEditor
                End If
            Catch ex As Exception
                ' 既に破棄されている場合はここにくる
            End Try
            Return pFrmEditor
        End Get
    End Property

    ''' <summary>
    ''' Tables and bindings are set up before MergeFromConfig fills them; the window handle does not
    ''' exist yet, so CT_viewContentTypes_CellValueChanged skips its deferred work during this
    ''' filling.
    ''' </summary>
    Public Sub New(ByVal iConfig As HTTPServer.Conf.Configuration)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.Config = iConfig

        ' あらかじめデータを用意しておく。

        ' コンテンツタイプの登録情報
        Me.tbContentTypes = New DataTable
        With Me.tbContentTypes
            With .Columns.Add("EXTENSION")
                .DefaultValue = ""
            End With
            With .Columns.Add("TYPE")
                .DefaultValue = ""
            End With
            .PrimaryKey = New DataColumn() {.Columns(0)}
            ' The sort applies to the view only: the bound grid shows extensions in ascending
            ' order, and the unbound copy loop in MergeFromConfig reads the same view, so both
            ' show the same order.
            .DefaultView.Sort = "EXTENSION ASC"
        End With
        With Me.CT_viewContentTypes
            ' あらかじめ、空文字で初期化
            .DefaultCellStyle.NullValue = ""
            .DefaultCellStyle.DataSourceNullValue = ""
            ' Mono's DataGridView cannot add rows to a bound list, so there the grid stays unbound
            ' and is copied from the table in MergeFromConfig and back into it in MergeToConfig.
            If Type.GetType("Mono.Runtime") Is Nothing Then .DataSource = Me.tbContentTypes
        End With

        ' アクセス制限の登録情報
        Me.tbFolderRestrictions = New DataTable
        With Me.tbFolderRestrictions
            With .Columns.Add("FOLDER")
                .DefaultValue = ""
            End With
            With .Columns.Add("USERS")
                .DefaultValue = ""
            End With
            .PrimaryKey = New DataColumn() {.Columns(0)}
            .DefaultView.Sort = "FOLDER ASC"
        End With
        With Me.RES_viewFolderRestrictions
            ' あらかじめ、空文字で初期化
            .DefaultCellStyle.NullValue = ""
            .DefaultCellStyle.DataSourceNullValue = ""
            ' Unlike the content type grid, this grid is bound on every runtime.
            .DataSource = Me.tbFolderRestrictions
        End With

        ' Configからデータを抽出してくる。
        Me.MergeFromConfig()
    End Sub

    Private Sub frmConfigDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' The active control is disabled first so that an edit still in progress is committed before
    ''' MergeToConfig reads the controls. The child windows are closed inside Try because either may
    ''' be Nothing or already disposed.
    ''' </summary>
    Private Sub frmConfigDetail_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ActiveControl.Enabled = False ' これで変更箇所からフォーカスを外す
        Catch ex As Exception
        End Try
        Try : FrmConfigRegistryContentType.Close() : Catch ex As Exception : End Try
        Try : pFrmEditor.Close() : Catch ex As Exception : End Try

        Me.MergeToConfig()
    End Sub

    ''' <summary>
    ''' Called once, from the constructor. The change events it raises set IsChanged, which is
    ''' cleared at the end.
    ''' </summary>
    Private Sub MergeFromConfig()

        'ページタイトル
        Me.txtPageTitle.Text = Me.Config.PageTitle
        'ポート番号
        Me.txtPort.Text = Me.Config.Port.ToString
        '隠しファイル
        Me.chkFileAttribute_Hidden.Checked = Me.Config.FileAttribute_Hidden

        '新着ファイル
        Me.numNewFiles_KeepCount.Value = Me.Config.NewFiles_KeepCount
        Me.numNewFiles_ViewCount.Value = Me.Config.NewFiles_ViewCount
        ' NewFiles_Expires is in ticks; floating division by TicksPerMinute and CLng round to
        ' whole minutes. For example, 1590 minutes gives 30 minutes, then t=26 gives 2 hours, then
        ' t=1 gives 1 day.
        Dim t As Long = CLng(Me.Config.NewFiles_Expires / TimeSpan.TicksPerMinute)
        Me.numNewFiles_Expires_Minute.Value = t Mod 60 : t \= 60
        Me.numNewFiles_Expires_Hour.Value = t Mod 24 : t \= 24
        Me.numNewFiles_Expires_Day.Value = t
        Me.chkNewFiles_List_HideByExpires.Checked = Me.Config.NewFiles_List_HideByExpires

        'モバイルユーザーエイジェント
        Me.txtMobileUserAgent.Text = Me.Config.MobileUserAgent

        ' コンテンツタイプ
        For Each c As HTTPServer.Conf.ContentType In Me.Config.ContentTypes
            ' With EXTENSION as primary key, a configuration that lists one extension twice makes
            ' Rows.Add throw here.
            Me.tbContentTypes.Rows.Add(c.Extension, c.Type)
        Next
        ' DataSource is Nothing only when the constructor found Mono, so only then are rows copied
        ' into the grid by hand.
        If Me.CT_viewContentTypes.DataSource Is Nothing Then
            For Each r As DataRowView In Me.tbContentTypes.DefaultView
                Me.CT_viewContentTypes.Rows.Add(r.Item("EXTENSION"), r.Item("TYPE"))
            Next
        End If

        'アクセス制限
        Me.RES_chkIndividualFolderRestriction.Checked = Me.Config.EnableIndividualFolderRestriction AndAlso Me.Config.EnableBasicAuthentication
        ' 委任はしたくないので（includesubfolders の状態を残しておきたい）ここでコントロール
        Me.RES_chkIndividualFolderRestriction.Enabled = Me.Config.EnableBasicAuthentication
        ' Called directly because assigning Checked a value it already holds raises no
        ' CheckedChanged, and the panel visibility would otherwise not match the checkbox.
        Me.RES_chkIndividualFolderRestriction_CheckedChanged(Me.RES_chkIndividualFolderRestriction, EventArgs.Empty)
        For Each h As HTTPServer.Conf.Library In Me.Config.Libraries
            Me.tbFolderRestrictions.Rows.Add(h.FolderPath, h.ToString)
        Next

        ' ビューワ
        Me.viewer_lstFolders.Items.Clear()
        For Each iViewer As HTTPServer.Conf.ViewerSetting In Me.Config.Viewers
            Me.viewer_lstFolders.Items.Add(New viewer_Setting(iViewer))
        Next
        If Me.viewer_lstFolders.Items.Count > 0 Then
            ' Selecting the first item raises SelectedIndexChanged, which binds the detail
            ' controls to it.
            Me.viewer_lstFolders.Items(0).Selected = True
        End If

        'フラグリセット
        Me.IsChanged = False
    End Sub
    ''' <summary>
    ''' Writes nothing when no edit was seen, so in that case IsConfigChanged stays False.
    ''' </summary>
    Private Sub MergeToConfig()
        If Not Me.IsChanged Then Exit Sub
        'ページタイトル
        Me.Config.PageTitle = Me.txtPageTitle.Text
        'ポート番号
        Try
            ' Text that fails to parse, such as an empty box or a number beyond Integer range,
            ' leaves the previous port in Config.
            Me.Config.Port = Integer.Parse(Me.txtPort.Text)
        Catch ex As Exception
            ' 失敗しているならば、更新しない
        End Try
        '隠しファイル
        Me.Config.FileAttribute_Hidden = Me.chkFileAttribute_Hidden.Checked
        '新着ファイル
        Me.Config.NewFiles_KeepCount = CInt(Me.numNewFiles_KeepCount.Value)
        Me.Config.NewFiles_ViewCount = CInt(Me.numNewFiles_ViewCount.Value)
        ' Inverse of the split in MergeFromConfig. For example, 30 minutes, 2 hours and 1 day give
        ' 1800+7200+86400 = 95400 seconds, which is 954,000,000,000 ticks.
        Me.Config.NewFiles_Expires = TimeSpan.TicksPerSecond * CLng(Me.numNewFiles_Expires_Minute.Value * 60 + Me.numNewFiles_Expires_Hour.Value * 60 * 60 + Me.numNewFiles_Expires_Day.Value * 60 * 60 * 24)
        Me.Config.NewFiles_List_HideByExpires = Me.chkNewFiles_List_HideByExpires.Checked

        'モバイルユーザーエイジェント
        Me.Config.MobileUserAgent = Me.txtMobileUserAgent.Text

        ' コンテンツタイプ
        If Me.CT_viewContentTypes.DataSource Is Nothing Then
            Me.tbContentTypes.Clear()
            For Each r As DataGridViewRow In Me.CT_viewContentTypes.Rows
                If Not r.IsNewRow AndAlso CStr(r.Cells(0).Value) <> "" Then Me.tbContentTypes.LoadDataRow(New Object() {r.Cells(0).Value, r.Cells(1).Value}, True)
            Next
        End If
        Dim tempList As New ArrayList
        ' Rows are read in table order, not in the sorted view order.
        For Each r As DataRow In Me.tbContentTypes.Rows
            tempList.Add(New HTTPServer.Conf.ContentType(CStr(r.Item("EXTENSION")), CStr(r.Item("TYPE"))))
        Next
        Me.Config.ContentTypes = tempList.ToArray(GetType(HTTPServer.Conf.ContentType))
        tempList = Nothing

        ' アクセス制限
        Me.Config.EnableIndividualFolderRestriction = Me.RES_chkIndividualFolderRestriction.Checked
        tempList = New ArrayList
        ' All rows are written even when individual restriction is off, so the list survives
        ' turning the option off and back on.
        For Each r As DataRow In Me.tbFolderRestrictions.Rows
            tempList.Add(New HTTPServer.Conf.Library(CStr(r.Item("FOLDER")), CStr(r.Item("USERS"))))
        Next
        Me.Config.Libraries = tempList.ToArray(GetType(HTTPServer.Conf.Library))
        tempList = Nothing

        ' ビューワ
        tempList = New ArrayList
        ' Config.Viewers keeps the list's display order.
        For Each iViewer As viewer_Setting In Me.viewer_lstFolders.Items
            tempList.Add(iViewer.ToConf)
        Next
        Me.Config.Viewers = tempList.ToArray(GetType(HTTPServer.Conf.ViewerSetting))
        tempList = Nothing

        Me.IsChanged = False
        Me.IsConfigChanged = True
    End Sub

    Private Sub txtPageTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPageTitle.TextChanged
        Me.IsChanged = True
    End Sub

    ''' <summary>
    ''' Only the digits 0 to 9 and control characters such as Backspace reach the box; setting
    ''' Handled drops any other key. Pasted text is not filtered here, which is why MergeToConfig
    ''' guards the parse.
    ''' </summary>
    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        If Not Char.IsControl(e.KeyChar) Then
            If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged
        Me.IsChanged = True
    End Sub

    Private Sub chkFileAttribute_Hidden_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFileAttribute_Hidden.CheckedChanged
        Me.IsChanged = True
    End Sub

    Private Sub numNewFiles_KeepCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewFiles_KeepCount.ValueChanged
        Me.IsChanged = True
    End Sub

    Private Sub numNewFiles_ViewCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewFiles_ViewCount.ValueChanged
        Me.IsChanged = True
    End Sub

    Private Sub numNewFiles_Expires_Day_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewFiles_Expires_Day.ValueChanged
        Me.IsChanged = True
    End Sub
    Private Sub numNewFiles_Expires_Hour_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewFiles_Expires_Hour.ValueChanged
        Me.IsChanged = True
    End Sub
    Private Sub numNewFiles_Expires_Minute_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewFiles_Expires_Minute.ValueChanged
        Me.IsChanged = True
    End Sub

    Private Sub chkNewFiles_List_HideByExpires_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNewFiles_List_HideByExpires.CheckedChanged
        Me.IsChanged = True
    End Sub

    Private Sub txtMobileUserAgent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMobileUserAgent.TextChanged
        Me.IsChanged = True
    End Sub

#Region "コンテンツタイプ"
    ''' <summary>
    ''' During constructor filling this still sets IsChanged, and MergeFromConfig clears it
    ''' afterwards.
    ''' </summary>
    Private Sub CT_viewContentTypes_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CT_viewContentTypes.CellValueChanged
        Me.IsChanged = True
        ' The cell is read once the grid has left the row: under Mono a cell of the new row reads
        ' empty until then, and removing the row being left ends the program. Before the window
        ' exists the grid is only being filled.
        If Not Me.IsHandleCreated Then Exit Sub
        Me.BeginInvoke(New MethodInvoker(Sub()
            Try ' 大丈夫だとは思うけどエラーは握っておく
                Dim c As DataGridViewCell = CT_viewContentTypes.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If e.ColumnIndex = 0 Then ' ファイルタイプは小文字に変換しておく
                    ' An empty or null extension removes the row; on the bound grid this removes
                    ' the row from tbContentTypes as well.
                    If c.Value = "" Then
                        CT_viewContentTypes.Rows.RemoveAt(e.RowIndex)
                    ElseIf c.Value <> DirectCast(c.Value, String).ToLower() Then
                        c.Value = DirectCast(c.Value, String).ToLower()
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub))
    End Sub
    ''' <summary>
    ''' Applies to both columns. The pattern allows printable ASCII without space (0x21 to 0x7E) and
    ''' also allows an empty value, so text/html passes but text html or any non-ASCII character is
    ''' refused. On refusal the edit is discarded and the cell stays current.
    ''' </summary>
    Private Sub CT_viewContentTypes_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles CT_viewContentTypes.CellValidating
        Try
            Dim c As DataGridViewCell = CT_viewContentTypes.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If Not System.Text.RegularExpressions.Regex.Match(CStr(e.FormattedValue), "^[\x21-\x7E]*$").Success Then
                ' Cancel the edit.
                CT_viewContentTypes.CancelEdit()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Having a handler at all stops the grid's default error dialog, for example when a bound row
    ''' repeats an extension already in the keyed table.
    ''' </summary>
    Private Sub CT_viewContentTypes_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles CT_viewContentTypes.DataError

    End Sub

    ''' <summary>
    ''' Uses the same pattern as the frmEditor property: a fresh form replaces a missing or hidden
    ''' one, and a visible one is brought to the front.
    ''' </summary>
    Private Sub CT_btnShowRegistryContentType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CT_btnShowRegistryContentType.Click
        Try
            If FrmConfigRegistryContentType Is Nothing OrElse Not FrmConfigRegistryContentType.Visible Then
                FrmConfigRegistryContentType = New frmConfigRegistryContentType
            End If
            If Not FrmConfigRegistryContentType.Visible Then
                FrmConfigRegistryContentType.Show()
            Else
                FrmConfigRegistryContentType.Activate()
            End If
        Catch ex As Exception
            ' 画面が消えている場合にここにくる
        End Try
    End Sub
#End Region

#Region "アクセス制限"
    ''' <summary>
    ''' Keeps the panel and grid in step with the checkbox. MergeFromConfig also calls this
    ''' directly, so the flag it sets there is cleared afterwards.
    ''' </summary>
    Private Sub RES_chkIndividualFolderRestriction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RES_chkIndividualFolderRestriction.CheckedChanged
        Me.pnlFolderRestrictions.Visible = Me.RES_chkIndividualFolderRestriction.Checked
        Me.RES_viewFolderRestrictions.Enabled = Me.RES_chkIndividualFolderRestriction.Checked
        Me.IsChanged = True
    End Sub
    ''' <summary>
    ''' Unlike the content type grid, this handler removes an emptied row at once and does not
    ''' change the case of the folder.
    ''' </summary>
    Private Sub RES_viewFolderRestrictions_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles RES_viewFolderRestrictions.CellValueChanged
        Try ' 大丈夫だとは思うけどエラーは握っておく
            Dim c As DataGridViewCell = RES_viewFolderRestrictions.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If e.ColumnIndex = 0 AndAlso c.Value = "" Then
                RES_viewFolderRestrictions.Rows.RemoveAt(e.RowIndex)
            End If
        Catch ex As Exception
        End Try
        Me.IsChanged = True
    End Sub
    Private Sub RES_viewFolderRestrictions_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles RES_viewFolderRestrictions.CellValidating
        Try
            ' Only the USERS column is checked, against the same printable-ASCII pattern, so
            ' folder paths may contain spaces and non-ASCII characters.
            If e.ColumnIndex = 1 Then
                Dim c As DataGridViewCell = RES_viewFolderRestrictions.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If Not System.Text.RegularExpressions.Regex.Match(CStr(e.FormattedValue), "^[\x21-\x7E]*$").Success Then
                    ' Cancel the edit.
                    Me.RES_viewFolderRestrictions.CancelEdit()
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Suppresses the grid's default error dialog, as for the content type grid.
    ''' </summary>
    Private Sub RES_viewFolderRestrictions_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles RES_viewFolderRestrictions.DataError

    End Sub
#End Region


#Region "ビューワ"
    ''' <summary>
    ''' The bindings name viewer_Setting properties: the path boxes write through txtPath and
    ''' txtPathM, which also refresh the list columns, and the labels show lblName and lblNameM.
    ''' When the selection is cleared, the controls are left unbound.
    ''' </summary>
    Private Sub viewer_lstFolders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_lstFolders.SelectedIndexChanged
        ' 選択されているアイテムをいちいち拾ってこなくていいように。
        Dim selectedItem As viewer_Setting
        With CType(sender, ListView)
            ' Old bindings are cleared before new ones are added, also when nothing is selected;
            ' a second Binding on the same property would throw. Under Mono a cleared Binding
            ' still writes its control's value into its item whenever the control validates, so
            ' each is first set to write nothing, else the previously selected item is edited.
            For Each c As Control In New Control() {Me.viewer_txtPath, Me.viewer_txtPathM, Me.viewer_lblName, Me.viewer_lblNameM, Me.viewer_radioRangeThisAndSub, Me.viewer_radioRangeThis, Me.viewer_radioRangeSub}
                For Each b As Binding In c.DataBindings
                    b.DataSourceUpdateMode = DataSourceUpdateMode.Never
                Next
                c.DataBindings.Clear()
            Next
            If .SelectedIndices.Count > 0 Then
                selectedItem = CType(.SelectedItems(0), viewer_Setting)
                Me.viewer_txtPath.DataBindings.Add(New Binding("Text", selectedItem, "txtPath"))
                Me.viewer_txtPathM.DataBindings.Add(New Binding("Text", selectedItem, "txtPathM"))
                Me.viewer_lblName.DataBindings.Add(New Binding("Text", selectedItem, "lblName"))
                Me.viewer_lblNameM.DataBindings.Add(New Binding("Text", selectedItem, "lblNameM"))
                Me.viewer_radioRangeThisAndSub.DataBindings.Add(New Binding("Checked", selectedItem, "radioRangeThisAndSub"))
                Me.viewer_radioRangeThis.DataBindings.Add(New Binding("Checked", selectedItem, "radioRangeThis"))
                Me.viewer_radioRangeSub.DataBindings.Add(New Binding("Checked", selectedItem, "radioRangeSub"))
            End If
        End With
    End Sub

    ''' <summary>
    ''' A ListViewItem whose text is the folder and whose two subitems show the file names of the
    ''' desktop and mobile viewers. It holds the paths and Range, and its txt, lbl and radio
    ''' properties exist for the detail-control bindings.
    ''' </summary>
    Public Class viewer_Setting
        Inherits ListViewItem
        Public Property FolderPath() As String
            Get
                Return Me.Text
            End Get
            Set(ByVal value As String)
                Me.Text = value
            End Set
        End Property
        ''' <summary>
        ''' The root entry cannot be removed, and viewer_btnRemoveFolder_Click checks this before
        ''' removing.
        ''' </summary>
        Public ReadOnly Property IsRootFolder() As Boolean
            Get
                Return String.Compare(Me.FolderPath, viewer_lstFolder_ROOTFOLDER, True) = 0
            End Get
        End Property
        Public ViewerPath As String
        Public ViewerPathM As String
        Public Range As HTTPServer.Conf.ViewerSetting.Ranges

        Public Sub New(ByVal viewerSetting As HTTPServer.Conf.ViewerSetting)
            Me.New(viewerSetting.FolderPath, viewerSetting.ViewerPath, viewerSetting.ViewerPathM, viewerSetting.Range)
        End Sub
        ''' <summary>
        ''' Used when a folder is added: both viewer paths start empty, meaning the defaults, and
        ''' the range starts as this folder and its subfolders.
        ''' </summary>
        Public Sub New(ByVal folderPath As String)
            Me.New(folderPath, "", "", HTTPServer.Conf.ViewerSetting.Ranges.ThisAndSub)
        End Sub
        ' コントロールの状態にあわせてリスト用に初期化
        Public Sub New(ByVal folderPath As String, ByVal viewerPath As String, ByVal viewerPathM As String, ByVal range As HTTPServer.Conf.ViewerSetting.Ranges)
            ' A Nothing folder path is shown as the root label.
            MyBase.New(DirectCast(IIf(folderPath Is Nothing, viewer_lstFolder_ROOTFOLDER, folderPath), String))

            ' サブアイテムをあらかじめ追加しておく
            Me.SubItems.Add("")
            Me.SubItems.Add("")

            ' Assigned through the properties so the subitem labels are filled too; Nothing
            ' becomes an empty string.
            Me.txtPath = CStr(IIf(viewerPath Is Nothing, "", viewerPath))
            Me.txtPathM = CStr(IIf(viewerPathM Is Nothing, "", viewerPathM))
            Me.Range = range
        End Sub
        ''' <summary>
        ''' Reverses the constructor: the root label becomes a Nothing folder, and an empty viewer
        ''' path becomes Nothing.
        ''' </summary>
        Public Function ToConf() As HTTPServer.Conf.ViewerSetting
            Dim iFolderPath As String = CStr(IIf(String.Compare(Me.FolderPath, viewer_lstFolder_ROOTFOLDER, True) = 0, Nothing, Me.FolderPath))
            Dim iViewerPath As String = CStr(IIf(Me.ViewerPath.Length = 0, Nothing, Me.ViewerPath))
            Dim iViewerPathM As String = CStr(IIf(Me.ViewerPathM.Length = 0, Nothing, Me.ViewerPathM))
            Return New HTTPServer.Conf.ViewerSetting(iFolderPath, iViewerPath, iViewerPathM, Me.Range)
        End Function

        ''' <summary>
        ''' Setting the path also refreshes column 1 from lblName, so the list follows edits made
        ''' through the binding.
        ''' </summary>
        Public Property txtPath() As String
            Get
                Return Me.ViewerPath
            End Get
            Set(ByVal value As String)
                Me.ViewerPath = value
                Me.SubItems(1).Text = Me.lblName
            End Set
        End Property
        Public Property txtPathM() As String
            Get
                Return Me.ViewerPathM
            End Get
            Set(ByVal value As String)
                Me.ViewerPathM = value
                Me.SubItems(2).Text = Me.lblNameM
            End Set
        End Property

        ''' <summary>
        ''' Gives the text after the last MyPath.Sep, or the whole path when it has none. For
        ''' example, with \ as separator, C:\v\view.html shows as view.html; an empty path shows the
        ''' default label.
        ''' </summary>
        Public ReadOnly Property lblName() As String
            Get
                If Me.ViewerPath.Length = 0 Then
                    Return "デフォルト設定"
                End If
                Dim p As Integer = Me.ViewerPath.LastIndexOf(MyPath.Sep)
                If p = -1 Then Return Me.ViewerPath
                Return Me.ViewerPath.Substring(p + 1)
            End Get
        End Property
        Public ReadOnly Property lblNameM() As String
            Get
                If Me.ViewerPathM.Length = 0 Then
                    Return "モバイルデフォルト設定"
                End If
                Dim p As Integer = Me.ViewerPathM.LastIndexOf(MyPath.Sep)
                If p = -1 Then Return Me.ViewerPathM
                Return Me.ViewerPathM.Substring(p + 1)
            End Get
        End Property
        ''' <summary>
        ''' Each of the three radio properties is true for exactly one Range value. Their setters
        ''' ignore False, so the binding of a radio button being unchecked cannot overwrite the
        ''' Range just set by the checked one.
        ''' </summary>
        Public Property radioRangeThisAndSub() As Boolean
            Get
                Return Me.Range = HTTPServer.Conf.ViewerSetting.Ranges.ThisAndSub
            End Get
            Set(ByVal value As Boolean)
                If value Then Me.Range = HTTPServer.Conf.ViewerSetting.Ranges.ThisAndSub
            End Set
        End Property
        Public Property radioRangeThis() As Boolean
            Get
                Return Me.Range = HTTPServer.Conf.ViewerSetting.Ranges.This
            End Get
            Set(ByVal value As Boolean)
                If value Then Me.Range = HTTPServer.Conf.ViewerSetting.Ranges.This
            End Set
        End Property
        Public Property radioRangeSub() As Boolean
            Get
                Return Me.Range = HTTPServer.Conf.ViewerSetting.Ranges.SubFolders
            End Get
            Set(ByVal value As Boolean)
                If value Then Me.Range = HTTPServer.Conf.ViewerSetting.Ranges.SubFolders
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The chosen folder is normalised to a full path and compared case-insensitively with every
    ''' listed folder, so a repeated folder is refused with a message.
    ''' </summary>
    Private Sub viewer_btnAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_btnAddFolder.Click
        With Me.viewer_lstFolders
            If Me.viewer_FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim newFolderPath As String = New System.IO.DirectoryInfo(Me.viewer_FolderBrowserDialog.SelectedPath).FullName
                For Each iViewer As viewer_Setting In .Items
                    If String.Compare(newFolderPath, iViewer.FolderPath, True) = 0 Then
                        System.Windows.Forms.MessageBox.Show("そのフォルダは既に存在しています！")
                        Exit Sub
                    End If
                Next
                ' Selecting the new item raises SelectedIndexChanged, which binds the detail
                ' controls to it.
                .Items.Add(New viewer_Setting(newFolderPath)).Selected = True
                Me.IsChanged = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' After a removal, selection moves to the item that took the removed one's index, or to the
    ''' last item. For example, removing index 2 of 3 items selects index 1.
    ''' </summary>
    Private Sub viewer_btnRemoveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_btnRemoveFolder.Click
        With Me.viewer_lstFolders
            If .SelectedIndices.Count > 0 Then
                If CType(.SelectedItems(0), viewer_Setting).IsRootFolder Then Exit Sub
                Dim i As Integer = .SelectedIndices(0)
                Me.viewer_lstFolders.Items.RemoveAt(i)
                If i < Me.viewer_lstFolders.Items.Count Then
                    Me.viewer_lstFolders.Items(i).Selected = True
                ElseIf Me.viewer_lstFolders.Items.Count <> 0 Then
                    Me.viewer_lstFolders.Items(Me.viewer_lstFolders.Items.Count - 1).Selected = True
                End If
                Me.IsChanged = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Nothing happens without a selected item, because the box is then unbound. Disabling the
    ''' focused box makes it lose focus and validate, which is when its binding writes Text into the
    ''' selected item.
    ''' </summary>
    Private Sub viewer_btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_btnSelect.Click
        If Me.viewer_lstFolders.SelectedIndices.Count > 0 AndAlso Me.viewer_OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            'OKのとき
            Me.viewer_txtPath.Text = New System.IO.FileInfo(Me.viewer_OpenFileDialog.FileName).FullName
            ' テキストボックスの内容を確定させる
            Me.viewer_txtPath.Focus()
            Me.viewer_txtPath.Enabled = False
            Me.viewer_txtPath.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Same as viewer_btnSelect_Click, for the mobile viewer path.
    ''' </summary>
    Private Sub viewer_btnSelectM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_btnSelectM.Click
        If Me.viewer_lstFolders.SelectedIndices.Count > 0 AndAlso Me.viewer_OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            'OKのとき
            Me.viewer_txtPathM.Text = New System.IO.FileInfo(Me.viewer_OpenFileDialog.FileName).FullName
            ' テキストボックスの内容を確定させる
            Me.viewer_txtPathM.Focus()
            Me.viewer_txtPathM.Enabled = False
            Me.viewer_txtPathM.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' An empty path means the built-in default viewer, which is read from
    ''' HTTPServer.Server.OpenInnerFile and shown as text. Otherwise the named file is opened; both
    ''' go through the frmEditor property, which supplies a live window.
    ''' </summary>
    Private Sub viewer_btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_btnView.Click
        If Me.viewer_txtPath.Text = "" Then
            ' デフォルトの場合
            Dim r As New IO.StreamReader(HTTPServer.Server.OpenInnerFile(HTTPServer.Server.DEFAULT_VIEWER))
            Me.frmEditor.OpenText(r.ReadToEnd, "デフォルトビューワ")
            r.Close()
        Else
            Me.frmEditor.OpenFile(Me.viewer_txtPath.Text)
        End If
    End Sub
    Private Sub viewer_btnViewM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_btnViewM.Click
        ' Same as viewer_btnView_Click, using the mobile default viewer.
        If Me.viewer_txtPathM.Text = "" Then
            ' デフォルトの場合
            Dim r As New IO.StreamReader(HTTPServer.Server.OpenInnerFile(HTTPServer.Server.DEFAULT_VIEWER_M))
            Me.frmEditor.OpenText(r.ReadToEnd, "デフォルトビューワ（モバイル版）")
            r.Close()
        Else
            Me.frmEditor.OpenFile(Me.viewer_txtPathM.Text)
        End If
    End Sub
    ''' <summary>
    ''' Rebinding to an item whose path differs from the previous one also changes the Text, so
    ''' selecting an item can set IsChanged without any edit.
    ''' </summary>
    Private Sub viewer_txtPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_txtPath.TextChanged
        Me.IsChanged = True
    End Sub
    Private Sub viewer_txtPathM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_txtPathM.TextChanged
        Me.IsChanged = True
    End Sub
    ''' <summary>
    ''' The three range radio buttons also fire when rebinding switches the checked one.
    ''' </summary>
    Private Sub viewer_radioRangeThisAndSub_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_radioRangeThisAndSub.CheckedChanged
        Me.IsChanged = True
    End Sub
    Private Sub viewer_radioRangeThis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_radioRangeThis.CheckedChanged
        Me.IsChanged = True
    End Sub
    Private Sub viewer_radioRangeSub_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewer_radioRangeSub.CheckedChanged
        Me.IsChanged = True
    End Sub

#End Region

End Class
