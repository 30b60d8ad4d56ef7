' Gives a ServerPath built from a file, with Info retyped as FileInfo; the constructor passes
' library, info and date unchanged to the base.
Namespace HTTPServer

    Public Class ServerPathF
        Inherits ServerPath

        Public Shadows ReadOnly Property Info() As System.IO.FileInfo
            Get
                Return MyBase.Info
            End Get
        End Property

        Public Sub New(library As Server.Library, info As System.IO.FileInfo, Optional ByVal newDate As Date = #12:00:00 AM#)
            MyBase.New(library, info, newDate)
        End Sub


    End Class

End Namespace
