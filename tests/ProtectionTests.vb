Imports System.Text.RegularExpressions

''' <summary>
''' Password protection and playlists (jobs 11 and 12).
''' </summary>
Public Class ProtectionTests
  Inherits TestBase

  Private Music As String, Video As String

  ''' <summary>
  ''' Each test gets fresh folders under its own temporary root.
  ''' </summary>
  Public Sub New()
    Music = MakeDir("Music", "a.mp3", "b.txt")
    Video = MakeDir("Video", "v.wmv")
  End Sub

  ''' <summary>Music for bob alone, Video open, with per-folder restriction.</summary>
  Private Sub StartIndividual()
    Dim config As Conf.Configuration = NewConfig(Music, Video)
    config.EnableBasicAuthentication = True
    config.EnableIndividualFolderRestriction = True
    config.Users = {New User("Bob", "pw"), New User("eve", "pw")}
    ' Music's library names "bob" while the user is configured as "Bob"; that login is expected to
    ' pass.
    config.Libraries(0) = New Conf.Library(Music, "bob")
    StartServer(config)
  End Sub

  ''' <summary>Logs bob in on the root page, then returns the "i/key/" link to a.mp3 from the Music page.</summary>
  Private Function KeyLink() As String
    Dim login As HttpResponseMessage = Request("/?login", "bob:pw")
    ' The login answers with one cookie, and only its name=value part is sent back.
    Dim cookie As String = login.Headers.GetValues("Set-Cookie").Single.Split(";"c)(0)
    Dim page As String = Request("/Music/", "bob:pw", header:="Cookie", value:=cookie).Content.ReadAsStringAsync.Result
    Dim link As String = Regex.Match(page, "http://[^""]*/i/[0-9a-f]+/Music/a\.mp3").Value
    ' The key in the page's link is the cookie's value.
    Assert.Contains("/i/" & cookie.Split("="c)(1) & "/", link)
    Return link
  End Function

  <Fact>
  Public Sub AllProtectedNeedsRightPassword()
    Dim config As Conf.Configuration = NewConfig(Music)
    config.EnableBasicAuthentication = True
    config.Users = {New User("bob", "pw")}
    StartServer(config)
    Assert.Equal(401, Status("/Music/a.mp3"))
    Dim wrong As HttpResponseMessage = Request("/Music/a.mp3", "bob:bad")
    ' A wrong password is refused in the same way as a missing one, with a Basic challenge.
    Assert.Equal(401, CInt(wrong.StatusCode))
    Assert.Equal("Basic", wrong.Headers.WwwAuthenticate.Single.Scheme)
    ' The ID matches whatever its case.
    Assert.Equal("a.mp3", Body("/Music/a.mp3", "BOB:pw"))
  End Sub

  <Fact>
  Public Sub FolderRestrictionAllowsListedUsersOnly()
    StartIndividual()
    Assert.Equal(200, Status("/Music/a.mp3", "bob:pw"))
    ' Eve logs in correctly but is not listed, so she gets 403, not 401.
    Assert.Equal(403, Status("/Music/a.mp3", "eve:pw"))
    Assert.Equal(401, Status("/Music/a.mp3"))
    Assert.Equal(200, Status("/Video/v.wmv"))
  End Sub

  <Fact>
  Public Sub InstanceKeyLinkOpensWithoutPasswordFromSameAddress()
    StartIndividual()
    Dim link As String = KeyLink()
    Assert.Equal("a.mp3", Body(link))
    ' An unknown key is refused even from the same address.
    Assert.Equal(403, Status(Regex.Replace(link, "/i/[0-9a-f]+/", "/i/0/")))
  End Sub

  <Fact>
  Public Sub CookieKeyOfAnotherAddressIsReplacedByWorkingKey()
    StartIndividual()
    ' A key issued to another address.
    Server.InstanceKeys.Add("abc", New Server.InstanceKeyInfo("127.0.0.2", "bob"))
    Dim page As HttpResponseMessage = Request("/Music/", "bob:pw", header:="Cookie", value:="LOGIN_INSTANCE_KEY=abc")
    Dim key As String = page.Headers.GetValues("Set-Cookie").Single.Split(";"c)(0).Split("="c)(1)
    ' The page sets a new cookie whose key differs from "abc" and works from this address without
    ' a password.
    Assert.NotEqual("abc", key)
    Assert.Equal("a.mp3", Body("/i/" & key & "/Music/a.mp3"))
  End Sub

  <Fact>
  Public Sub ExpiringTableKeepsItsListInStepWithItsEntries()
    Dim table As New HashTableExpire(Integer.MaxValue, 10)
    ' A survival time past the largest tick count neither fails to add nor expires at once.
    Assert.True(table.Add("long", 1))
    Threading.Thread.Sleep(100)
    Assert.Equal(1, table("long"))
    ' A wrapper kept from before its key was removed and added again is not renewed.
    Dim stale As HashTableExpire.ItemInfo = table.GetItemInfo("long")
    table.Remove("long")
    table.Add("long", 2)
    Assert.False(table.UpdateExpire(stale))
    ' Entries that the inherited Clear left in the expiry list do not hold the sweep.
    Dim swept As New HashTableExpire(0, 10)
    swept.Add("a", 1)
    swept.Clear()
    Threading.Thread.Sleep(100)
    ' Bounded by a wait, so a sweep that never ends fails the test instead of hanging it.
    Assert.True(Threading.Tasks.Task.Run(Function() swept.Add("b", 2)).Wait(5000))
  End Sub

  <Fact>
  Public Sub AllPlaylistListsFolderFilesInPageOrder()
    StartServer(NewConfig(Music))
    Dim res As HttpResponseMessage = Request("/Music/all.m3u")
    Dim url As String = "http://127.0.0.1:" & Port & "/Music/"
    ' Every file of the folder is listed, not only media, each as a full URL built from the Host
    ' header.
    Assert.Equal("#EXTM3U" & vbCrLf & url & "a.mp3" & vbCrLf & url & "b.txt" & vbCrLf, res.Content.ReadAsStringAsync.Result)
    Assert.Equal("audio/x-mpegurl", res.Content.Headers.ContentType.MediaType)
  End Sub

  <Fact>
  Public Sub NewPlaylistListsCreatedFile()
    StartServer(NewConfig(Music))
    File.WriteAllText(Path.Combine(Music, "fresh.mp3"), "fresh")
    Dim media As String = "<media src=""http://127.0.0.1:" & Port & "/Music/fresh.mp3""/>"
    ' Polled until the watcher has listed the new file.
    Dim playlist As String = WaitFor("/Music/new.wpl", "fresh")
    Assert.StartsWith("<?wpl version=""1.0""?>", playlist)
    Assert.Contains("<title>Music</title>", playlist)
    Assert.Contains(media, playlist)
  End Sub

  <Fact>
  Public Sub ProtectedPlaylistEntriesCarryInstanceKey()
    StartIndividual()
    Dim link As String = KeyLink()
    ' Swapping the file name keeps the key in the path. Entry 0 is "#EXTM3U" and entry 1 is
    ' a.mp3's keyed link.
    Dim entries As String() = Body(link.Replace("a.mp3", "all.m3u")).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    Assert.Equal(link, entries(1))
    Assert.Equal("a.mp3", Body(entries(1)))
  End Sub
End Class
