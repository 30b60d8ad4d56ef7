' Gives shared access to the resource set named VoxFileServer.Resources and to an optional culture
' setting. The ResourceManager is created on first use from this module's assembly and cached in a
' field. Culture is only stored and returned here, and it starts as Nothing.
Imports VoxFileServer.HTTPServer

Namespace My.Resources
  <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
   Microsoft.VisualBasic.HideModuleNameAttribute()> _
  Friend Module Resources

    Private resourceMan As System.Resources.ResourceManager

    Private resourceCulture As System.Globalization.CultureInfo

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As System.Resources.ResourceManager
      Get
        ' Built on first access and reused on every later call.
        If Object.ReferenceEquals(resourceMan, Nothing) Then
          Dim temp As System.Resources.ResourceManager = New System.Resources.ResourceManager("VoxFileServer.Resources", GetType(Resources).Assembly)
          resourceMan = temp
        End If
        Return resourceMan
      End Get
    End Property

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As System.Globalization.CultureInfo
      Get
        Return resourceCulture
      End Get
      Set(ByVal value As System.Globalization.CultureInfo)
        resourceCulture = value
      End Set
    End Property

  End Module
End Namespace
