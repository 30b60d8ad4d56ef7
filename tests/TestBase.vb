Imports System.Net

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: Config.xml beside the program (Application.StartupPath), library folders
''' under a temporary folder, a server started on a free loopback port, and requests to it.
''' </summary>
Public MustInherit Class TestBase
  Implements IDisposable

  Protected Shared ReadOnly Client As New HttpClient(New HttpClientHandler With {.UseCookies = False})
  Protected ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "vfs" & Guid.NewGuid.ToString("N"))
  Protected Server As Server
  Protected Port As Integer

  Shared Sub New()
    ' Read once per process by HTTPContentType, so it is written before any server or window.
    Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".vfstest").SetValue("Content Type", "application/x-vfstest")
    Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".vfsreg").SetValue("Content Type", "application/x-vfsreg")
  End Sub

  Public Sub New()
    Clean()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    If Server IsNot Nothing Then Server.Dispose()
    For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray
      form.Dispose()
    Next
    Clean()
    If Directory.Exists(Root) Then Directory.Delete(Root, True)
  End Sub

  Private Shared Sub Clean()
    File.Delete(Conf.Configuration.SavePath)
    For Each name As String In Directory.GetFiles(Application.StartupPath, "NewFiles_*.txt")
      File.Delete(name)
    Next
  End Sub

  ''' <summary>A folder below Root holding files whose text is their own name.</summary>
  Protected Function MakeDir(ByVal subPath As String, ByVal ParamArray names() As String) As String
    Dim dir As String = Path.Combine(Root, subPath)
    Directory.CreateDirectory(dir)
    For Each name As String In names
      File.WriteAllText(Path.Combine(dir, name), name)
    Next
    Return dir
  End Function

  ''' <summary>A configuration on a free port that shares the folders as libraries open to all.</summary>
  Protected Function NewConfig(ByVal ParamArray folders() As String) As Conf.Configuration
    Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
    probe.Start()
    Port = CType(probe.LocalEndpoint, IPEndPoint).Port
    probe.Stop()
    Return New Conf.Configuration With {.Port = Port,
      .HomeLinks = folders.Select(Function(f) New CPath(f)).ToArray,
      .Libraries = folders.Select(Function(f) New Conf.Library(f, "")).ToArray}
  End Function

  Protected Sub StartServer(ByVal config As Conf.Configuration)
    Conf.Configuration.Save(config)
    If Server Is Nothing Then Server = New Server
    Server.Start()
    WaitListening()
  End Sub

  Protected Sub WaitListening()
    For i As Integer = 1 To 100
      Try
        Request("/?icon=folder")
        Return
      Catch ex As Exception
        Threading.Thread.Sleep(100)
      End Try
    Next
  End Sub

  ''' <summary>GET path; user is "id:password" for Basic credentials, and a Nothing agent sends no User-Agent.</summary>
  Protected Function Request(ByVal path As String, Optional ByVal user As String = Nothing, Optional ByVal agent As String = "Mozilla/5.0", Optional ByVal header As String = Nothing, Optional ByVal value As String = Nothing) As HttpResponseMessage
    Dim message As New HttpRequestMessage(HttpMethod.Get, If(path.StartsWith("http"), path, "http://127.0.0.1:" & Port & path))
    If agent IsNot Nothing Then message.Headers.TryAddWithoutValidation("User-Agent", agent)
    If user IsNot Nothing Then message.Headers.TryAddWithoutValidation("Authorization", "Basic " & Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(user)))
    If header IsNot Nothing Then message.Headers.TryAddWithoutValidation(header, value)
    Return Client.SendAsync(message).Result
  End Function

  Protected Function Body(ByVal path As String, Optional ByVal user As String = Nothing, Optional ByVal agent As String = "Mozilla/5.0") As String
    Return Request(path, user, agent).Content.ReadAsStringAsync.Result
  End Function

  Protected Function Status(ByVal path As String, Optional ByVal user As String = Nothing) As Integer
    Return CInt(Request(path, user).StatusCode)
  End Function

  ''' <summary>Polls until the page holds the text, as a file watcher reports after a moment.</summary>
  Protected Function WaitFor(ByVal path As String, ByVal text As String) As String
    Dim page As String = ""
    For i As Integer = 1 To 50
      page = Body(path)
      If page.Contains(text) Then Exit For
      Threading.Thread.Sleep(200)
    Next
    Return page
  End Function
End Class
