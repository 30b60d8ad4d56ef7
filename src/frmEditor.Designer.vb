<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor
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
		Me.txtMain = New System.Windows.Forms.TextBox()
		Me.SuspendLayout()
		'
		'txtMain
		'
		Me.txtMain.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtMain.Location = New System.Drawing.Point(0, 0)
		Me.txtMain.Multiline = True
		Me.txtMain.Name = "txtMain"
		Me.txtMain.ReadOnly = True
		Me.txtMain.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtMain.Size = New System.Drawing.Size(784, 565)
		Me.txtMain.TabIndex = 0
		Me.txtMain.WordWrap = False
		'
		'frmEditor
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(784, 565)
		Me.Controls.Add(Me.txtMain)
		Me.Name = "frmEditor"
		Me.ShowIcon = False
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
	Friend WithEvents txtMain As System.Windows.Forms.TextBox
End Class
