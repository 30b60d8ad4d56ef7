' Holds the server settings that are written to and read from Config.xml beside the executable by
' XML serialization, and each field's initializer is its default. Load reads that file and falls
' back to the shared DefaultConfig when the reader returns Nothing. Because that fallback is the
' same shared instance, changes made to a defaulted config also change DefaultConfig. Save writes
' a given instance and returns the writer's result.
Imports System.Xml.Serialization

Namespace HTTPServer.Conf
	''' <summary>
	''' サーバー設定の永続化クラス
	''' </summary>
	''' <remarks></remarks>
	Public Class Configuration
		''' <summary>
		''' Set to thirty days after construction, counted in ticks, so Exp = now's ticks + 30 ×
		''' TicksPerDay; a value read from the file replaces it.
		''' </summary>
		Public Exp As Long = Date.Now.Ticks + TimeSpan.TicksPerDay * 30
		Public Running As Boolean = False
		Public PageTitle As String = "VOX FileServer"
		Public Port As Integer = 80
		Public FileAttribute_Hidden As Boolean = False
		Public NewFiles_KeepCount As Integer = 100
		Public NewFiles_ViewCount As Integer = 20
		''' <summary>
		''' Seven days held as raw ticks, not as a TimeSpan.
		''' </summary>
		Public NewFiles_Expires As Long = TimeSpan.TicksPerDay * 7
		Public NewFiles_List_HideByExpires As Boolean = False
		''' <summary>
		''' Semicolon-separated list of agent names.
		''' </summary>
		Public MobileUserAgent As String = "Android;iPhone;iPad;Windows Phone"
		Public EnableBasicAuthentication As Boolean = False
		Public EnableIndividualFolderRestriction As Boolean = False
		Public ContentTypes As ContentType() = New ContentType() {New ContentType("mp3", "audio/mpeg"), New ContentType("wma", "audio/x-ms-wma"), _
		  New ContentType("asf", "video/x-ms-asf"), New ContentType("avi", "video/avi"), New ContentType("mov", "video/quicktime"), New ContentType("mp4", "video/mp4"), _
		  New ContentType("mpeg", "video/mpeg"), New ContentType("mpg", "video/mpeg"), New ContentType("wmv", "video/x-ms-wmv"), New ContentType("m3u", "audio/x-mpegurl"), _
		  New ContentType("wpl", "application/vnd.ms-wpl")}
		Public Libraries As Library() = New Library() {}
		Public HomeLinks As CPath() = New CPath() {}
		Public Users As User() = New User() {}
		''' <summary>
		''' One default viewer entry with no folder or viewer paths, covering this folder and its
		''' sub folders.
		''' </summary>
		Public Viewers As ViewerSetting() = New ViewerSetting() {New ViewerSetting(Nothing, Nothing, Nothing, ViewerSetting.Ranges.ThisAndSub)}
		Public Shared DefaultConfig As New Configuration()

		''' <summary>
		''' 設定ファイルの呼び出しパスを取得します
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared ReadOnly Property SavePath() As String
			Get
				Return Application.StartupPath & MyPath.Sep & "Config.xml"
			End Get
		End Property
		Public Shared Function Load() As Configuration
			Dim config = CType(ObjXmlSerializer.Read(SavePath, GetType(Configuration)), Configuration)
			If config Is Nothing Then config = DefaultConfig
			Return config
		End Function
		Public Shared Function Save(ByVal iConfig As Configuration) As Boolean
			Return ObjXmlSerializer.Write(iConfig, SavePath, GetType(Configuration))
		End Function
	End Class
End Namespace
