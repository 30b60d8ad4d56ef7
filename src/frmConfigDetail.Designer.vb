<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigDetail
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtPageTitle = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtMobileUserAgent = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkFileAttribute_Hidden = New System.Windows.Forms.CheckBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkNewFiles_List_HideByExpires = New System.Windows.Forms.CheckBox()
        Me.numNewFiles_Expires_Minute = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.numNewFiles_Expires_Day = New System.Windows.Forms.NumericUpDown()
        Me.numNewFiles_Expires_Hour = New System.Windows.Forms.NumericUpDown()
        Me.numNewFiles_KeepCount = New System.Windows.Forms.NumericUpDown()
        Me.numNewFiles_ViewCount = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.pnlFolderRestrictions = New System.Windows.Forms.Panel()
        Me.RES_viewFolderRestrictions = New System.Windows.Forms.DataGridView()
        Me.viewFolderRestrictions_c1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.viewFolderRestrictions_c2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.RES_chkIndividualFolderRestriction = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.CT_viewContentTypes = New System.Windows.Forms.DataGridView()
        Me.viewContentTypes_c1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.viewContentTypes_c2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CT_btnShowRegistryContentType = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel0 = New System.Windows.Forms.Panel()
        Me.viewer_lstFolders = New System.Windows.Forms.ListView()
        Me.viewer_colFolderPath = New System.Windows.Forms.ColumnHeader()
        Me.viewer_colName = New System.Windows.Forms.ColumnHeader()
        Me.viewer_colNameM = New System.Windows.Forms.ColumnHeader()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.viewer_btnRemoveFolder = New System.Windows.Forms.Button()
        Me.viewer_btnAddFolder = New System.Windows.Forms.Button()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.viewer_btnView = New System.Windows.Forms.Button()
        Me.viewer_btnSelect = New System.Windows.Forms.Button()
        Me.viewer_lblName = New System.Windows.Forms.Label()
        Me.viewer_txtPath = New System.Windows.Forms.TextBox()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.viewer_btnViewM = New System.Windows.Forms.Button()
        Me.viewer_btnSelectM = New System.Windows.Forms.Button()
        Me.viewer_lblNameM = New System.Windows.Forms.Label()
        Me.viewer_txtPathM = New System.Windows.Forms.TextBox()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.viewer_radioRangeThisAndSub = New System.Windows.Forms.RadioButton()
        Me.viewer_radioRangeSub = New System.Windows.Forms.RadioButton()
        Me.viewer_radioRangeThis = New System.Windows.Forms.RadioButton()
        Me.viewer_FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.viewer_OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.numNewFiles_Expires_Minute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNewFiles_Expires_Day, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNewFiles_Expires_Hour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNewFiles_KeepCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNewFiles_ViewCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.pnlFolderRestrictions.SuspendLayout()
        CType(Me.RES_viewFolderRestrictions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.CT_viewContentTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel0.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(484, 367)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtPageTitle)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.txtMobileUserAgent)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.chkFileAttribute_Hidden)
        Me.TabPage1.Controls.Add(Me.txtPort)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage1.Size = New System.Drawing.Size(476, 341)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "全般"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtPageTitle
        '
        Me.txtPageTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtPageTitle.Location = New System.Drawing.Point(100, 18)
        Me.txtPageTitle.Name = "txtPageTitle"
        Me.txtPageTitle.Size = New System.Drawing.Size(363, 19)
        Me.txtPageTitle.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(13, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 12)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "ページタイトル"
        '
        'txtMobileUserAgent
        '
        Me.txtMobileUserAgent.Location = New System.Drawing.Point(15, 137)
        Me.txtMobileUserAgent.Name = "txtMobileUserAgent"
        Me.txtMobileUserAgent.Size = New System.Drawing.Size(448, 19)
        Me.txtMobileUserAgent.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 122)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(207, 12)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "モバイルアクセス判定（ユーザーエイジェント）"
        '
        'chkFileAttribute_Hidden
        '
        Me.chkFileAttribute_Hidden.AutoSize = True
        Me.chkFileAttribute_Hidden.Location = New System.Drawing.Point(15, 89)
        Me.chkFileAttribute_Hidden.Name = "chkFileAttribute_Hidden"
        Me.chkFileAttribute_Hidden.Size = New System.Drawing.Size(131, 16)
        Me.chkFileAttribute_Hidden.TabIndex = 3
        Me.chkFileAttribute_Hidden.Text = "隠しファイルを表示する"
        Me.chkFileAttribute_Hidden.UseVisualStyleBackColor = True
        '
        'txtPort
        '
        Me.txtPort.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPort.Location = New System.Drawing.Point(100, 53)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(63, 19)
        Me.txtPort.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "待機ポート番号"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label9)
        Me.TabPage5.Controls.Add(Me.Label11)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.chkNewFiles_List_HideByExpires)
        Me.TabPage5.Controls.Add(Me.numNewFiles_Expires_Minute)
        Me.TabPage5.Controls.Add(Me.Label6)
        Me.TabPage5.Controls.Add(Me.Label10)
        Me.TabPage5.Controls.Add(Me.numNewFiles_Expires_Day)
        Me.TabPage5.Controls.Add(Me.numNewFiles_Expires_Hour)
        Me.TabPage5.Controls.Add(Me.numNewFiles_KeepCount)
        Me.TabPage5.Controls.Add(Me.numNewFiles_ViewCount)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(476, 341)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "新着ファイル"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(17, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 12)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "新着ファイル保持数"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(346, 92)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 12)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "分　前まで"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(271, 92)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(17, 12)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "時"
        '
        'chkNewFiles_List_HideByExpires
        '
        Me.chkNewFiles_List_HideByExpires.AutoSize = True
        Me.chkNewFiles_List_HideByExpires.Location = New System.Drawing.Point(19, 126)
        Me.chkNewFiles_List_HideByExpires.Name = "chkNewFiles_List_HideByExpires"
        Me.chkNewFiles_List_HideByExpires.Size = New System.Drawing.Size(266, 16)
        Me.chkNewFiles_List_HideByExpires.TabIndex = 6
        Me.chkNewFiles_List_HideByExpires.Text = "表示期間を過ぎたファイルは新着リストに表示しない"
        Me.chkNewFiles_List_HideByExpires.UseVisualStyleBackColor = True
        '
        'numNewFiles_Expires_Minute
        '
        Me.numNewFiles_Expires_Minute.Location = New System.Drawing.Point(294, 90)
        Me.numNewFiles_Expires_Minute.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.numNewFiles_Expires_Minute.Name = "numNewFiles_Expires_Minute"
        Me.numNewFiles_Expires_Minute.Size = New System.Drawing.Size(46, 19)
        Me.numNewFiles_Expires_Minute.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 12)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "新着ファイル表示数"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(17, 92)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(111, 12)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "新着ファイル表示期間"
        '
        'numNewFiles_Expires_Day
        '
        Me.numNewFiles_Expires_Day.Location = New System.Drawing.Point(134, 90)
        Me.numNewFiles_Expires_Day.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numNewFiles_Expires_Day.Name = "numNewFiles_Expires_Day"
        Me.numNewFiles_Expires_Day.Size = New System.Drawing.Size(56, 19)
        Me.numNewFiles_Expires_Day.TabIndex = 3
        '
        'numNewFiles_Expires_Hour
        '
        Me.numNewFiles_Expires_Hour.Location = New System.Drawing.Point(219, 90)
        Me.numNewFiles_Expires_Hour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.numNewFiles_Expires_Hour.Name = "numNewFiles_Expires_Hour"
        Me.numNewFiles_Expires_Hour.Size = New System.Drawing.Size(46, 19)
        Me.numNewFiles_Expires_Hour.TabIndex = 4
        '
        'numNewFiles_KeepCount
        '
        Me.numNewFiles_KeepCount.Location = New System.Drawing.Point(122, 18)
        Me.numNewFiles_KeepCount.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numNewFiles_KeepCount.Name = "numNewFiles_KeepCount"
        Me.numNewFiles_KeepCount.Size = New System.Drawing.Size(60, 19)
        Me.numNewFiles_KeepCount.TabIndex = 1
        '
        'numNewFiles_ViewCount
        '
        Me.numNewFiles_ViewCount.Location = New System.Drawing.Point(122, 49)
        Me.numNewFiles_ViewCount.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numNewFiles_ViewCount.Name = "numNewFiles_ViewCount"
        Me.numNewFiles_ViewCount.Size = New System.Drawing.Size(60, 19)
        Me.numNewFiles_ViewCount.TabIndex = 2
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(196, 92)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(17, 12)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "日"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.pnlFolderRestrictions)
        Me.TabPage3.Controls.Add(Me.Panel3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage3.Size = New System.Drawing.Size(476, 341)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "アクセス制限"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'pnlFolderRestrictions
        '
        Me.pnlFolderRestrictions.Controls.Add(Me.RES_viewFolderRestrictions)
        Me.pnlFolderRestrictions.Controls.Add(Me.Panel4)
        Me.pnlFolderRestrictions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFolderRestrictions.Location = New System.Drawing.Point(10, 38)
        Me.pnlFolderRestrictions.Name = "pnlFolderRestrictions"
        Me.pnlFolderRestrictions.Size = New System.Drawing.Size(456, 293)
        Me.pnlFolderRestrictions.TabIndex = 14
        '
        'RES_viewFolderRestrictions
        '
        Me.RES_viewFolderRestrictions.AllowUserToAddRows = False
        Me.RES_viewFolderRestrictions.AllowUserToDeleteRows = False
        Me.RES_viewFolderRestrictions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RES_viewFolderRestrictions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.viewFolderRestrictions_c1, Me.viewFolderRestrictions_c2})
        Me.RES_viewFolderRestrictions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RES_viewFolderRestrictions.Location = New System.Drawing.Point(0, 0)
        Me.RES_viewFolderRestrictions.Name = "RES_viewFolderRestrictions"
        Me.RES_viewFolderRestrictions.RowTemplate.Height = 21
        Me.RES_viewFolderRestrictions.Size = New System.Drawing.Size(456, 242)
        Me.RES_viewFolderRestrictions.TabIndex = 2
        '
        'viewFolderRestrictions_c1
        '
        Me.viewFolderRestrictions_c1.DataPropertyName = "FOLDER"
        Me.viewFolderRestrictions_c1.HeaderText = "フォルダ"
        Me.viewFolderRestrictions_c1.Name = "viewFolderRestrictions_c1"
        Me.viewFolderRestrictions_c1.ReadOnly = True
        '
        'viewFolderRestrictions_c2
        '
        Me.viewFolderRestrictions_c2.DataPropertyName = "USERS"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.viewFolderRestrictions_c2.DefaultCellStyle = DataGridViewCellStyle3
        Me.viewFolderRestrictions_c2.HeaderText = "ユーザ名"
        Me.viewFolderRestrictions_c2.Name = "viewFolderRestrictions_c2"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 242)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me.Panel4.Size = New System.Drawing.Size(456, 51)
        Me.Panel4.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(229, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "・複数のユーザ名を指定するには , で区切ります"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(174, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "・未入力のフォルダは保護されません"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(241, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "・全てのユーザを指定するには * を入力してください"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.RES_chkIndividualFolderRestriction)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(10, 10)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(456, 28)
        Me.Panel3.TabIndex = 0
        '
        'RES_chkIndividualFolderRestriction
        '
        Me.RES_chkIndividualFolderRestriction.AutoSize = True
        Me.RES_chkIndividualFolderRestriction.Location = New System.Drawing.Point(3, 3)
        Me.RES_chkIndividualFolderRestriction.Name = "RES_chkIndividualFolderRestriction"
        Me.RES_chkIndividualFolderRestriction.Size = New System.Drawing.Size(123, 16)
        Me.RES_chkIndividualFolderRestriction.TabIndex = 1
        Me.RES_chkIndividualFolderRestriction.Text = "フォルダ毎に設定する"
        Me.RES_chkIndividualFolderRestriction.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CT_viewContentTypes)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage2.Size = New System.Drawing.Size(476, 341)
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "ファイルタイプ"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'CT_viewContentTypes
        '
        Me.CT_viewContentTypes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CT_viewContentTypes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.viewContentTypes_c1, Me.viewContentTypes_c2})
        Me.CT_viewContentTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CT_viewContentTypes.Location = New System.Drawing.Point(10, 10)
        Me.CT_viewContentTypes.Name = "CT_viewContentTypes"
        Me.CT_viewContentTypes.RowTemplate.Height = 21
        Me.CT_viewContentTypes.Size = New System.Drawing.Size(456, 293)
        Me.CT_viewContentTypes.TabIndex = 1
        '
        'viewContentTypes_c1
        '
        Me.viewContentTypes_c1.DataPropertyName = "EXTENSION"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.viewContentTypes_c1.DefaultCellStyle = DataGridViewCellStyle4
        Me.viewContentTypes_c1.HeaderText = "ファイル拡張子"
        Me.viewContentTypes_c1.Name = "viewContentTypes_c1"
        '
        'viewContentTypes_c2
        '
        Me.viewContentTypes_c2.DataPropertyName = "TYPE"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.viewContentTypes_c2.DefaultCellStyle = DataGridViewCellStyle5
        Me.viewContentTypes_c2.HeaderText = "Content-Type"
        Me.viewContentTypes_c2.Name = "viewContentTypes_c2"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(10, 303)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(456, 28)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CT_btnShowRegistryContentType)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(342, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(114, 28)
        Me.Panel2.TabIndex = 9
        '
        'CT_btnShowRegistryContentType
        '
        Me.CT_btnShowRegistryContentType.Location = New System.Drawing.Point(0, 4)
        Me.CT_btnShowRegistryContentType.Name = "CT_btnShowRegistryContentType"
        Me.CT_btnShowRegistryContentType.Size = New System.Drawing.Size(108, 23)
        Me.CT_btnShowRegistryContentType.TabIndex = 2
        Me.CT_btnShowRegistryContentType.Text = "標準設定を表示"
        Me.CT_btnShowRegistryContentType.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "この設定は標準設定より優先されます"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel0)
        Me.TabPage4.Controls.Add(Me.Panel12)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.Panel15)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Controls.Add(Me.Panel11)
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage4.Size = New System.Drawing.Size(476, 341)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "ビューワ"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel0
        '
        Me.Panel0.Controls.Add(Me.viewer_lstFolders)
        Me.Panel0.Controls.Add(Me.Panel10)
        Me.Panel0.Controls.Add(Me.Panel8)
        Me.Panel0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel0.Location = New System.Drawing.Point(10, 10)
        Me.Panel0.Name = "Panel0"
        Me.Panel0.Size = New System.Drawing.Size(456, 122)
        Me.Panel0.TabIndex = 1
        '
        'viewer_lstFolders
        '
        Me.viewer_lstFolders.AllowColumnReorder = True
        Me.viewer_lstFolders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.viewer_colFolderPath, Me.viewer_colName, Me.viewer_colNameM})
        Me.viewer_lstFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.viewer_lstFolders.FullRowSelect = True
        Me.viewer_lstFolders.GridLines = True
        Me.viewer_lstFolders.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.viewer_lstFolders.HideSelection = False
        Me.viewer_lstFolders.LabelWrap = False
        Me.viewer_lstFolders.Location = New System.Drawing.Point(0, 20)
        Me.viewer_lstFolders.MultiSelect = False
        Me.viewer_lstFolders.Name = "viewer_lstFolders"
        Me.viewer_lstFolders.Size = New System.Drawing.Size(456, 76)
        Me.viewer_lstFolders.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.viewer_lstFolders.TabIndex = 1
        Me.viewer_lstFolders.UseCompatibleStateImageBehavior = False
        Me.viewer_lstFolders.View = System.Windows.Forms.View.Details
        '
        'viewer_colFolderPath
        '
        Me.viewer_colFolderPath.Text = "フォルダパス"
        Me.viewer_colFolderPath.Width = 222
        '
        'viewer_colName
        '
        Me.viewer_colName.Text = "ビューワ名"
        Me.viewer_colName.Width = 102
        '
        'viewer_colNameM
        '
        Me.viewer_colNameM.Text = "ビューワ名（モバイル版）"
        Me.viewer_colNameM.Width = 125
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Label8)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(456, 20)
        Me.Panel10.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(185, 12)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "フォルダ表示用のHTMLを選択します。"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 96)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(456, 26)
        Me.Panel8.TabIndex = 0
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.viewer_btnRemoveFolder)
        Me.Panel9.Controls.Add(Me.viewer_btnAddFolder)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel9.Location = New System.Drawing.Point(288, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(168, 26)
        Me.Panel9.TabIndex = 0
        '
        'viewer_btnRemoveFolder
        '
        Me.viewer_btnRemoveFolder.Location = New System.Drawing.Point(85, 3)
        Me.viewer_btnRemoveFolder.Name = "viewer_btnRemoveFolder"
        Me.viewer_btnRemoveFolder.Size = New System.Drawing.Size(75, 23)
        Me.viewer_btnRemoveFolder.TabIndex = 3
        Me.viewer_btnRemoveFolder.Text = "フォルダ削除"
        Me.viewer_btnRemoveFolder.UseVisualStyleBackColor = True
        '
        'viewer_btnAddFolder
        '
        Me.viewer_btnAddFolder.Location = New System.Drawing.Point(4, 3)
        Me.viewer_btnAddFolder.Name = "viewer_btnAddFolder"
        Me.viewer_btnAddFolder.Size = New System.Drawing.Size(75, 23)
        Me.viewer_btnAddFolder.TabIndex = 2
        Me.viewer_btnAddFolder.Text = "フォルダ追加"
        Me.viewer_btnAddFolder.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(10, 132)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(456, 10)
        Me.Panel12.TabIndex = 18
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel5)
        Me.GroupBox2.Controls.Add(Me.viewer_txtPath)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(10, 142)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(8, 3, 8, 8)
        Me.GroupBox2.Size = New System.Drawing.Size(456, 62)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "表示用のHTMLファイル"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.viewer_lblName)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(8, 15)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(440, 27)
        Me.Panel5.TabIndex = 9
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.viewer_btnView)
        Me.Panel6.Controls.Add(Me.viewer_btnSelect)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(251, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(189, 27)
        Me.Panel6.TabIndex = 9
        '
        'viewer_btnView
        '
        Me.viewer_btnView.Location = New System.Drawing.Point(8, 0)
        Me.viewer_btnView.Name = "viewer_btnView"
        Me.viewer_btnView.Size = New System.Drawing.Size(75, 23)
        Me.viewer_btnView.TabIndex = 4
        Me.viewer_btnView.Text = "表示"
        Me.viewer_btnView.UseVisualStyleBackColor = True
        '
        'viewer_btnSelect
        '
        Me.viewer_btnSelect.Location = New System.Drawing.Point(89, 0)
        Me.viewer_btnSelect.Name = "viewer_btnSelect"
        Me.viewer_btnSelect.Size = New System.Drawing.Size(100, 23)
        Me.viewer_btnSelect.TabIndex = 5
        Me.viewer_btnSelect.Text = "ファイルを選択"
        Me.viewer_btnSelect.UseVisualStyleBackColor = True
        '
        'viewer_lblName
        '
        Me.viewer_lblName.AutoSize = True
        Me.viewer_lblName.BackColor = System.Drawing.Color.Transparent
        Me.viewer_lblName.Location = New System.Drawing.Point(3, 5)
        Me.viewer_lblName.Name = "viewer_lblName"
        Me.viewer_lblName.Size = New System.Drawing.Size(0, 12)
        Me.viewer_lblName.TabIndex = 8
        '
        'viewer_txtPath
        '
        Me.viewer_txtPath.BackColor = System.Drawing.SystemColors.Window
        Me.viewer_txtPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.viewer_txtPath.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.viewer_txtPath.Location = New System.Drawing.Point(8, 42)
        Me.viewer_txtPath.Name = "viewer_txtPath"
        Me.viewer_txtPath.Size = New System.Drawing.Size(440, 12)
        Me.viewer_txtPath.TabIndex = 10
        Me.viewer_txtPath.WordWrap = False
        '
        'Panel15
        '
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel15.Location = New System.Drawing.Point(10, 204)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(456, 10)
        Me.Panel15.TabIndex = 20
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel13)
        Me.GroupBox3.Controls.Add(Me.viewer_txtPathM)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(10, 214)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(8, 3, 8, 8)
        Me.GroupBox3.Size = New System.Drawing.Size(456, 62)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "表示用のHTMLファイル（モバイル版）"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.Panel14)
        Me.Panel13.Controls.Add(Me.viewer_lblNameM)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(8, 15)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(440, 27)
        Me.Panel13.TabIndex = 9
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.viewer_btnViewM)
        Me.Panel14.Controls.Add(Me.viewer_btnSelectM)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel14.Location = New System.Drawing.Point(251, 0)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(189, 27)
        Me.Panel14.TabIndex = 9
        '
        'viewer_btnViewM
        '
        Me.viewer_btnViewM.Location = New System.Drawing.Point(8, 0)
        Me.viewer_btnViewM.Name = "viewer_btnViewM"
        Me.viewer_btnViewM.Size = New System.Drawing.Size(75, 23)
        Me.viewer_btnViewM.TabIndex = 6
        Me.viewer_btnViewM.Text = "表示"
        Me.viewer_btnViewM.UseVisualStyleBackColor = True
        '
        'viewer_btnSelectM
        '
        Me.viewer_btnSelectM.Location = New System.Drawing.Point(89, 0)
        Me.viewer_btnSelectM.Name = "viewer_btnSelectM"
        Me.viewer_btnSelectM.Size = New System.Drawing.Size(100, 23)
        Me.viewer_btnSelectM.TabIndex = 7
        Me.viewer_btnSelectM.Text = "ファイルを選択"
        Me.viewer_btnSelectM.UseVisualStyleBackColor = True
        '
        'viewer_lblNameM
        '
        Me.viewer_lblNameM.AutoSize = True
        Me.viewer_lblNameM.BackColor = System.Drawing.Color.Transparent
        Me.viewer_lblNameM.Location = New System.Drawing.Point(3, 5)
        Me.viewer_lblNameM.Name = "viewer_lblNameM"
        Me.viewer_lblNameM.Size = New System.Drawing.Size(0, 12)
        Me.viewer_lblNameM.TabIndex = 8
        '
        'viewer_txtPathM
        '
        Me.viewer_txtPathM.BackColor = System.Drawing.SystemColors.Window
        Me.viewer_txtPathM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.viewer_txtPathM.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.viewer_txtPathM.Location = New System.Drawing.Point(8, 42)
        Me.viewer_txtPathM.Name = "viewer_txtPathM"
        Me.viewer_txtPathM.Size = New System.Drawing.Size(440, 12)
        Me.viewer_txtPathM.TabIndex = 10
        Me.viewer_txtPathM.WordWrap = False
        '
        'Panel11
        '
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel11.Location = New System.Drawing.Point(10, 276)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(456, 10)
        Me.Panel11.TabIndex = 17
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.viewer_radioRangeThisAndSub)
        Me.GroupBox1.Controls.Add(Me.viewer_radioRangeSub)
        Me.GroupBox1.Controls.Add(Me.viewer_radioRangeThis)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(10, 286)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(8, 3, 8, 8)
        Me.GroupBox1.Size = New System.Drawing.Size(456, 45)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "設定の範囲"
        '
        'viewer_radioRangeThisAndSub
        '
        Me.viewer_radioRangeThisAndSub.AutoSize = True
        Me.viewer_radioRangeThisAndSub.Checked = True
        Me.viewer_radioRangeThisAndSub.Location = New System.Drawing.Point(11, 18)
        Me.viewer_radioRangeThisAndSub.Name = "viewer_radioRangeThisAndSub"
        Me.viewer_radioRangeThisAndSub.Size = New System.Drawing.Size(138, 16)
        Me.viewer_radioRangeThisAndSub.TabIndex = 8
        Me.viewer_radioRangeThisAndSub.TabStop = True
        Me.viewer_radioRangeThisAndSub.Text = "このフォルダとサブフォルダ"
        Me.viewer_radioRangeThisAndSub.UseVisualStyleBackColor = True
        '
        'viewer_radioRangeSub
        '
        Me.viewer_radioRangeSub.AutoSize = True
        Me.viewer_radioRangeSub.Location = New System.Drawing.Point(237, 18)
        Me.viewer_radioRangeSub.Name = "viewer_radioRangeSub"
        Me.viewer_radioRangeSub.Size = New System.Drawing.Size(77, 16)
        Me.viewer_radioRangeSub.TabIndex = 10
        Me.viewer_radioRangeSub.Text = "サブフォルダ"
        Me.viewer_radioRangeSub.UseVisualStyleBackColor = True
        '
        'viewer_radioRangeThis
        '
        Me.viewer_radioRangeThis.AutoSize = True
        Me.viewer_radioRangeThis.Location = New System.Drawing.Point(155, 18)
        Me.viewer_radioRangeThis.Name = "viewer_radioRangeThis"
        Me.viewer_radioRangeThis.Size = New System.Drawing.Size(76, 16)
        Me.viewer_radioRangeThis.TabIndex = 9
        Me.viewer_radioRangeThis.Text = "このフォルダ"
        Me.viewer_radioRangeThis.UseVisualStyleBackColor = True
        '
        'viewer_FolderBrowserDialog
        '
        Me.viewer_FolderBrowserDialog.ShowNewFolderButton = False
        '
        'viewer_OpenFileDialog
        '
        Me.viewer_OpenFileDialog.FileName = "index.vhtml"
        Me.viewer_OpenFileDialog.Filter = "VOXビューワ ファイル|*.vhtml|すべてのファイル|*.*"
        '
        'frmConfigDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 367)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmConfigDetail"
        Me.ShowIcon = False
        Me.Text = "詳細設定"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.numNewFiles_Expires_Minute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNewFiles_Expires_Day, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNewFiles_Expires_Hour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNewFiles_KeepCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNewFiles_ViewCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.pnlFolderRestrictions.ResumeLayout(False)
        CType(Me.RES_viewFolderRestrictions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.CT_viewContentTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel0.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents CT_btnShowRegistryContentType As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RES_chkIndividualFolderRestriction As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CT_viewContentTypes As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents viewContentTypes_c1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents viewContentTypes_c2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlFolderRestrictions As System.Windows.Forms.Panel
    Friend WithEvents RES_viewFolderRestrictions As System.Windows.Forms.DataGridView
    Friend WithEvents viewFolderRestrictions_c1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents viewFolderRestrictions_c2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkFileAttribute_Hidden As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents numNewFiles_KeepCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents viewer_btnRemoveFolder As System.Windows.Forms.Button
    Friend WithEvents viewer_btnAddFolder As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents viewer_btnSelect As System.Windows.Forms.Button
    Friend WithEvents viewer_txtPath As System.Windows.Forms.TextBox
    Friend WithEvents viewer_lblName As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents viewer_radioRangeThisAndSub As System.Windows.Forms.RadioButton
    Friend WithEvents viewer_radioRangeSub As System.Windows.Forms.RadioButton
    Friend WithEvents viewer_radioRangeThis As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents viewer_btnView As System.Windows.Forms.Button
    Friend WithEvents Panel0 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents viewer_btnViewM As System.Windows.Forms.Button
    Friend WithEvents viewer_btnSelectM As System.Windows.Forms.Button
    Friend WithEvents viewer_lblNameM As System.Windows.Forms.Label
    Friend WithEvents viewer_txtPathM As System.Windows.Forms.TextBox
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents txtMobileUserAgent As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents viewer_FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents viewer_OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents viewer_lstFolders As System.Windows.Forms.ListView
    Friend WithEvents viewer_colFolderPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents viewer_colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents viewer_colNameM As System.Windows.Forms.ColumnHeader
    Friend WithEvents numNewFiles_ViewCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents numNewFiles_Expires_Day As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents numNewFiles_Expires_Hour As System.Windows.Forms.NumericUpDown
    Friend WithEvents numNewFiles_Expires_Minute As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkNewFiles_List_HideByExpires As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents txtPageTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
End Class
