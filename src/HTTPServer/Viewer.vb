' Parses an HTML template into a flat array of ViewerSegment objects that a writer can replay.
' Literal text becomes pre-encoded byte arrays, and recognised HTML comments become typed
' placeholders. Block tags of the form <!--X_START-->...<!--X_END--> are cut out and parsed
' recursively, so their Data holds a nested segment array. The constructor reads the whole stream
' and takes its encoding before parsing, because CreateSegments encodes literal text with that
' Encoding. Every parse, nested ones included, records the segment types it produced in Exists,
' and ContainsType answers from that set.
Namespace HTTPServer

    Public Class Viewer

        ''' <summary>
        ''' Encoding the template was read with; CreateSegments also uses it to encode every literal
        ''' run.
        ''' </summary>
        Public ReadOnly Encoding As System.Text.Encoding
        Public ReadOnly Segments() As ViewerSegment
        ''' <summary>
        ''' Set of every SegmentType found at any nesting depth; only the keys matter, and the
        ''' values are Nothing.
        ''' </summary>
        Private Exists As New Hashtable

        Public Sub New(reader As System.IO.StreamReader)
            Dim text As String = reader.ReadToEnd
            ' CurrentEncoding is read after ReadToEnd, once the reader has looked at any byte
            ' order mark. It must be set before CreateSegments runs, because that method encodes
            ' with it.
            Me.Encoding = reader.CurrentEncoding
            Me.Segments = CreateSegments(text)
        End Sub

        ''' <summary>
        ''' Scans for each &lt;!--, takes the text up to the next --&gt; as the whole comment, and
        ''' matches it exactly against the known tags. p is the search position and p1 is the start
        ''' of literal text not yet emitted. Example: for "a&lt;!--TITLE--&gt;b", p finds 1 and p2
        ''' ends at 13, so "a" is emitted as bytes, then TITLE, and p1 = 13 leaves "b" for the final
        ''' literal.
        ''' </summary>
        Private Function CreateSegments(ByVal Text As String) As ViewerSegment()
            Const START_COMMENT As String = "<!--"
            Const END_COMMENT As String = "-->"
            Dim segmentList As New ArrayList
            Dim p As Integer
            Dim p1 As Integer = 0
            p = 0
            Do
                Dim Segment As ViewerSegment = Nothing
                p = Text.IndexOf(START_COMMENT, p)
                If p = -1 Then Exit Do
                ' The end marker is searched for after the whole opening marker, so "<!-->" is not
                ' read as a complete comment.
                Dim p2 As Integer = Text.IndexOf(END_COMMENT, p + START_COMMENT.Length)
                If p2 <> -1 Then
                    p2 += END_COMMENT.Length
                    Dim comment As String = Text.Substring(p, p2 - p)
                    ' Matching is exact and case-sensitive, so extra spaces or a different case
                    ' leave the comment as ordinary text.
                    Select Case comment
                        Case "<!--CHARSET-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.CHARSET)
                        Case "<!--TITLE-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.TITLE)
                        Case "<!--HREFROOT-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.HREFROOT)
                        Case "<!--DIRECTORY_HREF-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.DIRECTORY_HREF)
                        Case "<!--DIRECTORY_NAME-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.DIRECTORY_NAME)

                        Case "<!--WPL-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.WPL)
                        Case "<!--WPL_NEW-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.WPL_NEW)
                        Case "<!--M3U-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.M3U)
                        Case "<!--M3U_NEW-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.M3U_NEW)

                        Case "<!--NEED_LOGIN_START-->"
                            ' For block tags, CreateSubSegmentsText takes the text up to the first
                            ' matching end tag and moves p2 past that end tag, so the outer scan
                            ' resumes after the whole block. The first end tag found closes the
                            ' block, whatever start tags lie between. With no end tag, no segment
                            ' is made and the start tag stays in the literal text.
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NEED_LOGIN_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                ' The recursive call also adds the inner segment types to Exists.
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NEED_LOGIN, CreateSegments(TextBetween))
                            End If

                        Case "<!--IS_ROOT_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--IS_ROOT_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.IS_ROOT, CreateSegments(TextBetween))
                            End If

                        Case "<!--NOT_ROOT_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NOT_ROOT_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NOT_ROOT, CreateSegments(TextBetween))
                            End If

                        Case "<!--IS_HOME_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--IS_HOME_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.IS_HOME, CreateSegments(TextBetween))
                            End If

                        Case "<!--NOT_HOME_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NOT_HOME_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NOT_HOME, CreateSegments(TextBetween))
                            End If

                        Case "<!--IS_ALLOWED_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--IS_ALLOWED_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.IS_ALLOWED, CreateSegments(TextBetween))
                            End If

                        Case "<!--NOT_ALLOWED_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NOT_ALLOWED_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NOT_ALLOWED, CreateSegments(TextBetween))
                            End If

                        Case "<!--FILES_IS_0_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--FILES_IS_0_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.FILES_IS_0, CreateSegments(TextBetween))
                            End If

                        Case "<!--FILES_NOT_0_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--FILES_NOT_0_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.FILES_NOT_0, CreateSegments(TextBetween))
                            End If

                        Case "<!--DIRECTORIES_IS_0_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--DIRECTORIES_IS_0_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.DIRECTORIES_IS_0, CreateSegments(TextBetween))
                            End If

                        Case "<!--DIRECTORIES_NOT_0_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--DIRECTORIES_NOT_0_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.DIRECTORIES_NOT_0, CreateSegments(TextBetween))
                            End If

                        Case "<!--NEWFILES_IS_0_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NEWFILES_IS_0_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NEWFILES_IS_0, CreateSegments(TextBetween))
                            End If

                        Case "<!--NEWFILES_NOT_0_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NEWFILES_NOT_0_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NEWFILES_NOT_0, CreateSegments(TextBetween))
                            End If

                        Case "<!--PARENTS_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--PARENTS_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.Parents, CreateSegments(TextBetween))
                            End If

                        Case "<!--FILES_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--FILES_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.Files, CreateSegments(TextBetween))
                            End If

                        Case "<!--DIRECTORIES_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--DIRECTORIES_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.Directories, CreateSegments(TextBetween))
                            End If

                        Case "<!--NEWFILES_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NEWFILES_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NewFiles, CreateSegments(TextBetween))
                            End If

                        Case "<!--HREF-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.HREF)
                        Case "<!--TEXT-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.TEXT)
                        Case "<!--IMGSRC-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.IMGSRC)
                        Case "<!--PARENT_HREF-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.PARENT_HREF)
                        Case "<!--PARENT_TEXT-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.PARENT_TEXT)
                        Case "<!--PARENT_IMGSRC-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.PARENT_IMGSRC)
                        Case "<!--NOT_CURRENT_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--NOT_CURRENT_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.NOT_CURRENT, CreateSegments(TextBetween))
                            End If

                        Case "<!--NEW_DATE-->"
                            Segment = New ViewerSegment(ViewerSegment.SegmentType.NEW_DATE)

                        Case "<!--IS_NEW_START-->"
                            Dim TextBetween As String = CreateSubSegmentsText(Text, "<!--IS_NEW_END-->", p2)
                            If TextBetween IsNot Nothing Then
                                Segment = New ViewerSegment(ViewerSegment.SegmentType.IS_NEW, CreateSegments(TextBetween))
                            End If

                    End Select
                End If

                ' Before the placeholder, the literal text from p1 up to the tag is emitted. When
                ' two tags are adjacent this text is empty and gives a zero-length byte array.
                If Segment IsNot Nothing Then

                    Dim buf() As Byte = Encoding.GetBytes(Text.Substring(p1, p - p1))
                    segmentList.Add(New ViewerSegment(ViewerSegment.SegmentType.ByteArray, buf))
                    segmentList.Add(Segment)
                    ' p2 points past the tag, or past the end tag for blocks, so both the literal
                    ' start and the search resume there.
                    p1 = p2
                    p = p2
                Else
                    ' Unknown or unclosed comments are skipped by moving past "<!--" only. p1
                    ' stays put, so the comment text ends up inside the next literal run.
                    p += START_COMMENT.Length
                End If
            Loop

            ' Adds trailing text after the last tag. Nothing is added when the text ends right on
            ' a tag, and text without any tag becomes one literal segment. Empty text yields an
            ' empty array.
            If p1 < Text.Length Then
                Dim bufFinal() As Byte = Encoding.GetBytes(Text.Substring(p1))
                segmentList.Add(New ViewerSegment(ViewerSegment.SegmentType.ByteArray, bufFinal))
            End If

            ' Assigned to the function name so the loop below can read the result before it is
            ' returned.
            CreateSegments = CType(segmentList.ToArray(GetType(ViewerSegment)), ViewerSegment())

            For Each seg As ViewerSegment In CreateSegments
                ' ByteArray is recorded too whenever any literal segment exists.
                If Not Exists.ContainsKey(seg.Type) Then Exists.Item(seg.Type) = Nothing
            Next seg

        End Function

        ''' <summary>
        ''' Returns the text between p2 and the first searchEnd at or after it, or Nothing when
        ''' there is none. On success the ByRef p2 moves past searchEnd; on failure p2 is left
        ''' unchanged.
        ''' </summary>
        Private Function CreateSubSegmentsText(Text As String, searchEnd As String, ByRef p2 As Integer) As String
            Dim p1 As Integer = Text.IndexOf(searchEnd, p2)
            If p1 = -1 Then Return Nothing
            Dim textBetween As String = Text.Substring(p2, p1 - p2)
            p2 = p1 + searchEnd.Length
            Return textBetween
        End Function

        ''' <summary>
        ''' True if the type appeared at any depth of the parsed template, not just at the top
        ''' level.
        ''' </summary>
        Public Function ContainsType(iType As ViewerSegment.SegmentType) As Boolean
            Return Exists.ContainsKey(iType)
        End Function

    End Class

End Namespace
