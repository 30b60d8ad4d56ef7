''' <summary>
''' Pages, files and icons of a started server (jobs 7 to 10 and 13).
''' </summary>
Public Class ServerTests
  Inherits TestBase

  Private Music As String, Video As String

  ''' <summary>
  ''' Music holds a.mp3, b.txt and Live, which holds c.mp3 and an empty Encore folder; Video is
  ''' empty.
  ''' </summary>
  Public Sub New()
    Music = MakeDir("Music", "a.mp3", "b.txt")
    MakeDir("Music/Live/Encore")
    MakeDir("Music/Live", "c.mp3")
    Video = MakeDir("Video")
  End Sub

  <Fact>
  Public Sub RootPageListsHomeLinks()
    StartServer(NewConfig(Music, Video))
    Dim page As String = Body("/")
    ' Each home link is a full URL built from the request's Host header.
    Assert.Contains("href=""http://127.0.0.1:" & Port & "/Music/"">Music</a>", page)
    Assert.Contains("href=""http://127.0.0.1:" & Port & "/Video/"">Video</a>", page)
  End Sub

  <Fact>
  Public Sub FolderPageListsFoldersFilesAndParent()
    StartServer(NewConfig(Music, Video))
    Dim page As String = Body("/Music/Live/")
    Assert.Contains("/Music/Live/Encore/"">Encore</a>", page)
    Assert.Contains("/Music/Live/c.mp3"">c.mp3</a>", page)
    ' The parent appears as a link in the trail above the list, while the parent's own files are
    ' left out.
    Assert.Contains("/Music/"">Music</a> /", page)
    Assert.DoesNotContain("a.mp3", page)
  End Sub

  <Fact>
  Public Sub FolderTemplatesIndexPagesAndMobileAgents()
    Dim live As String = Path.Combine(Music, "Live")
    File.WriteAllText(Path.Combine(live, "index.vhtml"), "desktop <!--DIRECTORY_HREF--> <!--FILES_START--><!--TEXT-->;<!--FILES_END-->")
    File.WriteAllText(Path.Combine(live, "index_m.vhtml"), "mobile <!--FILES_START--><!--TEXT-->;<!--FILES_END-->")
    File.WriteAllText(Path.Combine(Music, "Live", "Encore", "index.html"), "as is")
    StartServer(NewConfig(Music))
    Assert.Equal("desktop http://127.0.0.1:" & Port & "/Music/Live/ c.mp3;", Body("/Music/Live/"))
    ' The iPhone agent gets the mobile template, and a request with no User-Agent gets the desktop
    ' one.
    Assert.Equal("mobile c.mp3;", Body("/Music/Live/", agent:="Mozilla/5.0 (iPhone)"))
    Assert.Equal("desktop http://127.0.0.1:" & Port & "/Music/Live/ c.mp3;", Body("/Music/Live/", agent:=Nothing))
    ' Requesting the viewer itself renders it over the folder that holds it.
    Assert.Equal("desktop http://127.0.0.1:" & Port & "/Music/Live/ c.mp3;", Body("/Music/Live/index.vhtml"))
    ' Encore's index.html is sent unchanged.
    Assert.Equal("as is", Body("/Music/Live/Encore/"))
  End Sub

  <Fact>
  Public Sub FileDownloadsWithTypeAndETag()
    File.WriteAllText(Path.Combine(Music, "d.vfstest"), "d")
    File.WriteAllText(Path.Combine(Music, "e.vfsreg"), "e")
    Dim config As Conf.Configuration = NewConfig(Music)
    ' The configured types beat the registry's for mp3 and vfstest, while vfsreg keeps its
    ' registry type.
    config.ContentTypes = {New ContentType("MP3", "audio/x-configured"), New ContentType("vfstest", "x/over-registry")}
    StartServer(config)
    Dim res As HttpResponseMessage = Request("/Music/a.mp3")
    Assert.Equal("a.mp3", res.Content.ReadAsStringAsync.Result)
    Assert.Equal("audio/x-configured", res.Content.Headers.ContentType.MediaType)
    Assert.Equal("x/over-registry", Request("/Music/d.vfstest").Content.Headers.ContentType.MediaType)
    Assert.Equal("application/x-vfsreg", Request("/Music/e.vfsreg").Content.Headers.ContentType.MediaType)
    Dim etag As String = res.Headers.GetValues("ETag").Single
    ' Built from the length 5 (the text "a.mp3") and the file's last write time.
    Assert.Equal(ResponseData.GetETag(5, File.GetLastWriteTime(Path.Combine(Music, "a.mp3"))), etag)
    Assert.Equal(304, CInt(Request("/Music/a.mp3", header:="If-None-Match", value:=etag).StatusCode))
  End Sub

  <Fact>
  Public Sub IconsArePng()
    StartServer(NewConfig(Music))
    Dim res As HttpResponseMessage = Request("/?icon=mp3")
    Assert.Equal("image/png", res.Content.Headers.ContentType.MediaType)
    ' 0x89 is the first byte of the PNG signature.
    Assert.Equal(&H89, res.Content.ReadAsByteArrayAsync.Result(0))
    Assert.Equal(ServerIcon.DefaultFolderIcon.Body, Request("/?icon=folder").Content.ReadAsByteArrayAsync.Result)
  End Sub

  <Fact>
  Public Sub MissingPathsAre404()
    StartServer(NewConfig(Music))
    Assert.Equal(404, Status("/Music/none.mp3"))
    ' "Nowhere" names no library, so it is looked for under the document root and not found.
    Assert.Equal(404, Status("/Nowhere/"))
  End Sub

  <Fact>
  Public Sub NewFilesShowOnRootPageAndSurviveRestart()
    StartServer(NewConfig(Music))
    File.WriteAllText(Path.Combine(Music, "Live", "fresh.mp3"), "fresh")
    Dim link As String = "/Music/Live/fresh.mp3"">fresh.mp3</a>"
    Assert.Contains(link, WaitFor("/", link))
    ' Even an abort leaves the NewFiles list on disk, and a restart reads it back.
    Server.Abort()
    Assert.NotEmpty(Directory.GetFiles(Application.StartupPath, "NewFiles_*.txt"))
    StartServer(Conf.Configuration.Load)
    Assert.Contains(link, Body("/"))
  End Sub

  <Fact>
  Public Sub NewFilesCreatedInTwoLibrariesAtOnceStayListed()
    StartServer(NewConfig(Music, Video))
    ' A thousand files are written in parallel, split evenly between the two libraries.
    Threading.Tasks.Parallel.For(0, 1000, Sub(i) File.WriteAllText(Path.Combine(If(i Mod 2 = 0, Music, Video), "n" & i & ".mp3"), "n"))
    File.WriteAllText(Path.Combine(Music, "last.mp3"), "last")
    ' Waited for with a bound, since tangled lists can keep the watcher threads looping.
    Dim listed As Threading.Tasks.Task(Of Integer) = Threading.Tasks.Task.Run(Function()
      WaitFor("/Music/new.m3u", "last.mp3")
      ' Each playlist's "#EXTM3U" line is subtracted, leaving only file entries.
      Return Body("/Music/new.m3u").Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length + Body("/Video/new.m3u").Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length - 2
    End Function)
    Assert.True(listed.Wait(60000))
    ' The newest KeepCount (100) files, each listed in its own library's playlist.
    Assert.Equal(100, listed.Result)
  End Sub
End Class
