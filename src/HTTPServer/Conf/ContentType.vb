Namespace HTTPServer.Conf
	''' <summary>
	''' Content-Type 設定
	''' </summary>
	''' <remarks></remarks>
	Public Class ContentType
		''' <summary>
		''' 拡張子
		''' </summary>
		''' <remarks></remarks>
		Public Extension As String

		''' <summary>
		''' Content-Type
		''' </summary>
		''' <remarks></remarks>
		Public Type As String

		''' <summary>
		''' Parameterless constructor needed by XmlSerializer when reading the settings file.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(ByVal iExtension As String, ByVal iType As String)
			Me.Extension = iExtension
			Me.Type = iType
		End Sub
	End Class
End Namespace
