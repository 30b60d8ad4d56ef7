<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigRegistryContentType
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lvContentType = New System.Windows.Forms.ListView()
		Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoEllipsis = True
		Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Label1.Location = New System.Drawing.Point(0, 339)
		Me.Label1.Name = "Label1"
		Me.Label1.Padding = New System.Windows.Forms.Padding(8)
		Me.Label1.Size = New System.Drawing.Size(264, 42)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "このコンピュータのレジストリに記録されている標準のファイルタイプを表示しています"
		'
		'lvContentType
		'
		Me.lvContentType.Activation = System.Windows.Forms.ItemActivation.OneClick
		Me.lvContentType.Alignment = System.Windows.Forms.ListViewAlignment.Left
		Me.lvContentType.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
		Me.lvContentType.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lvContentType.FullRowSelect = True
		Me.lvContentType.GridLines = True
		Me.lvContentType.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.lvContentType.HideSelection = False
		Me.lvContentType.LabelWrap = False
		Me.lvContentType.Location = New System.Drawing.Point(0, 0)
		Me.lvContentType.MultiSelect = False
		Me.lvContentType.Name = "lvContentType"
		Me.lvContentType.ShowItemToolTips = True
		Me.lvContentType.Size = New System.Drawing.Size(264, 339)
		Me.lvContentType.Sorting = System.Windows.Forms.SortOrder.Ascending
		Me.lvContentType.TabIndex = 5
		Me.lvContentType.UseCompatibleStateImageBehavior = False
		Me.lvContentType.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "ファイル拡張子"
		Me.ColumnHeader1.Width = 90
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "Content-Type"
		Me.ColumnHeader2.Width = 150
		'
		'frmConfigRegistryContentType
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(264, 381)
		Me.Controls.Add(Me.lvContentType)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.Name = "frmConfigRegistryContentType"
		Me.ShowIcon = False
		Me.Text = "標準のファイルタイプ"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents lvContentType As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
End Class
