' Links a folder to ViewerPath and ViewerPathM. Range chooses whether the setting covers that
' folder, its sub folders, or both.
Namespace HTTPServer.Conf
	''' <summary>
	''' ビューアー設定
	''' </summary>
	''' <remarks></remarks>
	Public Class ViewerSetting
		Public FolderPath As String = Nothing
		Public ViewerPath As String = Nothing
		Public ViewerPathM As String = Nothing
		Public Enum Ranges
			[This] = 1
			SubFolders = 2
			''' <summary>
			''' Equals This Or SubFolders.
			''' </summary>
			ThisAndSub = 3
		End Enum
		Public Range As Ranges = Ranges.ThisAndSub

		Public Sub New()
		End Sub

		Public Sub New(ByVal folderPath As String, ByVal viewerPath As String, _
		  ByVal viewerPathM As String, ByVal range As Ranges)
			Me.FolderPath = folderPath
			Me.ViewerPath = viewerPath
			Me.ViewerPathM = viewerPathM
			Me.Range = range
		End Sub
	End Class
End Namespace
