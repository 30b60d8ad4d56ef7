''' <summary>
''' On load, lists each registry extension without its leading dot beside its Content-Type, skipping
''' any entry that throws.
''' </summary>
Public Class frmConfigRegistryContentType
	Private Sub frmConfigRegistryContentType_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		For Each item As DictionaryEntry In HTTPContentType.ItemsByRegistry
			Try
				Dim lvi As New ListViewItem(New String() {item.Key.ToString.TrimStart("."c), item.Value.ToString})
				Me.lvContentType.Items.Add(lvi)
			Catch ex As Exception
			End Try
		Next
	End Sub
End Class
