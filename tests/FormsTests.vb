''' <summary>
''' The tray program and its settings windows (jobs 1 to 6).
''' </summary>
Public Class FormsTests
  Inherits TestBase

  ''' <summary>
  ''' TestBase deletes Config.xml first, so Main finds no settings, opens the settings window and
  ''' shows the stopped text in its tray icon.
  ''' </summary>
  <Fact>
  Public Sub StartWithoutConfigOpensSettingsAndLeavesServerStopped()
    Dim main As New Main()
    Assert.Single(Application.OpenForms.OfType(Of frmConfig))
    Assert.EndsWith("停止中", main.nIcon.Text)
    ' Ends the tray program so that its windows and server are gone before the next test.
    main.ExitThread()
  End Sub

  <Fact>
  Public Sub StartWithRunningSavedStartsServerAndExitSavesNewFiles()
    Dim music As String = MakeDir("Music")
    Dim config As Conf.Configuration = NewConfig(music)
    ' A saved Running flag makes Main start the server on launch.
    config.Running = True
    Conf.Configuration.Save(config)
    Dim main As New Main()
    WaitListening()
    Assert.EndsWith("稼働中", main.nIcon.Text)
    File.WriteAllText(Path.Combine(music, "a.mp3"), "a")
    ' The watcher reports a new file only after a moment, so the root page is polled until it
    ' appears.
    WaitFor("/", "a.mp3")
    ' After Exit nothing listens on the port, so a request throws. Exactly one NewFiles file is
    ' left, holding the new file's path followed by "|".
    main.tsiExit.PerformClick()
    Assert.ThrowsAny(Of Exception)(Function() Request("/"))
    Assert.Contains(Path.Combine(music, "a.mp3") & "|", File.ReadAllText(Directory.GetFiles(Application.StartupPath, "NewFiles_*.txt").Single))
  End Sub

  <Fact>
  Public Sub StartAndStopButtonsRunServerAndSaveRunning()
    Conf.Configuration.Save(NewConfig(MakeDir("Music", "a.mp3")))
    Server = New Server
    Dim frm As New frmConfig(Server)
    frm.Show()
    Assert.Equal("停止しています", ServerStatus(frm))
    ' Start and Stop each save the Running flag, which is read back from the file after every
    ' click.
    frm.btnServerStart.PerformClick()
    WaitListening()
    Assert.Equal("a.mp3", Body("/Music/a.mp3"))
    Assert.True(Conf.Configuration.Load.Running)
    Assert.Equal("稼働中です", ServerStatus(frm))
    frm.btnServerStop.PerformClick()
    Assert.False(Conf.Configuration.Load.Running)
    Assert.Equal("停止しています", ServerStatus(frm))
  End Sub

  ''' <summary>Lets the window's one-second timer tick.</summary>
  Private Function ServerStatus(ByVal frm As frmConfig) As String
    ' Twelve pumps of the message loop, 100 ms apart (about 1.2 s), so the one-second timer fires
    ' at least once and refreshes the status text.
    For i As Integer = 1 To 12
      Application.DoEvents()
      Threading.Thread.Sleep(100)
    Next
    Return frm.txtServerStatus.Text
  End Function

  <Fact>
  Public Sub SettingsWindowSavesLinksLibrariesAndUsersOnlyWhenChanged()
    Dim outer As String = MakeDir("Music"), inner As String = MakeDir("Music/Live")
    Conf.Configuration.Save(New Conf.Configuration With {.HomeLinks = {New CPath(outer), New CPath(inner)}})
    Dim frm As New frmConfig(New Server)
    ' With the file deleted after loading, closing an unchanged window must not write it again.
    File.Delete(Conf.Configuration.SavePath)
    frm.Show()
    ' The library tab painted with folders of different widths.
    frm.TabControl1.SelectedTab = frm.TabPage2
    Application.DoEvents()
    Assert.Equal({outer, inner}, frm.lstLibrary.Items.Cast(Of String))
    frm.Close()
    Assert.False(File.Exists(Conf.Configuration.SavePath))

    Conf.Configuration.Save(New Conf.Configuration With {.HomeLinks = {New CPath(outer), New CPath(inner)}})
    frm = New frmConfig(New Server)
    frm.Show()
    ' The changes are a switched-on option and two typed users, so closing this time saves.
    frm.chkBasicAuthentication.Checked = True
    frm.TabControl1.SelectedTab = frm.TabPage3
    TypeRow(frm.viewUsers, "bob", "pw")
    TypeRow(frm.viewUsers, "carol", "pw1")
    frm.Close()
    Dim saved As Conf.Configuration = Conf.Configuration.Load
    ' The inner link is saved against the outer folder with the sub-path "\Live", and only the
    ' outer folder becomes a library.
    Assert.Equal({outer, outer}, saved.HomeLinks.Select(Function(p) p.RootFolderPath))
    Assert.Equal({Nothing, Path.DirectorySeparatorChar & "Live"}, saved.HomeLinks.Select(Function(p) p.SubPath))
    Assert.Equal({outer}, saved.Libraries.Select(Function(l) l.FolderPath))
    ' With authentication on, the saved library is restricted to all users.
    Assert.Equal(RestrictionTypes.AllUsers, saved.Libraries(0).RestrictionType)
    Assert.Equal({"bob", "carol"}, saved.Users.Select(Function(u) u.ID))
    Assert.Equal("pw1", saved.Users(1).Pass)
    Assert.True(saved.EnableBasicAuthentication)
  End Sub

  <Fact>
  Public Sub ClearingUserIdRemovesUser()
    Conf.Configuration.Save(New Conf.Configuration With {.EnableBasicAuthentication = True, .Users = {New User("bob", "pw"), New User("carol", "pw")}})
    Dim frm As New frmConfig(New Server)
    frm.Show()
    frm.TabControl1.SelectedTab = frm.TabPage3
    ' Emptying the first user's ID cell leaves the window open and drops that user when it saves.
    TypeCell(frm.viewUsers, 0, 0, "")
    Assert.True(frm.Visible)
    frm.Close()
    Assert.Equal("carol", Conf.Configuration.Load.Users.Single.ID)
  End Sub

  ''' <summary>Types the values into the grid's new row as a user does, cell by cell.</summary>
  Private Sub TypeRow(ByVal grid As DataGridView, ByVal ParamArray values() As String)
    ' Typing into the new row commits it as a real row, and the grid adds another new row below.
    Dim row As Integer = grid.NewRowIndex
    For i As Integer = 0 To values.Length - 1
      TypeCell(grid, row, i, values(i))
    Next
  End Sub

  ''' <summary>Makes the cell current, edits its text, then moves on as Tab does: to the next cell, or the next row's first.</summary>
  Private Sub TypeCell(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As Integer, ByVal text As String)
    grid.CurrentCell = grid.Rows(row).Cells(column)
    grid.BeginEdit(True)
    grid.EditingControl.Text = text
    ' The cells are counted row by row. In a two-column grid, row 1, column 1 gives 1*2+1+1 = 4,
    ' which is row 2, column 0. Moving the current cell commits the edit.
    Dim nextCell As Integer = row * grid.ColumnCount + column + 1
    grid.CurrentCell = grid.Rows(nextCell \ grid.ColumnCount).Cells(nextCell Mod grid.ColumnCount)
    Application.DoEvents()
  End Sub

  <Fact>
  Public Sub DetailDialogWritesChangedFieldsBackToConfig()
    Dim config As New Conf.Configuration
    ' The dialog edits the object it is given; nothing is read back from the file.
    Dim frm As New frmConfigDetail(config)
    frm.Show()
    frm.txtPort.Text = "8123"
    frm.numNewFiles_Expires_Day.Value = 2
    frm.TabControl1.SelectedTab = frm.TabPage2
    TypeRow(frm.CT_viewContentTypes, "OGG", "audio/ogg")
    ' A new configuration already has one viewer row, and its path is what the dialog saves.
    CType(frm.viewer_lstFolders.Items(0), frmConfigDetail.viewer_Setting).txtPath = "/v/page.vhtml"
    frm.Close()
    Assert.Equal(8123, config.Port)
    ' Two days in the dialog are stored as ticks.
    Assert.Equal(TimeSpan.TicksPerDay * 2, config.NewFiles_Expires)
    ' The extension typed as "OGG" is kept in lower case.
    Assert.Contains(config.ContentTypes, Function(c) c.Extension = "ogg" AndAlso c.Type = "audio/ogg")
    Assert.Equal("/v/page.vhtml", config.Viewers.Single.ViewerPath)
  End Sub

  <Fact>
  Public Sub DetailDialogKeepsViewerRange()
    Dim music As String = MakeDir("Music")
    Dim config As New Conf.Configuration With {.Viewers = {New ViewerSetting(music, "/v/m.vhtml", Nothing, ViewerSetting.Ranges.SubFolders), New ViewerSetting(Nothing, "/v/root.vhtml", Nothing, ViewerSetting.Ranges.This)}}
    Dim frm As New frmConfigDetail(config)
    frm.Show()
    frm.TabControl1.SelectedTab = frm.TabPage4
    ' Each row in turn, ending on the one the dialog did not select at the start.
    For Each i As Integer In {1, 0, 1}
      frm.viewer_lstFolders.Items(i).Selected = True
      Application.DoEvents()
    Next
    frm.txtPageTitle.Text = "Songs"
    frm.Close()
    Assert.Equal("Songs", config.PageTitle)
    ' Keyed by folder, with the root viewer's Nothing folder mapped to "".
    Dim saved = config.Viewers.ToDictionary(Function(v) If(v.FolderPath, ""))
    Assert.Equal({"/v/m.vhtml", "/v/root.vhtml"}, {saved(music).ViewerPath, saved("").ViewerPath})
    Assert.Equal({ViewerSetting.Ranges.SubFolders, ViewerSetting.Ranges.This}, {saved(music).Range, saved("").Range})
  End Sub

  <Fact>
  Public Sub DetailButtonIsDisabledOnceExpired()
    ' An expiry a day in the past.
    Conf.Configuration.Save(New Conf.Configuration With {.Exp = Date.Now.AddDays(-1).Ticks})
    Dim frm As New frmConfig(New Server)
    frm.Show()
    Assert.False(frm.btnShowDetail.Enabled)
  End Sub

  <Fact>
  Public Sub StandardFileTypesWindowListsRegistryTypes()
    Dim frm As New frmConfigRegistryContentType
    frm.Show()
    ' ".vfstest" was written to the registry by TestBase and is listed without its dot.
    Assert.Contains(frm.lvContentType.Items.Cast(Of ListViewItem), Function(i) i.Text = "vfstest" AndAlso i.SubItems(1).Text = "application/x-vfstest")
  End Sub

  <Fact>
  Public Sub ViewButtonShowsDefaultViewer()
    Dim frm As New frmConfigDetail(New Conf.Configuration)
    frm.Show()
    frm.TabControl1.SelectedTab = frm.TabPage4
    ' The default viewer template holds the file-list marker.
    frm.viewer_btnView.PerformClick()
    Assert.Contains("<!--FILES_START-->", Application.OpenForms.OfType(Of frmEditor).Single.txtMain.Text)
  End Sub
End Class
