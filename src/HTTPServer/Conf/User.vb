' Holds one login ID and its password for the configuration.
Namespace HTTPServer.Conf
	''' <summary>
	''' ユーザー設定
	''' </summary>
	''' <remarks></remarks>
	Public Class User
		Public ID As String
		Public Pass As String
		Public Sub New()
		End Sub
		Public Sub New(ByVal iID As String, ByVal iPass As String)
			Me.ID = iID
			Me.Pass = iPass
		End Sub
	End Class
End Namespace
