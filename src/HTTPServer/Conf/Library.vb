' Names a library folder and who may open it. The parameterized constructor parses a
' comma-separated user list into Users and RestrictionType. ToString rebuilds an equivalent list
' from those two fields.
Namespace HTTPServer.Conf
	''' <summary>
	''' ライブラリ設定
	''' </summary>
	''' <remarks></remarks>
	Public Class Library

		''' <summary>
		''' ドキュメントルートを起点としたフォルダへのパス
		''' </summary>
		''' <remarks></remarks>
		Public FolderPath As String

		''' <summary>
		''' 許可するユーザーの一覧
		''' </summary>
		''' <remarks></remarks>
		Public Users As String()

		''' <summary>
		''' 制限の方式
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public RestrictionType As RestrictionTypes

		Public Sub New()
		End Sub
		Public Sub New(ByVal folderPath As String, Optional ByVal iUsers As String = "*")
			Me.FolderPath = folderPath
			Me.RestrictionType = RestrictionTypes.Users

			'ユーザー一覧の解析
			Dim alAllow As New ArrayList
			' Example: "*,bob" gives AllUsers with Users {"bob"}, while ",," leaves no users and
			' ends as Anonymous.
			For Each userId As String In iUsers.Split(","c)
				If userId = "" Then
					Continue For
				ElseIf userId = "*" Then
					Me.RestrictionType = RestrictionTypes.AllUsers
				Else
					alAllow.Add(userId)
				End If
			Next
			Me.Users = CType(alAllow.ToArray(GetType(String)), String())

			' Users stays only when at least one named user is given and "*" is absent.
			If Me.RestrictionType <> RestrictionTypes.AllUsers AndAlso alAllow.Count = 0 Then
				Me.RestrictionType = RestrictionTypes.Anonymous
			End If
		End Sub

		Public Overrides Function ToString() As String
			Dim alUsers As New ArrayList
			If Me.RestrictionType = RestrictionTypes.AllUsers Then
				alUsers.Add("*")
			End If
			alUsers.AddRange(Me.Users)
			Return String.Join(",", CType(alUsers.ToArray(GetType(String)), String()))
		End Function
	End Class
End Namespace
