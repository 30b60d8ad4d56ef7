' Gathers what a response needs for a file on disk or an in-memory body: length, Date and
' Last-Modified header text, an ETag and a Content-Type. Both public constructors pass through the
' private one, which derives these values. Each then sets Info or Body.
Imports System.IO
Imports System.Web

Namespace HTTPServer
Public Class ResponseData


	Public Sub New(ByVal server As Server, ByVal info As FileInfo)
		' The content type is looked up in server.ContentTypes by the lowercased extension with
		' its dot, such as ".mp4".
		Me.New(info.Length, info.LastWriteTime, CStr(server.ContentTypes(info.Extension.ToLower)))
		Me.Info = info
	End Sub

	Public Sub New(ByVal body As Byte(), ByVal lastWriteTime As DateTime, ByVal contentType As String)
		Me.New(body.Length, lastWriteTime, contentType)
		Me.Body = body
	End Sub

	Private Sub New(ByVal length As Long, ByVal lastWriteTime As DateTime, ByVal contentType As String)
		Me.Length = length
		Me.ResHeader_Date = ResponseData.ToStringRFC1123(DateTime.Now)
		Me.ResHeader_LastModified = ResponseData.ToStringRFC1123(lastWriteTime)
		' No ETag is made when lastWriteTime is the default date.
		If (lastWriteTime <> Nothing) Then
			Me.ETag = ResponseData.GetETag(length, lastWriteTime)
		End If
		Me.ContentType = contentType
	End Sub

	Public Shared Function ToStringRFC1123(ByVal iDate As DateTime) As String
		Return iDate.ToString(Server.EnUsCulture.DateTimeFormat.RFC1123Pattern, Server.EnUsCulture.DateTimeFormat)
	End Function
	''' <returns>[contentLength64]-[lastWriteTime] の16進数表記</returns>
	Public Shared Function GetETag(ByVal contentLength64 As Long, ByVal lastWriteTime As DateTime) As String
		Dim SLength As String = Convert.ToString(contentLength64, 16)
		' Example: length 4096 and a time 1000 seconds after Server.UnixTime give "1000-3e8".
		Dim sModified As String = Convert.ToString(CLng((lastWriteTime - Server.UnixTime).TotalSeconds), 16)
		Return SLength & "-" & sModified
	End Function

	Public ReadOnly Info As FileInfo = Nothing
	Public ReadOnly Body As Byte() = Nothing
	Public ReadOnly Length As Long
	Public ReadOnly ResHeader_Date As String
	Public ReadOnly ResHeader_LastModified As String
	Public ReadOnly ETag As String = Nothing
	Public ReadOnly ContentType As String = Nothing
End Class
End Namespace
