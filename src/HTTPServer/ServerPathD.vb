' Gives a ServerPath built from a directory, with Info retyped as DirectoryInfo; the constructor
' passes library, info and date unchanged to the base.
Namespace HTTPServer

    Public Class ServerPathD
        Inherits ServerPath

        Public Shadows ReadOnly Property Info() As System.IO.DirectoryInfo
            Get
                Return MyBase.Info
            End Get
        End Property

        Public Sub New(library As Server.Library, info As System.IO.DirectoryInfo, Optional ByVal newDate As Date = #12:00:00 AM#)
            MyBase.New(library, info, newDate)
        End Sub

    End Class

End Namespace
