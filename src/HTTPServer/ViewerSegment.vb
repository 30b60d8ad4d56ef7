' One parsed template piece: a SegmentType and an untyped payload. As Viewer fills it, Data holds
' a Byte() for ByteArray, a nested ViewerSegment() for block types, and Nothing for plain
' placeholders. The enum values are used as keys in Viewer's type set, so each name needs its own
' distinct value.
Namespace HTTPServer

    Public Class ViewerSegment

        Public ReadOnly Type As SegmentType
        Public ReadOnly Data As Object

        Public Sub New(iType As SegmentType, Optional ByVal iData As Object = Nothing)
            Me.Type = iType
            Me.Data = iData
        End Sub


        Enum SegmentType
            None = 0
            ByteArray = 1

            CHARSET = 10
            TITLE = 11

            HREFROOT = 20
            DIRECTORY_HREF = 21
            DIRECTORY_NAME = 22

            WPL = 23
            WPL_NEW = 24
            M3U = 25
            M3U_NEW = 26

            NEED_LOGIN = 2000
            IS_ROOT = 2010
            NOT_ROOT = 2011
            IS_HOME = 2020
            NOT_HOME = 2021
            IS_ALLOWED = 2030
            NOT_ALLOWED = 2031
            FILES_IS_0 = 2110
            FILES_NOT_0 = 2111
            DIRECTORIES_IS_0 = 2120
            DIRECTORIES_NOT_0 = 2121
            NEWFILES_IS_0 = 2130
            NEWFILES_NOT_0 = 2131


            Parents = 100
            Files = 110
            Directories = 120
            NewFiles = 130

            HREF = 210
            TEXT = 220
            IMGSRC = 230


            PARENT_HREF = 211
            PARENT_TEXT = 221
            PARENT_IMGSRC = 231

            NOT_CURRENT = 241

            NEW_DATE = 250

            IS_NEW = 260
        End Enum

    End Class

End Namespace
