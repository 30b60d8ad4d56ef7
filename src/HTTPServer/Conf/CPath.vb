' Holds a folder path relative to the document root and an optional sub path. FullName joins the
' two by plain concatenation, so any separator must already be part of SubPath.
Namespace HTTPServer.Conf
	''' <summary>
	''' パス設定
	''' </summary>
	''' <remarks></remarks>
	Public Class CPath

		''' <summary>
		''' ドキュメントルートを起点としたフォルダへのパス
		''' </summary>
		''' <remarks></remarks>
		Public RootFolderPath As String

		''' <summary>
		''' ライブラリを起点としたファイル・フォルダへのパス
		''' </summary>
		''' <remarks></remarks>
		Public SubPath As String

		Public ReadOnly Property IsRootFolder() As Boolean
			Get
				Return (SubPath Is Nothing OrElse SubPath = "")
			End Get
		End Property

		''' <summary>
		''' ライブラリを起点としたフォルダ内のファイル・フォルダへのフルパス
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property FullName() As String
			Get
				' Example: root "/music" and sub "/a.mp3" give "/music/a.mp3"; with no sub path
				' the result is just "/music".
				Return If(IsRootFolder, RootFolderPath, RootFolderPath & SubPath)
			End Get
		End Property

		Public Sub New()
		End Sub
		Public Sub New(ByVal rootFolderPath As String, Optional ByVal subPath As String = Nothing)
			Me.RootFolderPath = rootFolderPath
			' An empty sub path is stored as Nothing.
			Me.SubPath = CStr(IIf(subPath = "", Nothing, subPath))
		End Sub
	End Class
End Namespace
