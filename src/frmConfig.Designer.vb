<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lblExpires = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnShowDetail = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtServerStatus = New System.Windows.Forms.TextBox
        Me.btnServerStart = New System.Windows.Forms.Button
        Me.btnServerStop = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lstLibrary = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnLibraryAdd = New System.Windows.Forms.Button
        Me.btnLibraryRemove = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnLibraryDown = New System.Windows.Forms.Button
        Me.btnLibraryUp = New System.Windows.Forms.Button
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.viewUsers = New System.Windows.Forms.DataGridView
        Me.viewUsers_c1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.viewUsers_c2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.chkBasicAuthentication = New System.Windows.Forms.CheckBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.viewUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(374, 221)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblExpires)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.btnShowDetail)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage1.Size = New System.Drawing.Size(366, 195)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "基本設定"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblExpires
        '
        Me.lblExpires.AutoSize = True
        Me.lblExpires.Location = New System.Drawing.Point(144, 126)
        Me.lblExpires.Name = "lblExpires"
        Me.lblExpires.Size = New System.Drawing.Size(47, 12)
        Me.lblExpires.TabIndex = 8
        Me.lblExpires.Text = "*******"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 12)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "詳細設定の使用期限："
        '
        'btnShowDetail
        '
        Me.btnShowDetail.Location = New System.Drawing.Point(23, 93)
        Me.btnShowDetail.Name = "btnShowDetail"
        Me.btnShowDetail.Size = New System.Drawing.Size(100, 23)
        Me.btnShowDetail.TabIndex = 2
        Me.btnShowDetail.Text = "詳細設定"
        Me.btnShowDetail.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtServerStatus)
        Me.GroupBox1.Controls.Add(Me.btnServerStart)
        Me.GroupBox1.Controls.Add(Me.btnServerStop)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(8)
        Me.GroupBox1.Size = New System.Drawing.Size(346, 62)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "サーバー"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "ステータス"
        '
        'txtServerStatus
        '
        Me.txtServerStatus.Location = New System.Drawing.Point(67, 23)
        Me.txtServerStatus.Name = "txtServerStatus"
        Me.txtServerStatus.ReadOnly = True
        Me.txtServerStatus.Size = New System.Drawing.Size(90, 19)
        Me.txtServerStatus.TabIndex = 2
        Me.txtServerStatus.TabStop = False
        '
        'btnServerStart
        '
        Me.btnServerStart.Location = New System.Drawing.Point(163, 21)
        Me.btnServerStart.Name = "btnServerStart"
        Me.btnServerStart.Size = New System.Drawing.Size(80, 23)
        Me.btnServerStart.TabIndex = 0
        Me.btnServerStart.Text = "起動"
        Me.btnServerStart.UseVisualStyleBackColor = True
        '
        'btnServerStop
        '
        Me.btnServerStop.Location = New System.Drawing.Point(249, 21)
        Me.btnServerStop.Name = "btnServerStop"
        Me.btnServerStop.Size = New System.Drawing.Size(80, 23)
        Me.btnServerStop.TabIndex = 1
        Me.btnServerStop.Text = "停止"
        Me.btnServerStop.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lstLibrary)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.Panel4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3, 10, 10, 10)
        Me.TabPage2.Size = New System.Drawing.Size(366, 195)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "ライブラリ"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lstLibrary
        '
        Me.lstLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLibrary.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lstLibrary.FormattingEnabled = True
        Me.lstLibrary.HorizontalScrollbar = True
        Me.lstLibrary.Location = New System.Drawing.Point(36, 10)
        Me.lstLibrary.Name = "lstLibrary"
        Me.lstLibrary.Size = New System.Drawing.Size(320, 145)
        Me.lstLibrary.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnLibraryAdd)
        Me.Panel1.Controls.Add(Me.btnLibraryRemove)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(36, 155)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 30)
        Me.Panel1.TabIndex = 7
        '
        'btnLibraryAdd
        '
        Me.btnLibraryAdd.Location = New System.Drawing.Point(6, 6)
        Me.btnLibraryAdd.Name = "btnLibraryAdd"
        Me.btnLibraryAdd.Size = New System.Drawing.Size(100, 23)
        Me.btnLibraryAdd.TabIndex = 1
        Me.btnLibraryAdd.Text = "フォルダ追加"
        Me.btnLibraryAdd.UseVisualStyleBackColor = True
        '
        'btnLibraryRemove
        '
        Me.btnLibraryRemove.Location = New System.Drawing.Point(112, 6)
        Me.btnLibraryRemove.Name = "btnLibraryRemove"
        Me.btnLibraryRemove.Size = New System.Drawing.Size(100, 23)
        Me.btnLibraryRemove.TabIndex = 2
        Me.btnLibraryRemove.Text = "フォルダ削除"
        Me.btnLibraryRemove.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnLibraryDown)
        Me.Panel4.Controls.Add(Me.btnLibraryUp)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(3, 10)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(33, 175)
        Me.Panel4.TabIndex = 5
        '
        'btnLibraryDown
        '
        Me.btnLibraryDown.Location = New System.Drawing.Point(5, 68)
        Me.btnLibraryDown.Name = "btnLibraryDown"
        Me.btnLibraryDown.Size = New System.Drawing.Size(24, 64)
        Me.btnLibraryDown.TabIndex = 4
        Me.btnLibraryDown.Text = "↓"
        Me.btnLibraryDown.UseVisualStyleBackColor = True
        '
        'btnLibraryUp
        '
        Me.btnLibraryUp.Location = New System.Drawing.Point(5, 3)
        Me.btnLibraryUp.Name = "btnLibraryUp"
        Me.btnLibraryUp.Size = New System.Drawing.Size(24, 64)
        Me.btnLibraryUp.TabIndex = 3
        Me.btnLibraryUp.Text = "↑"
        Me.btnLibraryUp.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage3.Size = New System.Drawing.Size(366, 195)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "セキュリティ"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.viewUsers)
        Me.GroupBox3.Controls.Add(Me.Panel3)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(8)
        Me.GroupBox3.Size = New System.Drawing.Size(346, 175)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "パスワード保護"
        '
        'viewUsers
        '
        Me.viewUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.viewUsers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.viewUsers_c1, Me.viewUsers_c2})
        Me.viewUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.viewUsers.Location = New System.Drawing.Point(8, 48)
        Me.viewUsers.Name = "viewUsers"
        Me.viewUsers.RowTemplate.Height = 21
        Me.viewUsers.Size = New System.Drawing.Size(330, 119)
        Me.viewUsers.TabIndex = 8
        '
        'viewUsers_c1
        '
        Me.viewUsers_c1.DataPropertyName = "ID"
        Me.viewUsers_c1.HeaderText = "ユーザID"
        Me.viewUsers_c1.Name = "viewUsers_c1"
        '
        'viewUsers_c2
        '
        Me.viewUsers_c2.DataPropertyName = "PASS"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.viewUsers_c2.DefaultCellStyle = DataGridViewCellStyle2
        Me.viewUsers_c2.HeaderText = "パスワード"
        Me.viewUsers_c2.Name = "viewUsers_c2"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkBasicAuthentication)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(8, 20)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(330, 28)
        Me.Panel3.TabIndex = 7
        '
        'chkBasicAuthentication
        '
        Me.chkBasicAuthentication.AutoSize = True
        Me.chkBasicAuthentication.Location = New System.Drawing.Point(3, 3)
        Me.chkBasicAuthentication.Name = "chkBasicAuthentication"
        Me.chkBasicAuthentication.Size = New System.Drawing.Size(221, 16)
        Me.chkBasicAuthentication.TabIndex = 1
        Me.chkBasicAuthentication.Text = "外部からのアクセスをパスワードで保護する"
        Me.chkBasicAuthentication.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(374, 221)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmConfig"
        Me.ShowIcon = False
        Me.Text = "VOX FileServer"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.viewUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnServerStart As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtServerStatus As System.Windows.Forms.TextBox
    Friend WithEvents btnServerStop As System.Windows.Forms.Button
    Friend WithEvents btnShowDetail As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkBasicAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents viewUsers As System.Windows.Forms.DataGridView
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnLibraryUp As System.Windows.Forms.Button
    Friend WithEvents btnLibraryDown As System.Windows.Forms.Button
    Friend WithEvents lstLibrary As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnLibraryAdd As System.Windows.Forms.Button
    Friend WithEvents btnLibraryRemove As System.Windows.Forms.Button
    Friend WithEvents viewUsers_c1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents viewUsers_c2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblExpires As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
