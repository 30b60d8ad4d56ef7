' Runs the program as a tray application without a main window. Main lets only one copy per
' executable path run. The context then builds the tray icon and menu, creates the HTTP server,
' and either starts it or opens the configuration form, depending on the loaded configuration's
' Running flag. The server's Started and Aborted events switch the tray text and icon between
' running and stopped. ThreadExit disposes the server, the form and the tray controls.
Imports VoxFileServer.HTTPServer.Conf

Public Class Main
  Inherits System.Windows.Forms.ApplicationContext

  'シングルトン
  Private Shared _mutex As Threading.Mutex
  <STAThread()> _
  Public Shared Sub Main()
    ' The mutex name is the Base64 of the executable path's bytes, so copies launched from the
    ' same path share one mutex. A later copy fails the zero-timeout wait and exits. The shared
    ' field keeps the mutex alive for the whole process.
    _mutex = New Threading.Mutex(False, System.Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(Windows.Forms.Application.ExecutablePath)))
    If Not _mutex.WaitOne(0, False) Then
      Exit Sub
    End If
    Windows.Forms.Application.Run(New Main())
  End Sub


#Region " アイコン "
  '**********************************************************************************
  '! <summary>
  '!   デフォルトのアイコンを取得します。
  '! </summary>
  '!
  '! <returns>アイコン</returns>
  '!
  '**********************************************************************************
  Protected ReadOnly Property DefaultIcon() As System.Drawing.Icon
    Get
      Try
        Dim obj_Assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        ' Loads the icon from an embedded resource named after the assembly; any failure yields
        ' Nothing.
        Return New Drawing.Icon(obj_Assembly.GetManifestResourceStream(obj_Assembly.GetName.Name & ".vox.ico"))
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  '**********************************************************************************
  '! <summary>
  '!   デフォルトのアイコン(DARK)を取得します。
  '! </summary>
  '!
  '! <returns>アイコン</returns>
  '!
  '**********************************************************************************
  Protected ReadOnly Property DefaultIconDark() As System.Drawing.Icon
    Get
      Try
        Dim obj_Assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Return New Drawing.Icon(obj_Assembly.GetManifestResourceStream(obj_Assembly.GetName.Name & ".vox_dark.ico"))
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property
#End Region

#Region " 変数 "
  Private WithEvents Server As HTTPServer.Server
  Private WithEvents frmConfig As frmConfig
#End Region

#Region " 初期化 "
  Public Sub New()
    MyBase.New()
    InitializeComponent()
    ' Called directly, before the server exists, so the tray starts with the stopped text and the
    ' dark icon.
    Server_Aborted()
    Server = New HTTPServer.Server
    If Configuration.Load.Running Then
      Server.Start()
    Else
      ShowFrmConfig()
    End If

  End Sub

  Private Sub Main_ThreadExit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ThreadExit
    Server.Dispose()
    ' frmConfig is Nothing if the form was never shown, so any exception from disposing it is
    ' swallowed.
    Try
      frmConfig.Dispose()
    Catch ex As Exception
    End Try
    tsiExit.Dispose()
    cMenu.Dispose()
    nIcon.Dispose()
  End Sub
#End Region

#Region " メニュー "
  Private Sub tsiConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsiConfig.Click
    ShowFrmConfig()
  End Sub

  Private Sub tsiExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsiExit.Click
    Application.Exit()
    ' Raises ThreadExit, which stops the server and saves its pending new files.
    ExitThread()
  End Sub

  Private Sub nIcon_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles nIcon.MouseDoubleClick
    If e.Button <> Windows.Forms.MouseButtons.Left Then
      Exit Sub
    End If
    ShowFrmConfig()
  End Sub

  Private Sub ShowFrmConfig()
    If Server Is Nothing Then Exit Sub
    ' A hidden or closed form is replaced with a new one bound to the same server; a visible form
    ' is only brought to the front.
    SyncLock Server
      If frmConfig Is Nothing OrElse Not frmConfig.Visible Then
        frmConfig = New frmConfig(Server)
      End If
      If frmConfig.Visible Then
        frmConfig.Activate()
      Else
        frmConfig.Show()
      End If
    End SyncLock
  End Sub
#End Region

#Region " サーバ "
  Private Sub Server_Started() Handles Server.Started
    Me.nIcon.Text = Application.ProductName & " - 稼働中"
    Me.nIcon.Icon = DefaultIcon
  End Sub

  Private Sub Server_Aborted() Handles Server.Aborted
    Me.nIcon.Text = Application.ProductName & " - 停止中"
    Me.nIcon.Icon = DefaultIconDark
  End Sub
#End Region

#Region " Windows フォーム デザイナを使用すると必要になります。 "


  Private Sub InitializeComponent()
    Me.nIcon = New System.Windows.Forms.NotifyIcon
    Me.cMenu = New System.Windows.Forms.ContextMenuStrip
    Me.cMenu.SuspendLayout()
    Me.tsiConfig = New System.Windows.Forms.ToolStripMenuItem
    Me.tsiExit = New System.Windows.Forms.ToolStripMenuItem
    '
    'nIcon
    '
    Me.nIcon.Icon = System.Drawing.SystemIcons.Application
    Me.nIcon.ContextMenuStrip = Me.cMenu
    Me.nIcon.Visible = True
    '
    'cMenu
    '
    Me.cMenu.Items.Add(Me.tsiConfig)
    Me.cMenu.Items.Add(Me.tsiExit)
    '
    'tsiConfig
    '
    Me.tsiConfig.Text = "設定"
    '
    'tsiExit
    '
    Me.tsiExit.Text = "終了"
    Me.cMenu.ResumeLayout(False)

  End Sub

  Friend WithEvents nIcon As System.Windows.Forms.NotifyIcon
  Friend WithEvents cMenu As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents tsiConfig As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsiExit As System.Windows.Forms.ToolStripMenuItem

#End Region

End Class
