''' <summary>
''' Puts a file's text, or given text, into txtMain under a caption and activates or shows the form.
''' Any error, such as a missing file, is silently ignored.
''' </summary>
Public Class frmEditor

	Public Sub OpenFile(ByVal fileName As String)
		Try
			Using sr As New System.IO.StreamReader(fileName)
				Me.txtMain.Text = sr.ReadToEnd
			End Using

			Me.Text = New System.IO.FileInfo(fileName).Name

			If Me.Visible Then
				Me.Activate()
			Else
				Me.Show()
			End If

			Me.txtMain.SelectionLength = 0
		Catch ex As Exception
		End Try
	End Sub

	Public Sub OpenText(ByVal text As String, ByVal caption As String)
		Try
			Me.txtMain.Text = text

			Me.Text = caption

			If Me.Visible Then
				Me.Activate()
			Else
				Me.Show()
			End If

			Me.txtMain.SelectionLength = 0
		Catch ex As Exception
		End Try
	End Sub
End Class
