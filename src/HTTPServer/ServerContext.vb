Imports System.Net

Namespace HTTPServer
  ''' <summary>
  ''' One request: the listener's request and response, the login, and the folder or file that the
  ''' URL names.
  ''' </summary>
  Public Class ServerContext
    Public Enum RootTypes
      Root
      DocumentRoot
      Library
    End Enum

    Protected Server As Server
    Public ReadOnly Req As HttpListenerRequest
    Public ReadOnly Res As HttpListenerResponse
    Public ReadOnly RemoteIP As String
    Public RootType As RootTypes = RootTypes.Root
    Public Library As Server.Library = Nothing
    ''' <summary>
    ''' The path below the library folder, "" at its top.
    ''' </summary>
    Public SubPath As String = ""
    ''' <summary>
    ''' The folder or file on disk without a trailing separator; Nothing on the root page.
    ''' </summary>
    Public FullName As String = Nothing
    Public IsHome As Boolean = False
    Public LoginIDKey As String = Nothing

    Public Sub New(ByVal server As Server, ByVal context As HttpListenerContext)
      Me.Server = server
      Me.Req = context.Request
      Me.Res = context.Response
      Me.RemoteIP = Me.Req.RemoteEndPoint.Address.ToString
    End Sub

    ''' <summary>
    ''' Points the context at subPath below the library's folder.
    ''' </summary>
    Public Sub SetPath(ByVal rootType As RootTypes, ByVal library As Server.Library, ByVal subPath As String)
      Me.RootType = rootType
      Me.Library = library
      Me.SubPath = subPath.Trim(MyPath.Sep)
      Me.FullName = (library.FolderPath & MyPath.Sep & Me.SubPath).TrimEnd(MyPath.Sep)
      Me.IsHome = False
      For Each link As ServerPathD In Server.HomeLinks
        If String.Compare(link.Info.FullName, Me.FullName, True) = 0 Then Me.IsHome = True
      Next
    End Sub

    ''' <summary>
    ''' May this request open the library?
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal library As Server.Library) As Boolean
      Get
        If Not library.IsProtected Then Return True
        If Me.LoginIDKey Is Nothing Then Return False
        If Server.ProtectionType = Server.ProtectionTypes.Individual AndAlso library.RestrictionType = RestrictionTypes.Users Then
          Return library.ContainsUser(Me.LoginIDKey)
        End If
        Return True
      End Get
    End Property

    Public Sub SetCookie(ByVal name As String, ByVal value As String)
      Me.Res.SetCookie(New Cookie(name, value, "/"))
    End Sub
  End Class
End Namespace
