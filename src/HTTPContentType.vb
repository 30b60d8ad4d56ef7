' Maps file extensions to Content-Type strings taken from the registry's classes root, where an
' extension key such as ".mp3" may hold a "Content Type" value. The full table is built once, on
' the first read of ItemsByRegistry, and then kept in a shared field. GetItemByRegistry reads a
' single key on each call and does not use that cached table.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32

Public Class HTTPContentType

	''' <remarks></remarks>
	Private Shared pItemsByRegistry As Hashtable
	''' <summary>
	''' レジストリに設定されている Content-Type のリスト
	''' </summary>
	''' <remarks></remarks>
	Public Shared ReadOnly Property ItemsByRegistry() As Hashtable
		Get
			' Built on the first read only, so registry changes made after that are not seen by
			' later reads.
			If pItemsByRegistry Is Nothing Then
				pItemsByRegistry = HTTPContentType.GetItemsByRegistry()
			End If
			Return pItemsByRegistry
		End Get
	End Property


	''' <summary>
	''' レジストリから Content-Type を収集します
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function GetItemsByRegistry() As Hashtable
		Dim items As New Hashtable
		Dim keySubClassesRoot As RegistryKey
		Dim contentType As String

		For Each subKeyName As String In My.Computer.Registry.ClassesRoot.GetSubKeyNames
			' Only keys that start with a dot are extensions; class names such as "txtfile" are
			' skipped.
			If Not subKeyName.StartsWith(".") Then GoTo INEXT

			keySubClassesRoot = My.Computer.Registry.ClassesRoot.OpenSubKey(subKeyName)
			If keySubClassesRoot Is Nothing Then GoTo INEXT

			contentType = CType(keySubClassesRoot.GetValue("Content Type"), String)
			keySubClassesRoot.Close()
			If contentType Is Nothing Then GoTo INEXT

			contentType = contentType.Trim
			If (contentType = "") Then GoTo INEXT

			' Keys are lowercased with the leading dot kept, so a lookup for ".MP3" must use
			' ".mp3".
			items.Add(subKeyName.ToLower, contentType)

INEXT:		Next

		Return items
	End Function


	''' <summary>
	''' レジストリに設定されている Content-Type を返します
	''' </summary>
	''' <param name="iExtension"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetItemByRegistry(ByVal iExtension As String) As String
		Try
			Dim keySubClassesRoot As RegistryKey
			Dim contentType As String

			' A missing key, a missing value or any exception yields an empty string rather than
			' Nothing.
			keySubClassesRoot = My.Computer.Registry.ClassesRoot.OpenSubKey(iExtension.ToLower)
			If keySubClassesRoot Is Nothing Then Return ""

			contentType = CType(keySubClassesRoot.GetValue("Content Type"), String)
			keySubClassesRoot.Close()
			If contentType Is Nothing Then Return ""

			Return contentType.Trim
		Catch ex As Exception
			Return ""
		End Try
	End Function
End Class
